' Upgrades an existing account-set database in place by altering tables, backfilling columns,
' inserting configuration and permission rows, and creating or redefining reporting views. Each
' private sub builds one SQL statement at a time in ls_sql and passes it to PRunTransCmd before
' building the next. Within a sub the order matters, because later statements reference columns or
' rows that earlier ones add. None of the statements checks whether its change is already present,
' so whatever calls these subs has to run each one only once per database.
Option Strict Off
Imports System.Data.SqlClient

Partial Public Class AccountSet


#Region "帐套数据库更新"

    ''' <summary>
    ''' 20100915:1、20100927 增加TPosBill表和TPosBillHist表的JCustomBillCode字段
    ''' </summary>
    Private Sub PAfterCreate2010_9_20100915()
        ' Adds JCustomBillCode to both the current and the history POS bill tables, then fills it
        ' from JSequenceID so existing bills get a usable custom code.
        Dim ls_sql As String = ""

        ' The column is added nullable with a default of empty string; in SQL Server that default
        ' applies only to rows inserted later, so rows already in the table start out NULL.
        ls_sql = "alter table tPosBill add JCustomBillCode varchar(100) default '' "
        PRunTransCmd(ls_sql)

        ' Must run after the alter above, since it references the new column; it overwrites the
        ' NULL left in every existing row, e.g. a bill with JSequenceID 1024 ends up with
        ' JCustomBillCode '1024' through implicit conversion to varchar.
        ls_sql = "update tPosBill set JCustomBillCode=JSequenceID "
        PRunTransCmd(ls_sql)

        ' The history table gets the same column and backfill so both tables expose the same
        ' JCustomBillCode field.
        ls_sql = "alter table tPosBillHist add JCustomBillCode varchar(100) default '' "
        PRunTransCmd(ls_sql)
        ls_sql = "update tPosBillHist set JCustomBillCode=JSequenceID "
        PRunTransCmd(ls_sql)
    End Sub

    Private Sub PAfterCreate2010_9_20100925()
        ' Registers function 31301, grants it, rebuilds several reporting views and adds
        ' display-column rows; the grants must follow the TopBottom insert only in sequence, not
        ' by dependency.
        Dim ls_sql As String = ""

        ' Positional insert with no column list, so the nine values must match TopBottom's column
        ' order exactly.
        ls_sql = "insert into TopBottom values(1301,111,'审核人','审核人',40,122,0,0,'') "
        PRunTransCmd(ls_sql)
        ' Copies user 1's operation rows for function 30094 as rows for 31301, one per operation;
        ' if user 1 has operations 5 and 7 on 30094, rows (1,31301,5) and (1,31301,7) are added.
        ' Column order of tuserfunc must be user, function, operation for the select to line up.
        ls_sql = "insert into tuserfunc select Juserid,Jfunctionid=31301,joperationid from  tuserfunc where juserid=1 and jfunctionid=30094 "
        PRunTransCmd(ls_sql)
        ' Same copy for user group 1, so the group gets exactly the operations it already had on
        ' 30094.
        ls_sql = "insert into tusergroupfunc select Jusergroupid,Jfunctionid=31301,joperationid from  tusergroupfunc where Jusergroupid=1 and jfunctionid=30094 "
        PRunTransCmd(ls_sql)

        ' Unions stock IO bill lines of types 1201 and 1199 with lines from the current and
        ' history POS tables, then keeps only goods whose TGoods.JSupClientID is nonzero. For
        ' stock bills the quantity is the aux quantity when an aux row matches, otherwise
        ' JGridQty, and is multiplied by JTransRate only when JMultiUnitID is positive: no aux
        ' row, JGridQty 3, JTransRate 12 gives 36. POS rows take JDeptID from their stock's
        ' department. Missing aux attributes become ID 0 and name ''.
        ls_sql = "create View VSalePOSAll  as  select JBillDate,JDeptID,JGoodsID,JPointSalePrice,JAuxAttID1,JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''), JAuxAttID2,JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''),JStockQty,JGoodsCode,JGoodsName,JSupClientID from ( select JBillDate,b.JDeptID,g.JGoodsID, JAuxAttID1=isnull(x.JAuxAttID1,0),JAuxAttID2=isnull(x.JAuxAttID2,0),       JStockQty= case when JMultiUnitID>0 then case isnull(x.JGoodsID,0)      when 0 then g.JGridQty else isnull(x.JAuxQty,0) end * JTransRate else case isnull(x.JGoodsID,0)      when 0 then g.JGridQty else isnull(x.JAuxQty,0) end  end     from TStockIOBill  b      left outer join TStockIOGrid g on g.JBillID=b.JID       left outer join TStockIOGridAux x on x.JBillID=b.JID and x.JGoodsID=g.JGoodsID       where b.JUseID>=0 and b.JBillType in (1201,1199)     union all  select JBillDate,JDeptID,JGoodsID,JAuxAttID1,JAuxAttID2,JStockQty from  ( select JBillDate,JStockID,JGoodsID,JAuxAttID1,JAuxAttID2,JStockQty=JGridQty from TPosBill left outer join TPosGrid on TPosBill.JID=TPosGrid.JBillID union all  select JBillDate,JStockID,JGoodsID,JAuxAttID1,JAuxAttID2,JStockQty=JGridQty from TPosBillHist left outer join TPosGridHist on TPosBillHist.JBillID=TPosGridHist.JBillID ) a  left outer join TStock on TStock.JID= JStockID     ) as c  left outer join TGoods on JGoodsID=TGoods.JID left outer join TGoodsAuxAtt as TGoodsAuxAtt1  on TGoodsAuxAtt1.JID=JAuxAttID1  left outer join TGoodsAuxAtt as TGoodsAuxAtt2  on TGoodsAuxAtt2.JID=JAuxAttID2 where JSupClientID<>0 "
        PRunTransCmd(ls_sql)


        ' Builds a ledger of receivable and payable movements as one union, then adds department,
        ' counterpart and summary text. Every branch must produce the same fourteen columns in the
        ' same order, JID through JCurrentOutAmt, for the union to compile. JBalanceAmt is always
        ' 0.0 here; the view does not compute a running balance. JSummary is '[bill name]'
        ' (defaulting to the literal when TBillInfo has no row) plus '[client]' and '[employee]'
        ' only when those joins match, because concatenating NULL gives NULL and isnull turns it
        ' into ''.
        ls_sql = "alter  View VAccPayRecList  " & _
                            "                            as select   " & _
                            "                            TAccRecList.JID,  " & _
                            "                           TAccRecList.JBillType,  " & _
                            "                              TAccRecList.JSecondDeptID,TAccRecList.JBillDate,TAccRecList.JBillCode,JCustomBillCode, " & _
                            "                    TAccRecList.JDeptID,   " & _
                            "                      JDeptCode=TDepartMent.JClassCode,   " & _
                            "                        JDeptName=TDepartMent.JClassName,  " & _
                            "                      TAccRecList.JSupClientID,   " & _
                            "                       JSupClientCode=isnull(TSupClient2.JSupClientCode,''),  " & _
                            "                      JSupClientName=isnull(TSupClient2.JSupClientName,''),  " & _
                            "                            JMemo=TAccRecList.JMemo, JMemo2,  " & _
                            "                         JSummary='['+isnull(TBillInfo.JName,'零售单据')+']'+isnull('['+TSupClient.JSupClientName+']','')  " & _
                            "                            +isnull('['+TEmployee.JEmpName+']','')+TAccRecList.JMemo,  " & _
                            "                            TAccRecList.JCurrentInAmt,TAccRecList.JCurrentOutAmt,JBalanceAmt=0.0  " & _
                            "                      from   " & _
                            "                               (select JID,JDeptID,JSupClientID=case when TStockIOBill.JBillType in (1106,1206) then 0 else JSupClientID end,  " & _
                            "          JSecondDeptID=case when TStockIOBill.JBillType in (1106,1206) then JSecondDeptID else 0 end,JBillDate,JBillCode,JCustomBillCode,TStockIOBill.JBillType,  " & _
                            "                                JHandleID,JClientID=JTransportID,JMemo,JMemo2=JClientAddr,  " & _
                            "                              JCurrentInAmt=case TStockIOBill.JBillType when 1106 then -JBillAmt else JBillAmt end,  " & _
                            "                              JCurrentOutAmt=case TStockIOBill.JBillType when 1106 then -JEscrowAmt  " & _
                            "                                                                        when 1201 then isnull(TPreCollect.JPreCollectAmt,0)+ JEscrowAmt  " & _
                            "                                                                else JEscrowAmt end   " & _
                            "                                   from TStockIOBill    " & _
                            "                    left outer join  " & _
                            "                       (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect group by JBillID,JBillType)  " & _
                            "                         as TPreCollect  " & _
                            "            on TStockIOBill.JID =TPreCollect.JBillID and TStockIOBill.JBillType =TPreCollect.JBillType   " & _
                            "                          where JUseID>=0 and TStockIOBill.JBillType in (1101,1299,1106,1109,1201,1199,1206,1209) " & _
                            "                        union all  " & _
                            "                               select JID,JDeptID,JSupClientID=JTransportID,JSecondDeptID,JBillDate,JBillCode,JCustomBillCode,  " & _
                            "                               JBillType,JHandleID,JClientID=JSupClientID,JMemo,JMemo2=JClientAddr,  " & _
                            "                                  JCurrentInAmt=case  when JBillType in (1101,1299) then JExpensesAmt  " & _
                            "                                     when JBillType in (1201,1199,1206) then JEscrowAmt  " & _
                            "                                     when JBillType in (1106) then -JEscrowAmt end,  " & _
                            "                JCurrentOutAmt=0.0  " & _
                            "                              from TStockIOBill  " & _
                            "                                where JUseID>=0 and JBillType in (1101,1299,1106,1201,1199,1206) and JTransportID>0  " & _
                            "                         union all  " & _
                            "                               select JID,JDeptID,JSupClientID,JSecondDeptID=0,JBillDate,JBillCode,JCustomBillCode,JBillType,JHandleID,  " & _
                            "                               JClientID=0,JMemo,JMemo2='',JCurrentInAmt=JBillAmt,JCurrentOutAmt=0.0  " & _
                            "                                from TAdjBill  " & _
                            "                                where JUseID>=0 and JBillType in (1404,1402)  " & _
                            "                          union all  " & _
                            "                               select JID=0,TStock.JDeptID,TPosBill.JSupClientID,JSecondDeptID=0,TPosBill.JBillDate,  " & _
                            "                               JBillCode=cast(TPosBill.JSequenceID as varchar(20)),JCustomBillCode='',JBillType=1207,TPosBill.JHandleID,  " & _
                            "                               JClientID=0,TPosBill.JMemo,JMemo2='',JCurrentInAmt=TPosBill.JBillAmt,JCurrentOutAmt=0.0  " & _
                            "                                from TPosBill  " & _
                            "                            left outer join TStock on TStock.JID=TPosBill.JStockID  " & _
                            "                              where TPosBill.JSupClientID>0  " & _
                            "                         union all  " & _
                            "                               select JID=0,TStock.JDeptID,TPosBillHist.JSupClientID,JSecondDeptID=0,TPosBillHist.JBillDate,  " & _
                            "                               JBillCode=cast(TPosBillHist.JSequenceID as varchar(20)),JCustomBillCode='',JBillType=1207,TPosBillHist.JHandleID,  " & _
                            "                               JClientID=0,TPosBillHist.JMemo,JMemo2='',JCurrentInAmt=TPosBillHist.JBillAmt,JCurrentOutAmt=0.0  " & _
                            "                                 from TPosBillHist  " & _
                            "                                left outer join TStock on TStock.JID=TPosBillHist.JStockID  " & _
                            "                                where TPosBillHist.JSupClientID>0  " & _
                            "                          union all  " & _
                            "                               select JID,JDeptID,JSupClientID=case when JBillType in (1507,1508) then 0 else JSupClientID end,  " & _
                            "                                JSecondDeptID=case when JBillType in (1507,1508) then JSupClientID else 0 end,  " & _
                            "                  JBillDate,JBillCode,JCustomBillCode='',JBillType,JHandleID,JClientID=0,JMemo,JMemo2='', " & _
                            "               JCurrentInAmt=0.0,  " & _
                            "                                JCurrentOutAmt=case when JBillType =1507 then -JBillAmt  " & _
                            "                                      else JBillAmt end  " & _
                            "                                from TPayCollectBill  " & _
                            "                               where JUseID>=0 and JBillType in (1501,1502,1507,1508)  " & _
                            "                    union all  " & _
                            "                               select torderbill.JID,JDeptID,JSupClientID,JSecondDeptID =0,JBillDate,JBillCode,JCustomBillCode='',torderbill.JBillType,  " & _
                            "                               JHandleID,JClientID=0,JMemo,JMemo2='', " & _
                            "                       JCurrentInAmt=0.0,  " & _
                            "                               JCurrentOutAmt=JPreCollectAmt  " & _
                            "                   from (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect where JBillType =1302  " & _
                            "                        group by JBillID,JBillType) as TPreCollect  " & _
                            "                   left outer join torderbill   " & _
                            "        on TOrderBill.JID =TPreCollect.JBillID and TOrderBill.JBillType =TPreCollect.JBillType  " & _
                            "                        where JUseID <>-1  " & _
                            "                   ) as TAccRecList  " & _
                            "                           left outer join TBillInfo on TAccRecList.JBillType=TBillInfo.JID  " & _
                            "                           left outer join TEmployee on TEmployee.JID=TAccRecList.JHandleID  " & _
                            "                           left outer join TSupClient on TSupClient.JID=TAccRecList.JClientID  " & _
                            "         left outer join TSupClient as TSupClient2 on TSupClient2.JID=TAccRecList.JSupClientID  " & _
                            "       left outer join TDepartMent on TDepartMent.JID=TAccRecList.JDeptID "
        ' The first stock branch moves the counterpart into JSecondDeptID for types 1106 and 1206,
        ' negates amounts for 1106, and for 1201 adds summed pre-collections to the out amount:
        ' escrow 100 with pre-collect rows 30 and 20 gives 150. The second branch emits a separate
        ' row for each bill with JTransportID above zero, swapping it into JSupClientID. POS bills
        ' appear as type 1207 with JID 0 and the sequence number as code. Payment bills 1507 and
        ' 1508 likewise use JSecondDeptID, with 1507 negated, and order bills contribute their
        ' 1302 pre-collections as out amounts.
        PRunTransCmd(ls_sql)

        ' Redefines the contract browse view, turning type, contract type and return type codes
        ' into fixed labels; any code outside the listed WHEN values yields NULL.
        ls_sql = "ALTER VIEW [dbo].[VContractBillBrow] " & _
                         "AS " & _
                         "SELECT TContractBill.JID, " & _
                         "       TContractBill.JBilltype, " & _
                         "       CASE TContractBill.JBillType " & _
                         "            WHEN 1308 THEN '合同模板' " & _
                         "            WHEN 1309 THEN '销售合同' " & _
                         "            WHEN 1311 THEN '采购合同' " & _
                         "            WHEN 1312 THEN '机构合同' " & _
                         "       END AS JBillTypeName, " & _
                         "       TContractBill.JBillDate, " & _
                         "       TContractBill.JDeptID, " & _
                         "       CASE TContractBill.JDeptID " & _
                         "            WHEN 0 THEN '' " & _
                         "            ELSE TDepartment.JClassName " & _
                         "       END AS JDeptName, " & _
                         "       TContractBill.JBillCode, " & _
                         "       TContractBill.JContractName, " & _
                         "       TContractBill.JSupClientID, " & _
                         "       CASE TContractBill.JSupClientID " & _
                         "            WHEN 0 THEN '' " & _
                         "            ELSE CASE TContractBill.JBillType " & _
                         "                      WHEN 1312 THEN TDepartment2.JClassName " & _
                         "                      ELSE TSupClient.JSupClientName " & _
                         "                 END " & _
                         "       END AS JSupClientName, " & _
                         "       ( " & _
                         "           SELECT SUM(JGridQty)                                          " & _
                         "           FROM   TContractGrid                                          " & _
                         "           WHERE  JBillID = TContractBill.JID                            " & _
                         "       )     AS JGridQty, " & _
                         "       TContractBill.JBillAmt, " & _
                         "       TContractBill.JSheetNumber, " & _
                         "       TContractBill.JSignAddress, " & _
                         "       TContractBill.JUseID, " & _
                         "       TContractBill.JInputrID, " & _
                         "       CASE TContractBill.JInputrID " & _
                         "            WHEN 0 THEN '' " & _
                         "            ELSE TUser.JUserName " & _
                         "       END     AS JInputrName, " & _
                         "       TContractBill.JChkrID, " & _
                         "       CASE TContractBill.JChkrID " & _
                         "            WHEN 0 THEN '' " & _
                         "            ELSE TUserChkrID.JUserName " & _
                         "       END     AS JChkrName, " & _
                         "       TContractBill.JContractType, " & _
                         "       CASE TContractBill.JContractType " & _
                         "            WHEN 1 THEN '经销' " & _
                         "            WHEN 2 THEN '代销' " & _
                         "            WHEN 3 THEN '联营' " & _
                         "       END AS JContractTypeName, " & _
                         "       TContractBill.JPayPeriod, " & _
                         "       TContractBill.JBeginDate, " & _
                         "       TContractBill.JEndDate, " & _
                         "       TContractBill.JReturnType, " & _
                         "       CASE TContractBill.JReturnType " & _
                         "            WHEN 0 THEN '按数量返' " & _
                         "            WHEN 1 THEN '按金额返' " & _
                         "            WHEN 2 THEN '按数量和金额返' " & _
                         "       END     AS JReturnTypeName, " & _
                         "       CASE  " & _
                         "            WHEN TContractBill.JChkrID > 0 THEN '已审' " & _
                         "            WHEN TContractBill.JChkrID = 0 THEN CASE   " & _
                         "                                                      WHEN TContractBill.JUseID =  " & _
                         "                                                           - 1 THEN '作废' " & _
                         "                                                     ELSE '' " & _
                         "                                                END " & _
                         "       END     AS JUseState, " & _
                         "       ISNULL(  " & _
                         "           CASE " & _
                         "                 WHEN TContractBill.JUseID > 0 THEN TQuotationBill.JBillCode " & _
                         "           END, " & _
                         "           '' " & _
                         "       )       AS JRelationFrom " & _
                         "FROM   TContractBill " & _
                         "       LEFT OUTER JOIN TSupClient " & _
                         "            ON  TContractBill.JSupClientID = TSupClient.JID " & _
                         "       LEFT OUTER JOIN TDepartment " & _
                         "            ON  TContractBill.JDeptID = TDepartment.JID " & _
                         "       LEFT OUTER JOIN TUser " & _
                         "            ON  TContractBill.JInputrID = TUser.JID " & _
                         "       LEFT OUTER JOIN TUser TUserChkrID " & _
                         "            ON  TContractBill.JChkrID = TUserChkrID.JID " & _
                         "       LEFT OUTER JOIN TQuotationBill " & _
                         "            ON  TContractBill.JUseID = TQuotationBill.JID " & _
                         "       LEFT OUTER JOIN TDepartment TDepartment2 " & _
                         "            ON  TDepartment2.JID = TContractBill.JSupClientID "
        ' JSupClientName comes from the department joined as TDepartment2 when the bill type is
        ' 1312, otherwise from TSupClient, and is '' when JSupClientID is 0. JGridQty is a
        ' correlated sum over the contract's grid rows, so a contract with no grid rows shows
        ' NULL. JUseState is '已审' when a checker is set, '作废' when unchecked and JUseID is -1, and
        ' '' otherwise. JRelationFrom shows the quotation bill code only when JUseID is positive,
        ' else ''.
        PRunTransCmd(ls_sql)

        ' Adds a JDiscedPrice display column for function 1301; the field name must match a column
        ' the grid's data source returns, and VOrderGrid below supplies it.
        ls_sql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) " & _
                         "VALUES(1301,75,'JDiscedPrice','折后单价','折后单价',25,0,1,7,60) "
        PRunTransCmd(ls_sql)

        ' Same column for function 1302; the two rows differ only in JFunctionID.
        ls_sql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) " & _
                         "VALUES(1302,75,'JDiscedPrice','折后单价','折后单价',25,0,1,7,60) "
        PRunTransCmd(ls_sql)

        ' Redefines the order-grid view so it exposes JDiscedPrice as JGridPrice times JDiscRate:
        ' price 50 at rate 0.8 gives 40. JTaxGridPrice returns the price unchanged at tax rate 0,
        ' otherwise price times (1 + rate), so 50 at 0.17 gives 58.5. JPointSaleAmt treats a
        ' missing retail price as 0.0. JUnit uses the goods' own unit when JMultiUnitID is 0,
        ' otherwise the multi-unit's unit or '' when none matches.
        ls_sql = "ALTER VIEW VOrderGrid  " & vbTab & vbTab & _
                 "AS  SELECT TGoods.JGoodsCode,        TGoods.JGoodsName,        TGoods.JModel,        JBrandName = CASE TGoods.JBrandID                          WHEN 0 THEN ''                          ELSE TBrand.JClassName                     END,        JUnit = CASE TOrderGrid.JMultiUnitID                     WHEN 0 THEN TGoods.JUnit                     ELSE ISNULL(TMultiUnit.JUnit, '')                END,        TGoods.JBarCode,        TGoods.JPointSalePrice,        JPointSaleAmt = TOrderGrid.JGridQty * ISNULL(TGoods.JPointSalePrice, 0.0),        TOrderGrid.JID,        TOrderGrid.JBillID,        TOrderGrid.JOrderID,        TOrderGrid.JGoodsID,        TOrderGrid.JColorName,        TOrderGrid.JGridQty,        TOrderGrid.JChkrQty,        TOrderGrid.JGridAmt,        TOrderGrid.JGridPrice,        TOrderGrid.JGridPrice * TOrderGrid.JDiscRate AS JDiscedPrice,        JTaxGridPrice = CASE TOrderGrid.JTaxRate                             WHEN 0 THEN TOrderGrid.JGridPrice                             ELSE TOrderGrid.JGridPrice * (1 + TOrderGrid.JTaxRate)                        END,        TOrderGrid.JDiscRate,        TOrderGrid.JTaxRate,        TOrderGrid.JUseID,        TOrderGrid.JUseBillType,        TOrderGrid.JReceivingInform,        TOrderGrid.JMultiUnitID,        TOrderGrid.JMultiUnitText,        TOrderGrid.JTransRate,        TOrderGrid.JDifferenceQty,        TOrderGrid.JConsignInfo,        TOrderGrid.JUseID2,        TOrderGrid.JUseBillType2,        TOrderGrid.JUseID3,        TOrderGrid.JUseBillType3 FROM   TOrderGrid        LEFT OUTER JOIN TGoods             ON  TOrderGrid.JGoodsID = TGoods.JID        LEFT OUTER JOIN TBrand             ON  TGoods.JBrandID = TBrand.JID        LEFT OUTER JOIN TMultiUnit             ON  TMultiUnit.JID = TOrderGrid.JmultiUnitID  "
        PRunTransCmd(ls_sql)

    End Sub

    ''' <summary>
    ''' 20100915:1、销售订单增加了代码字段所以修改打印模版
    ''' </summary>
    Private Sub PAfterCreate2010_9_20100930()
        ' Adds one more print-template entry, for the sales order code field.
        Dim ls_sql As String = ""

        ' Positional insert into TopBottom for function 1201; the value order must match the
        ' table's columns, as in the 1301 insert above.
        ls_sql = " insert into TopBottom  values(1201,481,'销售订单代码','销售订单代码:',135,19,0,0,'')"
        PRunTransCmd(ls_sql)

    End Sub

#End Region

End Class
