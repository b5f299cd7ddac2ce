' Upgrades an existing database in stages: each private method builds T-SQL text and passes it to
' PRunTransCmd, one command per call, and uses PSelectDSWithTrans to probe sysobjects before
' dropping objects. The steps add columns and fill existing rows, create indexes, redefine unique
' constraints, insert configuration rows, and drop and recreate reporting views. Each method keeps
' no state beyond its local SQL string. The index creations, the TInDeAcc insert, the view drops
' and the TMultiUnit constraint drop check for the object first. The column additions and the
' other inserts do not, so SQL Server rejects a repeated column addition, and a repeated insert
' succeeds unless a key on its table rejects it.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports SystemShare

Partial Public Class AccountSet
#Region "项目属性"

    ''' <summary>
    ''' 表结构升级程序
    ''' </summary>
    ''' <remarks>只能用在初始化程序等一些非用户手工操作的地方</remarks>
    Private Sub PAfterCreate2008_0_20080808()
        Dim sqlstring As String = Nothing

        ' DEFAULT 0 covers only rows inserted later. Existing rows receive NULL in the new column
        ' because the ALTER has no WITH VALUES, and that is why the UPDATE below follows.
        sqlstring = "ALTER TABLE TBodyLocation add JExactQty int default 0 "
        PRunTransCmd(sqlstring)
        sqlstring = "ALTER TABLE TBodyLocation add JPrintSumPerPage int default 0"
        PRunTransCmd(sqlstring)
        sqlstring = "ALTER TABLE TBodyLocation add JPrintAllTotal int default 0"
        PRunTransCmd(sqlstring)
        ' This UPDATE is sent as its own command after the ALTERs because SQL Server compiles a
        ' whole batch before running it, so an UPDATE that names a column added in the same batch
        ' fails. Existing rows end with JExactQty 0 and both print columns 1, while rows inserted
        ' later get 0 in all three from the defaults.
        sqlstring = " update TBodyLocation set JExactQty=0,JPrintSumPerPage=1,JPrintAllTotal=1"
        PRunTransCmd(sqlstring)
        '调整VAuxRelation1
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxRelation1'").Tables(0).Rows.Count > 0 Then
            ' CREATE VIEW fails when the name already exists, so a view found in sysobjects is
            ' dropped first. The probe counts the rows in the first table of the returned DataSet.
            sqlstring = " Drop View VAuxRelation1"
            PRunTransCmd(sqlstring)
        End If
        ' CREATE VIEW must be the only statement in its batch, so it is sent alone. The inner
        ' union turns each TAuxRelationManual row into at most two rows, one for each nonzero
        ' attribute slot: JClassID 1 with function 30020 for JAuxAttID1, and JClassID 2 with
        ' function 30040 for JAuxAttID2. A row with JAuxAttID1=5 and JAuxAttID2=0 yields only the
        ' class-1 row. The left joins keep rows that have no attribute or ordering match, and
        ' isnull supplies '' or 0 for them.
        sqlstring = " create view VAuxRelation1 " & _
          " as select " & _
          " TmpAuxRelation.JClassID, " & _
          " TmpAuxRelation.JGoodsID, " & _
          " TGoods.JAuxClassID2, " & _
          " TmpAuxRelation.JAuxAttID, " & _
          " JAuxAttCode=isnull(TGoodsAuxAtt.JClassCode,''), " & _
          " JAuxAttName=isnull(TGoodsAuxAtt.JClassName,''), " & _
          " JAttOrderID=isnull(TGoodsAuxAtt.JAttOrderID,0), " & _
          " TmpAuxRelation.JFunctionID,JOrderID=isnull(TClassRelation.JOrderID,0) " & _
          " from " & _
          " (select distinct JClassID=1,JGoodsID,JAuxAttID=JAuxAttID1,JFunctionID=30020 from TAuxRelationManual " & _
          " where JAuxAttID1>0 " & _
          " union all " & _
          " select distinct JClassID=2,JGoodsID,JAuxAttID=JAuxAttID2,JFunctionID=30040 from TAuxRelationManual " & _
          " where JAuxAttID2>0) as TmpAuxRelation " & _
          " left outer join TGoodsAuxAtt on TGoodsAuxAtt.JID=TmpAuxRelation.JAuxAttID  " & _
          " left outer join TGoods on TGoods.JID=TmpAuxRelation.JGoodsID  " & _
          " left outer join TClassRelation on TClassRelation.JClassID=TGoods.JAuxClassID2 and " & _
          " TClassRelation.JBasicID=TmpAuxRelation.JAuxAttID "
        PRunTransCmd(sqlstring)
    End Sub

    Private Sub PAfterCreate2008_0_20080812()
        Dim sql As String = ""

        ' The sysindexes check skips creation when an index of that name already exists, so this
        ' statement can run again without error.
        sql = "if not exists (select * from sysindexes where name = 'TAccBill_JBillDate') CREATE INDEX TAccBill_JBillDate ON TAccBill (JBillDate)"
        PRunTransCmd(sql)

        sql = "if not exists (select * from sysindexes where name = 'TAccGrid_JBillID') CREATE INDEX TAccGrid_JBillID ON TAccGrid (JBillID)"
        PRunTransCmd(sql)

        sql = "ALTER TABLE TBodyLocation add JExactPrice int default 0"
        PRunTransCmd(sql)
        ' This fills the existing rows, which the DEFAULT on the added column leaves NULL.
        sql = "Update TBodyLocation set JExactPrice=0 "
        PRunTransCmd(sql)
    End Sub

    Private Sub PAfterCreate2008_0_20080815()
        Dim sql As String = ""

        ' These are three positional INSERTs in one batch, so each VALUES list must match its
        ' table's column order.
        sql = " insert into tuserfunc values(1,80109,35010) " & _
            " insert into tusergroupfunc values(1,80109,35010) " & _
            " insert into tusergroupfunc values(2,80109,35010)"
        PRunTransCmd(sql)
        ' This renames the bill-info entries with JID 1103 and 1203, and both UPDATEs travel in
        ' one batch.
        sql = "update tbillinfo set JName='调拨收货单' where jid=1103 " & _
         "update tbillinfo set JName='调拨送货单' where jid=1203 "
        PRunTransCmd(sql)
        ' The constraint is dropped and recreated in one batch so that its unique key spans
        ' JSupClientID, JGoodsID, JOperType, JYear, JMonth and JDeptID. The DROP raises an error
        ' if the constraint is absent, and the ADD fails if existing rows already repeat that
        ' combination.
        sql = "alter table TLoanConsAccHist " & _
         " drop constraint YMSupGoodsOperID " & _
         "Alter Table TLoanConsAccHist " & _
         " Add CONSTRAINT   YMSupGoodsOperID unique (JSupClientID,JGoodsID,JOperType,JYear,JMonth,JDeptID)"
        PRunTransCmd(sql)

        ' This applies the same redefinition to TLoanConsAcc, whose key has no year or month and
        ' becomes JSupClientID, JGoodsID, JOperType and JDeptID.
        sql = "alter table TLoanConsAcc " & _
             " drop constraint SupGoodsOperID  " & _
             " Alter Table TLoanConsAcc " & _
             " Add CONSTRAINT  SupGoodsOperID unique (JSupClientID,JGoodsID,JOperType,JDeptID)"
        PRunTransCmd(sql)

        ' The check on serial number 3542 means a repeat run inserts nothing. The name text starts
        ' with four ASCII spaces followed by two U+3000 ideographic spaces built with ChrW, then
        ' the label.
        sql = "if not exists(select * from TInDeAcc where jserialnumber=3542) " & _
            " insert into TInDeAcc values(62000,3542,'    " & ChrW(&H3000) & ChrW(&H3000) & "变价调拨收入','','')"
        PRunTransCmd(sql)

    End Sub

    Private Sub PAfterCreate2008_0_20080901()
        Dim sql As String = ""

        '调整VAuxGoodsIOSList
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxGoodsIOSList'").Tables(0).Rows.Count > 0 Then
            sql = " Drop View VAuxGoodsIOSList"
            PRunTransCmd(sql)
        End If
        ' This rebuilds the stock movement list from three UNION ALL branches. The first branch
        ' takes stock bills in the inbound or outbound type lists and strips tax: a price of 117
        ' with JTaxRate 0.17 and JDiscRate 1 gives 100. When auxiliary rows exist, the line amount
        ' is prorated by their quantity: amount 117, tax 0.17, line quantity 10 and auxiliary
        ' quantity 4 give round(100/10*4,2)=40.00, and a zero line quantity gives 0. Type 1401
        ' appears only in the amount list, so it contributes an amount without quantity or price.
        sql = " create VIEW VAuxGoodsIOSList " & _
         " as select TAuxGoodsIOSList.JID,TAuxGoodsIOSList.JBillDate,TAuxGoodsIOSList.JBillCode, " & _
         " TAuxGoodsIOSList.JBillType,TAuxGoodsIOSList.JDeptID,TAuxGoodsIOSList.JStockID, " & _
         " TGoods.JClassID,TAuxGoodsIOSList.JGoodsID,TAuxGoodsIOSList.JAuxAttID1, " & _
         " TAuxGoodsIOSList.JAuxAttID2,TAuxGoodsIOSList.JCurrentInQty, " & _
         " TAuxGoodsIOSList.JCurrentInPrice,TAuxGoodsIOSList.JCurrentInAmt, " & _
         " TAuxGoodsIOSList.JCurrentOutQty,TAuxGoodsIOSList.JCurrentOutPrice, " & _
         " TAuxGoodsIOSList.JCurrentOutAmt,TAuxGoodsIOSList.JUseID,TAuxGoodsIOSList.JChkrID, " & _
         " JSummary='['+case TAuxGoodsIOSList.JBillType when 1207 then '零售单据' when 1107 then '转仓单' when 1116 then '变价调拨单' " & _
         "  else TBillInfo.JName end+']'+case TAuxGoodsIOSList.JSupClientID when 0 then '' " & _
         " else (case when TAuxGoodsIOSList.JBillType in (1106,1206) then TDepartment.JClassName " & _
         "  else TSupClient.JSupClientName end) end,TAuxGoodsIOSList.JSupClientID " & _
         " from " & _
         " (select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode," & _
         " TStockIOBill.JBillType,TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOGrid.JGoodsID, " & _
         " JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0), " & _
         " JCurrentInQty=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106) " & _
         "  then case when isnull(TStockIOGridAux.JGoodsID,0)>0 then TStockIOGridAux.JAuxQty " & _
         "  else TStockIOGrid.JGridQty end else 0.0 end, " & _
         " JCurrentInPrice=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106) " & _
     "  then TStockIOGrid.JGridPrice/(1+TStockIOGrid.JTaxRate)*TStockIOGrid.JDiscRate else 0.0 end, " & _
         " JCurrentInAmt=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106,1401) " & _
         "  then case when isnull(TStockIOGridAux.JGoodsID,0)>0 " & _
         "  then case TStockIOGrid.JGridQty when 0 then 0 " & _
         "  else round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate)/TStockIOGrid.JGridQty " & _
         " *TStockIOGridAux.JAuxQty,2) end " & _
         "  else round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2) end else 0.0 end, " & _
         " JCurrentOutQty=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,1201,1206,1216) " & _
         "  then case when isnull(TStockIOGridAux.JGoodsID,0)>0 " & _
         "  then TStockIOGridAux.JAuxQty else TStockIOGrid.JGridQty end else 0.0 end, " & _
         " JCurrentOutPrice=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,1201,1206,1216) " & _
         "  then TStockIOGrid.JGridPrice/(1+TStockIOGrid.JTaxRate) " & _
         " *TStockIOGrid.JDiscRate else 0.0 end, " & _
         " JCurrentOutAmt=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199, " & _
         " 1201,1206,1216) then case when isnull(TStockIOGridAux.JGoodsID,0)>0 " & _
         " then case TStockIOGrid.JGridQty when 0 then 0 " & _
         "  else round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate)/TStockIOGrid.JGridQty " & _
         " *TStockIOGridAux.JAuxQty,2) end " & _
         "  else round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2) end else 0.0 end,  " & _
         " JUseID=TStockIOBill.JInputrID,TStockIOBill.JChkrID,  " & _
         " JSupClientID=case when TStockIOBill.JBillType in (1106,1206) then TStockIOBill.JSecondDeptID  " & _
    "  else TStockIOBill.JSupClientID end  " & _
        " from TStockIOBill  " & _
    " left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
    " left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID  " & _
    " and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID  " & _
    " where TStockIOBill.JUseID>=0 and (TStockIOBill.JBillType in (1102,1104,1106,1401,1108,1202,  " & _
    "        1203,1204,1205,1206,1208,1216) or (TStockIOBill.JBillType in (1101,1299,1199,1201)  " & _
    "       and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))  " & _
    " and TStockIOBill.JPurchSaleMethod not in (4002,5002)  " & _
    " union all  " & _
    " select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode, " & _
    " JBillType=case TStockIOBill.JBillType when 1205 then 1107 when 1216 then 1116 else TStockIOBill.JBillType end, " & _
            "  JDeptID=case TStockIOBill.JBillType when 1103   " & _
            "      then TStockIOBill.JDeptID else TStockIOBill.JSecondDeptID end, " & _
    " JStockID=case  TStockIOBill.JBillType when 1103 then TStockIOBill.JStockID   " & _
     "         else TStockIOBill.JMoveInStockID end,TStockIOGrid.JGoodsID, " & _
    " JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0), " & _
    " JCurrentInQty=case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty   " & _
            "  else TStockIOGridAux.JAuxQty end, " & _
    " JCurrentInPrice=case  TStockIOBill.JBillType when 1216 then TStockIOGrid.JGridPrice else isnull(VSaleCostPrice.JCostPrice,0) end, " & _
    " JCurrentInAmt=case  TStockIOBill.JBillType when 1216 then TStockIOGrid.JGridAmt else round(case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty   " & _
            "  else TStockIOGridAux.JAuxQty end*isnull(VSaleCostPrice.JCostPrice,0),2) end, " & _
    " JCurrentOutQty=0.0,   " & _
    " JCurrentOutPrice=0.0,JCurrentOutAmt=0.0,JUseID=TStockIOBill.JInputrID,TStockIOBill.JChkrID,  " & _
    " TStockIOBill.JSupClientID  " & _
    " from TStockIOBill  " & _
    " left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
    " left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID  " & _
    " and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID  " & _
    " left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)  " & _
    " and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate)  " & _
    " and VSaleCostPrice.JDeptID=case TStockIOBill.JBillType when 1103   " & _
    "         then TStockIOBill.JSecondDeptID else TStockIOBill.JDeptID end  " & _
    " and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID  " & _
    " where TStockIOBill.JUseID>=0 and JBillType in (1103,1205,1216)  " & _
    " union all  " & _
    " select JID=0,JBillDate=convert(char(20),JBillDate,120),JBillCode='', " & _
    " JBillType=1207,JDeptID,JStockID,JGoodsID,JAuxAttID1,JAuxAttID2,JCurrentInQty=0.0,  " & _
    " JCurrentInPrice=0.0,JCurrentInAmt=0.0,JCurrentOutQty=sum(JGridQty),  " & _
    " JCurrentOutPrice=case sum(JGridQty) when 0 then 0 else sum(JGridAmt)/sum(JGridQty) end,  " & _
    " JCurrentOutAmt=sum(JGridAmt),JUseID=0,JChkrID=0,JSupClientID=0  " & _
    " from VPosBillList  " & _
    " group by convert(char(20),JBillDate,120),  " & _
    " JDeptID,JStockID,JGoodsID,JAuxAttID1,JAuxAttID2)  " & _
    " as TAuxGoodsIOSList  " & _
    " left outer join TGoods on TGoods.JID=TAuxGoodsIOSList.JGoodsID  " & _
    " left outer join TBillInfo on TAuxGoodsIOSList.JBillType=TBillInfo.JID  " & _
    " left outer join TSupClient on TSupClient.JID=TAuxGoodsIOSList.JSupClientID  " & _
    " left outer join TDepartment on TDepartment.JID=TAuxGoodsIOSList.JSupClientID  " & _
    " where TGoods.JMainProductsMark between 0 and 9 "
        ' In the first branch, types 1101, 1299, 1199 and 1201 count only for departments whose
        ' TDeptPara 7007 value is 0, and for 1106 and 1206 the counterparty comes from
        ' JSecondDeptID and is named from TDepartment. The second branch adds the receiving side
        ' of 1103, 1205 and 1216, priced at that month's VSaleCostPrice except 1216. The third
        ' branch totals VPosBillList sales as type 1207 per timestamp to the second, with price
        ' equal to total amount over total quantity. The JMainProductsMark filter also drops rows
        ' with no TGoods match, because NULL fails BETWEEN.
        PRunTransCmd(sql)
    End Sub

    Private Sub PAfterCreate2008_1_20080916()
        Dim sql As String = ""
        '2008-10-10 09:13:30
        Dim ds As DataSet = PSelectDSWithTrans("sysobjects", " where name like 'UQ__TMultiUnit__%'")
        ' An unnamed unique constraint gets a generated name in SQL Server, so the name is found
        ' by pattern and the first match is read. When nothing matches, no drop is issued.
        If Not ds Is Nothing Then
            Dim b As Boolean
            b = ds.Tables(0).Rows.Count > 0
            If b Then
                Dim constraintName As String

                constraintName = CStr(ds.Tables(0).Rows(0).Item("name"))
                ' The IF EXISTS repeats the probe on the server before the found name is appended
                ' to the DROP CONSTRAINT.
                sql = " if Exists (select * from sysobjects where name like 'UQ__TMultiUnit__%') alter table tmultiunit drop constraint " & constraintName

                PRunTransCmd(sql)
            End If
        End If

        PRunTransCmd(sql)
        sql = "if not exists (select * from sysindexes where name = 'TMultiUnit_JBarCode') " & _
             " Create Index TMultiUnit_JBarCode on TMultiUnit (JBarCode) "
        PRunTransCmd(sql)

        ' decimal(18,6) keeps six decimal places, and every existing row starts with a copy of
        ' JPromoSalePrice.
        sql = "alter Table TClientPromoSale add JPromoSaleTaxPrice decimal(18,6) "
        PRunTransCmd(sql)
        sql = "update TClientPromoSale set JPromoSaleTaxPrice=JPromoSalePrice "
        PRunTransCmd(sql)
        ' This adds the column that the topbottom rows inserted below refer to by the name
        ' JReceiveDaten.
        sql = "alter Table TOrderBill add  JReceiveDaten smalldatetime  "
        PRunTransCmd(sql)
        ' Scaling by four leaves gaps between existing values. For example, 17 and 18 become 68
        ' and 72, so the inserted value 70 falls between them.
        sql = "update tbodycol set JNamenumber=JNamenumber*4 where jfunctionid=61301 "
        PRunTransCmd(sql)

        ' These are positional inserts of nine values each, so they rely on TBodyCol having
        ' exactly that column order.
        sql = "insert into TBodyCol values(61301,70,'JHandleName','经办人','',20,1,1,0) " & _
            "insert into TBodyCol values(61301,158,'JGridPrice','单价','',20,1,1,0) " & _
            "insert into TBodyCol values(61301,170,'JGridAmt','订货金额','',20,1,1,0) " & _
            "insert into TBodyCol values(61301,184,'JCarryOut1Amt','完成金额','',20,1,1,0) " & _
            "insert into TBodyCol values(61301,204,'JBalanceAmt','未完成金额','',20,1,1,0) "

        PRunTransCmd(sql)
        ' This repeats the scaling and the same five inserts for function 61302.
        sql = "update tbodycol set JNamenumber=JNamenumber*4 where jfunctionid=61302 "
        PRunTransCmd(sql)
        sql = "insert into TBodyCol values(61302,70,'JHandleName','经办人','',20,1,1,0) " & _
            "insert into TBodyCol values(61302,158,'JGridPrice','单价','',20,1,1,0) " & _
            "insert into TBodyCol values(61302,170,'JGridAmt','订货金额','',20,1,1,0) " & _
            "insert into TBodyCol values(61302,184,'JCarryOut1Amt','完成金额','',20,1,1,0) " & _
            "insert into TBodyCol values(61302,204,'JBalanceAmt','未完成金额','',20,1,1,0) "

        PRunTransCmd(sql)
        ' This binds a label to the field JReceiveDaten for the entry keyed 1101, and the value
        ' after the key is 85.
        sql = "insert into topbottom values(1101,85,'付款日期','付款日期：',135,21,0,0,'JReceiveDaten') "
        PRunTransCmd(sql)
        ' Two more entries, keyed 1301 and 1302, bind the same field with different label texts.
        sql = "insert into topbottom values(1301,50,'付款日期','付款日期：',135,21,0,0,'JReceiveDaten') " & _
            "insert into topbottom values(1302,65,'收款日期','收款日期：',135,21,0,0,'JReceiveDaten') "
        PRunTransCmd(sql)
        sql = "alter table TMultiUnit add JDefaultUnit  int default 0"
        PRunTransCmd(sql)
        ' Existing rows get 0 explicitly because the default covers only later inserts.
        sql = "update TMultiUnit set JDefaultUnit=0 "
        PRunTransCmd(sql)

        Dim b1 As Boolean
        ' This follows the same drop-before-create pattern as the other views, with the probe
        ' result held in a Boolean.
        b1 = PSelectDSWithTrans("sysobjects", " where name = 'VSOrderCarryOutStatus'").Tables(0).Rows.Count > 0
        If b1 Then
            sql = " Drop VIEW VSOrderCarryOutStatus"
            PRunTransCmd(sql)
        End If
        ' Sale orders of type 1302 whose JUseID is not -1 are summed per order and goods. They are
        ' matched with type-1201 stock bills that point back to the order through JUseID with
        ' JUseBillType 1302. Unit price is amount over quantity, rounded to six places. An order
        ' of 10 for 250 with 4 delivered gives price 25, JCarryOut1Amt 100, JBalanceQty 6,
        ' JBalanceAmt 150 and JCarryOutID 0. Delivering 12 gives balances of -2 and -50 and
        ' JCarryOutID 1.
        sql = "create VIEW VSOrderCarryOutStatus " & _
    " 	as select VSaleOrderBill.JID,VSaleOrderBill.JBillType,VSaleOrderBill.JBillDate, " & _
    " 	VSaleOrderBill.JBillCode,VSaleOrderBill.JDeptID,JDeptCode=isnull(TDepartment.JClassCode,''), " & _
    " 	JDeptName=isnull(TDepartment.JClassName,''),VSaleOrderBill.JStockID,  " & _
    "         JStockCode=TStock.JClassCode,JStockName=TStock.JClassName,VSaleOrderBill.JHandleID, " & _
    "         JHandleName=isnull(TEmployee.JEmpName,''), " & _
    " 	VSaleOrderBill.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''),  " & _
    " 	JSupClientName=isnull(TSupClient.JSupClientName,''),JUseBillType=isnull(VSaleBill.JBillType,0), " & _
    " 	TGoods.JClassID,VSaleOrderBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, " & _
    " 	TGoods.JModel,TGoods.JUnit, " & _
    "         VSaleOrderBill.JGridQty, " & _
    "         JGridPrice=case VSaleOrderBill.JGridQty when 0 then 0 else round(VSaleOrderBill.JGridAmt/VSaleOrderBill.JGridQty,6) end, " & _
    "         VSaleOrderBill.JGridAmt, " & _
    "         JCarryOutQty=isnull(VSaleBill.JGridQty,0.0), " & _
    " 	JCarryOut1Amt= isnull(VSaleBill.JGridQty,0.0) * isnull(case VSaleOrderBill.JGridQty when 0 then 0 else round(VSaleOrderBill.JGridAmt/VSaleOrderBill.JGridQty,6) end,0),  " & _
    "         JBalanceQty=VSaleOrderBill.JGridQty-isnull(VSaleBill.JGridQty,0.0), " & _
    "         JBalanceAmt= VSaleOrderBill.JGridAmt-isnull(VSaleBill.JGridQty,0.0) * isnull(case VSaleOrderBill.JGridQty when 0 then 0 else round(VSaleOrderBill.JGridAmt/VSaleOrderBill.JGridQty,6) end,0), " & _
    "         JCarryOutID=case when VSaleOrderBill.JGridQty>isnull(VSaleBill.JGridQty,0) then 0 else 1 end, " & _
    " 	JCarryOutStatus=case when VSaleOrderBill.JGridQty>isnull(VSaleBill.JGridQty,0) then '未完成' else '完成' end, " & _
    " 	JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 end " & _
    " 	from   " & _
    " 	(select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate, " & _
    " 	TOrderBill.JBillCode,TOrderBill.JDeptID,TOrderBill.JStockID,JHandleID,TOrderBill.JSupClientID, " & _
    " 	TOrderGrid.JGoodsID,JGridQty=sum(TOrderGrid.JGridQty),JGridAmt=sum(TOrderGrid.JGridAmt) " & _
    " 	from TOrderBill   " & _
    " 	left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID  " & _
    " 	where TOrderBill.JBillType=1302 and TOrderBill.JUseID<>-1  " & _
    " 	group by TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode,  " & _
    " 	TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JHandleID,TOrderBill.JSupClientID,TOrderGrid.JGoodsID) " & _
    " 	as VSaleOrderBill  " & _
    " 	left outer join   " & _
    " 	(select TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID,  " & _
    " 	JGridQty=sum(TStockIOGrid.JGridQty)  " & _
    " 	from TStockIOBill   " & _
    " 	left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
    " 	where TStockIOBill.JBillType = 1201 and TStockIOBill.JUseBillType=1302 and TStockIOBill.JUseID>0  " & _
    " 	group by TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID) " & _
    "     as VSaleBill " & _
    "     on VSaleBill.JUseID=VSaleOrderBill.JID and VSaleBill.JGoodsID=VSaleOrderBill.JGoodsID  " & _
    "     left outer join TDepartment on TDepartment.JID=VSaleOrderBill.JDeptID " & _
    "     left outer join TSupClient on TSupClient.JID=VSaleOrderBill.JSupClientID " & _
    "     left outer join TGoods on TGoods.JID=VSaleOrderBill.JGoodsID " & _
    "	left outer join TStock on TStock.JID=VSaleOrderBill.JStockID " & _
    " 	left outer join TEmployee on TEmployee.JID=VSaleOrderBill.JHandleID " & _
    " "
        ' An order line with no matching delivery gets a delivered quantity of 0 through isnull,
        ' so its balance equals the full order.
        PRunTransCmd(sql)
    End Sub

    Private Sub PAfterCreate2008_1_20080917()
        Dim sql As String = ""

        '2008-9-17 下午 10:42:54 
    End Sub

    '2008-9-18 下午 08:20:05 

    Private Sub PAfterCreate2008_1_20080918()
        Dim sql As String = ""


    End Sub

#End Region


End Class
