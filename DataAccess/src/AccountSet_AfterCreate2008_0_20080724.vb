' Rebuilds a fixed list of SQL Server views that present stock, invoice, settlement, payment,
' price-adjustment and point-of-sale bills for reading, and that turn those bills into header rows
' and per-account debit and credit lines. One private method walks the views in a set order. For
' each view it looks the name up in sysobjects, drops the view when found, then sends the CREATE
' VIEW text as its own command. All database work goes through PSelectDSWithTrans and
' PRunTransCmd, and the only state is two locals reused from step to step. Order matters where one
' view reads another: VInvoiceRelationList is created before VAccGridForPurchInvoice, which joins
' it.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Partial Public Class AccountSet

    ''' <summary>
    ''' Takes no arguments and returns nothing; its result is the set of views left in the database.
    ''' Each block repeats the same three moves: look the name up, drop it when found, create it
    ''' fresh. Drop-then-create replaces the whole definition, so the text here is the complete
    ''' definition of each view after the call. VDeptRelation, VSaleCostPrice and
    ''' VSettleJointSaleGrid are read but not created here, so they must already exist: SQL Server
    ''' rejects CREATE VIEW when a referenced object is absent.
    ''' </summary>
    Private Sub PAfterCreate2008_0_20080724()

        ' Holds one SQL statement at a time. Every DROP and every CREATE overwrites it before
        ' PRunTransCmd sends it, so no text carries over from one step to the next.
        Dim LStrSQL As String = Nothing
        ' Result of the latest existence check. It is reassigned before every If, so a True left
        ' over from an earlier view never causes a drop for a later name.
        Dim LDSExist As Boolean

        ' Asks sysobjects for rows whose name equals the view name, and treats any row in the
        ' first returned table as "exists". The match is on name only, so an object of any type
        ' with that name counts. Without this check, DROP VIEW on a database that has never had
        ' the view would raise an error.
        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAdjGrid'").Tables(0).Rows.Count > 0
        ' Skipping the drop when nothing was found lets the same method run both on a database
        ' that already has these views and on one that has never had them.
        If LDSExist Then
            ' DROP and CREATE go out as separate commands because SQL Server requires CREATE VIEW
            ' to be the only statement in its batch.
            LStrSQL = " Drop View VAdjGrid"
            PRunTransCmd(LStrSQL)
        End If

        ' VAdjGrid lists each TAdjGrid line with goods, brand and unit details. Brand text comes
        ' from TBrand.JClassName and becomes '' both when the goods has no brand row and when the
        ' name is NULL. JUnit returns the goods' own unit only when the join finds a TMultiUnit
        ' row whose JID is 0. When JMultiUnitID matches no TMultiUnit row, TMultiUnit.JID is NULL,
        ' the "when 0" arm is skipped, and isnull turns the absent unit into ''. All joins are
        ' left outer, so a line whose goods row is gone still appears with NULL goods columns.
        LStrSQL = "create view VAdjGrid as " & _
            "     SELECT TGoods.JGoodsCode, TGoods.JGoodsName, TGoods.JModel, " & _
            "           JBrandName = case when TBrand.JClassName is null then '' else TBrand.JClassName end, " & _
            "      TGoods.JBarCode,  " & _
            "          JUnit=case TMultiUnit.JID when 0 then TGoods.JUnit else isnull(TMultiUnit.JUnit,'') end,  " & _
            "        TGoods.JPointSalePrice, TAdjGrid.JID, TAdjGrid.JBillID, " & _
            "       TAdjGrid.JOrderID, TAdjGrid.JGoodsID, TAdjGrid.JSaleQty, " & _
            "          TAdjGrid.JGridQty, TAdjGrid.JGridAmt, TAdjGrid.JGridPrice, " & _
            "        TAdjGrid.JOldPrice, TAdjGrid.JUseID, " & _
            "   TAdjGrid.JMultiUnitID,   " & _
            " TAdjGrid.JMultiUnitText,   " & _
            "  TAdjGrid.JTransRate " & _
            "  FROM TAdjGrid  " & _
            "    LEFT OUTER JOIN TGoods ON TAdjGrid.JGoodsID = TGoods.JID " & _
            "  LEFT OUTER JOIN TBrand ON TGoods.JBrandID = TBrand.JID " & _
            "  LEFT outer join TMultiUnit on TMultiUnit.JID=TAdjGrid.JMultiUnitID  "

        ' Each join matches one key column per line, so VAdjGrid yields one row per TAdjGrid line
        ' as long as TGoods, TBrand and TMultiUnit keep JID unique. A repeated JID in any of them
        ' would repeat the line.
        PRunTransCmd(LStrSQL)

        ' Every later view follows the same check-drop-create pattern. The name in the sysobjects
        ' filter and the name in the DROP must be the same string, otherwise the drop would target
        ' a different object than the one checked.
        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VCurStockIOBillForAcc'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VCurStockIOBillForAcc"
            PRunTransCmd(LStrSQL)
        End If

        ' VCurStockIOBillForAcc lists stock in/out bills with department, second department,
        ' supplier/client and handler codes and names. The inner select keeps bills with JUseID >=
        ' 0. It drops a bill only when all three of these hold at once: the bill type is 1102 or
        ' 1202, its department has a TDeptPara row with JParaID 7007 and JPara 1, and JOperType is
        ' 1 or 4. A 1102 bill with JOperType 2 therefore stays. TDepartment is joined twice, the
        ' second time as TSecondDept for JSecondDeptID. Supplier and handler texts fall back to
        ' '', but department code and name stay NULL when no department row matches.
        LStrSQL = "Create view VCurStockIOBillForAcc " & _
                  "  as select TmpStockIOBill.JID,JBillType=TmpStockIOBill.JBillType*100,TmpStockIOBill.JBillDate,TmpStockIOBill.JBillCode, " & _
                  "   TmpStockIOBill.JDeptID,JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName, " & _
                  "    TmpStockIOBill.JStockID,TmpStockIOBill.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''), " & _
                  "    JSupClientName=isnull(TSupClient.JSupClientName,''),TmpStockIOBill.JHandleID, " & _
                  "    JHandleCode=isnull(TEmployee.JEmpCode,''),JHandleName=isnull(TEmployee.JEmpName,''), " & _
                  "    TmpStockIOBill.JSecondDeptID,JSecondDeptCode=isnull(TSecondDept.JClassCode,''), " & _
                  "    JSecondDeptName=isnull(TSecondDept.JClassName,''),TmpStockIOBill.JBillAmt, " & _
                  "    TmpStockIOBill.JInputrID,TmpStockIOBill.JChkrID,JAccBillID,TmpStockIOBill.JUseID, " & _
                  "    TmpStockIOBill.JOperType,TmpStockIOBill.JPurchSaleMethod,TmpStockIOBill.JGridType,TmpStockIOBill.JMemo  " & _
                  " from " & _
                  "     (select * from TStockIOBill " & _
                  "     where  JUseID>=0 " & _
                  "    and not (TStockIOBill.JBillType in (1102,1202) and TStockIOBill.JDeptID " & _
                  "     in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) " & _
                  "     and TStockIOBill.JOperType in(1,4))) " & _
                  "    as TmpStockIOBill " & _
                  "    left outer join TDepartment on TDepartment.JID=TmpStockIOBill.JDeptID " & _
                  "    left outer join TDepartment as TSecondDept on TSecondDept.JID=TmpStockIOBill.JSecondDeptID " & _
                  "    left outer join TSupClient on TSupClient.JID=TmpStockIOBill.JSupClientID " & _
                  "    left outer join TEmployee on TEmployee.JID=TmpStockIOBill.JHandleID  "

        ' JBillType is multiplied by 100 in the bill-listing views built from TStockIOBill,
        ' TInvoiceBill and TAdjBill, so a stored 1101 reads back as 110100. The POS and
        ' joint-settlement listings use the constants 120700 and 151500 instead, and every header
        ' view outputs 0.
        PRunTransCmd(LStrSQL)

        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForPurch'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccBillForPurch"
            PRunTransCmd(LStrSQL)
        End If

        ' VAccBillForPurch produces one header row per TStockIOBill of type 1101 or 1299 with
        ' JUseID >= 0. Apart from bill id and date, every column is a constant: type, code, clip
        ' pages, maker, checker, inputter, cashier and use are all 0, and JAutoBillID is 1.
        ' JDeptID is not the bill's department but VDeptRelation.JIndieDeptID looked up from it.
        ' It is NULL when VDeptRelation has no row for that department, and the bill repeats when
        ' VDeptRelation has several. Every header view in this method uses this same column list.
        LStrSQL = "Create view VAccBillForPurch " & _
                  "    as select TStockIOBill.JID,JBillType=0,TStockIOBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID, " & _
                  "      JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1 " & _
                  "      from TStockIOBill " & _
                  "      left outer join VDeptRelation on VDeptRelation.JDeptID=TStockIOBill.JDeptID " & _
                  "      where  TStockIOBill.JBillType in (1101,1299) and TStockIOBill.JUseID>=0  "

        ' Header JID equals the TStockIOBill.JID that VAccGridForPurch, created next, returns as
        ' JBillID, so the lines can be matched to these rows on that value. The JIndieDeptID used
        ' here is also the department key the line views use to pick accounts from
        ' TAccForBillTrans.
        PRunTransCmd(LStrSQL)

        ' VAccGridForPurch unions three selects over bills of type 1101 or 1299 with JUseID >= 0.
        ' Each returns the same fifteen columns in the same order: a net-amount debit per goods
        ' line, the split-off remainder per goods line, and one credit per bill. JMemo is built
        ' from four parts: the last five characters of the date in style 102 (yyyy.mm.dd, leaving
        ' mm.dd), at most 14 characters of the supplier name, a label chosen by bill type ('' for
        ' any other type), and the bill code in brackets. Throughout the method, p means JParaText
        ' of tsystempara row 41037 converted to decimal(18,6).
        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForPurch'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccGridForPurch"
            PRunTransCmd(LStrSQL)
        End If

        ' First select, one row per grid line with JGridAmt <> 0. The account is the
        ' TAccForBillTrans row with JFunctionID 306001 for the department's JIndieDeptID and the
        ' goods' JClassID, else 0. JDebitAmt is the whole JGridAmt when that class's TBasicsort
        ' row (JFunctionID 30600) has JFunctionType 1. Otherwise it is round(JGridAmt/(1+p),2) +
        ' JSharedFeeAmt, so 125.00 with p 0.25 and fee 3.00 gives 103.00. With no account match,
        ' JItemID is NULL, isnull yields 0, and the divided form applies. JDebitQty is 0 unless
        ' the account's JQtyMarkID is non-zero; then it is JGridQty, multiplied by JTransRate when
        ' JMultiUnitID > 0 (3 x 12 = 36).
        LStrSQL = "Create view VAccGridForPurch " & _
                  "     as select TStockIOGrid.JID,     JMemo=right(CONVERT(char(10),TStockIOBill.JBillDate,102),5) + left(TSupClient.JSupClientName,14)  +  " & _
                  "      case TStockIOBill.JBillType when 1101 then '采购入库' when 1299 then '采购退货' else '' end " & _
                  "      + '['  + TStockIOBill.JBillCode +']', " & _
                  "     TStockIOGrid.JBillID,  " & _
                  "        JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "        JDebitAmt=case isnull((select JFunctionType from TBasicsort where TBasicsort.JFunctionID=30600 " & _
                  "    and TBasicsort.JID=TmpAccForBillTrans.JItemID),0) when 1 then TStockIOGrid.JGridAmt else " & _
                  "  round(TStockIOGrid.JGridAmt/(1+convert(decimal(18,6)," & _
                  "    (select JParaText from tsystempara where JID=41037))),2)   + TStockIOGrid.JSharedFeeAmt end, " & _
                  "        JDebitQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else   " & _
                  "  case when TStockIOGrid.JMultiUnitID>0 then  " & _
                  "    TStockIOGrid.JGridQty*TStockIOGrid.JTransRate else TStockIOGrid.JGridQty end end, " & _
                  "        JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='', " & _
                  "        JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1 " & _
                  "        from TStockIOBill " & _
                  "        left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                  "        left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID " & _
                  "        left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID " & _
                  "        left outer join TSupClient on TSupClient.JID=TStockIOBill.JSupClientID " & _
                  "   left outer join  " & _
                  "            (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001) " & _
                  "        as TmpAccForBillTrans  " & _
                  "         on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID " & _
                  "        left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0) " & _
                  "        where TStockIOBill.JBillType in (1101,1299) and TStockIOBill.JUseID>=0   " & _
                  "  and   TStockIOGrid.JGridAmt<>0" & _
                  " union all " & _
                  "        select TStockIOGrid.JID,  " & _
                  "     JMemo=right(CONVERT(char(10),TStockIOBill.JBillDate,102),5) + left(TSupClient.JSupClientName,14)+  " & _
                  "      case TStockIOBill.JBillType when 1101 then '采购入库' when 1299 then '采购退货' else '' end " & _
                  "      + '['  + TStockIOBill.JBillCode +']', " & _
                  "    TStockIOGrid.JBillID," & _
                  "    JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "        JDebitAmt=TStockIOGrid.JGridAmt-round(TStockIOGrid.JGridAmt/   " & _
                  "   (1+convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))),2),  " & _
                  "        JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',  " & _
                  "        JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0, " & _
                  "     JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " & _
                  "         where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " & _
                  "         when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=1 " & _
                  "        from TStockIOBill " & _
                  "        left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                  "   left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID   " & _
                  "     left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
                  "   left outer join TSupClient on TSupClient.JID=TStockIOBill.JSupClientID  " & _
                  "     left outer join (select JDeptID,JItemID=TBasicSort.JID,JAccID=JAccID2 from TBasicSort,TAccForBillTrans " & _
                  "     where TAccForBillTrans.JFunctionID=217101  and TBasicSort.JFunctionID=30600) " & _
                  "        as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " & _
                  "    and  TmpAccForBillTrans.JItemID=TGoods.JClassID  " & _
                  "     where  TStockIOBill.JBillType in (1101,1299)  and TStockIOBill.JUseID>=0 " & _
                  "        and convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))<>0 " & _
                  " and (select JFunctionType from TBasicsort where TBasicsort.JFunctionID=30600 " & _
                  " and TBasicsort.JID=TmpAccForBillTrans.JItemID)<>1  and TStockIOGrid.JGridAmt<>0    " & _
                  " union all    " & _
                  "    select JID=0,  " & _
                  "   JMemo=right(CONVERT(char(10),TStockIOBill.JBillDate,102),5) + left(TSupClient.JSupClientName,14)  +  " & _
                  "    case TStockIOBill.JBillType when 1101 then '采购入库' when 1299 then '采购退货' else '' end " & _
                  "    + '['  + TStockIOBill.JBillCode +']', " & _
                  "  JBillID=TStockIOBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID2,0),  " & _
                  "     JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TStockIOBill.JBillAmt,JCreditQty=0.0,  " & _
                  "        JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0, " & _
                  "    JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " & _
                  "         where JAccountID=isnull(TmpAccForBillTrans.JAccID2,0) and JAuxiliatyID=4),0) " & _
                  "         when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=-1 " & _
                  "        from TStockIOBill  " & _
                  "   left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
                  "    left outer join TSupClient on TSupClient.JID=TStockIOBill.JSupClientID  " & _
                  "        left outer join  " & _
                  "          (select JDeptID,JAccID2 from TAccForBillTrans where JFunctionID=212101) " & _
                  "        as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
                  "        where TStockIOBill.JBillType in (1101,1299) and TStockIOBill.JUseID>=0   "

        ' Second select posts JGridAmt - round(JGridAmt/(1+p),2) per line (125.00 - 100.00 =
        ' 25.00) to JAccID2 of the department's 217101 mapping. It reaches that mapping through a
        ' cross join with the TBasicSort classes of function 30600. It runs only when p <> 0 and
        ' the class type is not 1; an unmatched class gives NULL and drops the row.
        ' JAuxSupClientID is the bill's supplier when the account has a TAccountAuxiliaty row with
        ' JAuxiliatyID 4, else 0. Third select credits JBillAmt once per bill to JAccID2 of
        ' mapping 212101, with JDCID -1.
        PRunTransCmd(LStrSQL)

        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VCurTInvoiceBillForAcc'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VCurTInvoiceBillForAcc"
            PRunTransCmd(LStrSQL)
        End If

        ' VCurTInvoiceBillForAcc lists invoices of type 1114 or 1214 with JUseID >= 0, with
        ' department, supplier and handler texts. Supplier and handler fall back to '', while
        ' department code and name stay NULL when no department row matches. The type filter sits
        ' inside the derived table, so the outer joins only ever see qualifying invoices. Unlike
        ' the stock listing, it has no stock, second-department, operation-type or
        ' purchase/sale-method columns.
        LStrSQL = "Create view VCurTInvoiceBillForAcc " & _
                  "   as select TmpInvoiceBill.JID,JBillType=TmpInvoiceBill.JBillType*100,TmpInvoiceBill.JBillDate,TmpInvoiceBill.JBillCode, " & _
                  "     TmpInvoiceBill.JDeptID,JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName, " & _
                  "     TmpInvoiceBill.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''), " & _
                  "     JSupClientName=isnull(TSupClient.JSupClientName,''),TmpInvoiceBill.JHandleID, " & _
                  "     JHandleCode=isnull(TEmployee.JEmpCode,''),JHandleName=isnull(TEmployee.JEmpName,''), " & _
                  "     TmpInvoiceBill.JBillAmt, " & _
                  "     TmpInvoiceBill.JInputrID,TmpInvoiceBill.JChkrID,JAccBillID,TmpInvoiceBill.JUseID, " & _
                  "     TmpInvoiceBill.JGridType,TmpInvoiceBill.JMemo  " & _
                  "     from " & _
                  "     (select * from TInvoiceBill  " & _
                  " where  JUseID>=0   " & _
                  " and  TInvoiceBill.JBillType in (1114,1214)) " & _
                  "    as TmpInvoiceBill  " & _
                  " left outer join TDepartment on TDepartment.JID=TmpInvoiceBill.JDeptID   " & _
                  " left outer join TSupClient on TSupClient.JID=TmpInvoiceBill.JSupClientID   " & _
                  " left outer join TEmployee on TEmployee.JID=TmpInvoiceBill.JHandleID  "

        PRunTransCmd(LStrSQL)

        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForPurchInvoice'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccBillForPurchInvoice"
            PRunTransCmd(LStrSQL)
        End If

        ' VAccBillForPurchInvoice gives one header per invoice of type 1114 or 1214 with JUseID >=
        ' 0, using the same constant columns as VAccBillForPurch. VAccGridForPurchInvoice below
        ' filters on type 1114 alone, so a 1214 invoice gets a header row here and no rows there.
        LStrSQL = "Create view VAccBillForPurchInvoice  " & _
                  "  as select TInvoiceBill.JID,JBillType=0,TInvoiceBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID, " & _
                  "     JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1 " & _
                  "     from TInvoiceBill " & _
                  "     left outer join VDeptRelation on VDeptRelation.JDeptID=TInvoiceBill.JDeptID " & _
                  "     where TInvoiceBill.JBillType in(1114,1214)  and TInvoiceBill.JUseID>=0  "

        PRunTransCmd(LStrSQL)

        ' VInvoiceRelationList is rebuilt before VAccGridForPurchInvoice because that view joins
        ' it by name. SQL Server resolves referenced objects when a view is created, so on a
        ' database without VInvoiceRelationList the later CREATE depends on this one having run
        ' first.
        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VInvoiceRelationList'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VInvoiceRelationList"
            PRunTransCmd(LStrSQL)
        End If

        ' VInvoiceRelationList expands each invoice-to-settlement link into goods-level amounts.
        ' It starts from DISTINCT (JBillID, JUseBillID) pairs of TInvoiceRelation, so a link
        ' stored twice is not counted twice. The first select handles settlement bills with
        ' JSettleType 0 and JBillType 1513. Their TSettleRelationGrid rows point through JUseID at
        ' stock bills, whose TStockIOGrid lines are read. JGridQty is in base units and JGridAmt
        ' includes JSharedFeeAmt. For class JFunctionType 1, JNoTaxAmt is amount plus fee and
        ' JTaxAmt is 0. Otherwise JNoTaxAmt = JGridAmt/(1+p) + fee and JTaxAmt = JGridAmt -
        ' JGridAmt/(1+p). Example: 125, fee 3, p 0.25 gives 128, 103 and 25.
        LStrSQL = "Create View VInvoiceRelationList " & _
                  " 	as select JInvoiceID=VInvoiceRelation.JBillID, " & _
                  "        JSettleID=VInvoiceRelation.JUseBillID,TSettleBill.JSettleType, " & _
                  "         TStockIOGrid.JGoodsID,JGridQty=case when TStockIOGrid.JMultiUnitID>0 then  " & _
                  "          TStockIOGrid.JGridQty*TStockIOGrid.JTransRate else TStockIOGrid.JGridQty end, " & _
                  "        JGridAmt=TStockIOGrid.JGridAmt + TStockIOGrid.JSharedFeeAmt, " & _
                  "         JNoTaxAmt=case when TBasicSort.JFunctionType=1 then TStockIOGrid.JGridAmt+TStockIOGrid.JSharedFeeAmt " & _
                  "         else TStockIOGrid.JGridAmt/ " & _
                  "         (1+convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))) " & _
                  "         + TStockIOGrid.JSharedFeeAmt end, " & _
                  "         JTaxAmt=case when TBasicSort.JFunctionType=1 then 0.0 " & _
                  "         else TStockIOGrid.JGridAmt-TStockIOGrid.JGridAmt/ " & _
                  "         (1+convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))) end " & _
                  "        from " & _
                  "         (select Distinct  JBillID,JUseBillID from TInvoiceRelation) as VInvoiceRelation " & _
                  " 	left outer join TSettleRelationGrid on TSettleRelationGrid.JBillID=VInvoiceRelation.JUseBillID " & _
                  "         left outer join TStockIOGrid on TStockIOGrid.JBillID=TSettleRelationGrid.JUseID " & _
                  "         left outer join TSettleBill on TSettleBill.JID=VInvoiceRelation.JUseBillID  " & _
                  "         left outer join TInvoiceBill on TInvoiceBill.JID=VInvoiceRelation.JBillID " & _
                  "         left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID " & _
                  "        left outer join TBasicSort on  TGoods.JClassID=TBasicSort.JID " & _
                  "        where VInvoiceRelation.JUseBillID in (select JID from TSettleBill where JSettleType=0 and JBillType=1513) " & _
                  "      union all  " & _
                  "        select JInvoiceID=VInvoiceRelation.JBillID, " & _
                  "        JSettleID=VInvoiceRelation.JUseBillID,TSettleBill.JSettleType, " & _
                  "         VSettleJointSaleGrid.JGoodsID, " & _
                  "        VSettleJointSaleGrid.JGridQty, " & _
                  "         JGridAmt=VSettleJointSaleGrid.JBillAmt-VSettleJointSaleGrid.JReturnAmt, " & _
                  "        JNoTaxAmt=(VSettleJointSaleGrid.JBillAmt-VSettleJointSaleGrid.JReturnAmt)/ " & _
                  "         (1+convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))), " & _
                  "         JTaxAmt=(VSettleJointSaleGrid.JBillAmt-VSettleJointSaleGrid.JReturnAmt)- " & _
                  "         (VSettleJointSaleGrid.JBillAmt-VSettleJointSaleGrid.JReturnAmt)/ " & _
                  "        (1+convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))) " & _
                  "         from " & _
                  "         (select Distinct  JBillID,JUseBillID from TInvoiceRelation) as VInvoiceRelation  " & _
                  " 	left outer join VSettleJointSaleGrid on VSettleJointSaleGrid.JBillID=VInvoiceRelation.JUseBillID " & _
                  "         left outer join TSettleBill on TSettleBill.JID=VInvoiceRelation.JUseBillID  " & _
                  "         where VInvoiceRelation.JUseBillID in (select JID from TSettleBill where  JBillType=1515) "

        ' The second select covers settlement bills of type 1515 through VSettleJointSaleGrid. The
        ' net amount is JBillAmt - JReturnAmt, split into net/(1+p) and the rest with no class
        ' test, so 130 less 5 returned gives 125, 100 and 25. Neither select rounds;
        ' VAccGridForPurchInvoice rounds to two places when it reads JNoTaxAmt, JTaxAmt and
        ' JGridAmt.
        PRunTransCmd(LStrSQL)


        ' VAccGridForPurchInvoice unions seven selects, all over invoices of type 1114 with JUseID
        ' >= 0. The first four read VInvoiceRelationList by JInvoiceID, so one invoice fans out
        ' into one row per related goods line. The last three read TInvoiceGrid, giving one row
        ' per invoice grid line. Each select carries its own JDCID constant: 6, 5, 4 and 3 for the
        ' relation-based selects, then 2, 2 and 1.
        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForPurchInvoice'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccGridForPurchInvoice"
            PRunTransCmd(LStrSQL)
        End If

        ' The first three selects post negative amounts under one fixed memo label. Select one
        ' debits -round(JNoTaxAmt,2) to the 306001 account for department and class, negating the
        ' quantity as well when the account tracks quantity. Select two debits -round(JTaxAmt,2)
        ' to JAccID2 of the 217101/30600 cross join. It runs only when p <> 0, JTaxAmt <> 0 and
        ' the class type is not 1, and applies the auxiliary-4 supplier rule. Select three credits
        ' -round(JGridAmt,2) to JAccID2 of the 212101 mapping. Each select is skipped when its
        ' amount is zero, and a NULL amount counts as zero.
        LStrSQL = "Create view VAccGridForPurchInvoice " & _
                  "  as  select JID=0,  " & _
                  "    JMemo=right(CONVERT(char(10),TInvoiceBill.JBillDate,102),5) + TDepartment.JClassName  + " & _
                  "      '暂估冲回供应商发票', " & _
                  "    JBillID=TInvoiceBill.JID,   " & _
                  "     JAccID=isnull(TmpAccForBillTrans.JAccID,0),   " & _
                  "     JDebitAmt= -round(isnull(VInvoiceRelationList.JNoTaxAmt,0.0),2),   " & _
                  "     JDebitQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else -VInvoiceRelationList.JGridQty end, " & _
                  "     JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',  " & _
                  "     JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=6 " & _
                  "  from TInvoiceBill  " & _
                  "     left outer join VInvoiceRelationList on VInvoiceRelationList.JInvoiceID=TInvoiceBill.JID " & _
                  "     left outer join TGoods on TGoods.JID=VInvoiceRelationList.JGoodsID " & _
                  "     left outer join TDepartment on TDepartment.JID=TInvoiceBill.JDeptID " & _
                  "     left outer join        " & _
                  "        (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)  " & _
                  "     as TmpAccForBillTrans   " & _
                  "      on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID " & _
                  "     left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)  " & _
                  "     where  TInvoiceBill.JBillType=1114 and TInvoiceBill.JUseID>=0 " & _
                  " and isnull(VInvoiceRelationList.JNoTaxAmt,0.0)<>0" & _
                  " union all     " & _
                  "     select JID=0,  " & _
                  "    JMemo=right(CONVERT(char(10),TInvoiceBill.JBillDate,102),5) + TDepartment.JClassName  + " & _
                  "      '暂估冲回供应商发票', " & _
                  "    JBillID=TInvoiceBill.JID,  " & _
                  "   JAccID=isnull(TmpAccForBillTrans.JAccID,0),   " & _
                  "     JDebitAmt=-round(isnull(VInvoiceRelationList.JTaxAmt,0.0),2),   " & _
                  "     JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',  " & _
                  "     JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0, " & _
                  "     JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " & _
                  "         where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " & _
                  "         when 0 then 0 else TInvoiceBill.JSupClientID end,JDCID=5  " & _
                  "     from TInvoiceBill  " & _
                  "   left outer join VInvoiceRelationList on VInvoiceRelationList.JInvoiceID=TInvoiceBill.JID " & _
                  "     left outer join TDepartment on TDepartment.JID=TInvoiceBill.JDeptID " & _
                  " left outer join TGoods on TGoods.JID=VInvoiceRelationList.JGoodsID   " & _
                  "        left outer join (select JDeptID,JItemID=TBasicSort.JID,JAccID=JAccID2 from TBasicSort,TAccForBillTrans " & _
                  "     where TAccForBillTrans.JFunctionID=217101  and TBasicSort.JFunctionID=30600) " & _
                  "        as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " & _
                  "    and  TmpAccForBillTrans.JItemID=TGoods.JClassID  " & _
                  "     where  TInvoiceBill.JBillType=1114  and TInvoiceBill.JUseID>=0    " & _
                  "    and convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))<>0  " & _
                  " and  isnull(VInvoiceRelationList.JTaxAmt,0.0)<>0" & _
                  " and (select JFunctionType from TBasicsort where TBasicsort.JFunctionID=30600   " & _
                  " and TBasicsort.JID=TmpAccForBillTrans.JItemID)<>1 and isnull(VInvoiceRelationList.JTaxAmt,0.0)<>0  " & _
                  "  union all    " & _
                  "    select JID=0,  " & _
                  "    JMemo=right(CONVERT(char(10),TInvoiceBill.JBillDate,102),5) + TDepartment.JClassName  + " & _
                  "      '暂估冲回供应商发票', " & _
                  "  JBillID=TInvoiceBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID2,0),   " & _
                  "     JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=-round(isnull(VInvoiceRelationList.JGridAmt,0.0),2),JCreditQty=0.0,   " & _
                  "     JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,   " & _
                  "     JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " & _
                  "        where JAccountID=isnull(TmpAccForBillTrans.JAccID2,0) and JAuxiliatyID=4),0) " & _
                  "         when 0 then 0 else TInvoiceBill.JSupClientID end,JDCID=4 " & _
                  "     from TInvoiceBill " & _
                  "    left outer join VInvoiceRelationList on VInvoiceRelationList.JInvoiceID=TInvoiceBill.JID   " & _
                  "     left outer join TDepartment on TDepartment.JID=TInvoiceBill.JDeptID   " & _
                  "     left outer join         " & _
                  "         (select JDeptID,JAccID2 from TAccForBillTrans where JFunctionID=212101)  " & _
                  "     as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
                  "     where  TInvoiceBill.JBillType=1114  and TInvoiceBill.JUseID>=0 " & _
                  "     and isnull(VInvoiceRelationList.JGridAmt,0.0)<>0" & _
                  " union all    " & _
                  "     select JID=0," & _
                  "    JMemo=right(CONVERT(char(10),TInvoiceBill.JBillDate,102),5) + TDepartment.JClassName  + " & _
                  "      '收到供应商发票', " & _
                  "    JBillID=TInvoiceBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),   " & _
                  "     JDebitAmt=case isnull((select JFunctionType from TBasicsort where TBasicsort.JFunctionID=30600 " & _
                  "    and TBasicsort.JID=TmpAccForBillTrans.JItemID),0) when 1 then isnull(VInvoiceRelationList.JGridAmt,0.0)" & _
                  "    else round(VInvoiceRelationList.JNoTaxAmt,2) end,   " & _
                  "     JDebitQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else VInvoiceRelationList.JGridQty end,   " & _
                  "     JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',  " & _
                  "     JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=3 " & _
                  "     from TInvoiceBill  " & _
                  "     left outer join VInvoiceRelationList on VInvoiceRelationList.JInvoiceID=TInvoiceBill.JID  " & _
                  "    left outer join TGoods on TGoods.JID=VInvoiceRelationList.JGoodsID  " & _
                  "     left outer join TDepartment on TDepartment.JID=TInvoiceBill.JDeptID   " & _
                  "     left outer join  " & _
                  " (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)   " & _
                  "     as TmpAccForBillTrans   " & _
                  "      on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID " & _
                  "     left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0) " & _
                  "     where TInvoiceBill.JBillType=1114  and TInvoiceBill.JUseID>=0 " & _
                  " and VInvoiceRelationList.JNoTaxAmt<>0" & _
                  " union all  " & _
                  "    select TInvoiceBill.JID,   " & _
                  "     JMemo=right(CONVERT(char(10),TInvoiceBill.JBillDate,102),5) + TDepartment.JClassName  + " & _
                  "      '收到供应商发票'   + '[' + TInvoiceGrid.JSheetNumber + ']', " & _
                  "    JBillID=TInvoiceBill.JID,   " & _
                  "     JAccID=isnull(TmpAccForBillTrans.JAccID,0),   " & _
                  "     JDebitAmt=TInvoiceGrid.JTotalAmt-round(TInvoiceGrid.JTotalAmt/" & _
                  "  (1+convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))),2) ,   " & _
                  "JDebitQty=0.0,     " & _
                  "        JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',  " & _
                  "        JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0, " & _
                  "    JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " & _
                  "         where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " & _
                  "         when 0 then 0 else TInvoiceBill.JSupClientID end,JDCID=2   " & _
                  "     from TInvoiceBill  " & _
                  "    left outer join TInvoiceGrid on  TInvoiceGrid.JBillID=TInvoiceBill.JID  " & _
                  " left outer join TDepartment on TDepartment.JID=TInvoiceBill.JDeptID   " & _
                  "     left outer join (select JDeptID,JItemID,JAccID from TAccForBillTrans where TAccForBillTrans.JFunctionID=217101) " & _
                  "        as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " & _
                  "     left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)    " & _
                  "   where  TInvoiceBill.JBillType in (1114)  and TInvoiceBill.JUseID>=0    " & _
                  "  and convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))<>0" & _
                  " union all  " & _
                  "select TInvoiceBill.JID,  " & _
                  "JMemo=right(CONVERT(char(10),TInvoiceBill.JBillDate,102),5) + TDepartment.JClassName  + " & _
                  "      '收到供应商发票'   + '[' + TInvoiceGrid.JSheetNumber + ']', " & _
                  "    JBillID=TInvoiceBill.JID,   " & _
                  "     JAccID=isnull(TmpAccForBillTrans.JAccID,0),   " & _
                  "     JDebitAmt=0.0,JDebitQty=0.0,   " & _
                  "     JCreditAmt=TInvoiceGrid.JDescAmt,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',  " & _
                  "     JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0, " & _
                  "    JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " & _
                  "         where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " & _
                  "         when 0 then 0 else TInvoiceBill.JSupClientID end,JDCID=2 " & _
                  "     from TInvoiceBill " & _
                  "     left outer join TInvoiceGrid on  TInvoiceGrid.JBillID=TInvoiceBill.JID  " & _
                  "  left outer join TDepartment on TDepartment.JID=TInvoiceBill.JDeptID   " & _
                  "     left outer join (select JDeptID,JItemID,JAccID=JAccID3 from TAccForBillTrans where TAccForBillTrans.JFunctionID=212101) " & _
                  "        as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " & _
                  "     left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)    " & _
                  " where  TInvoiceBill.JBillType in (1114)  and TInvoiceBill.JUseID>=0   " & _
                  "   and TInvoiceGrid.JDescAmt<>0 " & _
                  "  union all  	  " & _
                  "select TInvoiceBill.JID,  " & _
                  "    JMemo=right(CONVERT(char(10),TInvoiceBill.JBillDate,102),5) + TDepartment.JClassName  + " & _
                  "      '收到供应商发票'   + '[' + TInvoiceGrid.JSheetNumber + ']', " & _
                  "    JBillID=TInvoiceBill.JID,   " & _
                  "     JAccID=isnull(TmpAccForBillTrans.JAccID,0),   " & _
                  "     JDebitAmt=0.0,JDebitQty=0.0,   " & _
                  "     JCreditAmt=TInvoiceGrid.JGridAmt,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',  " & _
                  "     JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0, " & _
                  "    JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " & _
                  " where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " & _
                  "         when 0 then 0 else TInvoiceBill.JSupClientID end, JDCID=1   " & _
                  "   from TInvoiceBill " & _
                  "    left outer join TInvoiceGrid on  TInvoiceGrid.JBillID=TInvoiceBill.JID  " & _
                  " left outer join TDepartment on TDepartment.JID=TInvoiceBill.JDeptID   " & _
                  "     left outer join          " & _
                  "(select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=212101)   " & _
                  "     as TmpAccForBillTrans  on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
                  "   left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)   " & _
                  "   where TInvoiceBill.JBillType=1114  and TInvoiceBill.JUseID>=0 " & _
                  " and TInvoiceGrid.JGridAmt<>0  "

        ' Select four debits the positive counterpart of select one to the same 306001 account:
        ' JGridAmt for class type 1, else round(JNoTaxAmt,2). For type 1, VInvoiceRelationList
        ' already sets JNoTaxAmt equal to JGridAmt, so both selects carry the same figure before
        ' rounding. Select five debits JTotalAmt - round(JTotalAmt/(1+p),2) per invoice grid line
        ' to the department's 217101 JAccID, only when p <> 0; 250.00 with p 0.25 gives 50.00.
        ' Select six credits JDescAmt to JAccID3 of 212101 when non-zero. Select seven credits
        ' JGridAmt to JAccID of 212101 when non-zero. Selects five to seven keep the invoice's JID
        ' instead of 0.
        PRunTransCmd(LStrSQL)

        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccPosCollectGridHist'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccPosCollectGridHist"
            PRunTransCmd(LStrSQL)
        End If

        ' VAccPosCollectGridHist returns six-column collection rows for POS history bills. A bill
        ' with JBillAmt 0 gets one zero row under JSettlementID 1. A non-zero bill gets a
        ' settlement-1 row for whatever TPosCollectGridhist has not covered: JBillAmt minus the
        ' sum of its collected rows, with no rows counting as 0.0. That row is kept only when
        ' non-zero. A bill of 100 with 70 collected adds 30, a fully collected bill adds nothing,
        ' and an overpaid bill adds a negative row. All TPosCollectGridhist rows are then appended
        ' unchanged.
        LStrSQL = "Create view VAccPosCollectGridHist " & _
                  "        as  " & _
                  "         select JID=0,JBillID,JSettlementID=1, " & _
                  "        JCollectAmt=0.0,JCreditCardNO='',JSaveCardID=0 from TPosBillHist " & _
                  "        where TPosBillHist.JBillAmt=0 " & _
                  "        union all " & _
                  "        select * from (select JID=0,JBillID,JSettlementID=1, " & _
                  "        JCollectAmt=TPosBillHist.JBillAmt-isnull((select sum(JCollectAmt) from TPosCollectGridhist " & _
                  "         where JBillID=TPosBillHist.JBillID),0.0),JCreditCardNO='',JSaveCardID=0 from TPosBillHist " & _
                  "        where  TPosBillHist.JBillAmt<>0)  " & _
                  "         as TCashCollect where JCollectAmt<>0 " & _
                  "         union all " & _
                  "         select * from TPosCollectGridhist  "

        ' The last part is select *, so TPosCollectGridhist must have exactly six columns, in the
        ' order JID, JBillID, JSettlementID, JCollectAmt, JCreditCardNO, JSaveCardID, for the
        ' UNION ALL to line up by position. A change in that table's column count makes this
        ' CREATE raise an error.
        PRunTransCmd(LStrSQL)

        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccForPosSettlement'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccForPosSettlement"
            PRunTransCmd(LStrSQL)
        End If

        ' VAccForPosSettlement pairs every TPosSettlement row with every VDeptRelation row, a
        ' cross join written with a comma, keyed by JIndieDeptID. Each settlement method therefore
        ' appears once per independent department even when no account is set. The left join then
        ' attaches the TAccForBillTrans mapping with JFunctionID 120701 for that item and
        ' department; JAccID and JAccID2 fall back to 0 when none exists. With 3 settlement rows
        ' and 4 department rows the view has up to 12 rows, fewer when DISTINCT removes identical
        ' combinations.
        LStrSQL = "Create view VAccForPosSettlement  " & _
                  " as  " & _
                  " select 	TmpDeptRelation.JDeptID,   " & _
                  "            JFunctionID=120701,   " & _
                  "            TmpDeptRelation.JItemID,  " & _
                  " 	JItemCode,  " & _
                  " 	JItemName,   " & _
                  "            JAccID=isnull(TmpAccForBillTrans.JAccID,0),   " & _
                  "        JAccID2=isnull(TmpAccForBillTrans.JAccID2,0) " & _
                  " from  " & _
                  " (select distinct TPosSettlement.JID,  " & _
                  " 	JDeptID=VDeptRelation.JIndieDeptID,  " & _
                  " 	JFunctionID=120701,   " & _
                  "            JItemID=TPosSettlement.JID,  " & _
                  " 	JItemCode=JClassCode,  " & _
                  " 	JItemName=JClassName  " & _
                  "            from 	TPosSettlement,VDeptRelation) as TmpDeptRelation  " & _
                  " left outer join (select JDeptID,JItemID,JAccID,JAccID2,JFunctionID    " & _
                  " 	from TAccForBillTrans  where 	JFunctionID =120701)   " & _
                  "            as TmpAccForBillTrans  " & _
                  " 	on TmpAccForBillTrans.JItemID=TmpDeptRelation.JID and  " & _
                  " 	TmpAccForBillTrans.JDeptID=TmpDeptRelation.JDeptID "

        ' As a plain view, VAccForPosSettlement reads TAccForBillTrans each time it is queried, so
        ' an edited account mapping shows up without rebuilding the view.
        PRunTransCmd(LStrSQL)

        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VCurPosBillHistForAcc'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VCurPosBillHistForAcc"
            PRunTransCmd(LStrSQL)
        End If

        ' VCurPosBillHistForAcc lists every TPosBillHist row with no filter, identified by JBillID
        ' and coded by JSequenceID. The department comes through the stock, as TStock.JDeptID of
        ' the bill's JStockID, so a bill whose stock row is absent has no department. Inputter
        ' texts come from TUser and handler texts from TEmployee, each '' when unmatched.
        ' JBillType is the constant 120700 and JUseID the constant 0, so filters on those columns
        ' treat all rows alike.
        LStrSQL = "Create view VCurPosBillHistForAcc " & _
                  "      as select JID=TPosBillHist.JBillID,JBillType=120700,TPosBillHist.JBillDate,JBillCode=TPosBillHist.JSequenceID, " & _
                  "      JDeptID=TDepartment.JID,JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName, " & _
                  "      TPosBillHist.JStockID,TPosBillHist.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''), " & _
                  "      JSupClientName=isnull(TSupClient.JSupClientName,''), " & _
                  "    TPosBillHist.JInputrID,JInputrCode=isnull(TUser.JUserCode,''),JInputrName=isnull(TUser.JUserName,''), " & _
                  "    TPosBillHist.JHandleID,JHandleCode=isnull(TEmployee.JEmpCode,''),JHandleName=isnull(TEmployee.JEmpName,''), " & _
                  "    TPosBillHist.JBillAmt,JAccBillID,JUseID=0  " & _
                  "      from TPosBillHist  " & _
                  "          left outer join TStock on TStock.JID=TPosBillHist.JStockID " & _
                  "     left outer join TDepartment on TDepartment.JID=TStock.JDeptID  " & _
                  "       left outer join TSupClient on TSupClient.JID=TPosBillHist.JSupClientID " & _
                  "      left outer join TEmployee on TEmployee.JID=TPosBillHist.JHandleID " & _
                  "    left outer join TUser on TUser.JID=TPosBillHist.JInputrID  "

        PRunTransCmd(LStrSQL)

        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForPos'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccBillForPos"
            PRunTransCmd(LStrSQL)
        End If

        ' VAccBillForPos builds one header per TPosBillHist row. JID is taken from JBillID, and
        ' the independent department is found through the stock and then VDeptRelation. There is
        ' no period filter here. VAccBillForPosCost further down has the identical column list but
        ' keeps only bills in the year and month held by TFinancePara rows 41009 and 41010.
        LStrSQL = "Create view VAccBillForPos " & _
                  "      as select JID=TPosBillHist.JBillID,JBillType=0,TPosBillHist.JBillDate,JDeptID=VDeptRelation.JIndieDeptID, " & _
                  "      JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1 " & _
                  "      from TPosBillHist  " & _
                  "      left outer join TStock on TStock.JID=TPosBillHist.JStockID " & _
                  "    left outer join VDeptRelation on VDeptRelation.JDeptID=TStock.JDeptID  " & _
                  "      "

        PRunTransCmd(LStrSQL)

        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VCurSettleBillJoinForAcc'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VCurSettleBillJoinForAcc"
            PRunTransCmd(LStrSQL)
        End If

        ' VCurSettleBillJoinForAcc lists settlement bills of type 1515 with JUseID >= 0 under the
        ' constant type 151500. JTypeName is chosen by JSettleType: 1 and 2 get their own labels,
        ' anything else gets ''. JBalanceAmt is JTotalSettleAmt - JTotalSubAmt, e.g. 500 - 120 =
        ' 380. TUser is joined twice, as TUser for the inputter and TUser2 for the checker, so
        ' both names come from one table without clashing. JUseID is output as 0 whatever the
        ' stored value.
        LStrSQL = "Create view VCurSettleBillJoinForAcc  " & _
                  " 	as select TmpSettleBill.JID,JBillType=151500,JBillDate,JBillCode,  " & _
                  "         	TmpSettleBill.JDeptID,JSettleType,  " & _
                  "            JTypeName=case JSettleType when 1 then '联营结算单' when 2 then '代销结算单' else '' end,  " & _
                  "            JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName, " & _
                  " 	JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''),  " & _
                  " 	JSupClientName=isnull(TSupClient.JSupClientName,''),JTotalSettleAmt,JTotalSubAmt,  " & _
                  "            JBalanceAmt=JTotalSettleAmt-JTotalSubAmt,	 " & _
                  " 	JInputrID,JInputrCode=isnull(TUser.JUserCode,''),JInputrName=isnull(TUser.JUserName,''),  " & _
                  "            JChkrID,JChkrCode=isnull(TUser2.JUserCode,''),JChkrName=isnull(TUser2.JUserName,''),	 " & _
                  " 	JAccBillID,JUseID=0   " & _
                  " 	from 	 " & _
                  " 	(select * from TSettleBill   " & _
                  " 	where  JUseID>=0 and JBillType=1515 ) as TmpSettleBill  " & _
                  " 	left outer join TDepartment on TDepartment.JID=TmpSettleBill.JDeptID   " & _
                  " 	left outer join TSupClient on TSupClient.JID=TmpSettleBill.JSupClientID  " & _
                  " 	left outer join TUser on TUser.JID=TmpSettleBill.JInputrID " & _
                  "        left outer join TUser as TUser2 on TUser2.JID=TmpSettleBill.JChkrID  "

        PRunTransCmd(LStrSQL)

        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccForSettleBillJion'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccForSettleBillJion"
            PRunTransCmd(LStrSQL)
        End If

        ' VAccForSettleBillJion gives one header per settlement bill of type 1515 with JUseID >=
        ' 0, using the shared header columns and VDeptRelation for the department. Its JID equals
        ' the JBillID that VAccForSettleGridJion returns for the same bill.
        LStrSQL = "Create view VAccForSettleBillJion " & _
                  "	as select TSettleBill.JID,JBillType=0,TSettleBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID,  " & _
                  " 	JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1  " & _
                  " 	from TSettleBill  " & _
                  " 	left outer join VDeptRelation on VDeptRelation.JDeptID=TSettleBill.JDeptID  " & _
                  " 	where  TSettleBill.JBillType=1515  and TSettleBill.JUseID>=0  "

        PRunTransCmd(LStrSQL)

        ' VAccForSettleGridJion unions four selects over 1515 settlement bills with JUseID >= 0.
        ' JMemo here keeps the full yyyy.mm.dd date rather than only mm.dd, followed by department
        ' name, a fixed label and the bill code. The first two selects work per
        ' TSettleJointSaleGrid line and split the net amount JBillAmt - JReturnAmt. The last two
        ' return one row per bill and credit totals.
        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccForSettleGridJion'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccForSettleGridJion"
            PRunTransCmd(LStrSQL)
        End If

        ' Select one debits round(net/(1+p),2) to the 306001 account for department and class,
        ' with quantity when the account tracks it. Select two debits net - round(net/(1+p),2) to
        ' JAccID2 of the department's 217101 mapping, applies the auxiliary-4 supplier rule, and
        ' runs only when p <> 0. For JBillAmt 130 and JReturnAmt 5 with p 0.25, they give 100.00
        ' and 25.00. When p is 0, select one carries the whole net and select two yields nothing.
        ' Neither select skips zero amounts.
        LStrSQL = "Create view VAccForSettleGridJion  " & _
                  "             as select JID=0,  " & _
                  "         JMemo=CONVERT(char(10),TSettleBill.JBillDate,102) + TDepartment.JClassName  + " & _
                  "           '联营代销结算单'  + '['  + TSettleBill.JBillCode +']', " & _
                  "          TSettleJointSaleGrid.JBillID,  " & _
                  " 	JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  " 	JDebitAmt=round((TSettleJointSaleGrid.JBillAmt-TSettleJointSaleGrid.JReturnAmt)/  " & _
                  " 	(1+convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))),2), " & _
                  " 	JDebitQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else TSettleJointSaleGrid.JGridQty end,  " & _
                  " 	JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',  " & _
                  " 	JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1 " & _
                  " 	from TSettleBill  " & _
                  "         	left outer join TSettleJointSaleGrid on TSettleJointSaleGrid.JBillID=TSettleBill.JID " & _
                  "      	left outer join TGoods on TGoods.JID=TSettleJointSaleGrid.JGoodsID   " & _
                  " 	left outer join TDepartment on TDepartment.JID=TSettleBill.JDeptID  " & _
                  " 	left outer join   " & _
                  " 	  (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)  " & _
                  " 	  as TmpAccForBillTrans   " & _
                  " 	  on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID  " & _
                  " 	left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)  " & _
                  " 	where TSettleBill.JBillType=1515 and TSettleBill.JUseID>=0 " & _
                  "       union all " & _
                  " 	select JID=0,  " & _
                  "           JMemo=CONVERT(char(10),TSettleBill.JBillDate,102) + TDepartment.JClassName  + " & _
                  "            '联营代销结算单'  + '['  + TSettleBill.JBillCode +']', " & _
                  "          JBillID=TSettleBill.JID,  " & _
                  " 	JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  " 	JDebitAmt=(TSettleJointSaleGrid.JBillAmt-TSettleJointSaleGrid.JReturnAmt)- " & _
                  "        round((TSettleJointSaleGrid.JBillAmt-TSettleJointSaleGrid.JReturnAmt)/  " & _
                  " 	(1+convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))),2), " & _
                  " 	JDebitQty=0.0,  " & _
                  " 	JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',  " & _
                  " 	JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0, " & _
                  "          JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " & _
                  "               where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " & _
                  "               when 0 then 0 else TSettleBill.JSupClientID end,JDCID=1 " & _
                  " 	from TSettleBill  " & _
                  " 	left outer join TSettleJointSaleGrid on TSettleJointSaleGrid.JBillID=TSettleBill.JID  " & _
                  " 	left outer join TDepartment on TDepartment.JID=TSettleBill.JDeptID  " & _
                  " 	left outer join   " & _
                  " 	  (select JDeptID,JItemID,JAccID=JAccID2 from TAccForBillTrans where JFunctionID=217101)  " & _
                  " 	  as TmpAccForBillTrans   " & _
                  " 	  on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
                  " 	left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)  " & _
                  " 	where TSettleBill.JBillType=1515  and TSettleBill.JUseID>=0 and           " & _
                  "    convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))<>0  " & _
                  " union all  " & _
                  "      " & _
                  " 	select JID=0,  " & _
                  "           JMemo=CONVERT(char(10),TSettleBill.JBillDate,102) + TDepartment.JClassName  + " & _
                  "            '联营代销结算单'  + '['  + TSettleBill.JBillCode +']', " & _
                  "          JBillID=TSettleBill.JID,  " & _
                  " 	JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  " 	JDebitAmt=0.0,JDebitQty=0.0,  " & _
                  " 	JCreditAmt=(TSettleBill.JTotalSettleAmt-TSettleBill.JTotalSubAmt),     " & _
                  "   JCreditQty=0.0,JSettlementID=0,JSheetNumber='',  " & _
                  " 	JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,   " & _
                  "        JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty     " & _
                  "         where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0)     " & _
                  "         when 0 then 0 else TSettleBill.JSupClientID end, " & _
                  "        JDCID=-1   " & _
                  " 	from TSettleBill    " & _
                  " 	left outer join TDepartment on TDepartment.JID=TSettleBill.JDeptID  " & _
                  " 	left outer join   " & _
                  " 	  (select JDeptID,JItemID,JAccID=JAccID2 from TAccForBillTrans where JFunctionID=212101)  " & _
                  " 	  as TmpAccForBillTrans   " & _
                  " 	  on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
                  " 	left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)  " & _
                  " 	where TSettleBill.JBillType=1515 and   TSettleBill.JUseID>=0  " & _
                  " union all  " & _
                  "	select JID=0,  " & _
                  "           JMemo=CONVERT(char(10),TSettleBill.JBillDate,102) + TDepartment.JClassName  + " & _
                  "            '联营代销结算单'  + '['  + TSettleBill.JBillCode +']', " & _
                  "          JBillID=TSettleBill.JID,  " & _
                  " 	JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  " 	JDebitAmt=0.0,JDebitQty=0.0,  " & _
                  " 	JCreditAmt=(TSettleBill.JTotalSettleAmt-TJointSaleAmt.JReturnAmt),     " & _
                  "   JCreditQty=0.0,JSettlementID=0,JSheetNumber='',  " & _
                  " 	JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,   " & _
                  "        JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty     " & _
                  "         where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0)     " & _
                  "         when 0 then 0 else TSettleBill.JSupClientID end, " & _
                  "        JDCID=-1   " & _
                  " 	from TSettleBill    " & _
                  " 	left outer join TDepartment on TDepartment.JID=TSettleBill.JDeptID  " & _
                  "        left outer join (select JBillID,JReturnAmt=sum(JReturnAmt) from TSettleJointSaleGrid  " & _
                  "            group by JBillID) as TJointSaleAmt  on TJointSaleAmt.JBillID=TSettleBill.JID  " & _
                  " 	left outer join   " & _
                  " 	  (select JDeptID,JItemID,JAccID=JAccID3 from TAccForBillTrans where JFunctionID=212101)  " & _
                  " 	  as TmpAccForBillTrans   " & _
                  " 	  on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
                  " 	left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)  " & _
                  " 	where TSettleBill.JBillType=1515 and   TSettleBill.JUseID>=0  "

        ' Select three credits JTotalSettleAmt - JTotalSubAmt to JAccID2 of the 212101 mapping.
        ' Select four credits JTotalSettleAmt less the bill's summed JReturnAmt, taken from the
        ' grouped TJointSaleAmt derived table, to JAccID3 of the same mapping. With a settlement
        ' of 500 and returns of 5 and 7, that credit is 488. A bill with no grid lines has no
        ' TJointSaleAmt row, so its select-four credit is NULL. Debit selects use JDCID 1 and
        ' credit selects -1.
        PRunTransCmd(LStrSQL)


        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForPay2'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccBillForPay2"
            PRunTransCmd(LStrSQL)
        End If

        ' VAccBillForPay2 gives one header per TPayCollectBill of type 1501 with JUseID >= 0,
        ' using the shared constant columns and the independent department from VDeptRelation.
        LStrSQL = "Create view VAccBillForPay2 " & _
                  "    as select TPayCollectBill.JID,JBillType=0,TPayCollectBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID, " & _
                  "    JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1 " & _
                  "    from TPayCollectBill " & _
                  "    left outer join VDeptRelation on VDeptRelation.JDeptID=TPayCollectBill.JDeptID " & _
                  "    where TPayCollectBill.JBillType=1501 and TPayCollectBill.JUseID>=0 "

        PRunTransCmd(LStrSQL)

        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForPay2'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccGridForPay2"
            PRunTransCmd(LStrSQL)
        End If
        ' VAccGridForPay2 unions three selects over the same 1501 bills. Each has a memo of full
        ' date, department name, a fixed label and the bill code. Select one debits JBillAmt to
        ' JAccID of the department's 212101 mapping, applying the auxiliary-4 supplier rule.
        ' Select two credits JClrAmt + JExpensesAmt to the 307101 or 307102 mapping whose JItemID
        ' equals the bill's JBankID. JSettlementID and JSheetNumber are copied from the bill only
        ' when the matched mapping is 307102, otherwise they are 0 and ''.
        LStrSQL = "Create view VAccGridForPay2 " & _
                  "      as select JID=0, " & _
                  "      JMemo=CONVERT(char(10),TPayCollectBill.JBillDate,102) + TDepartment.JClassName  + " & _
                  "        '付款'  + '['  + TPayCollectBill.JBillCode +']', " & _
                  "      JBillID=TPayCollectBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  " 	JDebitAmt=TPayCollectBill.JBillAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,  " & _
                  " 	JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0, " & _
                  "        JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " & _
                  "         where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " & _
                  "         when 0 then 0 else TPayCollectBill.JSupClientID end,JDCID=1 " & _
                  "        from TPayCollectBill  " & _
                  "        left outer join TDepartment on TDepartment.JID=TPayCollectBill.JDeptID " & _
                  "        left outer join  " & _
                  "          (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=212101) " & _
                  "        as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
                  "         where  TPayCollectBill.JBillType=1501  and TPayCollectBill.JUseID>=0  " & _
                  "     union all  " & _
                  "      select JID=0," & _
                  "    JMemo=CONVERT(char(10),TPayCollectBill.JBillDate,102) + TDepartment.JClassName  + " & _
                  "      '付款'  + '['  + TPayCollectBill.JBillCode +']', " & _
                  "    JBillID=TPayCollectBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  " 	JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TPayCollectBill.JClrAmt+TPayCollectBill.JExpensesAmt,JCreditQty=0.0,  " & _
                  " JSettlementID=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TPayCollectBill.JSettlementID else 0 end, " & _
                  " JSheetNumber=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TPayCollectBill.JSheetNumber else '' end, " & _
                  " 	JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1  " & _
                  "      from TPayCollectBill  " & _
                  "      left outer join TDepartment on TDepartment.JID=TPayCollectBill.JDeptID " & _
                  "      left outer join  " & _
                  "        (select JDeptID,JItemID,JAccID,JFunctionID from TAccForBillTrans where JFunctionID in (307101,307102))" & _
                  "      as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " & _
                  "       and TmpAccForBillTrans.JItemID=TPayCollectBill.JBankID " & _
                  "        where  TPayCollectBill.JBillType=1501  and TPayCollectBill.JUseID>=0  " & _
                  "     union all  " & _
                  "      select JID=0, " & _
                  "     JMemo=CONVERT(char(10),TPayCollectBill.JBillDate,102) + TDepartment.JClassName  + " & _
                  "      '付款'  + '['  + TPayCollectBill.JBillCode +']',  " & _
                  "    JBillID=TPayCollectBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "   JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TPayCollectBill.JDiscAmt,JCreditQty=0.0, " & _
                  " 	JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1 " & _
                  "      from TPayCollectBill  " & _
                  "      left outer join TDepartment on TDepartment.JID=TPayCollectBill.JDeptID " & _
                  "      left outer join  " & _
                  " (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=150101)  " & _
                  "      as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " & _
                  "       where  TPayCollectBill.JBillType=1501 and TPayCollectBill.JUseID>=0 " & _
                  "       and TPayCollectBill.JDiscAmt<>0  "

        ' When both a 307101 and a 307102 mapping match the same department and bank, select two
        ' returns one row for each. When neither matches, it returns one row with account 0.
        ' Select three credits JDiscAmt to the 150101 mapping and appears only when JDiscAmt <> 0.
        ' With JClrAmt 980, JExpensesAmt 5 and JDiscAmt 15, the credits are 985 and 15.
        PRunTransCmd(LStrSQL)

        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VCurAdjBillForAcc'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VCurAdjBillForAcc"
            PRunTransCmd(LStrSQL)
        End If

        ' VCurAdjBillForAcc lists every TAdjBill with JUseID >= 0, of any bill type, with
        ' department, supplier and handler texts, and multiplies JBillType by 100. The filter on
        ' type 1404 appears only in the header and line views that follow.
        LStrSQL = "Create view VCurAdjBillForAcc " & _
                  "  as select TmpAdjBill.JID,JBillType=TmpAdjBill.JBillType*100,TmpAdjBill.JBillDate, " & _
                  "   TmpAdjBill.JBillCode,TmpAdjBill.JDeptID,JDeptCode=TDepartment.JClassCode, " & _
                  "   JDeptName=TDepartment.JClassName,TmpAdjBill.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''), " & _
                  "   JSupClientName=isnull(TSupClient.JSupClientName,''),TmpAdjBill.JHandleID, " & _
                  "   JHandleCode=isnull(TEmployee.JEmpCode,''),JHandleName=isnull(TEmployee.JEmpName,''), " & _
                  "   TmpAdjBill.JBillAmt,TmpAdjBill.JInputrID,TmpAdjBill.JChkrID, " & _
                  "   TmpAdjBill.JAccBillID,TmpAdjBill.JUseID,TmpAdjBill.JMemo  " & _
                  "   from " & _
                  "   (select * from TAdjBill  " & _
                  "  where JUseID>=0) " & _
                  "   as TmpAdjBill  " & _
                  "     left outer join TDepartment on TDepartment.JID=TmpAdjBill.JDeptID  " & _
                  "     left outer join TSupClient on TSupClient.JID=TmpAdjBill.JSupClientID  " & _
                  "     left outer join TEmployee on TEmployee.JID=TmpAdjBill.JHandleID"

        PRunTransCmd(LStrSQL)

        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForAdjPurch2'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccBillForAdjPurch2"
            PRunTransCmd(LStrSQL)
        End If

        ' VAccBillForAdjPurch2 gives one header per TAdjBill of type 1404 with JUseID >= 0, with
        ' the shared constant columns and the independent department from VDeptRelation.
        LStrSQL = "Create  view VAccBillForAdjPurch2 " & _
                  "  as select TAdjBill.JID,JBillType=0,TAdjBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID, " & _
                  "  JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1 " & _
                  "  from TAdjBill " & _
                  "  left outer join VDeptRelation on VDeptRelation.JDeptID=TAdjBill.JDeptID " & _
                  "  where TAdjBill.JBillType=1404 and TAdjBill.JUseID>=0"

        PRunTransCmd(LStrSQL)

        ' VAccGridForAdjPurch2 unions four selects per 1404 adjustment line, using D =
        ' round((JGridQty - JSaleQty) x (JOldPrice - JGridPrice)/(1+p),2) and T = JGridAmt -
        ' round(JGridAmt/(1+p),2). Select one debits D to the 306001 account for department and
        ' class. Select two debits -T to the department's 217101 JAccID. Select three debits
        ' -JGridAmt - D + T to the 140402 mapping. Select four credits -JGridAmt to the 212101
        ' mapping, with the auxiliary-4 supplier rule and JID 0.
        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForAdjPurch2'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccGridForAdjPurch2"
            PRunTransCmd(LStrSQL)
        End If

        ' Select three is computed as a remainder, so the three debits add up to -JGridAmt, the
        ' amount select four credits. Example: JGridQty 10, JSaleQty 4, JOldPrice 12.50,
        ' JGridPrice 10.00, JGridAmt -25.00, p 0.25. Then D = round(6 x 2.50 / 1.25, 2) = 12.00
        ' and T = -25.00 - (-20.00) = -5.00. The debits are 12.00, 5.00 and 25.00 - 12.00 - 5.00 =
        ' 8.00, totalling 25.00, equal to the credit. Changing D or T in one select but not in
        ' select three stops the debits matching the credit.
        LStrSQL = "create view VAccGridForAdjPurch2 " & _
                  "  as select TAdjGrid.JID,JMemo=right(CONVERT(char(10),TAdjBill.JBillDate,102),5) + left(TSupClient.JSupClientName,14)  + " & _
                  "     '采购调价'  + '['  + TAdjBill.JBillCode +']',  " & _
                  " TAdjGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "   JDebitAmt=round((TAdjGrid.JGridQty-TAdjGrid.JSaleQty)*(TAdjGrid.JOldPrice-TAdjGrid.JGridPrice)/  " & _
                  "  (1+convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))),2),  " & _
                  "  JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0, " & _
                  "    JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1 " & _
                  "    from TAdjBill " & _
                  "    left outer join TAdjGrid on TAdjGrid.JBillID=TAdjBill.JID " & _
                  "    left outer join TGoods on TGoods.JID=TAdjGrid.JGoodsID " & _
                  "    left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID " & _
                  "  left outer join TSupClient on TSupClient.JID=TAdjBill.JSupClientID " & _
                  "    left outer join       " & _
                  " (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)  " & _
                  "    as TmpAccForBillTrans   " & _
                  "     on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID " & _
                  "    left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0) " & _
                  "    where  TAdjBill.JBillType=1404 and TAdjBill.JUseID>=0  " & _
                  " union all  " & _
                  " select TAdjGrid.JID,JMemo=right(CONVERT(char(10),TAdjBill.JBillDate,102),5) + left(TSupClient.JSupClientName,14)  + " & _
                  "     '采购调价'  + '['  + TAdjBill.JBillCode +']',  " & _
                  " TAdjGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "   JDebitAmt=-(TAdjGrid.JGridAmt-round(TAdjGrid.JGridAmt/  " & _
                  "  (1+convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))),2)),  " & _
                  "  JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0, " & _
                  "    JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1 " & _
                  "    from TAdjBill " & _
                  "    left outer join TAdjGrid on TAdjGrid.JBillID=TAdjBill.JID " & _
                  "    left outer join TGoods on TGoods.JID=TAdjGrid.JGoodsID " & _
                  "    left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID " & _
                  "    left outer join TSupClient on TSupClient.JID=TAdjBill.JSupClientID " & _
                  "    left outer join        " & _
                  " (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=217101)  " & _
                  "    as TmpAccForBillTrans   " & _
                  "     on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID" & _
                  "    left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0) " & _
                  "    where  TAdjBill.JBillType=1404 and TAdjBill.JUseID>=0 " & _
                  " union all    " & _
                  "    select TAdjGrid.JID,JMemo=right(CONVERT(char(10),TAdjBill.JBillDate,102),5) + left(TSupClient.JSupClientName,14)  + " & _
                  "     '采购调价'  + '['  + TAdjBill.JBillCode +']',  " & _
                  " TAdjGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "   JDebitAmt=-TAdjGrid.JGridAmt-round((TAdjGrid.JGridQty-TAdjGrid.JSaleQty)*(TAdjGrid.JOldPrice-TAdjGrid.JGridPrice)/  " & _
                  "  (1+convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))),2)-  " & _
                  " (-(TAdjGrid.JGridAmt-round(TAdjGrid.JGridAmt/  " & _
                  "  (1+convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))),2))), " & _
                  "  JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,   " & _
                  "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1 " & _
                  "    from TAdjBill " & _
                  "    left outer join TAdjGrid on TAdjGrid.JBillID=TAdjBill.JID " & _
                  "    left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID " & _
                  "    left outer join TSupClient on TSupClient.JID=TAdjBill.JSupClientID" & _
                  " left outer join  " & _
                  "     (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=140402)  " & _
                  "    as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID   " & _
                  "   where TAdjBill.JBillType=1404 and TAdjBill.JUseID>=0 " & _
                  " union all  " & _
                  "    select JID=0,JMemo=right(CONVERT(char(10),TAdjBill.JBillDate,102),5) + left(TSupClient.JSupClientName,14)  + " & _
                  "     '采购调价'  + '['  + TAdjBill.JBillCode +']',  " & _
                  " JBillID=TAdjBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "   JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=-TAdjGrid.JGridAmt,JCreditQty=0.0,  " & _
                  "   JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,  " & _
                  "   JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty  " & _
                  "    where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0)  " & _
                  "    when 0 then 0 else TAdjBill.JSupClientID end,JDCID=-1 " & _
                  "    from TAdjBill " & _
                  "    left outer join TAdjGrid on TAdjGrid.JBillID=TAdjBill.JID " & _
                  "    left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID " & _
                  "    left outer join TSupClient on TSupClient.JID=TAdjBill.JSupClientID" & _
                  " left outer join  " & _
                  "     (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=212101)  " & _
                  "    as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID   " & _
                  "   where TAdjBill.JBillType=1404 and TAdjBill.JUseID>=0"

        ' Select two has no p <> 0 filter. With p 0, T is 0, select two posts 0.00, and select
        ' three becomes -JGridAmt - D. Selects two to four pick their accounts by department only,
        ' not by goods class.
        PRunTransCmd(LStrSQL)

        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForPosCostByFirstIn'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccBillForPosCostByFirstIn"
            PRunTransCmd(LStrSQL)
        End If

        ' VAccBillForPosCostByFirstIn has the same definition as VAccBillForPos: one header per
        ' TPosBillHist row with no period filter, keyed by JBillID, with the department found
        ' through the stock and VDeptRelation.
        LStrSQL = "Create view VAccBillForPosCostByFirstIn  " & _
                  "       as  select JID=TPosBillHist.JBillID,JBillType=0,TPosBillHist.JBillDate,JDeptID=VDeptRelation.JIndieDeptID, " & _
                  "      JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1 " & _
                  "      from TPosBillHist  " & _
                  "      left outer join TStock on TStock.JID=TPosBillHist.JStockID " & _
                  "    left outer join VDeptRelation on VDeptRelation.JDeptID=TStock.JDeptID  " & _
                  "     "

        PRunTransCmd(LStrSQL)

        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForPosCost'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccGridForPosCost"
            PRunTransCmd(LStrSQL)
        End If

        ' VAccGridForPosCost unions two selects per POS history line, restricted to bills whose
        ' year and month equal the JPara values of TFinancePara rows 41009 and 41010. The base
        ' quantity uses TMultiUnit.JTransRate from the unit table rather than a rate stored on the
        ' line. The amount is round(quantity x VSaleCostPrice.JCostPrice / (1+p), 2). The cost
        ' price is matched on the bill's year and month, the stock's department and the goods.
        ' Example: 2 units at rate 6, cost 5.00, p 0.25 gives round(12 x 5.00 / 1.25, 2) = 48.00.
        ' An absent cost row or unit row turns the amount into 0.
        LStrSQL = "create view VAccGridForPosCost  " & _
                  "       as  select TPosGridHist.JID,   " & _
                  "       JMemo=CONVERT(char(10),TPosBillHist.JBillDate,102) + TDepartment.JClassName  + " & _
                  "        '销售结转成本' + rtrim(convert(char(10),TPosBillHist.JMachineID)) + " & _
                  "     '[' + rtrim(convert(char(10),TPosBillHist.JSequenceID))+ ']', " & _
                  "      TPosGridHist.JBillID,  " & _
                  "    JAccID=isnull(TmpAccForBillTrans.JAccID,0),     " & _
                  "      JDebitAmt=round(isnull(isnull( " & _
                  "      case when TPosGridHist.JMultiUnitID >0 then TPosGridHist.JGridQty*TMultiUnit.JTransRate  " & _
                  "        else TPosGridHist.JGridQty  end,0.0)* VSaleCostPrice.JCostPrice/  " & _
                  "        (1+convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))),0.0),2),  " & _
                  "   JDebitQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else " & _
                  "     case when TPosGridHist.JMultiUnitID >0 then TPosGridHist.JGridQty*TMultiUnit.JTransRate  " & _
                  "       else TPosGridHist.JGridQty  end end,  " & _
                  "      JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',JSettlementDate=null, " & _
                  "      JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty  " & _
                  "            where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0) " & _
                  "          when 0 then 0 else TStock.JDeptID  end,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1  " & _
                  "         from TPosBillHist  " & _
                  "         left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID  " & _
                  "         left outer join TGoods on TGoods.JID=TPosGridHist.JGoodsID  " & _
                  "         left outer join TStock on TStock.JID=TPosBillHist.JStockID " & _
                  "        left outer join TDepartment on TDepartment.JID=TStock.JDeptID " & _
                  "   left outer join TMultiUnit on TMultiUnit.JID=TPosGridHist.JMultiUnitID " & _
                  "       left outer join    " & _
                  "         (select JDeptID,JItemID,JAccID=JAccID5 from TAccForBillTrans where JFunctionID=306001)  " & _
                  "          as TmpAccForBillTrans   " & _
                  "           on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID  " & _
                  "          left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)  " & _
                  "          left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TPosBillHist.JBillDate)  " & _
                  "          and VSaleCostPrice.JMonth=month(TPosBillHist.JBillDate) and VSaleCostPrice.JDeptID=TStock.JDeptID  " & _
                  "       and VSaleCostPrice.JGoodsID=TPosGridHist.JGoodsID  " & _
                  "          where year(TPosBillHist.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  "          and month(TPosBillHist.JBillDate)=(select JPara from TFinancePara where JID=41010) " & _
                  "        union all  " & _
                  "          select TPosGridHist.JID,   " & _
                  "        JMemo=CONVERT(char(10),TPosBillHist.JBillDate,102) + TDepartment.JClassName  + " & _
                  "        '销售结转成本' + rtrim(convert(char(10),TPosBillHist.JMachineID)) + " & _
                  "     '[' + rtrim(convert(char(10),TPosBillHist.JSequenceID))+ ']', " & _
                  "      TPosGridHist.JBillID,  " & _
                  "    JAccID=isnull(TmpAccForBillTrans.JAccID,0),    " & _
                  "       JDebitAmt=0.0,JDebitQty=0.0,   " & _
                  "      JCreditAmt=round(isnull(isnull( " & _
                  "    case when TPosGridHist.JMultiUnitID >0 then TPosGridHist.JGridQty*TMultiUnit.JTransRate  " & _
                  "        else TPosGridHist.JGridQty  end,0.0)* VSaleCostPrice.JCostPrice/  " & _
                  "        (1+convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))),0.0),2),  " & _
                  "      JCreditQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else " & _
                  "     case when TPosGridHist.JMultiUnitID >0 then TPosGridHist.JGridQty*TMultiUnit.JTransRate  " & _
                  "       else TPosGridHist.JGridQty  end end, " & _
                  "        JSettlementID=0,JSheetNumber='',JSettlementDate=null,  " & _
                  "      JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1  " & _
                  "          from TPosBillHist  " & _
                  "          left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID  " & _
                  "          left outer join TGoods on TGoods.JID=TPosGridHist.JGoodsID  " & _
                  "          left outer join TStock on TStock.JID=TPosBillHist.JStockID " & _
                  "        left outer join TDepartment on TDepartment.JID=TStock.JDeptID " & _
                  "   left outer join TMultiUnit on TMultiUnit.JID=TPosGridHist.JMultiUnitID  " & _
                  "          left outer join     " & _
                  "         (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)  " & _
                  "          as TmpAccForBillTrans   " & _
                  "           on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID  " & _
                  "          left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)  " & _
                  "          left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TPosBillHist.JBillDate)  " & _
                  "          and VSaleCostPrice.JMonth=month(TPosBillHist.JBillDate) and VSaleCostPrice.JDeptID=TStock.JDeptID  " & _
                  "       and VSaleCostPrice.JGoodsID=TPosGridHist.JGoodsID  " & _
                  "          where year(TPosBillHist.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  "          and month(TPosBillHist.JBillDate)=(select JPara from TFinancePara where JID=41010)  "

        ' Select one debits that amount to JAccID5 of the 306001 mapping for department and class,
        ' with the base quantity when the account tracks quantity. It sets JAuxDeptID to the
        ' stock's department when the account has a TAccountAuxiliaty row with JAuxiliatyID 1.
        ' Select two credits the same amount expression to JAccID of that mapping with JDCID -1.
        ' Its quantity depends on that second account's own JQtyMarkID.
        PRunTransCmd(LStrSQL)

        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForPosCostByFirstIn'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccGridForPosCostByFirstIn"
            PRunTransCmd(LStrSQL)
        End If

        ' VAccGridForPosCostByFirstIn unions three selects per POS history line with no period
        ' filter; JMemo keeps yyyy.mm of the date. Selects one and two take only goods whose class
        ' (TBasicsort, JFunctionID 30600) has a JFunctionType other than 2. Select three takes
        ' only type 1. A goods with no class row gets NULL from the subquery and is left out of
        ' all three. Select one's account comes from joining the 306001 mappings to their class
        ' rows: JAccID6 for class type 1, JAccID5 otherwise.
        LStrSQL = "Create view VAccGridForPosCostByFirstIn  " & _
                  "       as  " & _
                  "      select TPosGridHist.JID,    " & _
                  "    JMemo=left(CONVERT(char(10),TPosBillHist.JBillDate,102),7) + TDepartment.JClassName  + " & _
                  "     '零售结转成本'  + '[' + rtrim(convert(char(10),TPosBillHist.JSequenceID))+ ']',    " & _
                  "      TPosGridHist.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),    " & _
                  "      JDebitAmt=case when isnull((select JFunctionType from TBasicsort where TBasicsort.JFunctionID=30600 " & _
                  "     and TBasicsort.JID=TmpAccForBillTrans.JItemID),0)=1 then TPosGridHist.JGridAmt " & _
                  "    else 0.0 end, JDebitQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else  " & _
                  "    case when TPosGridHist.JMultiUnitID >0 then TPosGridHist.JGridQty*TMultiUnit.JTransRate " & _
                  "    else TPosGridHist.JGridQty  end end,  " & _
                  "    JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',JSettlementDate=null, " & _
                  "        JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty  " & _
                  "        where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0) " & _
                  "        when 0 then 0 else TStock.JDeptID  end,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1  " & _
                  "          from TPosBillHist  " & _
                  "          left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID  " & _
                  "          left outer join TGoods on TGoods.JID=TPosGridHist.JGoodsID  " & _
                  "          left outer join TStock on TStock.JID=TPosBillHist.JStockID " & _
                  "        left outer join TDepartment on TDepartment.JID=TStock.JDeptID " & _
                  "    left outer join TMultiUnit on TMultiUnit.JID=TPosGridHist.JMultiUnitID" & _
                  "        left outer join     " & _
                  "         (select JDeptID,JItemID,JAccID=case when JFunctionType=1 then JAccID6 " & _
                  "     else JAccID5 end from TAccForBillTrans,TBasicSort where TBasicSort.JFunctionID=30600 " & _
                  "     and TBasicSort.JID=TAccForBillTrans.JItemID and  TAccForBillTrans.JFunctionID=306001)  " & _
                  "        as TmpAccForBillTrans   " & _
                  "         on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" & _
                  "        left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0) " & _
                  " where  (select JFunctionType from TBasicsort where TBasicsort.JFunctionID=30600 " & _
                  " and TBasicsort.JID=TGoods.JClassID)<>2      " & _
                  "  union all  " & _
                  "      select TPosGridHist.JID,    " & _
                  "    JMemo=left(CONVERT(char(10),TPosBillHist.JBillDate,102),7) + TDepartment.JClassName  + " & _
                  "     '零售结转成本' +  '[' + rtrim(convert(char(10),TPosBillHist.JSequenceID))+ ']',    " & _
                  "      TPosGridHist.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),    " & _
                  "       JDebitAmt=0.0,JDebitQty=0.0,   " & _
                  "      JCreditAmt=0.0, JCreditQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else " & _
                  " case when TPosGridHist.JMultiUnitID >0 then TPosGridHist.JGridQty*TMultiUnit.JTransRate " & _
                  "   else TPosGridHist.JGridQty  end end, " & _
                  "        JSettlementID=0,JSheetNumber='',JSettlementDate=null, " & _
                  "        JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1  " & _
                  "          from TPosBillHist  " & _
                  "          left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID  " & _
                  "          left outer join TGoods on TGoods.JID=TPosGridHist.JGoodsID  " & _
                  "          left outer join TStock on TStock.JID=TPosBillHist.JStockID " & _
                  "        left outer join TDepartment on TDepartment.JID=TStock.JDeptID " & _
                  "     left outer join TMultiUnit on TMultiUnit.JID=TPosGridHist.JMultiUnitID  " & _
                  "      left outer join    " & _
                  "         (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)  " & _
                  "        as TmpAccForBillTrans   " & _
                  "         on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" & _
                  "        left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0) " & _
                  " where  (select JFunctionType from TBasicsort where TBasicsort.JFunctionID=30600 " & _
                  " and TBasicsort.JID=TGoods.JClassID)<>2   " & _
                  "  union all  " & _
                  "      select TPosGridHist.JID,    " & _
                  "    JMemo=left(CONVERT(char(10),TPosBillHist.JBillDate,102),7) + TDepartment.JClassName  + " & _
                  "     '零售结转成本' +  '[' + rtrim(convert(char(10),TPosBillHist.JSequenceID))+ ']',    " & _
                  "      TPosGridHist.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),    " & _
                  "       JDebitAmt=0.0,JDebitQty=0.0,   " & _
                  "      JCreditAmt=TPosGridHist.JGridAmt,  " & _
                  "        JCreditQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else " & _
                  " case when TPosGridHist.JMultiUnitID >0 then TPosGridHist.JGridQty*TMultiUnit.JTransRate " & _
                  "   else TPosGridHist.JGridQty  end end, " & _
                  "        JSettlementID=0,JSheetNumber='',JSettlementDate=null, " & _
                  "        JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-2  " & _
                  "          from TPosBillHist  " & _
                  "          left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID  " & _
                  "          left outer join TGoods on TGoods.JID=TPosGridHist.JGoodsID  " & _
                  "          left outer join TStock on TStock.JID=TPosBillHist.JStockID " & _
                  "        left outer join TDepartment on TDepartment.JID=TStock.JDeptID" & _
                  " left outer join TMultiUnit on TMultiUnit.JID=TPosGridHist.JMultiUnitID  " & _
                  "       left outer join    " & _
                  "         (select JDeptID,JItemID,JAccID=JAccID4 from TAccForBillTrans where JFunctionID=306001)  " & _
                  "        as TmpAccForBillTrans   " & _
                  "         on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" & _
                  "        left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0) " & _
                  "        where (select JFunctionType from TBasicsort where TBasicsort.JFunctionID=30600 " & _
                  " and TBasicsort.JID=TGoods.JClassID)=1 "

        ' For a type-1 class, select one debits JGridAmt to JAccID6 and select three credits
        ' JGridAmt to JAccID4 under JDCID -2, each with the base quantity when the account tracks
        ' it. Select two adds a quantity-only credit to JAccID. For other classes except type 2,
        ' select one debits 0.0 with quantity to JAccID5 and select two credits quantity only, so
        ' those lines move quantities without an amount. Base quantity is JGridQty times
        ' TMultiUnit.JTransRate when JMultiUnitID > 0.
        PRunTransCmd(LStrSQL)


        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForPosCost'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccBillForPosCost"
            PRunTransCmd(LStrSQL)
        End If

        ' VAccBillForPosCost matches VAccBillForPos except for the period filter. It keeps only
        ' POS history bills whose year and month equal the JPara values of TFinancePara rows 41009
        ' and 41010, the same period VAccGridForPosCost applies to its lines.
        LStrSQL = "Create view VAccBillForPosCost  " & _
                  "      as  select JID=TPosBillHist.JBillID,JBillType=0,TPosBillHist.JBillDate,JDeptID=VDeptRelation.JIndieDeptID, " & _
                  "      JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1 " & _
                  "      from TPosBillHist  " & _
                  "      left outer join TStock on TStock.JID=TPosBillHist.JStockID " & _
                  "    left outer join VDeptRelation on VDeptRelation.JDeptID=TStock.JDeptID  " & _
                  "      where year(TPosBillHist.JBillDate)=(select JPara from TFinancePara where JID=41009) " & _
                  "      and month(TPosBillHist.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
                  "      "

        PRunTransCmd(LStrSQL)


        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VCurSaleCostForAcc'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VCurSaleCostForAcc"
            PRunTransCmd(LStrSQL)
        End If

        ' VCurSaleCostForAcc has the same columns and joins as VCurStockIOBillForAcc. Instead of
        ' the department-parameter exclusion, it keeps stock bills of types 1201, 1199, 1206 and
        ' 1209 with JUseID >= 0.
        LStrSQL = "Create view VCurSaleCostForAcc  " & _
                  "    as select TmpStockIOBill.JID,JBillType=TmpStockIOBill.JBillType*100,TmpStockIOBill.JBillDate,TmpStockIOBill.JBillCode, " & _
                  "    TmpStockIOBill.JDeptID,JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName, " & _
                  "    TmpStockIOBill.JStockID,TmpStockIOBill.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''), " & _
                  "    JSupClientName=isnull(TSupClient.JSupClientName,''),TmpStockIOBill.JHandleID, " & _
                  "    JHandleCode=isnull(TEmployee.JEmpCode,''),JHandleName=isnull(TEmployee.JEmpName,''), " & _
                  "    TmpStockIOBill.JSecondDeptID,JSecondDeptCode=isnull(TSecondDept.JClassCode,''), " & _
                  "    JSecondDeptName=isnull(TSecondDept.JClassName,''),TmpStockIOBill.JBillAmt, " & _
                  "    TmpStockIOBill.JInputrID,TmpStockIOBill.JChkrID,JAccBillID,TmpStockIOBill.JUseID, " & _
                  "    TmpStockIOBill.JOperType,TmpStockIOBill.JPurchSaleMethod,TmpStockIOBill.JGridType,TmpStockIOBill.JMemo  " & _
                  "    from  " & _
                  "    (select * from TStockIOBill " & _
                  "     where JBillType in (1201,1199,1206,1209) and JUseID>=0) " & _
                  "    as TmpStockIOBill " & _
                  "    left outer join TDepartment on TDepartment.JID=TmpStockIOBill.JDeptID " & _
                  "    left outer join TDepartment as TSecondDept on TSecondDept.JID=TmpStockIOBill.JSecondDeptID " & _
                  "    left outer join TSupClient on TSupClient.JID=TmpStockIOBill.JSupClientID " & _
                  "    left outer join TEmployee on TEmployee.JID=TmpStockIOBill.JHandleID  "

        PRunTransCmd(LStrSQL)

        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForSaleCostByFirstIn'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccBillForSaleCostByFirstIn"
            PRunTransCmd(LStrSQL)
        End If

        ' VAccBillForSaleCostByFirstIn gives one header per stock bill of those four types with
        ' JUseID >= 0, without a period filter, using the shared constant columns and
        ' VDeptRelation.
        LStrSQL = "Create view VAccBillForSaleCostByFirstIn  " & _
                  "    as select TStockIOBill.JID,JBillType=0,TStockIOBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID, " & _
                  "    JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1 " & _
                  "    from TStockIOBill " & _
                  "    left outer join VDeptRelation on VDeptRelation.JDeptID=TStockIOBill.JDeptID " & _
                  "    where  TStockIOBill.JBillType in (1201,1199,1206,1209) and TStockIOBill.JUseID>=0 "

        PRunTransCmd(LStrSQL)

        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForSaleCost'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccGridForSaleCost"
            PRunTransCmd(LStrSQL)
        End If

        ' VAccGridForSaleCost unions two selects per grid line of bills of types 1201, 1199, 1206
        ' and 1209 with JUseID >= 0, in the year and month held by TFinancePara rows 41009 and
        ' 41010. The amount is round(base quantity x cost, 2), with no division by 1+p. Cost is
        ' the line's own JCostPrice when JPurchSaleMethod is 5002; otherwise it is VSaleCostPrice
        ' for year, month, the bill's department and the goods. Example: 3 units at rate 12 with
        ' cost 2.50 gives 90.00, and an absent price gives 0. The memo label covers 1201 and 1199;
        ' 1206 and 1209 get ''.
        LStrSQL = "create view VAccGridForSaleCost " & _
                  "   as select TStockIOGrid.JID,    " & _
                  "    JMemo=CONVERT(char(10),TStockIOBill.JBillDate,102) + TDepartment.JClassName  +   " & _
                  "        case TStockIOBill.JBillType when 1201 then '销售开票结转成本' when 1199 then '销售退货结转成本' else '' end " & _
                  "     + '['  + TStockIOBill.JBillCode +']', " & _
                  "    TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "     JDebitAmt=round(isnull(case when TStockIOGrid.JMultiUnitID>0 then  " & _
                  "     TStockIOGrid.JGridQty*TStockIOGrid.JTransRate else TStockIOGrid.JGridQty end,0.0)*isnull(  " & _
                  "     case TStockIOBill.JPurchSaleMethod when 5002 then TStockIOGrid.JCostPrice " & _
                  "      else VSaleCostPrice.JCostPrice end,0.0),2),  " & _
                  "     JDebitQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else " & _
                  "   case when TStockIOGrid.JMultiUnitID>0 then  " & _
                  "     TStockIOGrid.JGridQty*TStockIOGrid.JTransRate else TStockIOGrid.JGridQty end end,  " & _
                  "     JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',JSettlementDate=null, " & _
                  "    JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty   " & _
                  "        where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0)   " & _
                  "        when 0 then 0 else TStockIOBill.JDeptID  end,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1 " & _
                  "     from TStockIOBill " & _
                  "     left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                  "     left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID " & _
                  "     left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID " & _
                  "     left outer join   " & _
                  "        (select JDeptID,JItemID,JAccID=JAccID5 from TAccForBillTrans where JFunctionID=306001) " & _
                  "     as TmpAccForBillTrans  " & _
                  "      on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID " & _
                  "     left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0) " & _
                  "     left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)  " & _
                  "     and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate) and VSaleCostPrice.JDeptID=TStockIOBill.JDeptID " & _
                  "      and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID " & _
                  "     where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009) " & _
                  "     and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010) " & _
                  "     and TStockIOBill.JBillType in (1201,1199,1206,1209) and TStockIOBill.JUseID>=0  " & _
                  "   union all    " & _
                  "     select TStockIOGrid.JID,   " & _
                  "    JMemo=CONVERT(char(10),TStockIOBill.JBillDate,102) + TDepartment.JClassName  +   " & _
                  "        case TStockIOBill.JBillType when 1201 then '销售开票结转成本' when 1199 then '销售退货结转成本' else '' end " & _
                  "     + '['  + TStockIOBill.JBillCode +']',     " & _
                  "     TStockIOGrid.JBillID,JAccID=case TStockIOBill.JBillType when 1209 then isnull(TmpAccForBillTrans.JAccID3,0)  " & _
                  "      else isnull(TmpAccForBillTrans.JAccID,0) end,     " & _
                  "     JDebitAmt=0.0,JDebitQty=0.0,     " & _
                  "     JCreditAmt=round(isnull(case when TStockIOGrid.JMultiUnitID>0 then  " & _
                  "     TStockIOGrid.JGridQty*TStockIOGrid.JTransRate else TStockIOGrid.JGridQty end,0.0)*isnull(  " & _
                  "     case TStockIOBill.JPurchSaleMethod when 5002 then TStockIOGrid.JCostPrice " & _
                  "      else VSaleCostPrice.JCostPrice end,0.0),2),     " & _
                  "     JCreditQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else " & _
                  "     case when TStockIOGrid.JMultiUnitID>0 then " & _
                  "     TStockIOGrid.JGridQty*TStockIOGrid.JTransRate else TStockIOGrid.JGridQty end end, " & _
                  "     JSettlementID=0,JSheetNumber='',JSettlementDate=null,     " & _
                  "     JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1     " & _
                  "     from TStockIOBill     " & _
                  "     left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID     " & _
                  "     left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID     " & _
                  "     left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID     " & _
                  "     left outer join  " & _
                  "        (select JDeptID,JItemID,JAccID,JAccID3 from TAccForBillTrans where JFunctionID=306001)     " & _
                  "     as TmpAccForBillTrans      " & _
                  "      on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID     " & _
                  "     left outer join TAccount on TAccount.JID=case TStockIOBill.JBillType when 1209 then isnull(TmpAccForBillTrans.JAccID3,0)  " & _
                  "     else isnull(TmpAccForBillTrans.JAccID,0) end     " & _
                  "     left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)     " & _
                  "     and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate) and VSaleCostPrice.JDeptID=TStockIOBill.JDeptID      " & _
                  "     and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID     " & _
                  "     where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)     " & _
                  "     and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)     " & _
                  "     and TStockIOBill.JBillType in (1201,1199,1206,1209) and TStockIOBill.JUseID>=0  "


        ' Select one debits that amount to JAccID5 of the 306001 mapping, with the bill's
        ' department as auxiliary under the auxiliary-1 rule. Select two credits the same amount
        ' to JAccID3 for bill type 1209 and to JAccID for the other types. The TAccount join
        ' repeats that choice, so the quantity flag is read from the account actually credited.
        PRunTransCmd(LStrSQL)

        LDSExist = PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForSaleCostByFirstIn'").Tables(0).Rows.Count > 0
        If LDSExist Then
            LStrSQL = " Drop View VAccGridForSaleCostByFirstIn"
            PRunTransCmd(LStrSQL)
        End If

        ' VAccGridForSaleCostByFirstIn applies the POS first-in layout to the same four stock bill
        ' types, without a period filter, taking the base quantity from the line's own JTransRate.
        ' Selects one and two skip goods whose class type is 2 or has no class row. Select one
        ' debits JGridAmt to JAccID6 for class type 1, and otherwise debits 0.0 with quantity to
        ' JAccID5. Select two credits quantity only, to JAccID3 for bill type 1209 and to JAccID
        ' otherwise.
        LStrSQL = "Create view VAccGridForSaleCostByFirstIn " & _
                  "      as select TStockIOGrid.JID,    " & _
                  "    JMemo=left(CONVERT(char(10),TStockIOBill.JBillDate,102),7) + TDepartment.JClassName  +   " & _
                  "          case TStockIOBill.JBillType when 1201 then '销售开票结转成本' when 1199 then '销售退货结转成本' else '' end " & _
                  "     + '['  + TStockIOBill.JBillCode +']', " & _
                  "    TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),   " & _
                  "     JDebitAmt=case when isnull((select JFunctionType from TBasicsort where TBasicsort.JFunctionID=30600 " & _
                  "    and TBasicsort.JID=TmpAccForBillTrans.JItemID),0)=1 then TStockIOGrid.JGridAmt " & _
                  "    else 0.0 end ,JDebitQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else " & _
                  "    case when TStockIOGrid.JMultiUnitID >0 then TStockIOGrid.JGridQty*TStockIOGrid.JTransRate  " & _
                  "      else TStockIOGrid.JGridQty  end end,   " & _
                  "       JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',JSettlementDate=null,   " & _
                  "     JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty  " & _
                  "        where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0)  " & _
                  "        when 0 then 0 else TStockIOBill.JDeptID  end,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1 " & _
                  "       from TStockIOBill " & _
                  "       left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                  "       left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID " & _
                  "       left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID " & _
                  "       left outer join     " & _
                  "          (select JDeptID,JItemID,JAccID=case when JFunctionType=1 then JAccID6 " & _
                  "       else JAccID5 end from TAccForBillTrans,TBasicSort where TBasicSort.JFunctionID=30600 " & _
                  "       and TBasicSort.JID=TAccForBillTrans.JItemID and  TAccForBillTrans.JFunctionID=306001)  " & _
                  "       as TmpAccForBillTrans   " & _
                  "        on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" & _
                  "       left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0) " & _
                  "       where  TStockIOBill.JBillType in (1201,1199,1206,1209) and TStockIOBill.JUseID>=0   " & _
                  "  and   (select JFunctionType from TBasicsort where TBasicsort.JFunctionID=30600 " & _
                  "   and TBasicsort.JID=TGoods.JClassID)<>2  " & _
                  "   union all     " & _
                  "       select TStockIOGrid.JID,    " & _
                  "    JMemo=left(CONVERT(char(10),TStockIOBill.JBillDate,102),7) + TDepartment.JClassName  +   " & _
                  "          case TStockIOBill.JBillType when 1201 then '销售开票结转成本' when 1199 then '销售退货结转成本' else '' end " & _
                  "     + '['  + TStockIOBill.JBillCode +']',     " & _
                  "     TStockIOGrid.JBillID,JAccID=case TStockIOBill.JBillType when 1209 then isnull(TmpAccForBillTrans.JAccID3,0)  " & _
                  "        else isnull(TmpAccForBillTrans.JAccID,0) end, " & _
                  "       JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=0.0,  " & _
                  "         JCreditQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else   " & _
                  "   case when TStockIOGrid.JMultiUnitID >0 then TStockIOGrid.JGridQty*TStockIOGrid.JTransRate  " & _
                  "        else TStockIOGrid.JGridQty  end end, " & _
                  "       JSettlementID=0,JSheetNumber='',JSettlementDate=null, " & _
                  "       JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1 " & _
                  "       from TStockIOBill " & _
                  "       left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                  "       left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID " & _
                  "       left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID " & _
                  "       left outer join     " & _
                  "          (select JDeptID,JItemID,JAccID,JAccID3 from TAccForBillTrans where JFunctionID=306001) " & _
                  "       as TmpAccForBillTrans  " & _
                  "        on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID " & _
                  "       left outer join TAccount on TAccount.JID=case TStockIOBill.JBillType when 1209 then isnull(TmpAccForBillTrans.JAccID3,0)  " & _
                  "        else isnull(TmpAccForBillTrans.JAccID,0) end " & _
                  "       where  TStockIOBill.JBillType in (1201,1199,1206,1209) and TStockIOBill.JUseID>=0   " & _
                  "  and   (select JFunctionType from TBasicsort where TBasicsort.JFunctionID=30600 " & _
                  "   and TBasicsort.JID=TGoods.JClassID)<>2 " & _
                  "   union all " & _
                  "   select TStockIOGrid.JID,    " & _
                  "    JMemo=left(CONVERT(char(10),TStockIOBill.JBillDate,102),7) + TDepartment.JClassName  +   " & _
                  "          case TStockIOBill.JBillType when 1201 then '销售开票结转成本' when 1199 then '销售退货结转成本' else '' end " & _
                  "     + '['  + TStockIOBill.JBillCode +']',     " & _
                  "     TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
                  "       JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TStockIOGrid.JGridAmt,  " & _
                  "         JCreditQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else   " & _
                  "   case when TStockIOGrid.JMultiUnitID >0 then TStockIOGrid.JGridQty*TStockIOGrid.JTransRate  " & _
                  "        else TStockIOGrid.JGridQty  end end, " & _
                  "       JSettlementID=0,JSheetNumber='',JSettlementDate=null, " & _
                  "       JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-2 " & _
                  "     from TStockIOBill " & _
                  "       left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                  "       left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID " & _
                  "       left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID " & _
                  "       left outer join     " & _
                  "          (select JDeptID,JItemID,JAccID=JAccID4 from TAccForBillTrans where JFunctionID=306001) " & _
                  "       as TmpAccForBillTrans  " & _
                  "        on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" & _
                  "       left outer join TAccount on TAccount.JID=TmpAccForBillTrans.JAccID" & _
                  "       where  TStockIOBill.JBillType in (1201,1199,1206,1209) and TStockIOBill.JUseID>=0 " & _
                  "  and (select JFunctionType from TBasicsort where TBasicsort.JFunctionID=30600 " & _
                  "   and TBasicsort.JID=TGoods.JClassID)=1 "

        ' Select three runs only for class type 1 and credits JGridAmt with quantity to JAccID4
        ' under JDCID -2. For the same line this pairs with select one's JGridAmt debit. This is
        ' the last statement the method sends.
        PRunTransCmd(LStrSQL)

    End Sub

End Class
