Partial Public Class AccountSet

#Region "版本7.3 实施时执行的语句及函数"

    ''' <summary>
    ''' Rebuilds VStockAnalyse by dropping any existing copy and creating it again, so the step can
    ''' run whether or not the view exists.
    ''' </summary>
    Private Sub PAfterCreate7_3_20071030()

        ' sSql holds one statement batch at a time. Each string is sent on its own through
        ' PRunTransCmd, so a statement that must start its batch gets a call of its own.
        Dim sSql As String
        ' Only the row count of the first table in dsTmp is read. The lookup matches by name
        ' alone, so any sysobjects entry named VStockAnalyse counts as present.
        Dim dsTmp As DataSet

        '修改进销存视图
        dsTmp = Me.PSelectDSWithTrans("sysobjects", " where name = 'VStockAnalyse'")
        ' Only the drop depends on this test. The create below is issued whether or not a drop
        ' happened, so one step serves databases with and without the view.
        If dsTmp.Tables(0).Rows.Count > 0 Then
            ' CREATE VIEW must be the first statement of its batch, so the old view is dropped in
            ' a separate command before the create. On a database without the view the drop is
            ' skipped.
            sSql = " Drop View VStockAnalyse"
            PRunTransCmd(sSql)
        End If
        ' The view stacks five sources with union all under the alias TGoodsIOSList, matched by
        ' position, so every branch must list the same columns in the same order. Incoming stock
        ' bill lines are costed net of tax: price 117, JTaxRate 0.17, JDiscRate 1, JSharedFeeAmt
        ' 10 and quantity 5 give 117/1.17*1 + 10/5 = 102, and amount 585 gives round(585/1.17,2) +
        ' 10 = 510. A zero quantity drops the fee share instead of dividing. Types 1101, 1299,
        ' 1199 and 1201 pass only for departments with a TDeptPara row of JParaID 7007 and JPara
        ' 0.
        sSql = "CREATE VIEW VStockAnalyse        as select TGoodsIOSList.JID,TGoodsIOSList.JBillDate,TGoodsIOSList.JBillCode,TGoodsIOSList.JBillType,        TGoodsIOSList.JDeptID,TGoodsIOSList.JStockID,TGoods.JClassID,JClassName=isnull(TBasicSort.JClassName,''),    TGoodsIOSList.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,        TGoodsIOSList.JCurrentInQty,TGoodsIOSList.JCurrentInPrice,TGoodsIOSList.JCurrentInAmt,        TGoodsIOSList.JCurrentOutQty,TGoodsIOSList.JCurrentOutPrice,TGoodsIOSList.JCurrentOutAmt,        TGoodsIOSList.JUseID,TGoodsIOSList.JChkrID,TGoodsIOSList.JSupClientID,        JMemo=TGoodsIOSList.JMemo,TGoodsIOSList.JOperType,    JSupClientCode=isnull(TSupClient.JSupClientCode,''),JSupClientName=isnull(TSupClient.JSupClientName,'') from          (select TStockIOBill.JID,JGridID=TStockIOGrid.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode,         TStockIOBill.JBillType,TStockIOBill.JDeptID,TStockIOBill.JStockID,         TStockIOBill.JSecondDeptID,JSecondStockID=TStockIOBill.JMoveInStockID,TStockIOGrid.JGoodsID,         JCurrentInQty=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106)          then TStockIOGrid.JGridQty else 0.0 end,         JCurrentInPrice=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106)          then TStockIOGrid.JGridPrice/(1+TStockIOGrid.JTaxRate)*TStockIOGrid.JDiscRate         +case TStockIOGrid.JGridQty when 0 then 0.0          else TStockIOGrid.JSharedFeeAmt/TStockIOGrid.JGridQty end else 0.0 end,         JCurrentInAmt=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106,1401)          then round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+ TStockIOGrid.JSharedFeeAmt else 0.0 end,         JCurrentOutQty=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,1201,1206)          then TStockIOGrid.JGridQty else 0.0 end,         JCurrentOutPrice=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,1201,         1206) then TStockIOGrid.JGridPrice/(1+TStockIOGrid.JTaxRate)*TStockIOGrid.JDiscRate else 0.0 end,         JCurrentOutAmt=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,         1201,1206) then round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2) else 0.0 end,         JUseID=TStockIOBill.JUseID,TStockIOBill.JChkrID,         JSupClientID=case when TStockIOBill.JBillType in (1106,1206) then TStockIOBill.JSecondDeptID          else TStockIOBill.JSupClientID end,TStockIOBill.JHandleID,TStockIOBill.JMemo,TStockIOBill.JOperType         from TStockIOBill         left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID         where TStockIOBill.JUseID>=0 and (TStockIOBill.JBillType in (1102,1104,1106,1108,1202,1204,1206,1208)   or (TStockIOBill.JBillType in (1101,1299,1199,1201)          and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))         and TStockIOBill.JPurchSaleMethod not in (4002,5002)           union all         select TConstructionBill.JID,JGridID=TConstructionBill.JID,TConstructionBill.JBillDate,TConstructionBill.JBillCode,         TConstructionBill.JBillType,TConstructionBill.JDeptID,TConstructionBill.JStockID,         JSecondDeptID=0,JSecondStockID=0,TConstructionBill.JGoodsID,         JCurrentInQty=case TConstructionBill.JBillType when 1110 then TConstructionBill.JStrucQty else 0.0 end,         JCurrentInPrice=case TConstructionBill.JBillType when 1110 then case when TConstructionBill.JStrucQty<>0          then TConstructionBill.JBillAmt/TConstructionBill.JStrucQty else 0.0 end else 0.0 end,         JCurrentInAmt=case TConstructionBill.JBillType when 1110 then TConstructionBill.JBillAmt else 0.0 end,         JCurrentOutQty=case TConstructionBill.JBillType when 1210 then TConstructionBill.JStrucQty else 0.0 end,         JCurrentOutPrice=case TConstructionBill.JBillType when 1210 then case when TConstructionBill.JStrucQty<>0          then TConstructionBill.JBillAmt/TConstructionBill.JStrucQty else 0.0 end else 0.0 end,         JCurrentOutAmt=case TConstructionBill.JBillType when 1210 then TConstructionBill.JBillAmt else 0.0 end,         TConstructionBill.JUseID,TConstructionBill.JChkrID,JSupClientID=0,         TConstructionBill.JHandleID,TConstructionBill.JMemo,JOperType=0         from TConstructionBill         where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210)       union all         select TConstructionBill.JID,JGridID=TConstructionGrid.JID,TConstructionBill.JBillDate,TConstructionBill.JBillCode,         JBillType=case TConstructionBill.JBillType when 1110 then 1211 when 1210 then 1111 else 0 end,         TStock.JDeptID,TConstructionGrid.JStockID,JSecondDeptID=0,JSecondStockID=0,TConstructionGrid.JGoodsID,         JCurrentInQty=case TConstructionBill.JBillType when 1210 then TConstructionGrid.JGridQty else 0.0 end,         JCurrentInPrice=case TConstructionBill.JBillType when 1210 then TConstructionGrid.JGridPrice else 0.0 end,         JCurrentInAmt=case TConstructionBill.JBillType when 1210 then TConstructionGrid.JGridAmt else 0.0 end,         JCurrentOutQty=case TConstructionBill.JBillType when 1110 then TConstructionGrid.JGridQty else 0.0 end,         JCurrentOutPrice=case TConstructionBill.JBillType when 1110 then TConstructionGrid.JGridPrice else 0.0 end,         JCurrentOutAmt=case TConstructionBill.JBillType when 1110 then TConstructionGrid.JGridAmt else 0.0 end,         TConstructionBill.JUseID,TConstructionBill.JChkrID,JSupClientID=0,         TConstructionBill.JHandleID,TConstructionGrid.JMemo,JOperType=0         from TConstructionGrid         left outer join TConstructionBill on TConstructionGrid.JBillID=TConstructionBill.JID         left outer join TStock on TStock.JID=TConstructionGrid.JStockID         where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210)       union all          select TPosBill.JID,JGridID=0,JBillDate,JBillCode='',         JBillType=1207,JDeptID,JStockID,JSecondDeptID=0,JSecondStockID=0,JGoodsID,JCurrentInQty=0.0,         JCurrentInPrice=0.0,JCurrentInAmt=0.0,JCurrentOutQty=sum(JGridQty),         JCurrentOutPrice=case sum(JGridQty) when 0 then 0 else sum(JGridAmt)/sum(JGridQty) end,         JCurrentOutAmt=sum(JGridAmt),JUseID=0,JChkrID=0,JSupClientID=0,JHandleID=0,JMemo='',JOperType=0         from TPosBill    left outer join TPosGrid on TPosBill.JID =TPosGrid.JBillID    left outer join TStock on TPosBill.JStockID =TStock.JID    left outer join TDepartment on TStock.JDeptID =TDepartment.JID    group by TPosBill.JID,JBillDate,JDeptID,JStockID,JGoodsID   union all    select JID=TPosBillHist.JBillID,JGridID=0,JBillDate,JBillCode='',         JBillType=1207,JDeptID,JStockID,JSecondDeptID=0,JSecondStockID=0,JGoodsID,JCurrentInQty=0.0,         JCurrentInPrice=0.0,JCurrentInAmt=0.0,JCurrentOutQty=sum(JGridQty),         JCurrentOutPrice=case sum(JGridQty) when 0 then 0 else sum(JGridAmt)/sum(JGridQty) end,         JCurrentOutAmt=sum(JGridAmt),JUseID=0,JChkrID=0,JSupClientID=0,JHandleID=0,JMemo='',JOperType=0         from TPosBillHist    left outer join TPosGridHist on TPosBillHist.JBillID =TPosGridHist.JBillID    left outer join TStock on TPosBillHist.JStockID =TStock.JID    left outer join TDepartment on TStock.JDeptID =TDepartment.JID          group by TPosBillHist.JBillID,JBillDate,JDeptID,JStockID,JGoodsID)           as TGoodsIOSList          left outer join TGoods on TGoods.JID=TGoodsIOSList.JGoodsID          left outer join TBillInfo on TGoodsIOSList.JBillType=TBillInfo.JID          left outer join TSupClient on TSupClient.JID=TGoodsIOSList.JSupClientID          left outer join TDepartment on TDepartment.JID=TGoodsIOSList.JSupClientID          left outer join TEmployee on TEmployee.JID=TGoodsIOSList.JHandleID          left outer join TDepartment as TSecondDept on TSecondDept.JID=TGoodsIOSList.JSecondDeptID          left outer join TStock on TStock.JID=TGoodsIOSList.JStockID          left outer join TStock as TSecondStock on TSecondStock.JID=TGoodsIOSList.JSecondStockID        left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID       where TGoods.JMainProductsMark between 0 and 9   "
        ' An assembly bill of type 1110 brings its product in and is relabelled 1211 on its
        ' component lines, which go out. Type 1210 is the reverse, with components coming in as
        ' 1111. The assembly row's price is JBillAmt/JStrucQty, or 0.0 for a zero quantity.
        ' Point-of-sale rows are summed per bill, stock and goods, so lines of 2 for 20 and 3 for
        ' 36 become 5 for 56 at 11.2. The final test on TGoods.JMainProductsMark also drops rows
        ' with no matching goods, since NULL fails between.
        PRunTransCmd(sSql)

    End Sub


    ''' <summary>
    ''' Grants 35010 on 80127 to user 1 and to groups 1 and 2, adds JAccBillID to TSettleBill and
    ''' defines the ten columns of report 151500.
    ''' </summary>
    Private Sub PAfterCreate7_3_20071106()

        Dim sSql As String

        '插入权限
        '结转损益 
        iArr1 = New Integer() {1}
        ' iArr1, iArr2 and iArr3 are declared outside this method and get new arrays before each
        ' call, so nothing from an earlier grant carries over.
        iArr2 = New Integer() {80127}
        iArr3 = New Integer() {35010}
        Me.PInsUserFuncValue(iArr1, iArr2, iArr3)

        ' For the group call each array has two entries, one per group. 80127 and 35010 are
        ' repeated so all three arrays keep the same length and line up by index.
        iArr1 = New Integer() {1, 2}
        iArr2 = New Integer() {80127, 80127}
        iArr3 = New Integer() {35010, 35010}
        ' User and group rights are written by separate calls. The group arrays grant the same
        ' pair to groups 1 and 2, while the user call covers only user 1.
        Me.PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        ' In SQL Server, a column added with a default is NULL on existing rows, so the update
        ' below fills them. It runs as its own command because a batch that adds a column cannot
        ' also refer to it.
        sSql = "alter table TSettleBill add " & _
                    " JAccBillID int default 0 "

        PRunTransCmd(sSql)

        ' The is null test touches only rows that existed before the column was added. Rows that
        ' got the default already hold 0 and are left alone.
        sSql = "update  TSettleBill set JAccBillID=0 where JAccBillID is null "
        PRunTransCmd(sSql)

        ' These inserts are positional. TBodyCol must keep the function number first, then the
        ' eight columns named in the insert-select copies further down. Each fragment ends in a
        ' space so the joined statements stay apart in one batch.
        sSql = "insert into TBodyCol values(151500,10,'JBillDate','日期','日期',90,1,1,1) " & _
            "insert into TBodyCol values(151500,20,'JBillCode','日期单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol values(151500,30,'JTypeName','结算单类型','结算单类型',80,1,1,1) " & _
            "insert into TBodyCol values(151500,35,'JDeptName','机构','机构',90,1,1,1) " & _
            "insert into TBodyCol values(151500,40,'JSupClientName','往来单位','往来单位',180,1,1,1) " & _
            "insert into TBodyCol values(151500,50,'JTotalSettleAmt','应付合计','应付合计',90,1,1,1) " & _
            "insert into TBodyCol values(151500,60,'JTotalSubAmt','应扣合计','应扣合计',90,1,1,1) " & _
            "insert into TBodyCol values(151500,70,'JBalanceAmt','实付金额','实付金额',90,1,1,1) " & _
            "insert into TBodyCol values(151500,80,'JInputrName','制单人','制单人',60,1,1,1) " & _
            "insert into TBodyCol values(151500,90,'JChkrName','审核人','审核人',60,1,1,1) "
        ' The values fill, in order, JFunctionID, JNameNumber, JFieldName, JSystemName,
        ' JCustomName, JColumnWidth, JIsPrint, JIsDisp and JTextAlignID, the same order the
        ' insert-select copies below rely on. JNameNumber runs 10 to 90 in steps of 10, with 35
        ' placed between 30 and 40 for JDeptName, so gaps remain between neighbouring columns.
        PRunTransCmd(sSql)


    End Sub

    ''' <summary>
    ''' Defines three columns of report 61918, copies its rights from 61902 and its layout from
    ''' 61751, and rebuilds VPurchInvoiceRelation.
    ''' </summary>
    Private Sub PAfterCreate7_3_20071112()

        Dim sSql As String

        ' These rows use the same column order as the 151500 rows. Here JCustomName is empty, and
        ' the two amount columns use JTextAlignID 7 where JMachineID uses 1. The last string needs
        ' no trailing space because nothing follows it.
        sSql = "insert into TBodyCol values(61918,10,'JMachineID','台号','',20,1,1,1) " & _
             "insert into TBodyCol values(61918,20,'JSumAmt','销售金额','',30,1,1,7) " & _
             "insert into TBodyCol values(61918,30,'JCommissionAmt','回扣金额','',30,1,1,7)"
        PRunTransCmd(sSql)

        '与61902保持一致
        sSql = "insert into TUserFunc " & _
                "select JUserID, 61918, JOperationID from TUserFunc " & _
                " where(JFunctionID = 61902 And JUserID = 1) " & _
                "insert into TUserGroupFunc " & _
                "select JUserGroupID, 61918, JOperationID from TUserGroupFunc " & _
                " where JFunctionID=61902 and JUserGroupID=1"
        ' Both inserts share one batch. User 1 and group 1 get, for 61918, exactly the
        ' JOperationID values they hold on 61902. Where they hold none, the matching insert adds
        ' no rows and raises no error.
        PRunTransCmd(sSql)

        ' Copies every TPageSetup row of 61751. With none, 61918 is left without a layout.
        sSql = "insert into TPageSetup " & _
            "select 61918, JPaperName, JLandscape, JMarginLeft, JMarginRight, JMarginTop, JMarginBottom from TPageSetup where JReportID=61751"
        PRunTransCmd(sSql)

        Dim dsTmp As DataSet
        ' This is the same name check as for VStockAnalyse, reading only the row count of the
        ' first table.
        dsTmp = Me.PSelectDSWithTrans("sysobjects", " where name = 'VPurchInvoiceRelation'")
        ' Dropped in a separate command for the same reason as VStockAnalyse: the create must
        ' start its batch.
        If dsTmp.Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VPurchInvoiceRelation"
            PRunTransCmd(sSql)
        End If

        ' Lists invoice links whose JUseBillID is a settle bill of type 1513 with JSettleType 0.
        ' JUseID falls back to 0 when no TSettleRelationGrid row matches, and each matching row
        ' gives its own output row.
        sSql = "Create View VPurchInvoiceRelation as select TInvoiceRelation.JID,TInvoiceRelation.JBillID, " & _
                    "TInvoiceBill.JBillDate,TInvoiceBill.JBillCode,TInvoiceBill.JDeptID,TDepartment.JClassName, " & _
                    "TInvoiceRelation.JUseBillID,JUseID=isnull(TSettleRelationGrid.JUseID,0) " & _
                    "from TInvoiceRelation " & _
                    "left outer join  TInvoiceBill on TInvoiceBill.JID=TInvoiceRelation.JBillID " & _
                    "left outer join TSettleRelationGrid on TSettleRelationGrid.JBillID=TInvoiceRelation.JUseBillID " & _
                    "left outer join TDepartment  on TDepartment.JID=TInvoiceBill.JDeptID " & _
                        " where TInvoiceRelation.JUseBillID in " & _
                        "(select JID from TSettleBill where JSettleType=0 and JBillType=1513)  "

        ' Because TInvoiceBill is left-joined, an invoice link with no bill row still appears,
        ' with NULL date, code, department and JClassName.
        PRunTransCmd(sSql)

    End Sub


    Private Sub PAfterCreate7_3_20071116()


    End Sub


#End Region

#Region "版本7.4 实施时执行的语句及函数"

    ''' <summary>
    ''' Adds seven analysis dimensions (JAuxStockID, JAuxGoodsID, JAux1 to JAux5) to TAccGrid,
    ''' TAccountAcc and TAccountAccHist, and widens the balance unique keys to include them. It then
    ''' builds the new ledger pages from 61751 and rebuilds the history balance view with the new
    ''' dimensions.
    ''' </summary>
    Private Sub PAfterCreate7_4_20071124()

        Dim sSql As String

        '1、个人往账、部门往账增加存货、辅助核算项目
        sSql = "alter table TAccGrid add " & _
                    "JAuxStockID int default 0 " & _
            "alter table TAccGrid add " & _
                    "JAuxGoodsID int default 0 " & _
            "alter table TAccGrid add " & _
                    "JAux1 int default 0 " & _
            "alter table TAccGrid add " & _
                    "JAux2 int default 0 " & _
            "alter table TAccGrid add " & _
                    "JAux3 int default 0 " & _
            "alter table TAccGrid add " & _
                    "JAux4 int default 0 " & _
            "alter table TAccGrid add " & _
                    "JAux5 int default 0 "
        ' The alter, the update and the key change for each table go in separate commands. A batch
        ' that adds a column to an existing table cannot refer to that column later in the same
        ' batch.
        PRunTransCmd(sSql)

        ' Existing rows got NULL in the new columns. Setting them to 0 matches the default that
        ' new rows receive, so old and new rows compare alike in the unique key.
        sSql = "update TAccGrid set JAuxStockID=0 " & _
            "update TAccGrid set JAuxGoodsID=0 " & _
            "update TAccGrid set JAux1=0 " & _
            "update TAccGrid set JAux2=0 " & _
            "update TAccGrid set JAux3=0 " & _
            "update TAccGrid set JAux4=0 " & _
            "update TAccGrid set JAux5=0 "
        ' These updates carry no is null test, unlike the TSettleBill update, and set every row to
        ' 0.
        PRunTransCmd(sSql)

        ' TAccountAcc goes through the same add, fill and key steps as TAccGrid. TAccGrid itself
        ' gets no unique key change here.
        sSql = "alter table TAccountAcc add " & _
                "JAuxStockID int default 0 " & _
                    "alter table TAccountAcc add " & _
                    "JAuxGoodsID int default 0 " & _
                    "alter table TAccountAcc add " & _
                    "JAux1 int default 0 " & _
            "alter table TAccountAcc add " & _
                    "JAux2 int default 0 " & _
            "alter table TAccountAcc add " & _
                    "JAux3 int default 0 " & _
            "alter table TAccountAcc add " & _
                    "JAux4 int default 0 " & _
            "alter table TAccountAcc add " & _
                    "JAux5 int default 0 "
        PRunTransCmd(sSql)

        sSql = "update TAccountAcc set JAuxStockID=0 " & _
            "update TAccountAcc set JAuxGoodsID=0 " & _
            "update TAccountAcc set JAux1=0 " & _
            "update TAccountAcc set JAux2=0 " & _
            "update TAccountAcc set JAux3=0 " & _
            "update TAccountAcc set JAux4=0 " & _
            "update TAccountAcc set JAux5=0 "
        ' This fill runs before the key is rebuilt, so the new key is created over columns that
        ' already hold 0 on every row.
        PRunTransCmd(sSql)

        ' The key is dropped and re-added under the same name and now includes the seven new
        ' columns. Balances of one account in one month may then split into separate rows by
        ' stock, goods and JAux1 to JAux5 without clashing.
        sSql = "alter table TAccountAcc " & _
                "drop constraint YMDeptAccAuxID " & _
                "Alter Table TAccountAcc Add CONSTRAINT  YMDeptAccAuxID unique (JYear,JMonth,JDeptID,JAccID,JAuxDeptID,JAuxSupClientID,JAuxPersonID,JAuxiliatyID, " & _
                "JAuxStockID,JAuxGoodsID,JAux1,JAux2,JAux3,JAux4,JAux5) "
        ' The drop and the re-add share one command, so YMDeptAccAuxID must already exist on
        ' TAccountAcc for the drop to succeed before the key is added again.
        PRunTransCmd(sSql)

        ' TAccountAccHist receives the same seven columns as TAccountAcc, so both balance tables
        ' carry the same dimension columns before their keys are rebuilt to one column list.
        sSql = "alter table TAccountAccHist add " & _
                    "JAuxStockID int default 0 " & _
                    "alter table TAccountAccHist add " & _
                    "JAuxGoodsID int default 0 " & _
                    "alter table TAccountAccHist add " & _
                    "JAux1 int default 0 " & _
            "alter table TAccountAccHist add " & _
                    "JAux2 int default 0 " & _
            "alter table TAccountAccHist add " & _
                    "JAux3 int default 0 " & _
            "alter table TAccountAccHist add " & _
                    "JAux4 int default 0 " & _
            "alter table TAccountAccHist add " & _
                    "JAux5 int default 0 "
        PRunTransCmd(sSql)

        ' As with the other two tables, every row is set to 0 without a where clause. After the
        ' add, all existing rows held NULL in these columns.
        sSql = "update TAccountAccHist set JAuxStockID=0 " & _
            "update TAccountAccHist set JAuxGoodsID=0 " & _
            "update TAccountAccHist set JAux1=0 " & _
            "update TAccountAccHist set JAux2=0 " & _
            "update TAccountAccHist set JAux3=0 " & _
            "update TAccountAccHist set JAux4=0 " & _
            "update TAccountAccHist set JAux5=0 "
        PRunTransCmd(sSql)

        ' Widens the history key the same way as YMDeptAccAuxID, so current and history balances
        ' keep matching keys.
        sSql = "alter table TAccountAccHist " & _
                "drop constraint YMDeptAccAuxIDHist " & _
                "Alter Table TAccountAccHist Add CONSTRAINT  YMDeptAccAuxIDHist unique " & _
                "(JYear,JMonth,JDeptID,JAccID,JAuxDeptID,JAuxSupClientID,JAuxPersonID,JAuxiliatyID, " & _
                "JAuxStockID,JAuxGoodsID,JAux1,JAux2,JAux3,JAux4,JAux5) "
        ' Both keys now list the same fifteen columns in the same order. YMDeptAccAuxIDHist must
        ' already exist on TAccountAccHist for the drop in this command to succeed.
        PRunTransCmd(sSql)

        '2、增加客户页、供应商页、部门页、个人页
        '2.1 客户页
        sSql = "insert into TBodyCol " & _
            "select 61755, JNameNumber, JFieldName, JSystemName, JCustomName, JColumnWidth, JIsPrint, JIsDisp, JTextAlignID from " & _
            "TBodyCol where JFunctionID=61751 "
        ' Every 61751 row is copied with its JNameNumber, width and flags. 61757 and 61759 are
        ' copied from 61755, and the later pages from 61759. So this insert, and the edits on each
        ' source page, must run before the copies made from it.
        PRunTransCmd(sSql)

        ' In 61755 the account code and name become person code and name, and every column whose
        ' field ends in Qty is removed.
        sSql = "update TBodyCol set JFieldName='JEmpCode', JSystemName='个人编码' " & _
                "where JFunctionID=61755 and JFieldName='JAccCode' " & _
                "update TBodyCol set JFieldName='JEmpName', JSystemName='个人名称' " & _
                "where JFunctionID=61755 and JFieldName='JAccName' " & _
                "delete from TBodyCol where JFunctionID = 61755 and JFieldName like'%Qty' "
        ' The two renames run before the delete in the same batch. Neither JEmpCode nor JEmpName
        ' ends in Qty, so the order does not change which rows are removed.
        PRunTransCmd(sSql)

        '2.2 供应商页
        sSql = "insert into TBodyCol " & _
                        " select " & _
                        "	61757,JNameNumber, JFieldName, JSystemName, " & _
                        " 	JCustomName, JColumnWidth, JIsPrint, JIsDisp, JTextAlignID " & _
                        " from " & _
                        "	TBodyCol " & _
                        " where" & _
                        "	JFunctionID=61755 "
        ' Copying from 61755 rather than 61751 carries over the removal of the Qty columns. The
        ' next command undoes only the person rename.
        PRunTransCmd(sSql)

        ' Renames the person columns back to account code and name, so 61757 ends up as 61751
        ' without its Qty columns.
        sSql = "update TBodyCol set JFieldName='JAccCode',JSystemName='科目编码' " & _
                " where JFieldName='JEmpCode' and JFunctionID=61757 " & _
                "update TBodyCol set JFieldName='JAccName',JSystemName='科目名称' " & _
                " where JFieldName='JEmpName' and JFunctionID=61757 "
        PRunTransCmd(sSql)

        '2.3 部门页
        sSql = "insert into TBodyCol " & _
                " select 61759, JNameNumber, JFieldName, JSystemName, " & _
                " JCustomName, JColumnWidth, JIsPrint, JIsDisp, JTextAlignID" & _
                " from TBodyCol where JFunctionID=61755 "
        ' 61759 is also copied from 61755, so it starts with JEmpCode and JEmpName, which the next
        ' command turns into JClassCode and JClassName.
        PRunTransCmd(sSql)

        sSql = "update TBodyCol set JFieldName='JClassCode',JSystemName='部门编码' " & _
                " where JFunctionID=61759 and JFieldName='JEmpCode' " & _
                "update TBodyCol set JFieldName='JClassName',JSystemName='部门名称' " & _
                " where JFunctionID=61759 and JFieldName='JEmpName' "
        ' The later pages copy 61759, and their updates match on JClassCode and JClassName. If
        ' these renames did not run first, those updates would change no rows.
        PRunTransCmd(sSql)

        ' 61760, 61766 and 61768 turn the department columns into account columns. 61765 and 61767
        ' turn them into client and supplier columns.
        sSql = "insert into tbodycol " & _
                        " select " & _
                        "	61760, JNameNumber, JFieldName, JSystemName, " & _
                        " 	JCustomName, JColumnWidth, JIsPrint, JIsDisp, JTextAlignID " & _
                        " from " & _
                        "	tbodycol" & _
                        " where" & _
                        "	JFunctionID=61759 "
        ' 61760 copies 61759 after its department renames, so the update below finds JClassCode
        ' and JClassName to replace.
        PRunTransCmd(sSql)

        sSql = "update tbodycol set JFieldName='JAccCode' ,JSystemName='科目编码'" & _
                        " where JFunctionID=61760 and JFieldName='JClassCode' " & _
                        "update tbodycol set JFieldName='JAccName' ,JSystemName='科目名称'" & _
                        " where JFunctionID=61760 and JFieldName='JClassName' "
        ' Each update is limited by JFunctionID, so renaming on 61760 leaves 61759 and the other
        ' copies untouched.
        PRunTransCmd(sSql)

        '2.4客户往来
        sSql = "insert into tbodycol " & _
                        " select " & _
                        "	61765, JNameNumber, JFieldName, JSystemName, " & _
                        " 	JCustomName, JColumnWidth, JIsPrint, JIsDisp, JTextAlignID " & _
                        " from " & _
                        "	tbodycol" & _
                        " where" & _
                        "	JFunctionID=61759 "
        ' 61765 is copied from 61759, so it starts with department field names, which the next
        ' command turns into client code and name fields.
        PRunTransCmd(sSql)

        sSql = "update tbodycol set JFieldName='JSupClientCode' ,JSystemName='客户编码'" & _
                        " where JFunctionID=61765 and JFieldName='JClassCode' " & _
                        "update tbodycol set JFieldName='JSupClientName' ,JSystemName='客户名称'" & _
                        " where JFunctionID=61765 and JFieldName='JClassName' "
        ' JSystemName gets client captions here. 61767 below uses the same two field names with
        ' supplier captions.
        PRunTransCmd(sSql)

        sSql = "insert into tbodycol " & _
                        " select " & _
                        "	61766, JNameNumber, JFieldName, JSystemName, " & _
                        " 	JCustomName, JColumnWidth, JIsPrint, JIsDisp, JTextAlignID " & _
                        " from " & _
                        "	tbodycol" & _
                        " where" & _
                        "	JFunctionID=61759 "
        ' 61766 is built exactly as 61760 was, so the two pages end with the same columns and
        ' captions.
        PRunTransCmd(sSql)

        sSql = "update tbodycol set JFieldName='JAccCode' ,JSystemName='科目编码'" & _
                        " where JFunctionID=61766 and JFieldName='JClassCode' " & _
                        "update tbodycol set JFieldName='JAccName' ,JSystemName='科目名称'" & _
                        " where JFunctionID=61766 and JFieldName='JClassName' "
        PRunTransCmd(sSql)

        '2.5供应商往来
        sSql = "insert into tbodycol " & _
                        " select " & _
                        "	61767, JNameNumber, JFieldName, JSystemName, " & _
                        " 	JCustomName, JColumnWidth, JIsPrint, JIsDisp, JTextAlignID " & _
                        " from " & _
                        "	tbodycol" & _
                        " where" & _
                        "	JFunctionID=61759 "
        ' 61767 copies 61759 as well, not 61765, so it too starts from JClassCode and JClassName.
        PRunTransCmd(sSql)

        sSql = "update tbodycol set JFieldName='JSupClientCode' ,JSystemName='供应商编码'" & _
                        " where JFunctionID=61767 and JFieldName='JClassCode' " & _
                        "update tbodycol set JFieldName='JSupClientName' ,JSystemName='供应商名称'" & _
                        " where JFunctionID=61767 and JFieldName='JClassName' "
        ' Only the JSystemName text differs from 61765; the field names JSupClientCode and
        ' JSupClientName are the same.
        PRunTransCmd(sSql)

        sSql = "insert into tbodycol " & _
                        " select " & _
                        "	61768, JNameNumber, JFieldName, JSystemName, " & _
                        " 	JCustomName, JColumnWidth, JIsPrint, JIsDisp, JTextAlignID " & _
                        " from " & _
                        "	tbodycol" & _
                        " where" & _
                        "	JFunctionID=61759 "
        ' 61768 repeats the 61760 and 61766 result once more.
        PRunTransCmd(sSql)

        sSql = "update tbodycol set JFieldName='JAccCode' ,JSystemName='科目编码'" & _
                        " where JFunctionID=61768 and JFieldName='JClassCode' " & _
                        "update tbodycol set JFieldName='JAccName' ,JSystemName='科目名称'" & _
                        " where JFunctionID=61768 and JFieldName='JClassName' "
        PRunTransCmd(sSql)


        '库存明细账
        sSql = "insert into TPageSetup " & _
                    "select 61755, JPaperName, JLandscape, JMarginLeft, JMarginRight, JMarginTop, JMarginBottom " & _
                    "from TPageSetup where JReportID=61751 " & _
                    "insert into TPageSetup " & _
                    "select 61757, JPaperName, JLandscape, JMarginLeft, JMarginRight, JMarginTop, JMarginBottom " & _
                    "from TPageSetup where JReportID=61751 " & _
                    "insert into TPageSetup " & _
                    "select 61759, JPaperName, JLandscape, JMarginLeft, JMarginRight, JMarginTop, JMarginBottom " & _
                    "from TPageSetup where JReportID=61751 " & _
                    "insert into TPageSetup " & _
                    "select 61760, JPaperName, JLandscape, JMarginLeft, JMarginRight, JMarginTop, JMarginBottom " & _
                    "from TPageSetup where JReportID=61751 " & _
                    "insert into TPageSetup " & _
                    "select 61765, JPaperName, JLandscape, JMarginLeft, JMarginRight, JMarginTop, JMarginBottom " & _
                    "from TPageSetup where JReportID=61751 " & _
                    "insert into TPageSetup " & _
                    "select 61766, JPaperName, JLandscape, JMarginLeft, JMarginRight, JMarginTop, JMarginBottom " & _
                    "from TPageSetup where JReportID=61751 " & _
                    "insert into TPageSetup " & _
                    "select 61767, JPaperName, JLandscape, JMarginLeft, JMarginRight, JMarginTop, JMarginBottom " & _
                    "from TPageSetup where JReportID=61751 " & _
                    "insert into TPageSetup " & _
                    "select 61768, JPaperName, JLandscape, JMarginLeft, JMarginRight, JMarginTop, JMarginBottom " & _
                    "from TPageSetup where JReportID=61751 "

        ' The eight inserts cover the same function ids that received columns above. Each takes
        ' all of 61751's setup rows, so every new page inherits its JPaperName, JLandscape and
        ' margins.
        PRunTransCmd(sSql)

        ' User 1 and group 1 get, on each new page, the operations they hold on 61751. If they
        ' hold none there, the page gets no rights. 61761 is included here although this step
        ' gives it no columns or layout.
        sSql = "insert into TUserFunc " & _
                " select 1, 61755, JOperationID from TUserFunc where jfunctionid=61751 and juserid=1 " & _
                "insert into TUserFunc " & _
                " select 1, 61757, JOperationID from TUserFunc where jfunctionid=61751 and juserid=1 " & _
                "insert into TUserFunc " & _
                " select 1, 61759, JOperationID from TUserFunc where jfunctionid=61751 and juserid=1 " & _
                "insert into TUserFunc " & _
                " select 1, 61760, JOperationID from TUserFunc where jfunctionid=61751 and juserid=1 " & _
                "insert into TUserFunc " & _
                " select 1, 61761, JOperationID from TUserFunc where jfunctionid=61751 and juserid=1 " & _
                "insert into TUserFunc " & _
                " select 1, 61765, JOperationID from TUserFunc where jfunctionid=61751 and juserid=1 " & _
                "insert into TUserFunc " & _
                " select 1, 61766, JOperationID from TUserFunc where jfunctionid=61751 and juserid=1 " & _
                "insert into TUserFunc " & _
                " select 1, 61767, JOperationID from TUserFunc where jfunctionid=61751 and juserid=1 " & _
                "insert into TUserFunc " & _
                " select 1, 61768, JOperationID from TUserFunc where jfunctionid=61751 and juserid=1 "
        ' Each of the nine inserts reads the TUserFunc rows of 61751 for user 1 and writes them
        ' under the new id, so user 1 gets as many operations on each page as it holds on 61751.
        PRunTransCmd(sSql)

        ' Group 1 gets the same nine function ids as user 1 above, 61761 included, each with the
        ' operations group 1 holds on 61751.
        sSql = "insert into TUserGroupFunc " & _
                " select 1, 61755, JOperationID from TUserGroupFunc where JFunctionID=61751 and JUserGroupID=1 " & _
                "insert into TUserGroupFunc " & _
                " select 1, 61757, JOperationID from TUserGroupFunc where JFunctionID=61751 and JUserGroupID=1 " & _
                "insert into TUserGroupFunc " & _
                " select 1, 61759, JOperationID from TUserGroupFunc where JFunctionID=61751 and JUserGroupID=1 " & _
                "insert into TUserGroupFunc " & _
                " select 1, 61760, JOperationID from TUserGroupFunc where JFunctionID=61751 and JUserGroupID=1 " & _
                "insert into TUserGroupFunc " & _
                " select 1, 61761, JOperationID from TUserGroupFunc where JFunctionID=61751 and JUserGroupID=1 " & _
                "insert into TUserGroupFunc " & _
                " select 1, 61765, JOperationID from TUserGroupFunc where JFunctionID=61751 and JUserGroupID=1 " & _
                "insert into TUserGroupFunc " & _
                " select 1, 61766, JOperationID from TUserGroupFunc where JFunctionID=61751 and JUserGroupID=1 " & _
                "insert into TUserGroupFunc " & _
                " select 1, 61767, JOperationID from TUserGroupFunc where JFunctionID=61751 and JUserGroupID=1 " & _
                "insert into TUserGroupFunc " & _
                " select 1, 61768, JOperationID from TUserGroupFunc where JFunctionID=61751 and JUserGroupID=1 "
        PRunTransCmd(sSql)

        '一级科目部门余额视图
        Dim dsTmp As DataSet
        ' This uses the same name check and separate drop as the other two views.
        dsTmp = Me.PSelectDSWithTrans("sysobjects", " where name = 'VAccountBalanceHist'")
        ' The drop is issued only when the lookup returns a row, so a first run on a database
        ' without the view creates it directly.
        If dsTmp.Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccountBalanceHist"
            PRunTransCmd(sSql)
        End If
        ' Balances are summed per year, month, department, account and aux dimension. JAuxiliatyID
        ' is not grouped, so rows that differ only in it are added together. JDCName is NULL for
        ' any JDCID other than 1 or -1. History rows with no TAccount match get NULL code and name
        ' but still count.
        sSql = "create view VAccountBalanceHist as " & _
                " select " & _
                "	TAccountAccHist.JYear,TAccountAccHist.JMonth,TAccountAccHist.JDeptID, " & _
                " 	TAccount.JClassID,TAccountAccHist.JAccID,TAccount.JAccCode,TAccount.JAccName, " & _
                " 	TAccount.JDCID,JDCName=case TAccount.JDCID when 1 then '借' when -1 then '贷' end, " & _
                "	JAuxDeptID,JAuxPersonID,JAuxSupClientID, " & _
                "	JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5, " & _
                " 	JYearOpenQty=sum(TAccountAccHist.JYearOpenQty),JYearOpenAmt=sum(TAccountAccHist.JYearOpenAmt), " & _
                " 	JYearDebitQty=sum(TAccountAccHist.JYearDebitQty), " & _
                "	JYearDebitAmt=sum(TAccountAccHist.JYearDebitAmt), " & _
                " 	JYearCreditQty=sum(TAccountAccHist.JYearCreditQty), " & _
                "	JYearCreditAmt=sum(TAccountAccHist.JYearCreditAmt), " & _
                " 	JOpenQty=sum(TAccountAccHist.JOpenQty), " & _
                "	JOpenAmt=sum(TAccountAccHist.JOpenAmt), " & _
                " 	JDebitQty=sum(TAccountAccHist.JDebitQty), " & _
                "	JDebitAmt=sum(TAccountAccHist.JDebitAmt), " & _
                " 	JCreditQty=sum(TAccountAccHist.JCreditQty), " & _
                "	JCreditAmt=sum(TAccountAccHist.JCreditAmt), " & _
                " 	JEndQty=sum(TAccountAccHist.JEndQty), " & _
                "	JEndAmt=sum(TAccountAccHist.JEndAmt) " & _
                " from " & _
                "	TAccountAccHist " & _
                " left " & _
                "	outer join TAccount on TAccount.JID=TAccountAccHist.JAccID " & _
                " group by TAccountAccHist.JYear,TAccountAccHist.JMonth,TAccountAccHist.JDeptID, " & _
                "	TAccount.JClassID, TAccountAccHist.JAccID,TAccount.JAccCode, " & _
                "	TAccount.JAccName,TAccount.JDCID, " & _
                "	JAuxDeptID,JAuxPersonID,JAuxSupClientID, " & _
                "	JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5 "

        ' Grouping also on TAccount.JClassID, JAccCode, JAccName and JDCID adds no further split
        ' as long as each JAccID matches at most one TAccount row. JDCName is derived from JDCID,
        ' which is in the group list. The seven new dimensions are both selected and grouped, so
        ' balances differing in them stay in separate rows.
        PRunTransCmd(sSql)

    End Sub

    ''' <summary>
    ''' Existing TBasicSort rows get NULL in the new column, since the default applies only to rows
    ''' inserted later, hence the update.
    ''' </summary>
    Private Sub PAfterCreate7_4_20071125()

        Dim sSql As String

        ' SQL Server rejects adding a column name the table already has, so this alter succeeds
        ' only on a tbasicsort without JFunctionType. The update below relies on it.
        sSql = "alter table tbasicsort add JFunctionType int default 0 "

        PRunTransCmd(sSql)

        sSql = "update tbasicsort set JFunctionType=0 where JFunctionType is null "

        PRunTransCmd(sSql)

    End Sub

#End Region

End Class
