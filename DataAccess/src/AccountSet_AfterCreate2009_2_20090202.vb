' Upgrades an existing SQL Server database in place by adding columns and tables, seeding
' form-layout and permission rows, and creating or rebuilding views. Each statement is sent as
' text through PRunTransCmd, and existence checks are read back through PSelectDSWithTrans. The
' steps are ordered so that each new column exists and is filled before any view that reads it is
' created. Syscolumns and sysobjects checks guard the first four column additions and every view
' that is dropped and recreated. The other statements expect a database that does not yet have the
' objects or rows they add.
Option Strict Off

Partial Public Class AccountSet

    ''' <summary>
    ''' Private and parameterless, it works only through the helpers PRunTransCmd,
    ''' PSelectDSWithTrans and PInsTBillNumberForNextYear and keeps no state beyond the local
    ''' variables. The steps run strictly top to bottom with no error handling here. Whether a
    ''' failing statement stops the later ones therefore depends on how PRunTransCmd reports
    ''' failures. Moving a step changes which columns and views exist when the later steps run.
    ''' </summary>
    Private Sub PAfterCreate2009_2_20090202()

        ' One command buffer serves every step. Each assignment replaces the previous text, except
        ' the second half of the VGoodsStockQty view, which is appended with +.
        Dim sCmd As String = ""
        ' The guard looks up TOrderBill's object id in sysobjects and a column of that name in
        ' syscolumns. ALTER runs only when no such column exists, so running this block again
        ' skips the add instead of raising a duplicate-column error. The new column has the image
        ' type, which holds binary data.
        sCmd = "  if not exists (select name from syscolumns where name='JAdjunct' and id = (select ID from sysobjects where name = 'TOrderBill'))" & _
               "  alter table TOrderBill add JAdjunct image "
        PRunTransCmd(sCmd)

        ' The default of '' applies only to rows inserted later. Adding a nullable column with a
        ' default leaves existing rows NULL, which is why the update further down fills them.
        sCmd = " if not exists (select name from syscolumns where name='JAdjtype' and id = (select ID from sysobjects where name = 'TOrderBill'))" & _
               "  alter table TOrderBill add JAdjtype varchar(50) default '' "
        PRunTransCmd(sCmd)

        ' Stored as varchar(20) text with no default, so rows inserted later hold NULL unless the
        ' insert supplies a value. VSurePurchOrderBill, altered at the end of this routine,
        ' selects this column and the next one.
        sCmd = " if not exists (select name from syscolumns where name='JProductDaten' and id = (select ID from sysobjects where name = 'TOrderBill'))" & _
               "  alter table TOrderBill add JProductDaten varchar(20)  "
        PRunTransCmd(sCmd)

        ' Same guarded pattern as the column above. Both must exist before the UPDATE below, which
        ' names them and would fail to compile without them.
        sCmd = " if not exists (select name from syscolumns where name='JCompleteDaten' and id = (select ID from sysobjects where name = 'TOrderBill'))" & _
               "  alter table TOrderBill add JCompleteDaten varchar(20)  "
        PRunTransCmd(sCmd)

        ' Gives every existing order row empty strings in the three new text columns in place of
        ' NULL. There is no WHERE clause and no guard, so running this statement again also blanks
        ' values entered since the first run.
        sCmd = " update TOrderBill set JAdjtype = '',JProductDaten='',JCompleteDaten='' "
        PRunTransCmd(sCmd)

        ' Registers bill type 1312 in tbillinfo and grants it seven function codes, 35010 to 35060
        ' including 35051, in both tuserfunc and tusergroupfunc. That makes 15 INSERTs in one
        ' string. SQL Server accepts consecutive statements in one batch without separators, so
        ' one PRunTransCmd call runs them all. They are plain inserts, so a second run adds the
        ' rows again unless a key on those tables rejects them.
        sCmd = "insert into tbillinfo values(1312,'机构合同','CD',0)" & _
               "insert into tuserfunc values(1,1312,35010)" & _
               "insert into tuserfunc values(1,1312,35020)" & _
               "insert into tuserfunc values(1,1312,35030)" & _
               "insert into tuserfunc values(1,1312,35040)" & _
               "insert into tuserfunc values(1,1312,35050)" & _
               "insert into tuserfunc values(1,1312,35051)" & _
               "insert into tuserfunc values(1,1312,35060)" & _
               "insert into tusergroupfunc values(1,1312,35010)" & _
               "insert into tusergroupfunc values(1,1312,35020)" & _
               "insert into tusergroupfunc values(1,1312,35030)" & _
               "insert into tusergroupfunc values(1,1312,35040)" & _
               "insert into tusergroupfunc values(1,1312,35050)" & _
               "insert into tusergroupfunc values(1,1312,35051)" & _
               "insert into tusergroupfunc values(1,1312,35060)"
        PRunTransCmd(sCmd)

        ' Thirteen body-column definitions for bill type 1312. The second value is the display
        ' order and rises in steps of 5 or 10, leaving gaps so later rows can be placed between
        ' existing ones. The fourth and fifth values repeat the caption, except for JDiscSubTotal,
        ' whose second caption carries a '[d]' prefix. The last three values are copied as given
        ' from row to row.
        sCmd = "insert into TBodyCol values(1312,5,'JGridOrderID','序号','序号',10,1,1,4)" & _
               "insert into TBodyCol values(1312,10,'JGoodsCode','货品编码','货品编码',25,1,1,1)" & _
               "insert into TBodyCol values(1312,15,'JBarCode','条形码','条形码',40,0,1,1)" & _
               "insert into TBodyCol values(1312,20,'JGoodsName','货品名称','货品名称',45,1,1,1)" & _
               "insert into TBodyCol values(1312,30,'JModel','规格','规格',20,1,1,1)" & _
               "insert into TBodyCol values(1312,40,'JUnit','单位','单位',15,1,1,4)" & _
               "insert into TBodyCol values(1312,45,'JDrawingNumber','编号','编号',20,0,0,1)" & _
               "insert into TBodyCol values(1312,60,'JGridPrice','单价','单价',22,1,1,7)" & _
               "insert into TBodyCol values(1312,65,'JGridQty','数量','数量',22,1,1,7)" & _
               "insert into TBodyCol values(1312,80,'JGridAmt','金额','金额',28,1,1,7)" & _
               "insert into TBodyCol values(1312,85,'JDiscSubTotal','折扣后小计','[d]折扣后小计',25,0,0,1)" & _
               "insert into TBodyCol values(1312,110,'JFreightAmt','运费','运费',20,0,0,7)" & _
               "insert into TBodyCol values(1312,120,'JMemo','备注','备注',70,1,1,1)"
        PRunTransCmd(sCmd)

        ' Called only after 1312 has been registered in tbillinfo above. The helper receives
        ' nothing but the bill type id.
        PInsTBillNumberForNextYear(1312)

        ''2009-06-04 增加 任务内返利 任务外返利
        sCmd = "Alter table TContractGrid add JInPeriodReturn decimal (18,6) default 0 "
        PRunTransCmd(sCmd)
        sCmd = "Alter table TContractGrid add JOutPeriodReturn decimal (18,6) default 0 "
        PRunTransCmd(sCmd)
        ' Existing grid rows got NULL in both new columns despite the default, so they are set to
        ' 0 here. The contract-return views read these columns through isnull either way.
        sCmd = "update TContractGrid set JInPeriodReturn=0,JOutPeriodReturn=0 "
        PRunTransCmd(sCmd)
        ' Adds the two new return columns to the layouts of bill types 1312, 1311 and 1309 with
        ' orders 115 and 116. For 1312 they land between JFreightAmt at 110 and JMemo at 120 from
        ' the earlier list, using the gap left there.
        sCmd = "insert into TBodyCol values(1312,115,'JInPeriodReturn','任务内返利','任务内返利',22,1,1,7)" & _
               "insert into TBodyCol values(1312,116,'JOutPeriodReturn','任务外返利','任务外返利',22,1,1,7)" & _
               "insert into TBodyCol values(1311,115,'JInPeriodReturn','任务内返利','任务内返利',22,1,1,7)" & _
               "insert into TBodyCol values(1311,116,'JOutPeriodReturn','任务外返利','任务外返利',22,1,1,7)" & _
               "insert into TBodyCol values(1309,115,'JInPeriodReturn','任务内返利','任务内返利',22,1,1,7)" & _
               "insert into TBodyCol values(1309,116,'JOutPeriodReturn','任务外返利','任务外返利',22,1,1,7)"
        PRunTransCmd(sCmd)

        '2009-05-26 反利单合同单引用后无法修改问题
        sCmd = "alter table TContractBill add JReturnType integer "
        PRunTransCmd(sCmd)
        ' Marks every existing contract with 1, so in the views old contracts show only
        ' amount-based returns until the type is changed.
        sCmd = "update TContractBill set JReturnType=1  "
        PRunTransCmd(sCmd)
        ' JMissionAmt is the amount threshold read by subquery b of the contract-return views.
        ' Sales above it earn the outer return rate and sales up to it earn the inner rate.
        sCmd = "alter table TReturnContractGrid add JMissionAmt decimal (18,6) default 0 "
        PRunTransCmd(sCmd)
        ' Existing rows are filled with 0 for the same reason as the earlier updates: the default
        ' does not reach rows that already exist.
        sCmd = "update TReturnContractGrid set JMissionAmt=0 "
        PRunTransCmd(sCmd)
        ' With the next ALTER, this adds the inner and outer amount return rates. Neither is
        ' guarded, so both require TReturnContractGrid to lack these columns.
        sCmd = "alter table TReturnContractGrid  add JInMissionReturn decimal (18,6) default 0 "
        PRunTransCmd(sCmd)
        sCmd = "alter table TReturnContractGrid add JOutMissionReturn decimal (18,6) default 0 "
        PRunTransCmd(sCmd)
        ' Zeroes both new rates on existing rows. All three TReturnContractGrid columns must exist
        ' before the views below are created, because their definitions name them.
        sCmd = "update TReturnContractGrid set JInMissionReturn=0,JOutMissionReturn=0 "
        PRunTransCmd(sCmd)
        '2009-06-06 增加返利 合同返利率统计
        sCmd = "insert into tuserfunc values(1,61327,35050)" & _
               "insert into tuserfunc values(1,61327,35051)" & _
               "insert into tuserfunc values(1,61327,35060)" & _
               "insert into tusergroupfunc values(1,61327,35050)" & _
               "insert into tusergroupfunc values(1,61327,35051)" & _
               "insert into tusergroupfunc values(1,61327,35060)"
        PRunTransCmd(sCmd)

        '2009-06-08
        sCmd = "insert into TBodyCol values(61327,1,'JBillDate','开单日期','开单日期',20,1,1,1)" & _
               "insert into TBodyCol values(61327,2,'JClassCode','机构编号','机构编号',16,1,1,1)" & _
               "insert into TBodyCol values(61327,3,'JClassName','机构名称','机构名称',16,1,1,1)" & _
               "insert into TBodyCol values(61327,4,'JSupClientCode','单位编号','单位编号',16,1,1,1)" & _
               "insert into TBodyCol values(61327,5,'JSupClientName','单位名称','单位名称',16,1,1,1)" & _
               "insert into TBodyCol values(61327,6,'JBillCode','合同编号','合同编号',30,1,1,1)" & _
               "insert into TBodyCol values(61327,7,'JGoodsCode','货品编码','货品编码',20,1,1,1)" & _
               "insert into TBodyCol values(61327,8,'JGoodsName','货品名称','货品名称',20,1,1,1)" & _
               "insert into TBodyCol values(61327,9,'JMissionQty','任务数量','任务数量',20,1,1,7)" & _
               "insert into TBodyCol values(61327,10,'JInMissionQty','任务内数量','任务内数量',20,1,1,7)" & _
               "insert into TBodyCol values(61327,11,'JInPeriodReturn','返利标准(内)','返利标准(内)',20,1,1,7)" & _
               "insert into TBodyCol values(61327,12,'JOutMissionQty','任务外数量','任务外数量',20,1,1,7)" & _
               "insert into TBodyCol values(61327,13,'JOutPeriodReturn','返利标准(外)','返利标准(外)',20,1,1,7)" & _
               "insert into TBodyCol values(61327,14,'JReturnProfitByQty','小计','小计',20,1,1,7)" & _
               "insert into TBodyCol values(61327,15,'JMissionAmt','任务金额','任务金额',20,1,1,7)" & _
               "insert into TBodyCol values(61327,16,'JInMissionAmt','任务内金额','任务内金额',20,1,1,7)" & _
               "insert into TBodyCol values(61327,17,'JInMissionReturn','返利标准(内)','返利标准(内)',20,1,1,7)" & _
               "insert into TBodyCol values(61327,18,'JOutMissionAmt','任务外金额','任务外金额',20,1,1,7)" & _
               "insert into TBodyCol values(61327,19,'JOutMissionReturn','返利标准(外)','返利标准(外)',20,1,1,7)" & _
               "insert into TBodyCol values(61327,20,'JReturnProfitByAmt','小计','小计',20,1,1,7)" & _
               "insert into TBodyCol values(61327,21,'JSumAmt','合计','合计',25,1,1,7)"
        PRunTransCmd(sCmd)

        ' One page-setup row for 61327. The values are passed in the table's column order as
        ' given.
        sCmd = "insert into TPageSetup values(61327,'A4',1,150,150,200,200) "
        PRunTransCmd(sCmd)

        ' Builds one row per contract grid line for type-1311 contracts whose JUseID is not -1.
        ' The right join keeps contracts that have no grid lines; those rows show JGoodsID 0 and
        ' empty goods code and name. The WHERE clause, not the join condition, is what limits the
        ' output to 1311. Subquery a supplies the delivered quantity per contract and goods, and
        ' subquery b supplies the amount-based figures per contract. Creating a view fails if one
        ' of that name exists, so this step expects the view to be absent.
        sCmd = "create view VContractReturn1311" & _
               " as" & _
               " select" & _
               "        TContractBill.JID," & _
               "        TContractBill.JReturnType," & _
               "        TContractBill.JBillDate," & _
               "        Dept.JClassCode, Dept.JClassName,SupClient.JSupClientCode,SupClient.JSupClientName," & _
               "        TContractBill.JBillCode, JGoodsCode=isnull(TGoods.JGoodsCode,''),JGoodsName=isnull(TGoods.JGoodsName,'')," & _
               "        JMissionQty=  case JReturnType when 1 then 0 else isnull(TContractGrid.JGridQty,0) end," & _
               "        JInMissionQty=case JReturnType when 1 then 0" & _
               "                            else " & _
               " case when  (isnull(a.JCompleteQty,0)- TContractGrid.JGridQty)>0" & _
               "        then TContractGrid.JGridQty else isnull(a.JCompleteQty,0)end" & _
               "                      end," & _
               "        JInPeriodReturn=isnull(TContractGrid.JInPeriodReturn,0)," & _
               "        JOutMissionQty=case JReturnType when 1 then 0" & _
               "                    else case when (isnull(a.JCompleteQty,0)-isnull(TContractGrid.JGridQty,0))<0 then 0" & _
               "                              else isnull(a.JCompleteQty,0)-isnull(TContractGrid.JGridQty,0) end" & _
               "                   end," & _
               "        JOutPeriodReturn=isnull(TContractGrid.JOutPeriodReturn,0) ," & _
               "        JReturnProfitByQty=case JReturnType when 1 then 0" & _
               "                          else  " & _
               " case when  (isnull(a.JCompleteQty,0)- isnull(TContractGrid.JGridQty,0))>0" & _
               "  then (isnull(TContractGrid.JGridQty,0) * isnull(TContractGrid.JInPeriodReturn,0))" & _
               "        + ((isnull(a.JCompleteQty,0)- isnull(TContractGrid.JGridQty,0)) *  isnull(TContractGrid.JOutPeriodReturn,0))" & _
               " else isnull(a.JCompleteQty,0)* isnull( TContractGrid.JInPeriodReturn ,0)" & _
               " end" & _
               " end," & _
               "        JMissionAmt= case JReturnType when 0 then 0 else isnull( b.JMissionAmt,0) end ," & _
               "        JInMissionAmt=case JReturnType when 0 then 0" & _
               "                            else " & _
               "case when ( isnull(b.JCompleteAmt,0)- isnull(b.JMissionAmt,0))>0 then isnull( b.JMissionAmt,0) else  isnull(b.JCompleteAmt,0)  end" & _
               "                    end," & _
               "        JInMissionReturn=case JReturnType when 0 then 0 else isnull(b.JInMissionReturn,0) end," & _
               "        JOutMissionAmt=case JReturnType when 0 then 0" & _
               "                             else " & _
               "case when ( isnull(b.JCompleteAmt,0)- isnull(b.JMissionAmt,0))>0" & _
               "        then isnull(b.JCompleteAmt,0)- isnull(b.JMissionAmt,0)   else  0  end" & _
               "                      end," & _
               "        JOutMissionReturn=case JReturnType when 0 then 0 else isnull(b.JOutMissionReturn,0) end," & _
               "        JReturnProfitByAmt=case JReturnType when 0 then 0 else isnull(b.JReturnAmt,0) end," & _
               "        TContractBill.JDeptID,TContractBill.JSupClientID," & _
               "        TContractBill.JBilltype," & _
               "        JGoodsID=isnull( TContractGrid.JGoodsID,0)," & _
               "        TContractBill.JBeginDate,TContractBill.JEndDate" & _
               "        from TContractGrid " & _
               " right join TContractBill on TContractBill.JID=TContractGrid.JBillID " & _
               " and TContractBill.JBilltype=1311 and TContractBill.JUseID<>-1" & _
               " left outer join TDepartment Dept on Dept.JID=TContractBill.JDeptID" & _
               " left outer join TSupClient SupClient on SupClient.JID=TContractBill.JSupClientID" & _
               " left outer join TGoods on TGoods.JID=TContractGrid.JGoodsID" & _
               " left outer join ( select" & _
               "        TReturnContractGrid.JID,TReturnContractGrid.JBillID,TReturnContractGrid.JReturnTimeType," & _
               "       TReturnContractGrid.JReturnMethodType ,        TReturnContractGrid.JBeginDate,TReturnContractGrid.JEndDate," & _
               "        TReturnContractGrid.JInMissionReturn ,TReturnContractGrid.JOutMissionReturn ," & _
               "        TReturnContractGrid.JMissionAmt," & _
               "        JCompleteAmt=isnull(sum(TStockIOBill.JBillAmt) ,0)," & _
               "        JReturnAmt=case when (isnull(sum(TStockIOBill.JBillAmt) ,0) - JMissionAmt)>0" & _
               "                        then (JMissionAmt * JInMissionReturn) + ((isnull(sum(TStockIOBill.JBillAmt) ,0) - JMissionAmt)* JOutMissionReturn)" & _
               "                       else isnull(sum(TStockIOBill.JBillAmt) ,0) * JInMissionReturn end " & _
               " from TReturnContractGrid left outer join " & _
               " TContractBill on TContractBill.JID=TReturnContractGrid.JBillID " & _
               " and TContractBill.JUseID<>-1" & _
               " left outer join " & _
               " TStockIOBill on TStockIOBill.JDeptID=TContractBill.JDeptID" & _
               "               and TStockIOBill.JSupClientID=TContractBill.JSupClientID" & _
               "              and  " & _
               " (year(TStockIOBill.JBillDate)*10000 + month(TStockIOBill.JBillDate)*100 + " & _
               " + day(TStockIOBill.JBillDate)) between " & _
               " year(TReturnContractGrid.JBeginDate)*10000 + month(TReturnContractGrid.JBeginDate)*100 + " & _
               " + day(TReturnContractGrid.JBeginDate) " & _
               " and " & _
               " year(TReturnContractGrid.JEndDate)*10000 + month(TReturnContractGrid.JEndDate)*100 + " & _
               " + day(TReturnContractGrid.JEndDate) and TStockIOBill.JBilltype in(1101,1299) " & _
               " and TContractBill.JUseID<>-1 " & _
               " where  TReturnContractGrid.JReturnMethodType=4" & _
               " group by TReturnContractGrid.JID,TReturnContractGrid.JBillID,TReturnContractGrid.JReturnTimeType," & _
               "TReturnContractGrid.JReturnMethodType ," & _
               "        TReturnContractGrid.JBeginDate,TReturnContractGrid.JEndDate," & _
               "        TReturnContractGrid.JInMissionReturn ,TReturnContractGrid.JOutMissionReturn ," & _
               "        TReturnContractGrid.JMissionAmt  ) as b on b.JBillID=TContractBill.JID" & _
               " left outer join  " & _
               " ( select TContractBill.JID,TStockIOBill.JDeptID,TStockIOBill.JSupClientID," & _
               " TStockIOGrid.JGoodsID," & _
               "       sum(TStockIOGrid.JGridQty) as JCompleteQty" & _
               "                  from TStockIOGrid join TStockIOBill on TStockIOBill.JID=TStockIOGrid.JBillID and JBilltype in(1101,1299)" & _
               " join TContractBill on TContractBill.JDeptID=TStockIOBill.JDeptID " & _
               " and TStockIOBill.JSupClientID=TContractBill.JSupClientID" & _
               " and " & _
               " (year(TStockIOBill.JBillDate)*10000 + month(TStockIOBill.JBillDate)*100 + " & _
               " + day(TStockIOBill.JBillDate)) " & _
               " between  " & _
               " year(TContractBill.JBeginDate)*10000 + month(TContractBill.JBeginDate)*100 + " & _
               " + day(TContractBill.JBeginDate) " & _
               " and " & _
               " year(TContractBill.JEndDate)*10000 + month(TContractBill.JEndDate)*100 + " & _
               " + day(TContractBill.JEndDate) " & _
               " group by  TContractBill.JID,TStockIOGrid.JGoodsID ,TStockIOBill.JSupClientID,TStockIOBill.JDeptID ) " & _
               " as a on a.JID=TContractGrid.JBillID and a.JGoodsID=TContractGrid.JGoodsID " & _
               " where JBillType =1311 and TContractBill.JUseID<>-1 "
        ' Quantity example: JGridQty 100, delivered JCompleteQty 130, inner rate 2, outer rate 3.
        ' The view gives JInMissionQty 100, JOutMissionQty 30 and JReturnProfitByQty 100×2 + 30×3
        ' = 290. With 80 delivered instead, it gives 80, 0 and 80×2 = 160. Subquery a sums
        ' TStockIOGrid quantities of bill types 1101 and 1299 for the contract's department and
        ' supplier-client, within the contract's begin and end dates.
        PRunTransCmd(sCmd)

        ' Same column logic as the 1311 view. It differs only in counting stock bills of types
        ' 1201 and 1199, in filtering contracts of type 1309, and in the right outer join used
        ' inside subquery a.
        sCmd = "create view VContractReturn1309" & _
               " as" & _
               " select " & _
               "   TContractBill.JID," & _
               "    TContractBill.JReturnType," & _
               "        TContractBill.JBillDate," & _
               "        Dept.JClassCode, Dept.JClassName,SupClient.JSupClientCode,SupClient.JSupClientName," & _
               "        TContractBill.JBillCode, JGoodsCode=isnull(TGoods.JGoodsCode,''),JGoodsName=isnull(TGoods.JGoodsName,'')," & _
               "        JMissionQty=  case JReturnType when 1 then 0 else isnull(TContractGrid.JGridQty,0) end," & _
               "        JInMissionQty=case JReturnType when 1 then 0" & _
               "                            else " & _
               " case when  (isnull(a.JCompleteQty,0)- TContractGrid.JGridQty)>0" & _
               "        then TContractGrid.JGridQty else isnull(a.JCompleteQty,0)end" & _
               "                      end," & _
               "        JInPeriodReturn=isnull(TContractGrid.JInPeriodReturn,0)," & _
               "        JOutMissionQty=case JReturnType when 1 then 0" & _
               "                    else case when (isnull(a.JCompleteQty,0)-isnull(TContractGrid.JGridQty,0))<0 then 0" & _
               "                              else isnull(a.JCompleteQty,0)-isnull(TContractGrid.JGridQty,0) end" & _
               "                   end," & _
               "        JOutPeriodReturn=isnull(TContractGrid.JOutPeriodReturn,0) ," & _
               "        JReturnProfitByQty=case JReturnType when 1 then 0" & _
               "                          else  " & _
               " case when  (isnull(a.JCompleteQty,0)- isnull(TContractGrid.JGridQty,0))>0" & _
               "  then (isnull(TContractGrid.JGridQty,0) * isnull(TContractGrid.JInPeriodReturn,0))" & _
               "        + ((isnull(a.JCompleteQty,0)- isnull(TContractGrid.JGridQty,0)) *  isnull(TContractGrid.JOutPeriodReturn,0))" & _
               " else isnull(a.JCompleteQty,0)* isnull( TContractGrid.JInPeriodReturn ,0)" & _
               " end" & _
               " end," & _
               "        JMissionAmt= case JReturnType when 0 then 0 else isnull( b.JMissionAmt,0) end ," & _
               "        JInMissionAmt=case JReturnType when 0 then 0" & _
               "                            else " & _
               "case when ( isnull(b.JCompleteAmt,0)- isnull(b.JMissionAmt,0))>0 then isnull( b.JMissionAmt,0) else  isnull(b.JCompleteAmt,0)  end" & _
               "                    end," & _
               "        JInMissionReturn=case JReturnType when 0 then 0 else isnull(b.JInMissionReturn,0) end," & _
               "        JOutMissionAmt=case JReturnType when 0 then 0" & _
               "                             else " & _
               "case when ( isnull(b.JCompleteAmt,0)- isnull(b.JMissionAmt,0))>0" & _
               "        then isnull(b.JCompleteAmt,0)- isnull(b.JMissionAmt,0)   else  0  end" & _
               "                      end," & _
               "        JOutMissionReturn=case JReturnType when 0 then 0 else isnull(b.JOutMissionReturn,0) end," & _
               "        JReturnProfitByAmt=case JReturnType when 0 then 0 else isnull(b.JReturnAmt,0) end," & _
               "        TContractBill.JDeptID,TContractBill.JSupClientID," & _
               "        TContractBill.JBilltype," & _
               "        JGoodsID=isnull( TContractGrid.JGoodsID,0)," & _
               "        TContractBill.JBeginDate,TContractBill.JEndDate" & _
               "        from TContractGrid " & _
               " right join TContractBill on TContractBill.JID=TContractGrid.JBillID " & _
               " and TContractBill.JBilltype=1309 and TContractBill.JUseID<>-1" & _
               " left outer join TDepartment Dept on Dept.JID=TContractBill.JDeptID" & _
               " left outer join TSupClient SupClient on SupClient.JID=TContractBill.JSupClientID" & _
               " left outer join TGoods on TGoods.JID=TContractGrid.JGoodsID" & _
               " left outer join ( select" & _
               "        TReturnContractGrid.JID,TReturnContractGrid.JBillID,TReturnContractGrid.JReturnTimeType," & _
               "       TReturnContractGrid.JReturnMethodType ,        TReturnContractGrid.JBeginDate,TReturnContractGrid.JEndDate," & _
               "        TReturnContractGrid.JInMissionReturn ,TReturnContractGrid.JOutMissionReturn ," & _
               "        TReturnContractGrid.JMissionAmt," & _
               "        JCompleteAmt=isnull(sum(TStockIOBill.JBillAmt) ,0)," & _
               "        JReturnAmt=case when (isnull(sum(TStockIOBill.JBillAmt) ,0) - JMissionAmt)>0" & _
               "                        then (JMissionAmt * JInMissionReturn) + ((isnull(sum(TStockIOBill.JBillAmt) ,0) - JMissionAmt)* JOutMissionReturn)" & _
               "                       else isnull(sum(TStockIOBill.JBillAmt) ,0) * JInMissionReturn end " & _
               " from TReturnContractGrid left outer join " & _
               " TContractBill on TContractBill.JID=TReturnContractGrid.JBillID " & _
               " and TContractBill.JUseID<>-1" & _
               " left outer join " & _
               " TStockIOBill on TStockIOBill.JDeptID=TContractBill.JDeptID" & _
               "               and TStockIOBill.JSupClientID=TContractBill.JSupClientID" & _
               "              and  " & _
               " (year(TStockIOBill.JBillDate)*10000 + month(TStockIOBill.JBillDate)*100 + " & _
               " + day(TStockIOBill.JBillDate)) between " & _
               " year(TReturnContractGrid.JBeginDate)*10000 + month(TReturnContractGrid.JBeginDate)*100 + " & _
               " + day(TReturnContractGrid.JBeginDate) " & _
               " and " & _
               " year(TReturnContractGrid.JEndDate)*10000 + month(TReturnContractGrid.JEndDate)*100 + " & _
               " + day(TReturnContractGrid.JEndDate) and TStockIOBill.JBilltype in(1201,1199) " & _
               " and TContractBill.JUseID<>-1 " & _
               " where  TReturnContractGrid.JReturnMethodType=4" & _
               " group by TReturnContractGrid.JID,TReturnContractGrid.JBillID,TReturnContractGrid.JReturnTimeType," & _
               "TReturnContractGrid.JReturnMethodType ," & _
               "        TReturnContractGrid.JBeginDate,TReturnContractGrid.JEndDate," & _
               "        TReturnContractGrid.JInMissionReturn ,TReturnContractGrid.JOutMissionReturn ," & _
               "        TReturnContractGrid.JMissionAmt  ) as b on b.JBillID=TContractBill.JID" & _
               " left outer join  " & _
               " ( select TContractBill.JID,TStockIOBill.JDeptID,TStockIOBill.JSupClientID," & _
               " TStockIOGrid.JGoodsID," & _
               "       sum(TStockIOGrid.JGridQty) as JCompleteQty" & _
               "                  from TStockIOGrid join TStockIOBill on TStockIOBill.JID=TStockIOGrid.JBillID and JBilltype in(1201,1199)" & _
               " right outer join TContractBill on TContractBill.JDeptID=TStockIOBill.JDeptID " & _
               " and TStockIOBill.JSupClientID=TContractBill.JSupClientID" & _
               " and " & _
               " (year(TStockIOBill.JBillDate)*10000 + month(TStockIOBill.JBillDate)*100 + " & _
               " + day(TStockIOBill.JBillDate)) " & _
               " between  " & _
               " year(TContractBill.JBeginDate)*10000 + month(TContractBill.JBeginDate)*100 + " & _
               " + day(TContractBill.JBeginDate) " & _
               "       and " & _
               " year(TContractBill.JEndDate)*10000 + month(TContractBill.JEndDate)*100 + " & _
               " + day(TContractBill.JEndDate) " & _
               " group by  TContractBill.JID,TStockIOGrid.JGoodsID ,TStockIOBill.JSupClientID,TStockIOBill.JDeptID  ) " & _
               " as a on a.JID=TContractGrid.JBillID and a.JGoodsID=TContractGrid.JGoodsID " & _
               " where JBilltype=1309 and TContractBill.JUseID<>-1 "
        ' The right outer join in subquery a keeps contracts with no matching stock bills. Those
        ' rows have a NULL goods id, which matches no grid line, so they add nothing. Date key
        ' example: 2009-06-04 14:30 becomes 2009×10000 + 6×100 + 4 = 20090604. The doubled + is a
        ' unary plus and leaves the value unchanged. Comparing these keys drops the time of day,
        ' so a bill at any hour on the end date still counts.
        PRunTransCmd(sCmd)

        ' Differs from the 1309 view in three ways. The supplier-client side is joined from
        ' TDepartment, so JSupClientCode and JSupClientName carry that department's JClassCode and
        ' JClassName. Only stock bills of type 1206 are counted, and only contracts of type 1312
        ' are listed.
        sCmd = "create view VContractReturn1312" & _
               " as" & _
               " select " & _
               "   TContractBill.JID," & _
               "    TContractBill.JReturnType," & _
               "        TContractBill.JBillDate," & _
               "        Dept.JClassCode, Dept.JClassName,SupClient.JClassCode as JSupClientCode,SupClient.JClassName as JSupClientName," & _
               "        TContractBill.JBillCode, JGoodsCode=isnull(TGoods.JGoodsCode,''),JGoodsName=isnull(TGoods.JGoodsName,'')," & _
               "        JMissionQty=  case JReturnType when 1 then 0 else isnull(TContractGrid.JGridQty,0) end," & _
               "        JInMissionQty=case JReturnType when 1 then 0" & _
               "                            else " & _
               " case when  (isnull(a.JCompleteQty,0)- TContractGrid.JGridQty)>0" & _
               "        then TContractGrid.JGridQty else isnull(a.JCompleteQty,0)end" & _
               "                      end," & _
               "        JInPeriodReturn=isnull(TContractGrid.JInPeriodReturn,0)," & _
               "        JOutMissionQty=case JReturnType when 1 then 0" & _
               "                    else case when (isnull(a.JCompleteQty,0)-isnull(TContractGrid.JGridQty,0))<0 then 0" & _
               "                              else isnull(a.JCompleteQty,0)-isnull(TContractGrid.JGridQty,0) end" & _
               "                   end," & _
               "        JOutPeriodReturn=isnull(TContractGrid.JOutPeriodReturn,0) ," & _
               "        JReturnProfitByQty=case JReturnType when 1 then 0" & _
               "                          else  " & _
               " case when  (isnull(a.JCompleteQty,0)- isnull(TContractGrid.JGridQty,0))>0" & _
               "  then (isnull(TContractGrid.JGridQty,0) * isnull(TContractGrid.JInPeriodReturn,0))" & _
               "        + ((isnull(a.JCompleteQty,0)- isnull(TContractGrid.JGridQty,0)) *  isnull(TContractGrid.JOutPeriodReturn,0))" & _
               " else isnull(a.JCompleteQty,0)* isnull( TContractGrid.JInPeriodReturn ,0)" & _
               " end" & _
               " end," & _
               "        JMissionAmt= case JReturnType when 0 then 0 else isnull( b.JMissionAmt,0) end ," & _
               "        JInMissionAmt=case JReturnType when 0 then 0" & _
               "                            else " & _
               "case when ( isnull(b.JCompleteAmt,0)- isnull(b.JMissionAmt,0))>0 then isnull( b.JMissionAmt,0) else  isnull(b.JCompleteAmt,0)  end" & _
               "                    end," & _
               "        JInMissionReturn=case JReturnType when 0 then 0 else isnull(b.JInMissionReturn,0) end," & _
               "        JOutMissionAmt=case JReturnType when 0 then 0" & _
               "                             else " & _
               "case when ( isnull(b.JCompleteAmt,0)- isnull(b.JMissionAmt,0))>0" & _
               "        then isnull(b.JCompleteAmt,0)- isnull(b.JMissionAmt,0)   else  0  end" & _
               "                      end," & _
               "        JOutMissionReturn=case JReturnType when 0 then 0 else isnull(b.JOutMissionReturn,0) end," & _
               "        JReturnProfitByAmt=case JReturnType when 0 then 0 else isnull(b.JReturnAmt,0) end," & _
               "        TContractBill.JDeptID,TContractBill.JSupClientID," & _
               "        TContractBill.JBilltype," & _
               "        JGoodsID=isnull( TContractGrid.JGoodsID,0)," & _
               "        TContractBill.JBeginDate,TContractBill.JEndDate" & _
               "        from TContractGrid " & _
               " right join TContractBill on TContractBill.JID=TContractGrid.JBillID " & _
               " and TContractBill.JBilltype=1312 and TContractBill.JUseID<>-1" & _
               " left outer join TDepartment Dept on Dept.JID=TContractBill.JDeptID" & _
               " left outer join TDepartment SupClient on SupClient.JID=TContractBill.JSupClientID" & _
               " left outer join TGoods on TGoods.JID=TContractGrid.JGoodsID" & _
               " left outer join ( select" & _
               "        TReturnContractGrid.JID,TReturnContractGrid.JBillID,TReturnContractGrid.JReturnTimeType," & _
               "       TReturnContractGrid.JReturnMethodType ,        TReturnContractGrid.JBeginDate,TReturnContractGrid.JEndDate," & _
               "        TReturnContractGrid.JInMissionReturn ,TReturnContractGrid.JOutMissionReturn ," & _
               "        TReturnContractGrid.JMissionAmt," & _
               "        JCompleteAmt=isnull(sum(TStockIOBill.JBillAmt) ,0)," & _
               "        JReturnAmt=case when (isnull(sum(TStockIOBill.JBillAmt) ,0) - JMissionAmt)>0" & _
               "                        then (JMissionAmt * JInMissionReturn) + ((isnull(sum(TStockIOBill.JBillAmt) ,0) - JMissionAmt)* JOutMissionReturn)" & _
               "                       else isnull(sum(TStockIOBill.JBillAmt) ,0) * JInMissionReturn end " & _
               " from TReturnContractGrid left outer join " & _
               " TContractBill on TContractBill.JID=TReturnContractGrid.JBillID " & _
               " and TContractBill.JUseID<>-1" & _
               " left outer join " & _
               " TStockIOBill on TStockIOBill.JDeptID=TContractBill.JDeptID" & _
               "               and TStockIOBill.JSupClientID=TContractBill.JSupClientID" & _
               "              and  " & _
               " (year(TStockIOBill.JBillDate)*10000 + month(TStockIOBill.JBillDate)*100 + " & _
               " + day(TStockIOBill.JBillDate)) between " & _
               " year(TReturnContractGrid.JBeginDate)*10000 + month(TReturnContractGrid.JBeginDate)*100 + " & _
               " + day(TReturnContractGrid.JBeginDate) " & _
               " and " & _
               " year(TReturnContractGrid.JEndDate)*10000 + month(TReturnContractGrid.JEndDate)*100 + " & _
               " + day(TReturnContractGrid.JEndDate) and TStockIOBill.JBilltype in(1206) " & _
               " and TContractBill.JUseID<>-1 " & _
               " where  TReturnContractGrid.JReturnMethodType=4" & _
               " group by TReturnContractGrid.JID,TReturnContractGrid.JBillID,TReturnContractGrid.JReturnTimeType," & _
               "TReturnContractGrid.JReturnMethodType ," & _
               "        TReturnContractGrid.JBeginDate,TReturnContractGrid.JEndDate," & _
               "        TReturnContractGrid.JInMissionReturn ,TReturnContractGrid.JOutMissionReturn ," & _
               "        TReturnContractGrid.JMissionAmt  ) as b on b.JBillID=TContractBill.JID" & _
               " left outer join  " & _
               " ( select TContractBill.JID,TStockIOBill.JDeptID,TStockIOBill.JSupClientID," & _
               " TStockIOGrid.JGoodsID," & _
               "       sum(TStockIOGrid.JGridQty) as JCompleteQty" & _
               "                  from TStockIOGrid join TStockIOBill on TStockIOBill.JID=TStockIOGrid.JBillID and JBilltype in(1206)" & _
               " right outer join TContractBill on TContractBill.JDeptID=TStockIOBill.JDeptID " & _
               " and TStockIOBill.JSupClientID=TContractBill.JSupClientID" & _
               " and " & _
               " (year(TStockIOBill.JBillDate)*10000 + month(TStockIOBill.JBillDate)*100 + " & _
               " + day(TStockIOBill.JBillDate)) " & _
               " between  " & _
               " year(TContractBill.JBeginDate)*10000 + month(TContractBill.JBeginDate)*100 + " & _
               " + day(TContractBill.JBeginDate) " & _
               "       and " & _
               " year(TContractBill.JEndDate)*10000 + month(TContractBill.JEndDate)*100 + " & _
               " + day(TContractBill.JEndDate) " & _
               " group by  TContractBill.JID,TStockIOGrid.JGoodsID ,TStockIOBill.JSupClientID,TStockIOBill.JDeptID  ) " & _
               " as  a on  a.JID=TContractGrid.JBillID and a.JGoodsID=TContractGrid.JGoodsID" & _
               " where JBilltype=1312 and TContractBill.JUseID<>-1 "
        ' Amount example for subquery b: JMissionAmt 10000, summed JBillAmt 12000, inner rate
        ' 0.01, outer rate 0.02. JReturnAmt is 10000×0.01 + 2000×0.02 = 140, and a 9000 total
        ' gives 9000×0.01 = 90. Only return rows with JReturnMethodType 4 are used. Each is summed
        ' over its own date range, and a contract with several such rows yields one view row per
        ' grid-line pairing.
        PRunTransCmd(sCmd)

        ''2009-07-06 机构货品关系表
        sCmd = "create table TDeptGoods (" & _
               " JID int identity(1,1)," & _
               " JGoodsID int ," & _
               " JDeptID int  " & _
               " primary key(JGoodsID,JDeptID)" & _
               " ) "
        PRunTransCmd(sCmd)

        ''2009-07-06 货品使用范围 0-共用 ,1-指定机构
        sCmd = "alter table TGoods add JShareUse int  "
        PRunTransCmd(sCmd)
        sCmd = "update TGoods set JShareUse=0 "
        PRunTransCmd(sCmd)

        ''2009-07-06 货品编辑机构
        sCmd = "alter table TGoods add JEditDeptID int  "
        PRunTransCmd(sCmd)
        sCmd = "update TGoods set JEditDeptID=0 "
        PRunTransCmd(sCmd)

        ''2009-07-08 用户主角色
        sCmd = "alter table TUser add JRole int  "
        PRunTransCmd(sCmd)
        sCmd = "update TUser set JRole =0 "
        PRunTransCmd(sCmd)
        ' Reused for each drop-and-recreate check that follows.
        Dim bCheck As Boolean

        ' A row count above zero means sysobjects holds an object of that name. The match is on
        ' name only, not on object type. The drop is needed because CREATE VIEW fails when the
        ' name is taken. The check keeps the DROP from failing on a database where the view never
        ' existed.
        bCheck = PSelectDSWithTrans("sysobjects", " where name = 'VUserAndGroup'").Tables(0).Rows.Count > 0
        If bCheck Then
            sCmd = " Drop VIEW VUserAndGroup"
            PRunTransCmd(sCmd)
        End If
        ' JIdentityID falls back to the parent group when the user's own group has 0. For example,
        ' group 0 with parent 5 gives 5, and group 3 gives 3. A user with no group gets NULL,
        ' because a NULL value matches no WHEN branch and the ELSE returns that NULL.
        sCmd = "create View VUserAndGroup   " & _
               " as " & _
               "select      " & _
               " TUser.JID,     " & _
               " JUserCode=isnull(TUser.JUserCode,'')," & _
               "JUserName=isnull(TUser.JUserName,'')," & _
               "JPassword=isnull(TUser.JPassword,'')," & _
               "TUser.JQtyAmtManage," & _
               " TUser.JCreditCheckMark,     " & _
               " TUser.JCreditCheckAmt,      " & _
               " TUser.JQueryCost,      " & _
               " TUser.JSendInformID,    " & _
               " TUser.JUserGroupID,    " & _
               " TUser.JQueryGoodsCostID,  " & _
               " TUser.JRole, " & _
               " TUserGroup.JGroupName,      " & _
               " TUserGroup.JParentGroupID,     " & _
               " JIdentityID=case TUserGroup.JIdentityID when 0 then TUserGroup1.JIdentityID else TUserGroup.JIdentityID end, " & _
               " TUser.JNoUse       " & _
               "From TUser LEFT OUTER JOIN TUserGroup on TUser.JUserGroupID = TUserGroup.JID    " & _
               " left outer join TUserGroup as TUserGroup1 on TUserGroup1.JID=TUserGroup.JParentGroupID"
        PRunTransCmd(sCmd)

        ' Rebuilt so that VGoods exposes the new JShareUse and JEditDeptID columns. It must come
        ' after the TGoods ALTERs above.
        bCheck = PSelectDSWithTrans("sysobjects", " where name = 'VGoods'").Tables(0).Rows.Count > 0
        If bCheck Then
            sCmd = " Drop VIEW VGoods"
            PRunTransCmd(sCmd)
        End If
        ' JSupClientName reads the same JSupClientID from TSupClient when JSupplyType is 0 and
        ' from TDepartment when it is 1. Any other supply type gives NULL, and an id of 0 gives
        ' ''. The TMultiunit join takes only default-unit rows. Without one, JMultiunitID is 0,
        ' the unit text falls back to TGoods.JUnit and the rate is 1. JSex maps 0 and 1 to
        ' captions and every other value to a third.
        sCmd = " create view VGoods as " & _
                      "                 SELECT TGoods.JID, TGoods.JGoodsCode, TGoods.JGoodsName, TGoods.JPyCode, " & _
                      "                            TGoods.JModel, TGoods.JUnit, TGoods.JSupClientID, " & _
                      "                            JSupClientName = CASE TGoods.JSupClientID WHEN 0 THEN '' " & _
                      "                            ELSE CASE WHEN TGoods.JSupplyType " & _
                      "                            = 0 THEN TSupClient.JSupClientName WHEN TGoods.JSupplyType = 1 THEN TDepartment.JClassName " & _
                      "                            END END, TGoods.JClassID, " & _
                      "                            JClassName = CASE TGoods.JClassID WHEN 0 THEN '' ELSE TBasicsort.JClassName END, " & _
                      "                            JPriceAttID = isnull(TBasicsort.JPriceAttID, 0), TGoods.JBarCode, " & _
                      "                            TGoods.JPointSalePrice, TGoods.JSale3Price, TGoods.JSale4Price," & _
                      "                         TGoods.JSale5Price,TGoods.JSale6Price,TGoods.JSale7Price, TGoods.JWholeSalePrice, TGoods.JRefCostPrice, " & _
                      "                            TGoods.JMinInPrice, TGoods.JClrPrice, TGoods.JMaxInPrice, " & _
                      "                            TGoods.JMainProductsMark, TGoods.JNoUse, TGoods.JSupplyType, " & _
                      "                            TGoods.JPurchPeriod, TGoods.JAuxClassID1, " & _
                      "                            JAuxClassName1 = isnull(TAuxClass1.JClassName, ''), TGoods.JAuxClassID2, " & _
                      "                            JAuxClassName2 = isnull(TAuxClass2.JClassName, ''), TGoods.JPlace, " & _
                      "                            TGoods.JMemo, TGoods.JBrandID, JBrandName = isnull(TBrand.JClassName, ''), " & _
                      "                            TGoods.JSeasonID,JSeasonName = isnull(TClothingSeason.JClassName, ''), " & _
                      "                        JSexID=TGoods.JSex,  " & _
                      "                         JSex = CASE TGoods.JSex WHEN 0 THEN '男' WHEN 1 THEN '女' ELSE '不区分' END, " & _
                      "                            JUseState = CASE TGoods.JNoUse WHEN 0 THEN '' ELSE '停用' END, " & _
                      "                            TGoods.JQualityPeriod, TGoods.JAuthorisationCode, TGoods.JUseAuxID, " & _
                      "                            TGoods.JTaxRate, TGoods.JDrawingNumber, " & _
                      "                           TGoods.JWeigh, " & _
                      "                            JWeighName=case TGoods.JWeigh when 0 then '否' when 1 then '是' else '' end, " & _
                      "                           TGoods.JChangePrice, " & _
                      "                           JChangePriceName=case TGoods.JChangePrice when 0 then '否' when 1 then '是' else '' end, " & _
                      "                            TGoods.JRetailDiscRate, " & _
                      "                      TGoods.JTotalUseQty, " & _
                      "                    JMultiunitID=case when TMultiunit.JGoodsID >0 then  TMultiunit.JID else 0 end, " & _
                      "                        JMultiunitText=case when TMultiunit.JGoodsID >0 then  TMultiunit.JUnit else TGoods.JUnit end, " & _
                      "                      JDefaultTransRate=case when TMultiunit.JDefaultUnit=1 then TMultiunit.JTransRate else 1 end, " & _
                      "                   TGoods.JPosIntegral,TGoods.JShareUse,TGoods.JEditDeptID, " & _
                      "                  JUseArea=case  TGoods.JShareUse when 0 then '共用货品' else '指定机构' end , " & _
                      "                  JEditDeptName= case TGoods.JEditDeptID when 0 then '' else a.JClassName end   " & _
                      "             FROM TGoods LEFT OUTER JOIN " & _
                      "                           TBasicsort ON TGoods.JClassID = TBasicsort.JID LEFT OUTER JOIN " & _
                      "                           TSupClient ON TGoods.JSupClientID = TSupClient.JID LEFT OUTER JOIN " & _
                      "                           TDepartment ON TGoods.JSupClientID = TDepartment.JID LEFT OUTER JOIN " & _
                      "                           TBrand ON TGoods.JBrandID = TBrand.JID LEFT OUTER JOIN " & _
                      "                           TClothingSeason ON TGoods.JSeasonID = TClothingSeason.JID LEFT OUTER JOIN " & _
                      "                           TAuxClass AS TAuxClass1 ON  " & _
                      "                           TGoods.JAuxClassID1 = TAuxClass1.JID LEFT OUTER JOIN " & _
                      "                           TAuxClass AS TAuxClass2 ON TGoods.JAuxClassID2 = TAuxClass2.JID  " & _
                      "                        LEFT OUTER JOIN TMultiunit on TGoods.JID =TMultiunit.JGoodsID and JDefaultUnit =1" & _
                      "                    left outer join TDepartment a on a.JID=TGoods.JEditDeptID"
        PRunTransCmd(sCmd)

        ' Same drop-before-create pattern, here for the stock-quantity goods view.
        bCheck = PSelectDSWithTrans("sysobjects", " where name = 'VGoodsStockQty'").Tables(0).Rows.Count > 0
        If bCheck Then
            sCmd = " Drop VIEW VGoodsStockQty"
            PRunTransCmd(sCmd)
        End If

        ' The inner derived table pairs every goods row with every stock row through the comma
        ' join. For example, 200 goods and 3 stocks give 600 rows, so each goods item shows once
        ' per stock even where nothing is held. VGoodsStock is read but not created in this
        ' routine, so it must already exist. Missing stock entries give 0 quantities through
        ' isnull.
        sCmd = "        " & _
               "                        " & _
               " create  View VGoodsStockQty  " & _
               "                       " & _
               " as select TGoodsStockQty.JID,    " & _
               "                  TGoodsStockQty.JGoodsCode,    " & _
               "              TGoodsStockQty.JGoodsName,    " & _
               "             TGoodsStockQty.JPyCode,     " & _
               "                     TGoodsStockQty.JModel,    " & _
               "             TGoodsStockQty.JUnit,    " & _
               "                 TGoodsStockQty.JSupplyType,     " & _
               "                         JUseState = CASE TGoodsStockQty.JNoUse WHEN 0 THEN '' ELSE '停用' END,    " & _
               "                     JDeptID = isnull(VGoodsStock.JDeptID, 0),    " & _
               "                  JStockID = isnull(TStock.JID, 0),     " & _
               "                      JStockQty = isnull(VGoodsStock.JNowQty, 0), " & _
               "                 JCanOutQty=isnull(VGoodsStock.JEnsendQty,0),     " & _
               "                     TGoodsStockQty.JSupClientID,    " & _
               "                        JSupClientName = CASE TGoodsStockQty.JSupClientID WHEN 0 THEN '' ELSE TSupClient.JSupClientName END,    " & _
               "                  TGoodsStockQty.JClassID,                 " & _
               "                  JClassName = CASE TGoodsStockQty.JClassID WHEN 0 THEN '' ELSE TBasicsort.JClassName END,    " & _
               "                   TGoodsStockQty.JBarCode, TGoodsStockQty.JPointSalePrice, TGoodsStockQty.JSale3Price," & _
               "                        TGoodsStockQty.JSale4Price, TGoodsStockQty.JSale5Price, TGoodsStockQty.JWholesaleprice, " & _
               "                     TGoodsStockQty.JRefCostPrice, TGoodsStockQty.JMinInPrice, TGoodsStockQty.JMaxInPrice,  " & _
               "                       TGoodsStockQty.JMainProductsMark, TGoodsStockQty.JNoUse,TGoodsStockQty.JQualityPeriod,  " & _
               "                     TGoodsStockQty.JAuthorisationCode,TGoodsStockQty.JDrawingNumber,TGoodsStockQty.JSexID, " & _
               "                   TGoodsStockQty.JBrandID,                 " & _
               "                   JBrandName=isnull(TBrand.JClassName,''),    " & _
               "                TGoodsStockQty.JSeasonID, "
        ' Appends the second half of the view text. The first half ends with a comma after
        ' JSeasonID, so any edit at this split must keep the select list valid across the join.
        sCmd = sCmd + _
               "                 JMultiunitID=case when TMultiunit.JGoodsID >0 then  TMultiunit.JID else 0 end,   " & _
               "                  JMultiunitText=case when TMultiunit.JGoodsID >0 then  TMultiunit.JUnit else TGoodsStockQty.JUnit end ,  " & _
               "                      JDefaultTransRate=case when TMultiunit.JDefaultUnit=1 then TMultiunit.JTransRate else 1 end ,    " & _
               "            TGoodsStockQty.JShareUse,    " & _
               "            TGoodsStockQty.JEditDeptID,    " & _
               "            JUseArea=case  TGoodsStockQty.JShareUse when 0 then '共用货品' else '指定机构' end,    " & _
               "            JEditDeptName= case TGoodsStockQty.JEditDeptID when 0 then '' else a.JClassName end     " & _
               "             FROM (select TGoods.JID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JPyCode,TGoods.JModel, " & _
               "                          TGoods.JUnit,TGoods.JSupClientID,TGoods.JClassID,TGoods.JBarCode, TGoods.JPointSalePrice,  " & _
               "                           TGoods.JSale3Price,TGoods.JSale4Price, TGoods.JSale5Price, TGoods.JWholesaleprice, " & _
               "                              TGoods.JRefCostPrice, TGoods.JMinInPrice, TGoods.JMaxInPrice,  " & _
               "                               TGoods.JMainProductsMark,TGoods.JSupplyType,TGoods.JNoUse,  " & _
               "                         TGoods.JQualityPeriod,  " & _
               "                          TGoods.JAuthorisationCode,TGoods.JSex as JSexID, " & _
               "                       TGoods.JBrandID, TGoods.JSeasonID,  " & _
               "                           TStock.JID as JStockID, " & _
               "                   TGoods.JDrawingNumber," & _
               "                TGoods.JShareUse," & _
               "                TGoods.JEditDeptID   " & _
               "                     from tgoods,tstock) " & _
               "                    as TGoodsStockQty   " & _
               "                                 LEFT OUTER JOIN TBasicsort ON TGoodsStockQty.JClassID = TBasicsort.JID  " & _
               "                          LEFT OUTER JOIN TStock ON TGoodsStockQty.JStockID = TStock.JID   " & _
               "                             LEFT OUTER JOIN TSupClient ON TGoodsStockQty.JSupClientID= TSupClient.JID  " & _
               "                            LEFT OUTER JOIN VGoodsStock on TGoodsStockQty.JStockID=VGoodsStock.JStockID  " & _
               "                          and TGoodsStockQty.JID=VGoodsStock.JGoodsID   " & _
               "                   LEFT OUTER JOIN TBrand on TGoodsStockQty.JBrandID=TBrand.JID  " & _
               "                LEFT OUTER JOIN TMultiunit on TGoodsStockQty.JID =TMultiunit.JGoodsID and JDefaultUnit =1 " & _
               "                 left outer join TDepartment a on a.JID=TGoodsStockQty.JEditDeptID"
        PRunTransCmd(sCmd)

        ''2009-09-18
        sCmd = "insert into tbodycol values(30900,130,'JUseArea','使用范围','使用范围','70',1,1,0)"
        PRunTransCmd(sCmd)
        ' Same existence check before VGoodsForPos is dropped and rebuilt.
        bCheck = PSelectDSWithTrans("sysobjects", " where name = 'VGoodsForPos'").Tables(0).Rows.Count > 0
        If bCheck Then
            sCmd = " Drop VIEW VGoodsForPos"
            PRunTransCmd(sCmd)
        End If
        ' Lists every goods row with no filter. JNoUse is exposed for callers to filter on. The
        ' brand name is '' when JBrandID is 0. JShareUse is added at the end so callers can tell
        ' goods in shared use from goods assigned to departments.
        sCmd = " create View VGoodsForPos  " & _
               "                   as select    " & _
               "                TGoods.JID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit, " & _
               "            TGoods.JMainProductsMark, TGoods.JPlace, " & _
               "            JBrandName = case TGoods.JBrandID when 0 then '' else TBrand.JClassName end ,   " & _
               "                   TGoods.JClassID,   " & _
               "                 JPriceAttID=isnull(TBasicsort.JPriceAttID,0),    " & _
               "                TGoods.JBarCode,TGoods.JPYCode,TGoods.JPointSalePrice,TGoods.JSale3Price,TGoods.JSale4Price,TGoods.JSale5Price,  " & _
               "                   TGoods.JWholesaleprice,TGoods.JRefCostPrice,TGoods.JNoUse,   " & _
               "              TGoods.JAuxClassID1,TGoods.JAuxClassID2,TGoods.JUseAuxID,TGoods.JTaxRate, " & _
               "            TGoods.JChangePrice,TGoods.JRetailDiscRate,  " & _
               "            TGoods.JShareUse  " & _
               "        From TGoods  " & _
               "     LEFT OUTER JOIN TBasicsort on TGoods.JClassID = TBasicsort.JID   " & _
               "       LEFT OUTER JOIN TBrand ON TGoods.JBrandID = TBrand.JID   "
        PRunTransCmd(sCmd)

        ' Same existence check before VGoodsPrice is dropped and rebuilt.
        bCheck = PSelectDSWithTrans("sysobjects", " where name = 'VGoodsPrice'").Tables(0).Rows.Count > 0
        If bCheck Then
            sCmd = " Drop VIEW VGoodsPrice"
            PRunTransCmd(sCmd)
        End If

        ' One row per TGoodsPrice entry, so prices are per department and unit. When JMultiUnitID
        ' is 0, the barcode and unit come from TGoods. Otherwise they come from the TMultiUnit
        ' row, whose goods id and unit id must both match the price row.
        sCmd = "create view VGoodsPrice   " & _
               " as " & _
               "SELECT TGoodsPrice.JID,TGoodsPrice.JDeptID, " & _
               "   JDeptName=TDepartment.JClassName,TGoodsPrice.JGoodsID, " & _
               "JBarCode=case TGoodsPrice.JMultiUnitID when 0 then TGoods.JBarCode else TMultiUnit.JBarCode end, " & _
               "   TGoods.JGoodsCode, TGoods.JGoodsName, " & _
               "  TGoods.JModel,TGoods.JQualityPeriod, " & _
               "   TGoods.JWeigh,TGoods.JChangePrice,TGoods.JClassID, " & _
               "   JUnit=case TGoodsPrice.JMultiUnitID when 0 then TGoods.JUnit else TMultiUnit.JUnit end, " & _
               "   TGoodsPrice.JPointSalePrice,  " & _
               "  TGoodsPrice.JSale3Price, TGoodsPrice.JSale4Price, " & _
               "   TGoodsPrice.JSale5Price,  " & _
               "  TGoodsPrice.JSale6Price,  " & _
               "  TGoodsPrice.JSale7Price,  " & _
               "  TGoodsPrice.JWholesalePrice, " & _
               "   TGoodsPrice.JRefCostPrice, TGoodsPrice.JMinInPrice,  " & _
               "    TGoodsPrice.JMaxInPrice,TGoodsPrice.JPurchPeriod,TGoods.JNoUse,TGoodsPrice.JMultiUnitID,  " & _
               "  TGoodsPrice.JRetailDiscRate,TGoods.JShareUse " & _
               "    FROM TGoodsPrice LEFT OUTER JOIN " & _
               "   TGoods ON TGoods.JID = TGoodsPrice.JGoodsID  " & _
               "    LEFT OUTER JOIN TDepartment on TGoodsPrice.JDeptID= TDepartment.JID  " & _
               "     left outer join TMultiUnit on TMultiUnit.JGoodsID=TGoodsPrice.JGoodsID and TMultiUnit.JID=TGoodsPrice.JMultiUnitID "
        PRunTransCmd(sCmd)

        ' Called with 1217 here, before 1217 is inserted into TBillInfo further down, whereas 1312
        ' was registered before its call.
        PInsTBillNumberForNextYear(1217)
        ' Creates the repair header table with an identity primary key. The text columns default
        ' to '', while the four amount columns have no default and stay NULL unless they are
        ' supplied. There is no existence check, so the table must not already exist.
        sCmd = " create table TRepairBill " & _
               "          (  " & _
               "           JID integer IDentity(1,1), " & _
               "           JBillType integer,                                    " & _
               "            JBillCode varchar(20) default '',                     " & _
               "          JUseID integer,                                      " & _
               "           JBillDate datetime,                                   " & _
               "           JClientArea varchar(100) default '',                  " & _
               "           JClientName varchar(30) default '',                   " & _
               "           JClientAddress varchar(400) default '',               " & _
               "           JFranchiser varchar(50) default '',                   " & _
               "           JTelephone varchar(50) default '',                   " & _
               "           JProductModel varchar(50) default '',                 " & _
               "           JCallinTime varchar(20) default '',                   " & _
               "           JBuyTime varchar(20) default '',                      " & _
               "           JClientDesp varchar(400) default '',                  " & _
               "           JAnswer varchar(400) default '',                      " & _
               "           JDeptID integer,                                      " & _
               "           JToDeptID integer,                                   " & _
               "           JInputrID integer,                                   " & _
               "           JMarkChkID integer,                                   " & _
               "          JRepairmanID integer,                                 " & _
               "           JChkrID integer,                                      " & _
               "           JOnRepariTime datetime,                              " & _
               "           JRepairDesp varchar(400) default '',                 " & _
               "           JGoodsAmt decimal(18,6),                             " & _
               "           JRepairAmt decimal(18,6),                            " & _
               "           JOndoorAmt decimal(18,6),                            " & _
               "           JPersonAmt decimal(18,6),                            " & _
               "           JSatisfacion integer,                                 " & _
               "           JOrtherMind varchar(400) default '',                 " & _
               "           JDefault1 varchar(400) default '',                    " & _
               "           JDefault2 varchar(400) default '',                    " & _
               "           JDefault3 varchar(400) default '',                   " & _
               "           JDefault4 varchar(400) default '',                   " & _
               "           JDefault5 varchar(400) default ''                   " & _
               "           primary key(JID) " & _
               "       ) "
        PRunTransCmd(sCmd)


        ' Line table for repairs with its own identity key. No foreign key is declared, so nothing
        ' in the schema ties JBillID or JGoodsID to other tables.
        sCmd = " create table TRepairGrid " & _
               " ( " & _
               " JID integer IDentity(1,1), " & _
               " JUseID integer,                  " & _
               " JOrderID integer,                " & _
               " JBillID integer,                 " & _
               " JGoodsID integer,                " & _
               " JGridPrice decimal(18,6),        " & _
               " JGridQty decimal(18,6),          " & _
               " JGridAmt decimal(18,6)           " & _
               " primary key(JID) " & _
               " ) "
        PRunTransCmd(sCmd)


        ' Registers only 1217. The ids 1218, 1219 and the ones ending in 99 receive permission and
        ' header rows below but no TBillInfo row in this routine.
        sCmd = " insert into TBillInfo values(1217,'维修联系单','WX',0) "
        PRunTransCmd(sCmd)


        ' Six ids (1217, 121799, 1218, 121899, 1219, 121999) times six codes (35010 to 35060,
        ' without 35051), in two tables, make 72 plain INSERTs sent as one batch.
        sCmd = " " & _
               " insert into TUserfunc values(1,1217,35010) " & _
               "   insert into TUserfunc values(1,1217,35020) " & _
               "   insert into TUserfunc values(1,1217,35030) " & _
               "   insert into TUserfunc values(1,1217,35040) " & _
               "   insert into TUserfunc values(1,1217,35050) " & _
               "   insert into TUserfunc values(1,1217,35060) " & _
               "   insert into TUserfunc values(1,121799,35010) " & _
               "   insert into TUserfunc values(1,121799,35020) " & _
               "   insert into TUserfunc values(1,121799,35030) " & _
               "   insert into TUserfunc values(1,121799,35040) " & _
               "   insert into TUserfunc values(1,121799,35050) " & _
               "   insert into TUserfunc values(1,121799,35060) " & _
               "   insert into TUserfunc values(1,1218,35010) " & _
               "   insert into TUserfunc values(1,1218,35020) " & _
               "   insert into TUserfunc values(1,1218,35030) " & _
               "   insert into TUserfunc values(1,1218,35040) " & _
               "   insert into TUserfunc values(1,1218,35050) " & _
               "   insert into TUserfunc values(1,1218,35060) " & _
               "   insert into TUserfunc values(1,121899,35010) " & _
               "   insert into TUserfunc values(1,121899,35020) " & _
               "   insert into TUserfunc values(1,121899,35030) " & _
               "   insert into TUserfunc values(1,121899,35040) " & _
               "   insert into TUserfunc values(1,121899,35050) " & _
               "   insert into TUserfunc values(1,121899,35060) " & _
               "   insert into TUserfunc values(1,1219,35010) " & _
               "   insert into TUserfunc values(1,1219,35020) " & _
               "   insert into TUserfunc values(1,1219,35030) " & _
               "   insert into TUserfunc values(1,1219,35040) " & _
               "   insert into TUserfunc values(1,1219,35050) " & _
               "   insert into TUserfunc values(1,1219,35060) " & _
               "   insert into TUserfunc values(1,121999,35010) " & _
               "   insert into TUserfunc values(1,121999,35020) " & _
               "   insert into TUserfunc values(1,121999,35030) " & _
               "   insert into TUserfunc values(1,121999,35040) " & _
               "   insert into TUserfunc values(1,121999,35050) " & _
               "   insert into TUserfunc values(1,121999,35060) " & _
               "    " & _
               "   insert into TUserGroupfunc values(1,1217,35010) " & _
               "   insert into TUserGroupfunc values(1,1217,35020) " & _
               "   insert into TUserGroupfunc values(1,1217,35030) " & _
               "   insert into TUserGroupfunc values(1,1217,35040) " & _
               "   insert into TUserGroupfunc values(1,1217,35050) " & _
               "   insert into TUserGroupfunc values(1,1217,35060) " & _
               "   insert into TUserGroupfunc values(1,121799,35010) " & _
               "   insert into TUserGroupfunc values(1,121799,35020) " & _
               "   insert into TUserGroupfunc values(1,121799,35030) " & _
               "   insert into TUserGroupfunc values(1,121799,35040) " & _
               "   insert into TUserGroupfunc values(1,121799,35050) " & _
               "   insert into TUserGroupfunc values(1,121799,35060) " & _
               "   insert into TUserGroupfunc values(1,1218,35010) " & _
               "   insert into TUserGroupfunc values(1,1218,35020) " & _
               "   insert into TUserGroupfunc values(1,1218,35030) " & _
               "   insert into TUserGroupfunc values(1,1218,35040) " & _
               "   insert into TUserGroupfunc values(1,1218,35050) " & _
               "   insert into TUserGroupfunc values(1,1218,35060) " & _
               "   insert into TUserGroupfunc values(1,121899,35010) " & _
               "   insert into TUserGroupfunc values(1,121899,35020) " & _
               "   insert into TUserGroupfunc values(1,121899,35030) " & _
               "   insert into TUserGroupfunc values(1,121899,35040) " & _
               "   insert into TUserGroupfunc values(1,121899,35050) " & _
               "   insert into TUserGroupfunc values(1,121899,35060) " & _
               "   insert into TUserGroupfunc values(1,1219,35010) " & _
               "   insert into TUserGroupfunc values(1,1219,35020) " & _
               "   insert into TUserGroupfunc values(1,1219,35030) " & _
               "   insert into TUserGroupfunc values(1,1219,35040) " & _
               "   insert into TUserGroupfunc values(1,1219,35050) " & _
               "   insert into TUserGroupfunc values(1,1219,35060) " & _
               "   insert into TUserGroupfunc values(1,121999,35010) " & _
               "   insert into TUserGroupfunc values(1,121999,35020) " & _
               "   insert into TUserGroupfunc values(1,121999,35030) " & _
               "   insert into TUserGroupfunc values(1,121999,35040) " & _
               "   insert into TUserGroupfunc values(1,121999,35050) " & _
               "   insert into TUserGroupfunc values(1,121999,35060) " & _
               " "
        PRunTransCmd(sCmd)

        ' Header field layout for 1217: thirteen rows ordered 10 to 130. The last value binds each
        ' row to a TRepairBill column by name, so renaming a column there requires updating these
        ' strings.
        sCmd = " " & _
               " insert into TopBottom values(1217,10,'日期','日  期:',0,0,0,0,'JBillDate') " & _
               "   insert into TopBottom values(1217,20,'客户地区','客户地区:',0,0,0,0,'JClientArea') " & _
               "   insert into TopBottom values(1217,30,'客户名称','客户名称:',0,0,0,0,'JClientName') " & _
               "   insert into TopBottom values(1217,40,'地址','地  址:',0,0,0,0,'JClientAddress') " & _
               "   insert into TopBottom values(1217,50,'经销商','经销商:',0,0,0,0,'JFranchiser') " & _
               "   insert into TopBottom values(1217,60,'电话','电  话:',0,0,0,0,'JTelephone') " & _
               "   insert into TopBottom values(1217,70,'产品型号','产品型号:',0,0,0,0,'JProductModel') " & _
               "   insert into TopBottom values(1217,80,'可上门服务时间','可上门服务时间:',0,0,0,0,'JCallinTime') " & _
               "   insert into TopBottom values(1217,90,'购买时间','购买时间:',0,0,0,0,'JBuyTime') " & _
               "   insert into TopBottom values(1217,100,'故障现象','故障现象:',0,0,0,0,'JClientDesp') " & _
               "   insert into TopBottom values(1217,110,'客服解答','客服解答:',0,0,0,0,'JAnswer') " & _
               "   insert into TopBottom values(1217,120,'自定义1','自定义1:',0,0,0,0,'JDefault1') " & _
               "   insert into TopBottom values(1217,130,'自定义2','自定义2:',0,0,0,0,'JDefault2') " & _
               " "
        PRunTransCmd(sCmd)

        ' Identical to the 1217 list apart from the id. The two lists need to be kept in step when
        ' either one is edited.
        sCmd = " " & _
               " insert into TopBottom values(121799,10,'日期','日  期:',0,0,0,0,'JBillDate') " & _
               "   insert into TopBottom values(121799,20,'客户地区','客户地区:',0,0,0,0,'JClientArea') " & _
               "   insert into TopBottom values(121799,30,'客户名称','客户名称:',0,0,0,0,'JClientName') " & _
               "   insert into TopBottom values(121799,40,'地址','地  址:',0,0,0,0,'JClientAddress') " & _
               "   insert into TopBottom values(121799,50,'经销商','经销商:',0,0,0,0,'JFranchiser') " & _
               "   insert into TopBottom values(121799,60,'电话','电  话:',0,0,0,0,'JTelephone') " & _
               "   insert into TopBottom values(121799,70,'产品型号','产品型号:',0,0,0,0,'JProductModel') " & _
               "   insert into TopBottom values(121799,80,'可上门服务时间','可上门服务时间:',0,0,0,0,'JCallinTime') " & _
               "   insert into TopBottom values(121799,90,'购买时间','购买时间:',0,0,0,0,'JBuyTime') " & _
               "   insert into TopBottom values(121799,100,'故障现象','故障现象:',0,0,0,0,'JClientDesp') " & _
               "   insert into TopBottom values(121799,110,'客服解答','客服解答:',0,0,0,0,'JAnswer') " & _
               "   insert into TopBottom values(121799,120,'自定义1','自定义1:',0,0,0,0,'JDefault1') " & _
               "   insert into TopBottom values(121799,130,'自定义2','自定义2:',0,0,0,0,'JDefault2') " & _
               " "
        PRunTransCmd(sCmd)


        ' Twelve rows for 1218. The row at order 90 has an empty field name, so it binds to no
        ' column. The row at 40 binds to the raw JDeptID value.
        sCmd = " " & _
               " insert into TopBottom values(1218,10,'日期','日  期:',0,0,0,0,'JBillDate') " & _
               "   insert into TopBottom values(1218,20,'客户名称','客户名称:',0,0,0,0,'JClientName') " & _
               "   insert into TopBottom values(1218,30,'电话','电  话:',0,0,0,0,'JTelephone') " & _
               "   insert into TopBottom values(1218,40,'登记机构','登记机构:',0,0,0,0,'JDeptID') " & _
               "   insert into TopBottom values(1218,50,'上门费用','上门费用:',0,0,0,0,'JOndoorAmt') " & _
               "   insert into TopBottom values(1218,60,'人工费用','人工费用:',0,0,0,0,'JPersonAmt') " & _
               "   insert into TopBottom values(1218,70,'维修费用','维修费用:',0,0,0,0,'JRepairAmt') " & _
               "   insert into TopBottom values(1218,80,'配件费用','配件费用:',0,0,0,0,'JGoodsAmt') " & _
               "   insert into TopBottom values(1218,90,'总费用','总费用:',0,0,0,0,'') " & _
               "   insert into TopBottom values(1218,100,'自定义3','自定义3:',0,0,0,0,'JDefault3') " & _
               "   insert into TopBottom values(1218,110,'自定义4','自定义4:',0,0,0,0,'JDefault4') " & _
               "   insert into TopBottom values(1218,120,'自定义5','自定义5:',0,0,0,0,'JDefault5') " & _
               " "
        PRunTransCmd(sCmd)

        ' Mirror of the 1218 list under 121899.
        sCmd = " " & _
               " insert into TopBottom values(121899,10,'日期','日  期:',0,0,0,0,'JBillDate') " & _
               "   insert into TopBottom values(121899,20,'客户名称','客户名称:',0,0,0,0,'JClientName') " & _
               "   insert into TopBottom values(121899,30,'电话','电  话:',0,0,0,0,'JTelephone') " & _
               "   insert into TopBottom values(121899,40,'登记机构','登记机构:',0,0,0,0,'JDeptID') " & _
               "   insert into TopBottom values(121899,50,'上门费用','上门费用:',0,0,0,0,'JOndoorAmt') " & _
               "   insert into TopBottom values(121899,60,'人工费用','人工费用:',0,0,0,0,'JPersonAmt') " & _
               "   insert into TopBottom values(121899,70,'维修费用','维修费用:',0,0,0,0,'JRepairAmt') " & _
               "   insert into TopBottom values(121899,80,'配件费用','配件费用:',0,0,0,0,'JGoodsAmt') " & _
               "   insert into TopBottom values(121899,90,'总费用','总费用:',0,0,0,0,'') " & _
               "   insert into TopBottom values(121899,100,'自定义3','自定义3:',0,0,0,0,'JDefault3') " & _
               "   insert into TopBottom values(121899,110,'自定义4','自定义4:',0,0,0,0,'JDefault4') " & _
               "   insert into TopBottom values(121899,120,'自定义5','自定义5:',0,0,0,0,'JDefault5') " & _
               " "
        PRunTransCmd(sCmd)


        ' Twenty-three rows for 1219, covering the client details, fees and all five custom
        ' fields. The rows at 130 and 180 have empty field names and so bind to no column.
        sCmd = " " & _
               " insert into TopBottom values(1219,10,'日期','日  期:',0,0,0,0,'JBillDate') " & _
               "   insert into TopBottom values(1219,20,'客户地区','客户地区:',0,0,0,0,'JClientArea') " & _
               "   insert into TopBottom values(1219,30,'客户名称','客户名称:',0,0,0,0,'JClientName') " & _
               "   insert into TopBottom values(1219,40,'地址','地  址:',0,0,0,0,'JClientAddress') " & _
               "   insert into TopBottom values(1219,50,'经销商','经销商:',0,0,0,0,'JFranchiser') " & _
               "   insert into TopBottom values(1219,60,'电话','电  话:',0,0,0,0,'JTelephone') " & _
               "   insert into TopBottom values(1219,70,'产品型号','产品型号:',0,0,0,0,'JProductModel') " & _
               "   insert into TopBottom values(1219,80,'可上门服务时间','可上门服务时间:',0,0,0,0,'JCallinTime') " & _
               "   insert into TopBottom values(1219,90,'购买时间','购买时间:',0,0,0,0,'JBuyTime') " & _
               "   insert into TopBottom values(1219,100,'故障现象','故障现象:',0,0,0,0,'JClientDesp') " & _
               "   insert into TopBottom values(1219,110,'客服解答','客服解答:',0,0,0,0,'JAnswer') " & _
               "   insert into TopBottom values(1219,120,'其它意见','其它意见:',0,0,0,0,'JOrtherMind') " & _
               "   insert into TopBottom values(1219,130,'服务满意度','服务满意度:',0,0,0,0,'') " & _
               "   insert into TopBottom values(1219,140,'上门费用','上门费用:',0,0,0,0,'JOndoorAmt') " & _
               "   insert into TopBottom values(1219,150,'人工费用','人工费用:',0,0,0,0,'JPersonAmt') " & _
               "   insert into TopBottom values(1219,160,'维修费用','维修费用:',0,0,0,0,'JRepairAmt') " & _
               "   insert into TopBottom values(1219,170,'配件费用','配件费用:',0,0,0,0,'JGoodsAmt') " & _
               "   insert into TopBottom values(1219,180,'总费用','总费用:',0,0,0,0,'') " & _
               "   insert into TopBottom values(1219,190,'自定义1','自定义1:',0,0,0,0,'JDefault1') " & _
               "   insert into TopBottom values(1219,200,'自定义2','自定义2:',0,0,0,0,'JDefault2') " & _
               "   insert into TopBottom values(1219,210,'自定义3','自定义3:',0,0,0,0,'JDefault3') " & _
               "   insert into TopBottom values(1219,220,'自定义4','自定义4:',0,0,0,0,'JDefault4') " & _
               "   insert into TopBottom values(1219,230,'自定义5','自定义5:',0,0,0,0,'JDefault5') " & _
               " "
        PRunTransCmd(sCmd)

        ' Mirror of the 1219 list under 121999.
        sCmd = " " & _
               " insert into TopBottom values(121999,10,'日期','日  期:',0,0,0,0,'JBillDate') " & _
               "   insert into TopBottom values(121999,20,'客户地区','客户地区:',0,0,0,0,'JClientArea') " & _
               "   insert into TopBottom values(121999,30,'客户名称','客户名称:',0,0,0,0,'JClientName') " & _
               "   insert into TopBottom values(121999,40,'地址','地  址:',0,0,0,0,'JClientAddress') " & _
               "   insert into TopBottom values(121999,50,'经销商','经销商:',0,0,0,0,'JFranchiser') " & _
               "   insert into TopBottom values(121999,60,'电话','电  话:',0,0,0,0,'JTelephone') " & _
               "   insert into TopBottom values(121999,70,'产品型号','产品型号:',0,0,0,0,'JProductModel') " & _
               "   insert into TopBottom values(121999,80,'可上门服务时间','可上门服务时间:',0,0,0,0,'JCallinTime') " & _
               "   insert into TopBottom values(121999,90,'购买时间','购买时间:',0,0,0,0,'JBuyTime') " & _
               "   insert into TopBottom values(121999,100,'故障现象','故障现象:',0,0,0,0,'JClientDesp') " & _
               "   insert into TopBottom values(121999,110,'客服解答','客服解答:',0,0,0,0,'JAnswer') " & _
               "   insert into TopBottom values(121999,120,'其它意见','其它意见:',0,0,0,0,'JOrtherMind') " & _
               "   insert into TopBottom values(121999,130,'服务满意度','服务满意度:',0,0,0,0,'') " & _
               "   insert into TopBottom values(121999,140,'上门费用','上门费用:',0,0,0,0,'JOndoorAmt') " & _
               "   insert into TopBottom values(121999,150,'人工费用','人工费用:',0,0,0,0,'JPersonAmt') " & _
               "   insert into TopBottom values(121999,160,'维修费用','维修费用:',0,0,0,0,'JRepairAmt') " & _
               "   insert into TopBottom values(121999,170,'配件费用','配件费用:',0,0,0,0,'JGoodsAmt') " & _
               "   insert into TopBottom values(121999,180,'总费用','总费用:',0,0,0,0,'') " & _
               "   insert into TopBottom values(121999,190,'自定义1','自定义1:',0,0,0,0,'JDefault1') " & _
               "   insert into TopBottom values(121999,200,'自定义2','自定义2:',0,0,0,0,'JDefault2') " & _
               "   insert into TopBottom values(121999,210,'自定义3','自定义3:',0,0,0,0,'JDefault3') " & _
               "   insert into TopBottom values(121999,220,'自定义4','自定义4:',0,0,0,0,'JDefault4') " & _
               "   insert into TopBottom values(121999,230,'自定义5','自定义5:',0,0,0,0,'JDefault5') " & _
               " "
        PRunTransCmd(sCmd)

        ' Adds the inputting user's name from TUser through JInputrID and the department name
        ' through JDeptID. JToDeptID, JRepairmanID, JMarkChkID and JChkrID are exposed only as
        ' ids. The left joins keep repair bills that have no matching user or department.
        sCmd = " " & _
               " create view VRepairBill  " & _
               "   as   " & _
               "   select TrepairBill.JID,JUseID,JBillCode,JClientName,TUser.JUserName as JInputrName,JBillDate,JTelephone,JClientDesp,JClientAddress,JMarkChkID,JChkrID,JProductModel,JCallinTime,JRepairmanID,JSatisfacion,TDepartment.JClassName as JDeptName,JDeptID,JToDeptID from TRepairBill  " & _
               "   left outer join TDepartment on TDepartment.JID = TrepairBill.JDeptID  " & _
               "   left outer join TUser on TUser.JID = TrepairBill.JInputrID " & _
               " "
        PRunTransCmd(sCmd)

        ' Adds goods code, name and model to every repair line. With TRepairGrid.*, SQL Server
        ' fixes the column list when the view is created, so columns added to TRepairGrid later
        ' appear only after the view is refreshed or recreated.
        sCmd = " " & _
               " create view VRepairGrid  " & _
               "  as  " & _
               "  select TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TRepairGrid.* from TRepairGrid  " & _
               "  left outer join TGoods on TGoods.JID=TRepairGrid.JGoodsID " & _
               " "
        PRunTransCmd(sCmd)

        ' ALTER VIEW requires VSurePurchOrderBill to exist already, and it needs the JProductDaten
        ' and JCompleteDaten columns added at the top. Rows are limited to type 1301 orders with
        ' JChkrID above 0, JSupplyType 1 and JUseID not -1. JSupClientName uses the supplier when
        ' JSupClientID is above 0, otherwise the second department, otherwise ''. JFeedBack
        ' depends on JChkrID2 being above 0.
        sCmd = "ALTER  View VSurePurchOrderBill " & _
               " as " & _
               " select      TOrderBill.JID, TOrderBill.JBillDate, TOrderBill.JBillCode,   " & _
               "JSupClientName =case when TOrderBill.JSupClientID>0 then TSupClient.JSupClientName " & _
               "                      when TOrderBill.JSecondDeptID>0 then TDepartment1.JClassName else '' end,  " & _
               "TOrderBill.JBillAmt, TOrderBill.JDeptID,  " & _
               "JDeptName =case TOrderBill.JDeptID when 0 then '' else TDepartment.JClassName end,  " & _
               "TOrderBill.JBillType, " & _
               "TOrderBill.JDeliveryDaten, TOrderBill.JSecondDeptID,  " & _
               "TOrderBill.JUseID,  " & _
               "JUseState=case TOrderBill.JUseID when -2 then '完成' " & _
               "                                       when -1 then '中止' else ''  end, TOrderBill.JChkrID2,  " & _
               "TOrderBill.JSupplyType,  " & _
               "TOrderBill.JProductDaten,TOrderBill.JCompleteDaten, " & _
               " JFeedBack =case when JChkrID2 >0 then '已反馈' else '未反馈' end, TOrderBill.JMemo " & _
               " From TOrderBill  " & _
               " LEFT OUTER JOIN TEmployee on  TOrderBill.JHandleID = TEmployee.JID   " & _
               " LEFT OUTER JOIN TDepartment on TOrderBill.JDeptID = TDepartment.JID " & _
               " LEFT OUTER JOIN TDepartment as TDepartment1 on TOrderBill.JSecondDeptID = TDepartment1.JID  " & _
               " LEFT OUTER JOIN TSupClient on TOrderBill.JSupClientID = TSupClient.JID " & _
               " Where JUseID<>-1 and JChkrID>0 and JSupplyType =1 and JBillType=1301"
        PRunTransCmd(sCmd)
    End Sub

End Class
