' Upgrades an existing SQL Server database in place: one private routine of AccountSet sends a
' fixed run of view, procedure, table and data statements, each through its own PRunTransCmd call.
' Objects are altered where they already exist, or dropped by a sysobjects name test and then
' created again. The stock month-end objects form one chain: movement views feed VCurCostPrice,
' CCostPriceToTable stores its averages in TCurCostPrice, and CCurStockacc and PCurStockaccAux
' value closing stock from that table, while CBackCarryMonth copies archived periods back from the
' history tables. Further statements redefine serial-code stock, the approval browse list, sales
' analysis and adjustment voucher views.
Partial Public Class AccountSet


    '建立V10视图
    Private Sub PAfterCreate2010_9_20100910()

        ' sSQL holds one statement at a time. Each block overwrites it and hands it to
        ' PRunTransCmd before the next block starts, so nothing carries over between statements.
        ' The spellings sSql and sSQL below name this same variable, because Visual Basic ignores
        ' case in identifiers. Statements run strictly in the written order. Each drop by name is
        ' followed at once by its create, and objects that later statements refer to, such as
        ' TCurCostPrice and VCurCostPrice, are defined before CCostPriceToTable. The routine has
        ' no branches, so each statement is sent once, in this order, per call.
        Dim sSQL As String = ""

        '库存结构基本单据列表
        sSQL = "ALTER VIEW VInventTableBillBrow AS " & _
                           "SELECT TInventTableBill.JID,  " & _
                           "       TInventTableBill.JBillType,  " & _
                           "       TInventTableBill.JBillDate,  " & _
                           "       JBillCode = CASE  " & _
                           "                         WHEN LEN(RTRIM(LTRIM(ISNULL(TInventTableBill.JCustomBillCode, ''))))  " & _
                           "                             > 0 THEN TInventTableBill.JCustomBillCode  " & _
                           "                         ELSE TInventTableBill.JBillCode " & _
                           "                   END,  " & _
                           "       TInventTableBill.JHandleID,  " & _
                           "       CASE TInventTableBill.JHandleID  " & _
                           "            WHEN 0 THEN ''  " & _
                           "            ELSE TEmployee.JEmpName " & _
                           "       END AS JEmpName,  " & _
                           "       TInventTableBill.JDeptID,  " & _
                           "       CASE TInventTableBill.JDeptID  " & _
                           "            WHEN 0 THEN ''  " & _
                           "            ELSE TDepartment.JClassName " & _
                           "       END AS JDeptName,  " & _
                           "       TInventTableBill.JStockID,  " & _
                           "       CASE TInventTableBill.JStockID  " & _
                           "            WHEN 0 THEN ''  " & _
                           "            ELSE TStock.JClassName " & _
                           "       END AS JStockName,  " & _
                           "       TInventTableBill.JInputrID,  " & _
                           "       TUser.JUserName AS JInputrName,  " & _
                           "       TInventTableBill.JUseID,  " & _
                           "       CASE TInventTableBill.JUseID  " & _
                           "            WHEN - 1 THEN '作废'  " & _
                           "            ELSE ''  " & _
                           "       END AS JUseState,  " & _
                           "       JBillAmt1,  " & _
                           "       JGridQty1,  " & _
                           "       JBillAmt2,  " & _
                           "       JGridQty2 " & _
                           "FROM   TInventTableBill  " & _
                           "       LEFT OUTER JOIN dbo.TEmployee  " & _
                           "            ON  dbo.TInventTableBill.JHandleID = dbo.TEmployee.JID  " & _
                           "       LEFT OUTER JOIN dbo.TDepartment  " & _
                           "            ON  dbo.TInventTableBill.JDeptID = dbo.TDepartment.JID  " & _
                           "       LEFT OUTER JOIN dbo.TUser  " & _
                           "            ON  dbo.TInventTableBill.JInputrID = dbo.TUser.JID  " & _
                           "       LEFT OUTER JOIN dbo.TStock  " & _
                           "            ON  dbo.TInventTableBill.JStockID = dbo.TStock.JID  " & _
                           "       LEFT OUTER JOIN (  " & _
                           "                SELECT jbillid, " & _
                           "           jbillAmt1 = SUM(JPointSalePrice * JGridQty),  " & _
                           "                       jbillAmt2 = SUM(JPointSalePrice * JStockQty),  " & _
                           "                       JGridQty1 = SUM(JGridQty),  " & _
                           "                       JGridQty2 = SUM(JStockQty)  " & _
                           "                FROM   TInventTableGrid  " & _
                           "                GROUP BY  " & _
                           "                       TInventTableGrid.jbillid  " & _
                           "            ) AS ttg  " & _
                           "            ON  TInventTableBill.jid = ttg.JBillID "
        ' Redefines VInventTableBillBrow with ALTER, so the view must already exist. JBillCode
        ' shows JCustomBillCode whenever it has any non-blank character after trimming, and
        ' JBillCode otherwise. Handle, department and stock names are blank when their ID is 0,
        ' whatever the outer join finds, and JUseState holds a fixed text only for JUseID -1. The
        ' four totals come from one grouped pass over TInventTableGrid per bill. Lines priced 10
        ' with grid qty 3 and priced 5 with grid qty 2 give JBillAmt1 40 and JGridQty1 5. A bill
        ' with no grid lines gets NULL totals.
        PRunTransCmd(sSQL)

        ' Inserts seven rows of the form (1, 1314, code) into each of TUserFunc and
        ' TUserGroupFunc. The values are matched to the columns by position, so the inserts depend
        ' on both tables keeping exactly three columns in that order. Only TUserFunc is probed,
        ' and only for JFunctionID 1314 with JUserID 1. When that row exists, both inserts are
        ' skipped, so a repeated run adds nothing. When it is missing, the group rows are inserted
        ' whatever TUserGroupFunc already holds.
        sSQL = "IF NOT EXISTS(SELECT * FROM tuserfunc WHERE JFunctionID = 1314 and JUserID=1) " & vbLf & _
                "BEGIN " & vbLf & _
                "    INSERT TUserFunc " & vbLf & _
                "    SELECT 1, 1314, 35010 " & vbLf & _
                "    UNION ALL " & vbLf & _
                "    SELECT 1, 1314, 35020 " & vbLf & _
                "    UNION ALL " & vbLf & _
                "    SELECT 1, 1314, 35030 " & vbLf & _
                "    UNION ALL " & vbLf & _
                "    SELECT 1, 1314, 35040 " & vbLf & _
                "    UNION ALL " & vbLf & _
                "    SELECT 1, 1314, 35050 " & vbLf & _
                "    UNION ALL " & vbLf & _
                "    SELECT 1, 1314, 35051 " & vbLf & _
                "    UNION ALL " & vbLf & _
                "    SELECT 1, 1314, 35060 " & vbLf & _
                "    INSERT TUserGroupFunc " & vbLf & _
                "    SELECT 1, 1314, 35010 " & vbLf & _
                "    UNION ALL " & vbLf & _
                "    SELECT 1, 1314, 35020 " & vbLf & _
                "    UNION ALL " & vbLf & _
                "    SELECT 1, 1314, 35030 " & vbLf & _
                "    UNION ALL " & vbLf & _
                "    SELECT 1, 1314, 35040 " & vbLf & _
                "    UNION ALL " & vbLf & _
                "    SELECT 1, 1314, 35050 " & vbLf & _
                "    UNION ALL " & vbLf & _
                "    SELECT 1, 1314, 35051 " & vbLf & _
                "    UNION ALL " & vbLf & _
                "    SELECT 1, 1314, 35060 " & vbLf & _
                "END "
        ' The whole block goes to PRunTransCmd as a single batch, so the IF NOT EXISTS test covers
        ' both INSERT statements between its BEGIN and END. The vbLf separators only split the
        ' batch text into lines. T-SQL treats them like spaces here, so they matter only as word
        ' separators.
        PRunTransCmd(sSQL)

        '规格组合库存
        sSQL = " alter  proc CCoreAuxGoodsStockCost  " & _
                "            (@sMachineCode varchar(100)='1',@sDeptID varchar(200)='',@sStockID varchar(200)='', " & _
                "            @sGoodsID varchar(500)='',@sBuildTable varchar(50)='',@NeedCost int=1) " & _
                "            as " & _
                "            set nocount on " & _
                "            declare @sBuildTableStr varchar(50)  " & _
                "            declare @sCostPriceTable varchar(50) " & _
                "            declare @sSeleCon varchar(8000)  " & _
                "            declare @sSQL varchar(8000)  " & _
                "            if @sBuildTable<>'' " & _
                "            begin " & _
                "              set @sSQL='if exists(select * from sysobjects where name =''' + @sBuildTable +''') " & _
                "                   drop table ' + @sBuildTable " & _
                "              exec (@sSQL) " & _
                "            end " & _
                "            if @sBuildTable<>'' " & _
                "              set @sBuildTableStr=' into ' +@sBuildTable " & _
                "            else " & _
                "              set @sBuildTableStr='' " & _
                "            set  @sSeleCon ='' " & _
                "            if @sDeptID<>'' and @sDeptID<>'0' " & _
                "            set  @sSeleCon =' and JDeptID in (' +@sDeptID +')' " & _
                "            if @sStockID<>'' and @sStockID<>'0' " & _
                "            set  @sSeleCon =@sSeleCon + ' and JStockID in (' +@sStockID +')' " & _
                "            if @sGoodsID<>'' and @sGoodsID<>'0' " & _
                "            begin " & _
                "             set  @sSeleCon =@sSeleCon + ' and JGoodsID in (' +@sGoodsID +')' " & _
                "            end " & _
                "            if @sSeleCon<>''  " & _
                "            begin " & _
                "               set @sSeleCon=' Where ' +right(@sSeleCon,len(@sSeleCon)-4)  " & _
                "            end " & _
                "            if @NeedCost=1  " & _
                "            begin " & _
                "                set @sCostPriceTable='tmp' + @sMachineCode+ 'CostPrice' " & _
                "                exec CCostPriceForAvg @sMachineCode,@sDeptID,@sGoodsID " & _
                "            end " & _
                "            set @sSQL ='declare @iyear int " & _
                "                declare @imonth int " & _
                "                 " & _
                "                select @iyear=jpara from tsystempara where jid=41006 " & _
                "                select @imonth=jpara from tsystempara where jid=41007 " & _
                "                select TAuxGoodsStock.JDeptID,TAuxGoodsStock.JStockID,TGoods.JClassID,TAuxGoodsStock.JGoodsID,  " & _
                "                        TAuxGoodsStock.JAuxAttID1,TAuxGoodsStock.JAuxAttID2,JStockQty=sum(TAuxGoodsStock.JStockQty)," & _
                "                TGoods.JNoUse " & _
                "                    into #aa  " & _
                "                from ( " & _
                "                    select b.JDeptID,b.JStockID,b.JGoodsID,  " & _
                "                    JAuxAttID1=isnull(g.JAuxAttID1,0),JAuxAttID2=isnull(g.JAuxAttID2,0),  " & _
                "                    JStockQty=case isnull(g.JGoodsID,0) when 0 then b.JOpenQty  " & _
                "                    else g.JOpenQty end " & _
                "                    from TStockAcc b " & _
                "                    left outer join TStockAuxAcc g  " & _
                "                    on g.JStockID=b.JStockID and g.JGoodsID=b.JGoodsID  " & _
                "                    and g.JStockID=b.JStockID  " & _
                "                  union all  " & _
                "                    select b.JDeptID,b.JStockID,g.JGoodsID,  " & _
                "                    JAuxAttID1=isnull(x.JAuxAttID1,0),JAuxAttID2=isnull(x.JAuxAttID2,0),  " & _
                "                    JStockQty= case when b.JBillType in (1101,1102,1103,1104,1299,1106,1108)  " & _
                "                                    then " & _
                "                                         case isnull(x.JGoodsID,0) " & _
                "                                         when 0 then g.JGridQty else isnull(x.JAuxQty,0) end " & _
                "                                    else " & _
                "                                         case isnull(x.JGoodsID,0) " & _
                "                                         when 0 then -g.JGridQty else -isnull(x.JAuxQty,0) end " & _
                "                               end " & _
                "                    from TStockIOBill  b " & _
                "                    left outer join TStockIOGrid g on g.JBillID=b.JID  " & _
                "                    left outer join TStockIOGridAux x on x.JBillID=b.JID and x.JGoodsID=g.JGoodsID  " & _
                "                    where b.JUseID>=0 and (b.JBillType in (1102,1103,1104,1106,1108,1202,1203,1204,1205,1206,1216,1208)  " & _
                "                                            or (b.JBillType in (1101,1199,1201,1299) and b.JDeptID  " & _
                "                                            in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0))) " & _
                "                    and year(b.JBillDate)*100+month(b.JBillDate) in (@iyear*100+@imonth) " & _
                "                  union all  " & _
                "                    select JDeptID=b.JSecondDeptID,JStockID=b.JMoveInStockID,  " & _
                "                    g.JGoodsID,JAuxAttID1=isnull(x.JAuxAttID1,0),  " & _
                "                    JAuxAttID2=isnull(x.JAuxAttID2,0),  " & _
                "                    JStockQty= case isnull(x.JGoodsID,0)  " & _
                "                                    when 0 then g.JGridQty else isnull(x.JAuxQty,0)  " & _
                "                               end " & _
                "                    from TStockIOBill b  " & _
                "                    left outer join TStockIOGrid g on g.JBillID=b.JID  " & _
                "                    left outer join TStockIOGridAux x on x.JBillID=b.JID and x.JGoodsID=g.JGoodsID  " & _
                "                    where b.JBillType in(1205,1216) and b.JUseID>=0  " & _
                "                    and year(b.JBillDate)*100+month(b.JBillDate) in (@iyear*100+@imonth) " & _
                "                  union all  " & _
                "                    select TStock.JDeptID,b.JStockID,g.JGoodsID,  " & _
                "                    JAuxAttID1=isnull(g.JAuxAttID1,0),JAuxAttID2=isnull(g.JAuxAttID2,0),  " & _
                "                    JStockQty= -sum(g.JGridQty)  " & _
                "                    from TPosBill b  " & _
                "                    left outer join TPosGrid g on g.JBillID=b.JID  " & _
                "                    left outer join TStock on b.JStockID=TStock.JID  " & _
                "                    where year(b.JBillDate)*100+month(b.JBillDate) in (@iyear*100+@imonth) " & _
                "                    group by TStock.JDeptID,b.JStockID,g.JGoodsID,isnull(g.JAuxAttID1,0),isnull(g.JAuxAttID2,0)  " & _
                "                  union all  " & _
                "                    select TStock.JDeptID,b.JStockID,g.JGoodsID,  " & _
                "                    JAuxAttID1=isnull(g.JAuxAttID1,0),JAuxAttID2=isnull(g.JAuxAttID2,0),  " & _
                "                    JStockQty= -sum(g.JGridQty)  " & _
                "                    from TPosBillHist b  " & _
                "                    left outer join TPosGridHist g on g.JBillID=b.JBillID  " & _
                "                    left outer join TStock on b.JStockID=TStock.JID  " & _
                "                    where year(b.JBillDate)*100+month(b.JBillDate) in (@iyear*100+@imonth)  " & _
                "                    group by TStock.JDeptID,b.JStockID,g.JGoodsID,  " & _
                "                    isnull(g.JAuxAttID1,0),isnull(g.JAuxAttID2,0)  " & _
                "                )  " & _
                "                as TAuxGoodsStock    " & _
                "                            left outer join TGoods on TGoods.JID=TAuxGoodsStock.JGoodsID  " & _
                "                     '+@sSeleCon +'  " & _
                "                group by TAuxGoodsStock.JDeptID,TAuxGoodsStock.JStockID,TGoods.JClassID,  " & _
                "                    TAuxGoodsStock.JGoodsID,TAuxGoodsStock.JAuxAttID1," & _
                "TAuxGoodsStock.JAuxAttID2,TGoods.JNoUse ' " & _
                "            if @NeedCost=1  " & _
                "            begin " & _
                "                 set @sSQL=@sSQL+' select #aa.*,isnull(jcostprice,0) as jcostprice,jcostamt=isnull(#aa.jstockqty*jcostprice,0) '+ @sBuildTableStr +'  " & _
                "                   from #aa  " & _
                "                   left outer join '+@sCostPriceTable+' on #aa.jdeptid ='+ @sCostPriceTable+'.jdeptid and #aa.jgoodsid ='+@sCostPriceTable+'.jgoodsid ' " & _
                "            end " & _
                "            else " & _
                "              set @sSQL=@sSQL+' select * '+ @sBuildTableStr +' from #aa' " & _
                "            exec (@sSQL)   "
        ' CCoreAuxGoodsStockCost returns stock per department, stock, goods and aux attributes. It
        ' combines TStockAcc opening rows (taking TStockAuxAcc quantities when a row exists) with
        ' IO, transfer and POS rows dated in the TSystemPara period. IO rows add for the listed
        ' types and subtract otherwise; transfer receivers add and POS subtracts. ID lists such as
        ' '3,7' become IN filters, and '' or '0' skips a filter. right(len-4) cuts the leading '
        ' and', so ' and JDeptID in (3)' becomes ' Where  JDeptID in (3)'. A named @sBuildTable is
        ' dropped first and then receives the result. With @NeedCost 1, CCostPriceForAvg runs and
        ' tmp1CostPrice (for machine code 1) supplies prices, 0 when missing.
        PRunTransCmd(sSQL)

        '月结存明细
        sSQL = "if exists(select * from sysobjects where name = 'VGoodsIOSForCarryMonth') " & _
                "drop view VGoodsIOSForCarryMonth"
        ' The drop runs as its own call before the create, because CREATE VIEW must be the first
        ' statement of a batch in SQL Server and cannot share a batch with the IF. The test
        ' matches sysobjects by name alone, without checking the object type. Until the create
        ' below succeeds, the view is absent, and CCurStockacc, which reads it, cannot run.
        PRunTransCmd(sSQL)
        ' VGoodsIOSForCarryMonth turns every stock movement into one row shape with in and out
        ' quantity, price and amount, which CCurStockacc then sums. For stock IO lines, quantities
        ' become base units by multiplying by JTransRate when JMultiUnitID > 0. Prices are made
        ' net of tax and discount, with the shared fee spread over each base unit. Example: price
        ' 11.7, tax rate 0.17, disc rate 1, qty 10, grid amount 117 and fee 5 give in price
        ' 11.7/1.17 + 5/10 = 10.5 and in amount round(117/1.17,2) + 5 = 105. A zero quantity drops
        ' the fee share, and 1401 adds amount without quantity.
        sSQL = "create VIEW VGoodsIOSForCarryMonth " & _
           " as select s.JID,s.JBillDate,s.JBillType, " & _
          "         s.JDeptID,s.JStockID,s.JGoodsID, " & _
          "         s.JCurrentInQty,s.JCurrentInPrice,s.JCurrentInAmt, " & _
          "         s.JCurrentOutQty,s.JCurrentOutPrice,s.JCurrentOutAmt " & _
          "from (select b.JID,b.JBillDate, " & _
          "              b.JBillType,b.JDeptID,b.JStockID, " & _
          "              b.JSecondDeptID,JSecondStockID=b.JMoveInStockID,g.JGoodsID, " & _
          "              JCurrentInQty=case when b.JBillType in (1102,1104,1108,1101,1299,1106) " & _
          "                  then case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end  else 0.0 end, " & _
          "              JCurrentInPrice=case when b.JBillType in (1102,1104,1108,1101,1299,1106)  " & _
          "                  then  " & _
          "                  (case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end)/(1+g.JTaxRate)*g.JDiscRate + " & _
          "                        case case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end " & _
          "                       when 0 then 0.0 " & _
          "                else g.JSharedFeeAmt/(case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end) end else 0.0 end, " & _
          "              JCurrentInAmt=case when b.JBillType in (1102,1104,1108,1101,1299,1106,1401)  " & _
          "                  then round(g.JGridAmt/(1+g.JTaxRate),2)+ g.JSharedFeeAmt else 0.0 end, " & _
          "              JCurrentOutQty=case when b.JBillType in (1202,1203,1204,1205,1208,1199,1201,1206,1216)  " & _
          "                  then case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end else 0.0 end, " & _
          "              JCurrentOutPrice=case when b.JBillType in (1202,1203,1204,1205,1208,1199,1201,   " & _
          "                  1206,1216) then (case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end)/(1+g.JTaxRate)*g.JDiscRate else 0.0 end, " & _
          "              JCurrentOutAmt=case when b.JBillType in (1202,1203,1204,1205,1208,1199,   " & _
          "                  1201,1206,1216) then round(g.JGridAmt/(1+g.JTaxRate),2) else 0.0 end " & _
          "             from TStockIOBill b " & _
          "             left outer join TStockIOGrid g on g.JBillID=b.JID  " & _
          "             where b.JUseID>=0 and b.JPurchSaleMethod not in (4002,5002)  " & _
          "    and (b.JBillType in (1102,1104,1106,1401,1108,1202,1203,1204,1205,1206,1208,1216) " & _
          "    or (b.JBillType in (1101,1299,1199,1201) and b.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0))) " & _
          "      union all  " & _
          "         select b.JID,b.JBillDate, " & _
          "              JBillType=case b.JBillType when 1205 then 1107 when 1216 then 1116 else b.JBillType end, " & _
          "              JDeptID=case b.JBillType when 1103 then b.JDeptID  " & _
          "               else b.JSecondDeptID end, " & _
          "              JStockID=case  b.JBillType when 1103 then b.JStockID  " & _
          "               else b.JMoveInStockID end, " & _
          "              JSecondDeptID=case b.JBillType when 1103 then b.JSecondDeptID  " & _
          "               else b.JDeptID end, " & _
          "              JSecondStockID=case b.JBillType when 1103 then b.JMoveInStockID  " & _
          "               else b.JStockID end, " & _
          "              g.JGoodsID,JCurrentInQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, " & _
          "              JCurrentInPrice=case  b.JBillType when 1216 then case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end else 0 end, " & _
          "              JCurrentInAmt=case  b.JBillType when 1216 then g.JGridAmt else 0.0 end, " & _
          "              JCurrentOutQty=0.0, " & _
          "              JCurrentOutPrice=0.0,JCurrentOutAmt=0.0 " & _
          "              from TStockIOBill b " & _
          "             left outer join TStockIOGrid g on g.JBillID=b.JID  " & _
          "       where b.JUseID>=0 and JBillType in (1103,1205,1216) " & _
          "          union all  " & _
          "         select b.JID,b.JBillDate, " & _
          "              b.JBillType,b.JDeptID,b.JStockID, " & _
          "              JSecondDeptID=0,JSecondStockID=0,b.JGoodsID, " & _
          "              JCurrentInQty=case b.JBillType when 1110 then b.JStrucQty else 0.0 end, " & _
          "              JCurrentInPrice=case b.JBillType when 1110 then case when b.JStrucQty<>0  " & _
          "               then b.JBillAmt/b.JStrucQty else 0.0 end else 0.0 end, " & _
          "              JCurrentInAmt=case b.JBillType when 1110 then b.JBillAmt else 0.0 end, " & _
          "              JCurrentOutQty=case b.JBillType when 1210 then b.JStrucQty else 0.0 end, " & _
          "              JCurrentOutPrice=case b.JBillType when 1210 then case when b.JStrucQty<>0  " & _
          "               then b.JBillAmt/b.JStrucQty else 0.0 end else 0.0 end, " & _
          "              JCurrentOutAmt=case b.JBillType when 1210 then b.JBillAmt else 0.0 end " & _
          "     from TConstructionBill b " & _
          "             where b.JUseID>=0 and b.JBillType in (1110,1210)  " & _
          "             union all  " & _
          "         select b.JID,b.JBillDate, " & _
          "          JBillType=case b.JBillType when 1110 then 1211 when 1210 then 1111 else 0 end, " & _
          "              TStock.JDeptID,g.JStockID,JSecondDeptID=0,JSecondStockID=0,g.JGoodsID, " & _
          "              JCurrentInQty=case b.JBillType when 1210 then g.JGridQty else 0.0 end, " & _
          "              JCurrentInPrice=case b.JBillType when 1210 then g.JGridPrice else 0.0 end, " & _
          "              JCurrentInAmt=case b.JBillType when 1210 then g.JGridAmt else 0.0 end, " & _
          "              JCurrentOutQty=case b.JBillType when 1110 then g.JGridQty else 0.0 end, " & _
          "              JCurrentOutPrice=case b.JBillType when 1110 then g.JGridPrice else 0.0 end, " & _
          "              JCurrentOutAmt=case b.JBillType when 1110 then g.JGridAmt else 0.0 end " & _
          "     from TConstructionGrid g " & _
          "             left outer join TConstructionBill b on g.JBillID=b.JID  " & _
          "             left outer join TStock on TStock.JID=g.JStockID  " & _
          "             where b.JUseID>=0 and b.JBillType in (1110,1210) " & _
          "     union all " & _
          "         select JID=0, JBillDate = CONVERT(char(20), JBillDate, 120), " & _
          "          JBillType=1207, TStock.JDeptID,b.JStockID,JSecondDeptID=0, " & _
          "       JSecondStockID=0,JGoodsID,JCurrentInQty=0.0, " & _
          "                JCurrentInPrice=0.0,JCurrentInAmt=0.0, " & _
          "       JCurrentOutQty=CASE JMultiUnitID WHEN 0 THEN JGridQty ELSE JGridQty * JTransRate  end, " & _
          "       JCurrentOutPrice=0.0,  " & _
          "        JCurrentOutAmt=0.0 " & _
          "    FROM TPosBill b LEFT OUTER JOIN  " & _
          "         TPosGrid g ON g.JBillID = b.JID LEFT OUTER JOIN  " & _
          "         TStock ON TStock.JID = b.JStockID " & _
          "       UNION ALL   " & _
          "    SELECT JID = 0, JBillDate = CONVERT(char(20), JBillDate, 120),  " & _
          "        JBillType=1207,TStock.JDeptID,b.JStockID,JSecondDeptID=0, " & _
          "       JSecondStockID=0,JGoodsID,JCurrentInQty=0.0, " & _
          "                JCurrentInPrice=0.0,JCurrentInAmt=0.0, " & _
          "       JCurrentOutQty=CASE JMultiUnitID WHEN 0 THEN JGridQty ELSE JGridQty * JTransRate  end, " & _
          "       JCurrentOutPrice=0.0,  " & _
          "        JCurrentOutAmt=0.0  " & _
          "    FROM TPosBillHist b  " & _
          "    LEFT OUTER JOIN  TPosGridHist g ON g.JBillID = b.JBillID" & _
          " LEFT OUTER JOIN   " & _
          "    TStock ON TStock.JID = b.JStockID " & _
          "         union all  " & _
          "        select b.JID,b.JBillDate,b.JBillType,b.JDeptID, " & _
          "              b.JStockID,JSecondDeptID=0,JSecondStockID=0,g.JGoodsID,JCurrentInQty=0.0, " & _
          "              JCurrentInPrice=0.0,JCurrentInAmt=g.JGridAmt,JCurrentOutQty=0.0,JCurrentOutPrice=0.0, " & _
          "              JCurrentOutAmt=0.0    " & _
          "            from TAdjBill b  " & _
          "            left outer join TAdjGrid g on g.JBillID=b.JID  " & _
          "            where b.JUseID>=0 and b.JBillType = 1404 and b.JInventType=1 )  " & _
          "         as  s        " & _
          "        left outer join TGoods on TGoods.JID=s.JGoodsID  " & _
          "  where TGoods.JMainProductsMark between 0 and 9 "
        ' The other branches keep the same shape. Transfers are restated from the receiving side:
        ' 1205 is relabelled 1107 and 1216 is relabelled 1116, while 1103 keeps its own department
        ' and stock. Construction headers count the built goods, and their grid lines count the
        ' components in the opposite direction. POS lines, live and history, add only out
        ' quantity, with JID 0 and the date as style-120 text. 1404 adjustments with JInventType 1
        ' add amount without quantity. The outer WHERE on TGoods.JMainProductsMark also drops rows
        ' whose goods have no TGoods match, because NULL fails BETWEEN.
        PRunTransCmd(sSql)

        '月结存明细
        sSQL = "if exists(select * from sysobjects where name = 'CCurStockacc') drop proc CCurStockacc"
        ' As with the view, the drop is sent separately, because CREATE PROC has to begin its own
        ' batch. The procedure takes no parameters. It reads the period to close from TSystemPara
        ' rows 41006 and 41007, so the period is chosen only through those rows.
        PRunTransCmd(sSql)
        ' CCurStockacc closes the stock month at goods level. It merges TStockAcc opening rows
        ' with the period's rows of VGoodsIOSForCarryMonth, grouped by year, month, department,
        ' stock and goods, so openings and movements combine only when their JYear and JMonth
        ' match the bill dates. Closing quantity is open plus in minus out, valued at the
        ' TCurCostPrice price for the department and goods, or 0 if there is none. Out amount is
        ' then derived so the row balances: open amount 100, in amount 50 and closing qty 6 at
        ' cost 20 give closing amount 120 and out amount 30.
        sSQL = "create proc CCurStockacc as  set nocount ON " & _
 " declare @Sql varchar(3000) " & _
 " select VCurrentStockAcc.JYear,VCurrentStockAcc.JMonth,VCurrentStockAcc.JDeptID,  " & _
  "   VCurrentStockAcc.JStockID,VCurrentStockAcc.JGoodsID,JOpenQty=sum(VCurrentStockAcc.JOpenQty),  " & _
    "    JOpenAmt=sum(VCurrentStockAcc.JOpenAmt),JCurrentInQty=sum(VCurrentStockAcc.JCurrentInQty),  " & _
    "    JCurrentInAmt=sum(VCurrentStockAcc.JCurrentInAmt),JCurrentOutQty=sum(VCurrentStockAcc.JCurrentOutQty),  " & _
    "    JCurrentOutAmt=sum(VCurrentStockAcc.JOpenAmt)+sum(VCurrentStockAcc.JCurrentInAmt)  " & _
    "    -round(sum(VCurrentStockAcc.JStockQty*isnull(TCurCostPrice.JCostPrice,0)),2),  " & _
    "    JStockQty=sum(VCurrentStockAcc.JStockQty),JStockPrice=isnull(TCurCostPrice.JCostPrice,0),  " & _
    "    JStockAmt=round(sum(VCurrentStockAcc.JStockQty*isnull(TCurCostPrice.JCostPrice,0)),2)   " & _
    "into #tmpVCurStockAcc from   " & _
   " (select JYear,JMonth,JBillType=0,JDeptID,JStockID,JGoodsID,JOpenQty,JOpenAmt,JCurrentInQty=0.0,  " & _
    "    JCurrentInAmt=0.0,JCurrentOutQty=0.0,JCurrentOutAmt=0.0,JStockQty=JOpenQty,JStockAmt=0.0     " & _
    " from TStockAcc   union all     " & _
    "select JYear=year(JBillDate),JMonth=month(JBillDate),JBillType,JDeptID,JStockID,JGoodsID,  " & _
    "    JOpenQty=0.0,JOpenAmt=0.0,g.JCurrentInQty,g.JCurrentInAmt,    " & _
    "    JCurrentOutQty,JCurrentOutAmt=0.0,JStockQty=JCurrentInQty-JCurrentOutQty,    " & _
    "    JStockAmt=0.0 from VGoodsIOSForCarryMonth  g  " & _
    " where year(JBillDate)=(select JPara from TSystemPara where JID=41006)  " & _
    "   and month(JBillDate)=(select JPara from TSystemPara where JID=41007)  " & _
    " )    " & _
    "    as VCurrentStockAcc  " & _
    "    left outer join TCurCostPrice on TCurCostPrice.JDeptID=VCurrentStockAcc.JDeptID and TCurCostPrice.JGoodsID=VCurrentStockAcc.JGoodsID" & _
 " group by VCurrentStockAcc.JYear,VCurrentStockAcc.JMonth,VCurrentStockAcc.JDeptID,  " & _
   " VCurrentStockAcc.JStockID,VCurrentStockAcc.JGoodsID,TCurCostPrice.JCostPrice" & _
 " insert into TStockAcchist" & _
   " select JGoodsID,JYear,JMonth,JStockID,JDeptID,JOpenAmt,JOpenQty,JCurrentInAmt,JCurrentInQty," & _
   " JCurrentOutAmt,JCurrentOutQty,JStockamt,JStockqty,JStockPrice from #tmpVCurStockAcc" & _
 " delete from TStockAcc" & _
 " insert into TStockAcc" & _
  "  select JGoodsID,JYear,JMonth,JStockID,JDeptID,JStockAmt,JStockQty,0,0,0,0,jstockamt,jstockqty,JStockPrice " & _
  " from #tmpVCurStockAcc" & _
  " declare @CurMonth int " & _
 " select @CurMonth=JPara from tsystempara where jid=41007" & _
 " if @curmonth =12" & _
" update TStockAcc set JYear=JYear+1,JMonth=1" & _
 " else  update TStockAcc set JMonth=JMonth+1 "
        ' After grouping, the procedure appends the rows to TStockAcchist and empties TStockAcc.
        ' It then refills TStockAcc by column position, with each closing amount and quantity
        ' becoming the next opening, the four movement columns set to 0 and the price carried
        ' over. Finally the period steps on: month 12 becomes month 1 of the next year, and any
        ' other month adds one. The month tested comes from TSystemPara row 41007, not from the
        ' ledger rows, and the procedure itself leaves TSystemPara unchanged.
        PRunTransCmd(sSql)

        '辅助库存月结存明细
        sSQL = "if exists(select * from sysobjects where name = 'VAuxIOSListForCarryMonth') " & _
               "drop VIEW VAuxIOSListForCarryMonth"
        ' Sent alone for the same batch rule as the other drops. PCurStockaccAux reads this view,
        ' and it takes its period from the same two TSystemPara rows as the goods-level close. Run
        ' for one period, the two closes therefore look at the same month.
        PRunTransCmd(sSQL)

        ' VAuxIOSListForCarryMonth lists movements at the level of the two aux attributes. When a
        ' TStockIOGridAux row exists for the line's bill and goods, its JAuxQty replaces the grid
        ' quantity and the net amount is prorated. Grid amount 117, tax rate 0.17, grid qty 10 and
        ' aux qty 4 give round(117/1.17/10*4,2) = 40, and a grid qty of 0 yields 0 instead of
        ' dividing. Unlike the goods-level view, 1103 counts as inbound here, and there is no
        ' base-unit conversion or shared fee. A line with several aux rows appears once per aux
        ' row.
        sSQL = "create VIEW VAuxIOSListForCarryMonth" & _
    " as select i.JID,i.JBillDate," & _
    "    i.JBillType,i.JDeptID,i.JStockID,i.JGoodsID,i.JAuxAttID1," & _
    "    i.JAuxAttID2,i.JCurrentInQty,i.JCurrentInAmt,i.JCurrentOutQty,i.JCurrentOutAmt" & _
    "  from " & _
    "      (select b.JID,b.JBillDate," & _
    "        b.JBillType,b.JDeptID,b.JStockID,g.JGoodsID," & _
    "        JAuxAttID1=isnull(x.JAuxAttID1,0),JAuxAttID2=isnull(x.JAuxAttID2,0)," & _
    "        JCurrentInQty=case when b.JBillType in (1102,1103,1104,1108,1101,1299,1106)  " & _
    "            then case when isnull(x.JGoodsID,0)>0 then x.JAuxQty  " & _
    "                else g.JGridQty end else 0.0 end," & _
    "        JCurrentInAmt=case when b.JBillType in (1102,1103,1104,1108,1101,1299,1106,1401)  " & _
    "        then case when isnull(x.JGoodsID,0)>0 then case g.JGridQty when 0 then 0  " & _
    "        else round(g.JGridAmt/(1+g.JTaxRate)/g.JGridQty*x.JAuxQty,2) end  " & _
    "        else round(g.JGridAmt/(1+g.JTaxRate),2) end else 0.0 end," & _
    "        JCurrentOutQty=case when b.JBillType in (1202,1203,1204,1205,1208,1199,1201,1206,1216)  " & _
    "        then case when isnull(x.JGoodsID,0)>0  " & _
    "        then x.JAuxQty else g.JGridQty end else 0.0 end," & _
    "        JCurrentOutAmt=case when b.JBillType in (1202,1203,1204,1205,1208,1199, " & _
    "        1201,1206,1216) then case when isnull(x.JGoodsID,0)>0 " & _
    "        then case g.JGridQty when 0 then 0  " & _
    "        else round(g.JGridAmt/(1+g.JTaxRate)/g.JGridQty*x.JAuxQty,2) end  " & _
    "        else round(g.JGridAmt/(1+g.JTaxRate),2) end else 0.0 end" & _
    "       from TStockIOBill b  " & _
    "       left outer join TStockIOGrid g on g.JBillID=b.JID " & _
    "        left outer join TStockIOGridAux x on x.JBillID=b.JID and x.JGoodsID=g.JGoodsID " & _
    "        where b.JUseID>=0 and b.JPurchSaleMethod not in (4002,5002) and (b.JBillType in (1102,1103,1104,1106,1401,1108,1202, " & _
    "        1203,1204,1205,1206,1208,1216) or (b.JBillType in (1101,1299,1199,1201)  " & _
    "         and b.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0))) " & _
    "             union all" & _
    "        select b.JID,b.JBillDate," & _
    "        JBillType=case b.JBillType when 1205 then 1107 when 1216 then 1116 else b.JBillType end," & _
    "      JDeptID=b.JSecondDeptID," & _
    "        JStockID=b.JMoveInStockID,g.JGoodsID," & _
    "        JAuxAttID1=isnull(x.JAuxAttID1,0),JAuxAttID2=isnull(x.JAuxAttID2,0)," & _
    "        JCurrentInQty=case isnull(x.JGoodsID,0) when 0 then g.JGridQty else x.JAuxQty end," & _
    "        JCurrentInAmt=case  b.JBillType when 1216 then g.JGridAmt else 0.0 end," & _
    "      JCurrentOutQty=0.0,JCurrentOutAmt=0.0" & _
    "    from TStockIOBill b  " & _
    "       left outer join TStockIOGrid g on g.JBillID=b.JID " & _
    "        left outer join TStockIOGridAux x on x.JBillID=b.JID and x.JGoodsID=g.JGoodsID " & _
    "        where b.JUseID>=0 and JBillType in (1205,1216)  " & _
    "            union all  " & _
    "        select JID=0,JBillDate=convert(char(20),JBillDate,120)," & _
    "      JBillType=1207,JDeptID,JStockID,JGoodsID,JAuxAttID1,JAuxAttID2,JCurrentInQty=0.0," & _
    "        JCurrentInAmt=0.0,JCurrentOutQty=sum(JGridQty), " & _
    "    JCurrentOutAmt=0.0" & _
    "        from TPosBill b" & _
    "    LEFT OUTER join TPosGrid g ON b.jid =g.JBillID" & _
    "    LEFT OUTER join TStock s ON s.jid =b.JStockID" & _
    "    group by convert(char(20),JBillDate,120)," & _
    "        JDeptID,JStockID,JGoodsID,JAuxAttID1,JAuxAttID2" & _
    "           union all" & _
    "        select JID=0,JBillDate=convert(char(20),JBillDate,120)," & _
    "      JBillType=1207,JDeptID,JStockID,JGoodsID,JAuxAttID1,JAuxAttID2,JCurrentInQty=0.0," & _
    "        JCurrentInAmt=0.0,JCurrentOutQty=sum(JGridQty)," & _
    "    JCurrentOutAmt=0.0" & _
    "        from TPosBillHist b" & _
    "    LEFT OUTER join TPosGridHist g ON b.JBillID =g.JBillID" & _
    "    LEFT OUTER join TStock s ON s.jid =b.JStockID" & _
    "    group by convert(char(20),JBillDate,120)," & _
    "        JDeptID,JStockID,JGoodsID,JAuxAttID1,JAuxAttID2 )" & _
    "    as  i   " & _
    "   left outer join TGoods on TGoods.JID=i.JGoodsID  " & _
    "    where TGoods.JMainProductsMark between 0 and 9  "
        ' Within that view, transfers 1205 and 1216 are credited to JSecondDeptID and
        ' JMoveInStockID, with an in amount only for 1216. POS quantities are summed per style-120
        ' date string, department, stock, goods and attributes, so sales within the same second
        ' collapse into one row. POS rows carry no JUseID condition. The TGoods filter again keeps
        ' only goods whose JMainProductsMark lies between 0 and 9, and drops rows with no goods
        ' match.
        PRunTransCmd(sSql)

        '辅助库存月结存明细
        sSQL = "if exists(select * from sysobjects where name = 'PCurStockaccAux') drop proc PCurStockaccAux"
        ' Sent on its own ahead of the create, for the same batch rule. PCurStockaccAux reads
        ' VAuxIOSListForCarryMonth and TCurCostPrice, and writes TStockAuxAcchist and
        ' TStockAuxAcc. The view created just above therefore has to exist whenever the procedure
        ' is executed.
        PRunTransCmd(sSql)

        ' PCurStockaccAux is the aux-attribute counterpart of CCurStockacc. Opening rows come from
        ' TStockAcc joined to TStockAuxAcc on year, month, stock and goods. The WHERE keeps only
        ' rows whose aux row has an attribute above 0, which makes the outer join act as a
        ' required match. Movements are likewise limited to attribute values above 0. Cost still
        ' comes from TCurCostPrice by department and goods only, so every attribute combination of
        ' one goods shares a price. Out amount is derived in the same balancing way as in the
        ' goods-level close.
        sSQL = "create proc PCurStockaccAux as  set nocount on " & _
          "select s.JYear,s.JMonth,s.JDeptID,  " & _
          " s.JStockID,s.JGoodsID,s.JAuxAttID1,  " & _
          " s.JAuxAttID2,JOpenQty=sum(s.JOpenQty),  " & _
          " JOpenAmt=sum(s.JOpenAmt),JCurrentInQty=sum(s.JCurrentInQty),  " & _
          " JCurrentInAmt=sum(s.JCurrentInAmt), JCurrentOutQty=sum(s.JCurrentOutQty),  " & _
          " JCurrentOutAmt=sum(s.JOpenAmt)+sum(s.JCurrentInAmt)-round(sum(s.JStockQty*isnull(c.JCostPrice,0)),2),  " & _
          " JStockQty=sum(s.JStockQty),JStockPrice=isnull(c.JCostPrice,0),  " & _
          " JStockAmt=round(sum(s.JStockQty*isnull(c.JCostPrice,0)),2)  " & _
          "into  #tmpVCurStockAccAux  " & _
          "from   " & _
          " (select s.JYear,s.JMonth,JBillType=0,s.JDeptID,  " & _
          " s.JStockID,s.JGoodsID,JAuxAttID1=isnull(x.JAuxAttID1,0),  " & _
          " JAuxAttID2=isnull(x.JAuxAttID2,0),  " & _
          " JOpenQty=case isnull(x.JAuxAttID1,0)+isnull(x.JAuxAttID2,0)    " & _
          " when 0 then s.JOpenQty else x.JOpenQty end,  " & _
          " JOpenAmt=case isnull(x.JAuxAttID1,0)+isnull(x.JAuxAttID2,0)    " & _
          " when 0 then s.JOpenAmt else x.JOpenAmt end,  " & _
          " JCurrentInQty=0.0,JCurrentInAmt=0.0,JCurrentOutQty=0.0,JCurrentOutAmt=0.0,  " & _
          " JStockQty=case isnull(x.JAuxAttID1,0)+isnull(x.JAuxAttID2,0)    " & _
          " when 0 then s.JOpenQty else x.JOpenQty end,  " & _
          " JStockAmt=0.0   " & _
          " from TStockAcc s   " & _
          " left outer join TStockAuxAcc x on x.JYear=s.JYear  " & _
          " and x.JMonth=s.JMonth and x.JStockID=s.JStockID  " & _
          " and x.JGoodsID=s.JGoodsID  " & _
          " where isnull(x.JAuxAttID1,0)>0 or isnull(x.JAuxAttID2,0)>0  " & _
          " union all  " & _
          " select JYear=year(JBillDate),JMonth=month(JBillDate),JBillType,JDeptID,JStockID,  " & _
          " JGoodsID,JAuxAttID1,JAuxAttID2,JOpenQty=0.0,JOpenAmt=0.0,JCurrentInQty,JCurrentInAmt,  " & _
          " JCurrentOutQty,JCurrentOutAmt=0.0,JStockQty=JCurrentInQty-JCurrentOutQty,JStockAmt=0.0  " & _
          " from VAuxIOSListForCarryMonth  " & _
          " where year(JBillDate)=(select JPara from TSystemPara where JID=41006)  " & _
          " and month(JBillDate)=(select JPara from TSystemPara where JID=41007)  " & _
          " and (JAuxAttID1>0 or JAuxAttID2>0) )  " & _
          " as s  " & _
          " left outer join TCurCostPrice c on c.JDeptID=s.JDeptID and c.JGoodsID=s.JGoodsID  " & _
          " group by s.JYear,s.JMonth,s.JDeptID,  " & _
          " s.JStockID,s.JGoodsID,s.JAuxAttID1,  " & _
          " s.JAuxAttID2,c.JCostPrice " & _
          "insert into TStockAuxAcchist " & _
          "  select JGoodsID,JAuxAttID1,JAuxAttID2,JYear,JMonth,JStockID,JDeptID,JOpenAmt,JOpenQty,JCurrentInAmt,JCurrentInQty," & _
          " JCurrentOutAmt,JCurrentOutQty,JStockamt,JStockqty from #tmpVCurStockAccAux" & _
          " delete from TStockAuxAcc " & _
          " insert into TStockAuxAcc " & _
          " select JGoodsID,JAuxAttID1,JAuxAttID2,JYear,JMonth,JStockID,JDeptID,JStockamt,JStockqty,0,0," & _
          " 0,0,JStockamt,JStockqty  from #tmpVCurStockAccAux" & _
          " declare @CurMonth int " & _
          " select @CurMonth=JPara from tsystempara where jid=41007 " & _
          "if @curmonth =12 " & _
          " update TStockAuxAcc set JYear=JYear+1,JMonth=1 " & _
          "else  update TStockAuxAcc set JMonth=JMonth+1 "
        ' The procedure then archives to TStockAuxAcchist, empties TStockAuxAcc and refills it
        ' with the closing values as next openings. The refill uses a positional list of fifteen
        ' values with no price column. The period then advances by the same month-12 rule. Because
        ' it values stock from TCurCostPrice, CCostPriceToTable has to run for the period first;
        ' otherwise every JStockAmt and every derived out amount use price 0.
        PRunTransCmd(sSql)


        '建月结存成本表
        sSQL = "CREATE TABLE TCurCostPrice (JYear INT DEFAULT 0, JMonth INT DEFAULT 0, " & _
                  "JIndieDeptID INT DEFAULT 0, " & _
                  "JDeptID INT DEFAULT 0, JGoodsID INT DEFAULT 0, JCostPrice DECIMAL(18,6) DEFAULT 0) "
        ' Creates the table that holds one cost price per period, independent department,
        ' department and goods, kept to six decimals. Its column order matches the select list of
        ' VCurCostPrice, which CCostPriceToTable copies with SELECT * by position. Adding or
        ' reordering a column in either place therefore shifts values into the wrong columns.
        ' Every column defaults to 0 when an insert leaves it out.
        PRunTransCmd(sSQL)

        '月结存成本视图
        sSQL = "if exists(select * from sysobjects where name = 'VCurCostPrice') " & _
         "drop view VCurCostPrice"
        ' Sent separately before the create, for the batch rule. The view reads the period from
        ' TSystemPara rows 41006 and 41007 at query time, so one definition serves every month.
        ' CCostPriceToTable captures whatever period those rows hold at the moment it runs.
        PRunTransCmd(sSQL)

        ' VCurCostPrice is a weighted average: summed cost amount over summed cost quantity,
        ' rounded to six places, and 0 when the quantity sum is 0. Opening 10 units worth 100 plus
        ' a receipt of 5 units worth 65 gives 165/15 = 11. The sources are opening TStockAcc rows
        ' with both quantity and amount nonzero, and the period's inbound IO lines net of tax plus
        ' shared fee, where 1401 adds amount only and 1216 counts for JSecondDeptID. Built
        ' construction goods, components on 1210 bills and 1404 amount adjustments are added as
        ' well.
        sSQL = "create VIEW VCurCostPrice as select VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID," & _
            " VDeptRelation.JDeptID,VSeleRecord.JGoodsID," & _
            "    JCostPrice=case sum(VSeleRecord.JCostQty) when 0 then 0.0" & _
            "    else round(sum(VSeleRecord.JCostAmt)/sum(VSeleRecord.JCostQty),6) end" & _
            "    from " & _
            "     (select JYear,JMonth,JDeptID,JGoodsID,JOpenQty as JCostQty,JOpenAmt as JCostAmt" & _
            "     from TStockAcc WHERE JOpenQty <>0 and JOpenAmt<>0" & _
            "     union all" & _
            "     select JYear=year(b.JBillDate),JMonth=month(b.JBillDate)," & _
            "     JDeptID =case b.JBillType when 1216 then JSecondDeptID else b.JDeptID end," & _
            "      g.JGoodsID, JCostQty=case b.JBillType" & _
            "     when 1401 then 0 else case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end end," & _
            "     JCostAmt=round(g.JGridAmt/(1+g.JTaxRate),2)+g.JSharedFeeAmt" & _
            "     from TStockIOBill b" & _
            "     left outer join TStockIOGrid g on g.JBillID=b.JID  " & _
            "     where b.JUseID>=0 and b.JPurchSaleMethod not in (4002,5002) " & _
            " and (b.JBillType in (1102,1104,1106,1401,1108,1216) " & _
            " or (b.JBillType in (1101,1299) and b.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0))) " & _
            "     and year(b.JBillDate)*100+month(b.JBillDate)" & _
            "     =(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007)" & _
            "     union all   " & _
            "      select JYear=year(b.JBillDate)," & _
            "     JMonth=month(b.JBillDate), b.JDeptID,b.JGoodsID," & _
            "     JCostQty=b.JStrucQty,JCostAmt=b.JBillAmt" & _
            "     from TConstructionBill b " & _
            "    where b.JUseID>=0 and b.JBillType in (1110)  " & _
            "     and year(b.JBillDate)*100+month(b.JBillDate)" & _
            "     =(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007)" & _
             "    union all" & _
            "     select JYear=year(b.JBillDate),JMonth=month(b.JBillDate)," & _
            "     TStock.JDeptID,g.JGoodsID, JCostQty=g.JGridQty," & _
            "     JCostAmt=g.JGridAmt" & _
            "     from TConstructionGrid g" & _
            "     left outer join TConstructionBill b on b.JID=g.JBillID " & _
            "     left outer join TStock on TStock.JID=g.JStockID where b.JUseID>=0" & _
            "     and b.JBillType in (1210)  " & _
            "     and year(b.JBillDate)*100+month(b.JBillDate)" & _
            "     =(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007)" & _
            "   union all" & _
            "     select JYear=year(b.JBillDate),JMonth=month(b.JBillDate)," & _
            "     b.JDeptID,g.JGoodsID,JCostQty=0.0,JCostAmt=g.JGridAmt" & _
            "     from TAdjBill b" & _
            "     left outer join TAdjGrid g on g.JBillID=b.JID    " & _
            "        where b.JUseID>=0" & _
            "     and b.JBillType = 1404 and b.JInventType=1 and year(b.JBillDate)*100+month(b.JBillDate)" & _
            "     =(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007) )" & _
            "    as VSeleRecord" & _
            "    left outer join VDeptRelation on VDeptRelation.JDeptID=VSeleRecord.JDeptID" & _
            "    group by VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID," & _
            " VDeptRelation.JDeptID,VSeleRecord.JGoodsID "
        ' The view groups by each source row's own year and month, so opening rows dated to a
        ' different period from the bills form separate price rows. Output department IDs come
        ' from VDeptRelation. A department absent there yields NULL JIndieDeptID and JDeptID, and
        ' such rows can never match the department joins in the close or repricing procedures, so
        ' those goods read as price 0.
        PRunTransCmd(sSQL)

        ' CCostPriceToTable replaces the whole contents of TCurCostPrice with the current
        ' averages, leaving out rows whose price is 0 or NULL. The procedures here that read the
        ' table join it with isnull, so a missing row also reads as 0. It is created with plain
        ' CREATE PROC, so it expects no procedure of that name to exist yet.
        sSQL = "CREATE PROC CCostPriceToTable AS " & _
               "DELETE TCurCostPrice " & _
               "INSERT INTO TCurCostPrice " & _
                "SELECT * FROM VCurCostPrice WHERE JCostPrice<>0 "
        ' CCostPriceToTable takes no parameters, so the prices it stores are always those of the
        ' period set in TSystemPara when it runs. CUpdatePriceCarryMonth, CCurStockacc and
        ' PCurStockaccAux read the stored table, not the view. Running them without first running
        ' this procedure reuses whatever prices were stored last.
        PRunTransCmd(sSQL)
        ' CUpdatePriceCarryMonth reprices the period's lines of bill types 1203, 1202, 1204, 1205
        ' and 1103 at the stored average cost for the bill's department and goods. Quantity 3 at
        ' cost 12.5 becomes price 12.5 and amount 37.5. Goods without a TCurCostPrice row get
        ' price and amount 0. The quantity is used as entered, with no JTransRate conversion.
        ' Bills with negative JUseID are left alone.
        sSQL = "create PROC CUpdatePriceCarryMonth AS  " & _
               "DECLARE @Year INT " & _
               "DECLARE @Month INT " & _
               "SELECT @Year=JPara FROM TSystemPara WHERE JID =41006 " & _
               "SELECT @Month=JPara FROM TSystemPara WHERE JID =41007 " & _
               "UPDATE TStockIOGrid  " & _
               "SET JGridPrice = isnull(c.JCostPrice,0), JGridAmt = JGridQty * isnull(c.JCostPrice,0) " & _
               "FROM TStockIOGrid g  " & _
               "LEFT OUTER JOIN TStockIOBill b ON b.JID=g.JBillID  " & _
               "LEFT OUTER JOIN TCurCostPrice c ON c.JDeptID=b.JDeptID AND c.JGoodsID=g.JGoodsID  " & _
               "WHERE (year(JBillDate)*100 + month(JBillDate))= (@Year * 100 + @Month)  " & _
                 "  and b.JUseID >= 0 and JBillType in (1203,1202,1204,1205,1103) " & _
                "  UPDATE TStockIOBill " & _
                "SET JBillAmt =JGridAmt " & _
                " FROM TStockIOBill b" & _
                " LEFT OUTER JOIN  (SELECT JBillid,SUM(JGridAmt) AS JGridAmt  " & _
                                " FROM TStockIOGrid " & _
                                "  GROUP BY jbillid ) g" & _
                                " ON b.JID=g.JBillID" & _
                " WHERE (year(JBillDate)*100 + month(JBillDate))= (@Year * 100 + @Month)  " & _
                "  and b.JUseID >= 0 and JBillType in (1203,1202,1204,1205,1103) "
        ' Line amounts are updated before bill totals because the second UPDATE sums the freshly
        ' written JGridAmt for each bill; in the other order it would store the old totals. A
        ' selected bill with no grid lines gets NULL JBillAmt through the outer join. Both updates
        ' use the same period and type filter, so only the bills whose lines were repriced are
        ' totalled again.
        PRunTransCmd(sSQL)

        '月结回退
        sSQL = "create PROC CBackCarryMonth   " & _
" AS   " & _
" DECLARE @sFields VARCHAR(5000)  " & _
" DECLARE @sPeriod VARCHAR(1000)  " & _
" DECLARE @iYear int  " & _
" DECLARE @iMonth int  " & _
" SELECT @iYear=JPara FROM TSystemPara WHERE JID=41006  " & _
" SELECT @iMonth=JPara FROM TSystemPara WHERE JID=41007  " & _
" IF @iMonth=1   " & _
"  SET @sPeriod=' Where JYear =' +CONVERT(VARchar(10),(@iYear-1)) +' and JMonth =12'  " & _
"  ELSE   " & _
"  SET @sPeriod=' Where JYear =' +CONVERT(VARchar(10),@iYear) +' and JMonth >=' +CONVERT(VARchar(10),(@iMonth-1))  " & _
      " " & _
"  BEGIN  " & _
"   SET @sFields='JGoodsID, JYear,JMonth,JStockID,JDeptID,JOpenAmt,  " & _
"   JOpenQty,JCurrentInAmt,JCurrentInQty,JCurrentOutAmt,JCurrentOutQty,JStockAmt,JStockQty,JStockPrice'  " & _
"   DELETE TStockAcc  " & _
"   exec('INSERT INTO TStockAcc(' +@sFields +')  " & _
"   select ' + @sFields+ ' from TStockAccHist ' +@sPeriod )  " & _
"   exec('delete from TStockAccHist ' +@sPeriod )     " & _
"  END  " & _
"  BEGIN  " & _
"   SET @sFields='JGoodsID,JAuxAttID1,JAuxAttID2,JYear,JMonth,JStockID,JDeptID,  " & _
"   JOpenAmt,JOpenQty,JCurrentInAmt,JCurrentInQty,JCurrentOutAmt,JCurrentOutQty,  " & _
"   JStockAmt,JStockQty'  " & _
"   DELETE TStockAuxAcc  " & _
"   exec('INSERT INTO TStockAuxAcc(' +@sFields +')  " & _
"   select ' + @sFields+ ' from TStockAuxAccHist ' +@sPeriod )  " & _
"   exec('delete from TStockAuxAccHist ' +@sPeriod )     " & _
"  END  " & _
"  BEGIN  " & _
"   SET @sFields='JDeptID,JSupClientID,JYear,JMonth,JOpenAmt,JCurrentInAmt,  " & _
"   JCurrentOutAmt,JEndAmt,JDeptAsSupClientID'  " & _
"   DELETE TPayCollectAcc  " & _
"   exec('INSERT INTO TPayCollectAcc(' +@sFields +')  " & _
"   select ' + @sFields+ ' from TPayCollectAccHist ' +@sPeriod )  " & _
"   exec('delete from TPayCollectAccHist ' +@sPeriod )     " & _
"  END  " & _
"  BEGIN  " & _
"   SET @sFields='JBankID,JYear,JMonth,JOpenAmt,JCurrentInAmt,JCurrentOutAmt,JEndAmt'  " & _
"   DELETE TBankAcc  " & _
"   exec('INSERT INTO TBankAcc(' +@sFields +')  " & _
"   select ' + @sFields+ ' from TBankAccHist ' +@sPeriod )  " & _
"   exec('delete from TBankAccHist ' +@sPeriod )     " & _
"  END  " & _
"  BEGIN  " & _
"   SET @sFields='JYear,JMonth,JStockID,JGoodsID,JBatchCode,JExpirationDaten,JOpenQty'  " & _
"   DELETE TStockBatchAcc  " & _
"   exec('INSERT INTO TStockBatchAcc(' +@sFields +')  " & _
"   select ' + @sFields+ ' from TStockBatchAccHist ' +@sPeriod )  " & _
"   exec('delete from TStockBatchAccHist ' +@sPeriod )     " & _
"  END  " & _
"  BEGIN  " & _
"   SET @sFields='JAccID,JYear,JMonth,JOpenAmt,JCurrentInAmt,JCurrentOutAmt,JEndAmt'  " & _
"   DELETE TInOneAcc  " & _
"   exec('INSERT INTO TInOneAcc(' +@sFields +')  " & _
"   select ' + @sFields+ ' from TInOneAccHist ' +@sPeriod )  " & _
"   exec('delete from TInOneAccHist ' +@sPeriod )     " & _
"  END  " & _
"  BEGIN  " & _
"   SET @sFields='JDeptID,JSupClientID,JGoodsID,JYear,JMonth,JOpenAmt,JOpenQty,  " & _
"   JOpenCostPrice,JCurrentInAmt,JCurrentInQty,JCurrentOutAmt,JCurrentOutQty,  " & _
"   JStockAmt,JStockQty,JOperType'  " & _
"   DELETE TLoanConsAcc  " & _
"   exec('INSERT INTO TLoanConsAcc(' +@sFields +')  " & _
"   select ' + @sFields+ ' from TLoanConsAccHist ' +@sPeriod )  " & _
"   exec('delete from TLoanConsAccHist ' +@sPeriod )     " & _
"  END  " & _
"  BEGIN  " & _
"   SET @sFields='JYear,JMonth,JStockID,JGoodsID,JOpenPrice,JOpenQty,JOpenAmt,JQueueID'  " & _
"   DELETE TStockQueueAcc  " & _
"   exec('INSERT INTO TStockQueueAcc(' +@sFields +')  " & _
"   select ' + @sFields+ ' from TStockQueueAccHist ' +@sPeriod )  " & _
"   exec('delete from TStockQueueAccHist ' +@sPeriod )     " & _
"  END  " & _
"  BEGIN  " & _
"   DECLARE @iPara INT  " & _
"   SELECT @iPara=JPara FROM TSystemPara WHERE JID=41013  " & _
"   IF @iPara=0  " & _
"   DELETE TProductCodeStock  " & _
"  END  "

        ' CBackCarryMonth rolls eight ledgers back to an archived period. Each live table is
        ' emptied and refilled from its Hist table through an explicit column list, and the copied
        ' history rows are then deleted. The same rows therefore cannot be restored twice, and a
        ' live table stays empty when history has none. With row 41007 at 1, the period is month
        ' 12 of the previous year. Otherwise it is the same year with JMonth at or above the
        ' previous month, so month 5 restores month 4 and any later months. TProductCodeStock is
        ' cleared when row 41013 is 0, and TSystemPara is left unchanged.
        PRunTransCmd(sSQL)

        '建立V9视图
        '串码库存
        sSQL = "if exists(select * from sysobjects where name = 'VProductCodeStock') " & _
                "drop view VProductCodeStock"
        ' Sent alone before the create, for the batch rule. PCurProductCode reads this view, and
        ' the view builds on TProductCodeStock, which CBackCarryMonth empties when TSystemPara row
        ' 41013 is 0. After such a rollback, the view counts only POS lines and bills from the
        ' current period onward.
        PRunTransCmd(sSQL)

        ' VProductCodeStock counts each serial code per department, stock and goods with two
        ' measures. Both start from TProductCodeStock rows at 1 each and add movements from bills
        ' dated in or after the current period. Types 1101 to 1199 add 1 and other types up to
        ' 1299 subtract 1. Transfers add 1 at the receiving side, and replacement bills subtract
        ' the old code and add JInProductCode. JProductCodeQty takes all of those bills, while
        ' JCurQty keeps only bills exactly in the current period. POS lines with a non-empty code
        ' subtract their quantity, with no date or JUseID condition.
        sSQL = "Create view VProductCodeStock as " & _
            "    SELECT t.JDeptID, JDeptCode = d.JClassCode, " & _
            "        JDeptName = d.JClassName, t.JStockID, " & _
            "        JStockCode = TStock.JClassCode, JStockName = TStock.JClassName, " & _
            "        t.JGoodsID, TGoods.JGoodsCode, TGoods.JGoodsName, " & _
            "        t.JProductCode, JCurQty = SUM(t.JCurQty), " & _
            "        JProductCodeQty = SUM(t.JProductCodeQty) " & _
            "      FROM ( " & _
            "      SELECT JDeptID, JStockID, JGoodsID, JProductCode, JCurQty = 1, " & _
            "        JProductCodeQty = 1 FROM TProductCodeStock " & _
            "       UNION ALL " & _
            "       SELECT b.JDeptID, b.JStockID, p.JGoodsID, " & _
            "        p.JProductCode, JCurQty = CASE year(b.JBillDate) * 100 + month(b.JBillDate) WHEN " & _
            "       (SELECT JPara FROM TSystemPara WHERE JID = 41006) * 100 + " & _
            "       (SELECT JPara FROM TSystemPara WHERE JID = 41007) THEN CASE WHEN b.JBillType BETWEEN " & _
            "        1101 AND 1199 THEN 1 ELSE - 1 END ELSE 0 END,JProductCodeQty = CASE WHEN b.JBillType BETWEEN 1101 AND " & _
            "        1199 THEN 1 ELSE - 1 END " & _
            "    FROM TProductCode p " & _
            "       LEFT OUTER JOIN TStockIOBill b ON p.JBillID = b.JID " & _
            "       WHERE year(b.JBillDate) * 100 + month(b.JBillDate) " & _
            "        >=(SELECT JPara FROM TSystemPara WHERE JID = 41006) * 100 + (SELECT JPara FROM TSystemPara " & _
            "       WHERE JID = 41007) AND b.JUseID >= 0 AND b.JBillType BETWEEN 1101 AND 1299 " & _
            "      UNION ALL " & _
            "       SELECT JDeptID = b.JSecondDeptID, JStockID = b.JMoveInStockID, p.JGoodsID, " & _
            "        p.JProductCode, JCurQty = CASE year(b.JBillDate)* 100 + month(b.JBillDate) WHEN " & _
            "       (SELECT JPara FROM TSystemPara  WHERE JID = 41006) * 100 +(SELECT JPara FROM TSystemPara " & _
            "        WHERE JID = 41007) THEN 1 ELSE 0 END, JProductCodeQty = 1 " & _
            "       FROM TProductCode p " & _
            "       LEFT OUTER JOIN TStockIOBill b ON p.JBillID = b.JID " & _
            "       WHERE year(b.JBillDate) * 100 + month(b.JBillDate) >=(SELECT JPara FROM TSystemPara " & _
            "       WHERE JID = 41006) * 100 + (SELECT JPara FROM TSystemPara " & _
            "       WHERE JID = 41007) AND b.JUseID >= 0 AND  " & _
            "         b.JBillType IN (1205,1216) " & _
            "      UNION ALL" & _
            "      SELECT b.JDeptID, b.JStockID," & _
            "      g.JGoodsID,  " & _
            "        JProductCode=g.JProductCode, " & _
            "      JCurQty =-1,JProductCodeQty=-1 " & _
            "      FROM TProductCodeReplaceBill b  " & _
            "       LEFT OUTER JOIN TProductCodeReplaceGrid g ON g.JBillID = b.JID  " & _
            "        WHERE year(b.JBillDate) * 100 + month(b.JBillDate)  " & _
            "         >=(SELECT JPara FROM TSystemPara WHERE JID = 41006) * 100 + (SELECT JPara FROM TSystemPara " & _
            "        WHERE JID = 41007) AND b.JUseID >= 0 AND b.JBillType=1215 " & _
            "      UNION ALL " & _
            "      SELECT b.JDeptID, b.JStockID, " & _
            "       g.JGoodsID,  " & _
            "         JProductCode=g.JInProductCode, " & _
            "       JCurQty =1,JProductCodeQty=1 " & _
            "      FROM TProductCodeReplaceBill b  " & _
            "          LEFT OUTER JOIN TProductCodeReplaceGrid g ON g.JBillID = b.JID   " & _
            "         WHERE year(b.JBillDate) * 100 + month(b.JBillDate)  " & _
            "        >=(SELECT JPara FROM TSystemPara WHERE JID = 41006) * 100 + (SELECT JPara FROM TSystemPara " & _
            "        WHERE JID = 41007) AND b.JUseID >= 0 AND b.JBillType=1215 " & _
            "      UNION ALL " & _
            "       Select JDeptID,JStockID,JGoodsID,JProductCode,sum(JCurQty)JCurQty, " & _
            "       sum(JProductCodeQty)JProductCodeQty " & _
            "       FROM(  " & _
            "         select JDeptID = TStock.JDeptID,JStockID, " & _
            "        JGoodsID,JProductCode, " & _
            "        JCurQty = JGridQty * -1 ,JProductCodeQty = JGridQty * -1 " & _
            "        from TPosGrid " & _
            "         Left outer join TPosBill ON TPosGrid.JBillID = TPosBill.JID  " & _
            "         Left outer join TStock ON TPosBill.JStockID = TStock.JID " & _
            "        where JProductCode <>'' " & _
            "       UNION ALL " & _
            "        select JDeptID = TStock.JDeptID,JStockID, " & _
            "        JGoodsID,JProductCode, " & _
            "        JCurQty = JGridQty * -1 ,JProductCodeQty = JGridQty * -1 " & _
            "        from TPosGridHist " & _
            "         Left outer join TPosBillHist ON TPosGridHist.JBillID = TPosBillHist.JBillID  " & _
            "         Left outer join TStock ON TPosBillHist.JStockID = TStock.JID " & _
            "        where JProductCode <>'' " & _
            "       )as ThisGrid " & _
            "       group by JDeptID,JStockID,JGoodsID,JProductCode " & _
            "      ) AS t " & _
            "       LEFT OUTER JOIN TDepartment d ON d.JID = t.JDeptID " & _
            "       LEFT OUTER JOIN TStock ON TStock.JID = t.JStockID " & _
            "       LEFT OUTER JOIN TGoods ON TGoods.JID = t.JGoodsID  " & _
            "     GROUP BY t.JDeptID, d.JClassCode, d.JClassName,  " & _
            "         t.JStockID, TStock.JClassCode, TStock.JClassName,  " & _
            "         t.JGoodsID, TGoods.JGoodsCode, TGoods.JGoodsName,  " & _
            "         t.JProductCode  " & _
            "      HAVING SUM(t.JCurQty) > 0 OR SUM(t.JProductCodeQty) > 0  " & _
            " "
        ' The HAVING keeps a code while either sum is positive. A baseline code sold through POS
        ' nets 0 on both measures and disappears. A baseline code issued on a bill of a later
        ' period nets JCurQty 1 and JProductCodeQty 0, so it stays listed. Code and name columns
        ' come from outer lookups and are NULL when the ID has no match.
        PRunTransCmd(sSQL)

        ' PCurProductCode rebuilds TProductCodeStock from the view. The view's baseline reads
        ' TProductCodeStock itself, so the result is first copied into #TProCode. Deleting before
        ' that copy would empty the baseline and lose every code the view derives from it. After
        ' the rebuild, the view's baseline equals its own last result.
        sSQL = "create proc PCurProductCode as " & _
             " set nocount ON " & _
             "SELECT JDeptID,JStockID,JGoodsID,JProductCode INTO #TProCode FROM VProductCodeStock " & _
             "DELETE TProductCodeStock " & _
             "INSERT INTO TProductCodeStock " & _
             "SELECT JDeptID,JStockID,JGoodsID,JProductCode FROM #TProCode "
        ' The final insert names no columns, so it relies on TProductCodeStock taking department,
        ' stock, goods and code as its four values in that order. Because the source is the
        ' grouped view, each code appears once per department, stock and goods combination in the
        ' rebuilt table.
        PRunTransCmd(sSQL)

        '建立单据已复

        'DataBillInfo
        sSQL = "if exists(select * from sysobjects where name = 'VChkBillBrow') drop view VChkBillBrow"
        ' Sent separately, for the batch rule. The view is recreated in full each time, and every
        ' bill table in the approval list appears as one branch of the UNION ALL below.
        PRunTransCmd(sSQL)

        ' VChkBillBrow puts the headers of many bill tables into one browse list with common
        ' columns. Most branches keep rows where JUseID >= 0 or JUseID % 10 = -5. T-SQL's
        ' remainder takes the sign of the dividend, so -5, -15 and -25 pass, while -1 and -10 do
        ' not. TOrderBill instead excludes only -1. Where a custom code is non-blank, JBillCode
        ' becomes code and custom code joined by a slash, e.g. A1/X9, whereas VInventTableBillBrow
        ' shows the custom code alone.
        sSQL = "create View VChkBillBrow as                " & _
               "               SELECT TChkBillBrow.JID, TChkBillBrow.JBillType, TChkBillBrow.JBillDate,                       " & _
               "                      TChkBillBrow.JBillCode, TChkBillBrow.JDeptID,                       " & _
               "                      JDeptCode = CASE TChkBillBrow.JDeptID WHEN 0 THEN '' ELSE TDepartment.JClassCode                       END,                       " & _
               "                      JDeptName = CASE TChkBillBrow.JDeptID WHEN 0 THEN '' ELSE TDepartment.JClassName                       END,                       " & _
               "                      JBillName = CASE TChkBillBrow.JBillType WHEN 0 THEN '' ELSE '[' + TBillInfo.JName +                       ']' END, TChkBillBrow.JBillAmt, TChkBillBrow.JInputrID,                       " & _
               "                      JInputrCode = CASE TChkBillBrow.JInputrID WHEN 0 THEN '' ELSE TUser.JUserCode END,                       " & _
               "                      JInputrName = CASE TChkBillBrow.JInputrID WHEN 0 THEN '' ELSE TUser.JUserName                       END, TChkBillBrow.JChkrID,                       " & _
               "                      JChkrCode = CASE TChkBillBrow.JChkrID WHEN 0 THEN '' ELSE TUserChkrID.JUserCode                       END,                       " & _
               "                      JChkrName = CASE TChkBillBrow.JChkrID WHEN 0 THEN '' ELSE TUserChkrID.JUserName                       END ," & _
               "           JUseID= isnull(TChkBillBrow.JUseID,0),        JSecondDeptID     " & _
               "                FROM (SELECT JID, JBillType, JBillDate, " & _
               "         JBillCode=case when  len(rtrim(ltrim(isnull(JCustomBillCode,''))))>0 then JBillCode+'/'+JCustomBillCode else  JBillCode end, " & _
               "                 JDeptID, JBillAmt, JInputrID,                              " & _
               "   JChkrID ,JUseID,JSecondDeptID                       FROM TStockIOBill                        " & _
               "   WHERE (JUseID >= 0  or JUseID %10=-5)                 " & _
               "        UNION ALL                        " & _
               "           SELECT JID, JBillType, JBillDate,             " & _
               "  JBillCode=case when  len(rtrim(ltrim(isnull(JCustomBillCode,''))))>0 then JBillCode+'/'+JCustomBillCode else  JBillCode end," & _
               "        JDeptID, JBillAmt, JInputrID,                               " & _
               "   JChkrID,JUseID,JSecondDeptID=0                        FROM TAdjBill                        " & _
               "   WHERE (JUseID >= 0  or JUseID %10=-5)                        UNION ALL                        " & _
               "   SELECT JID, JBillType, JBillDate,    JBillCode=case when  len(rtrim(ltrim(isnull(JCustomBillCode,''))))>0 then JBillCode+'/'+JCustomBillCode else  JBillCode end,    " & _
               "   JDeptID, JBillAmt, JInputrID, JChkrID,JUseID,JSecondDeptID                    " & _
               "   FROM TOrderBill                        " & _
               "  WHERE JUseID <> - 1                        " & _
               "   UNION ALL                        SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt, JInputrID,                              " & _
               " JChkrID,JUseID,JSecondDeptID=0                      FROM TPayCollectBill                        " & _
               "   WHERE (JUseID >= 0  or JUseID %10=-5)                      " & _
               "  UNION ALL                        SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt, JInputrID,                              " & _
               " JChkrID,JUseID,JSecondDeptID=0                        FROM TIncomeExpensesBill                        " & _
               "   WHERE (JUseID >= 0  or JUseID %10=-5)                      " & _
               "   UNION ALL                        SELECT JID, JBillType, JBillDate, JBillCode = '', JDeptID, JBillAmt, JInputrID,                            " & _
               "   JChkrID ,JUseID,JSecondDeptID                       FROM TBankIOBill                        " & _
               "   WHERE (JUseID >= 0  or JUseID %10=-5)                        " & _
               "   UNION ALL                        SELECT JID, JBillType, JBillDate, JBillCode = '', JDeptID, JBillAmt, JInputrID,                          " & _
               "         JChkrID  ,JUseID,JSecondDeptID=0                      FROM TBankTransBill                        " & _
               "   WHERE (JUseID >= 0  or JUseID %10=-5)                      " & _
               "   UNION ALL                        SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt, JInputrID,                           " & _
               "           JChkrID,JUseID ,JSecondDeptID=0                       FROM TInOneAccBill                        " & _
               "   WHERE (JUseID >= 0  or JUseID %10=-5)                        UNION ALL                        " & _
               "   SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt, JInputrID,                               " & _
               "                           JChkrID ,JUseID,JSecondDeptID=0                       " & _
               " FROM TConstructionBill                        WHERE (JUseID >= 0  or JUseID %10=-5)                        " & _
               " UNION ALL                        SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt, JInputrID,                               " & _
               "            JChkrID ,JUseID,JSecondDeptID=0                       FROM TContractBill                        WHERE (JUseID >= 0  or JUseID %10=-5)                        " & _
               "          UNION ALL                        SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt = 0, JInputrID,                               " & _
               "          JChkrID,JUseID ,JSecondDeptID=0                       FROM TVerifyBill                        " & _
               "   WHERE (JUseID >= 0  or JUseID %10=-5)                        UNION ALL                        " & _
               "  SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt = 0, JInputrID,                               " & _
               "   JChkrID ,JUseID,JSecondDeptID=0                       FROM TShiftClrBill                       " & _
               "    WHERE (JUseID >= 0  or JUseID %10=-5)                     UNION ALL                        " & _
               "  SELECT JID, JBillType, JBillDate,    JBillCode=case when  len(rtrim(ltrim(isnull(JCustomBillCode,''))))>0 then JBillCode+'/'+JCustomBillCode else  JBillCode end, " & _
               "    JDeptID, JBillAmt, JInputrID,                               " & _
               "   JChkrID,JUseID ,JSecondDeptID=0                       FROM TInvoiceBill                        " & _
               "    WHERE (JUseID >= 0  or JUseID %10=-5)                     UNION ALL                        " & _
               "  SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt=JTotalSettleAmt-JTotalSubAmt, JInputrID,                               " & _
               "   JChkrID ,JUseID,JSecondDeptID=0                       FROM TSettleBill                        " & _
               "   WHERE (JUseID >= 0  or JUseID %10=-5)                  UNION ALL                        " & _
               "  SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt=0.0, JInputrID,                               " & _
               "                JChkrID,JUseID,JSecondDeptID=0                   FROM TMemberCardIssueBill                   WHERE (JUseID >= 0  or JUseID %10=-5)                 UNION ALL                SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt=0.0, JInputrID,                              JChkrID ,JUseID ,JSecondDeptID=0                       " & _
               " FROM  TProductCodeReplaceBill                     WHERE (JUseID >= 0  or JUseID %10=-5) " & _
               "           UNION ALL   " & _
               "    SELECT JID,   " & _
               "    JBillType,   " & _
               "    JBillDate,   " & _
               "    JBillCode,   " & _
               "    JDeptID,   " & _
               "    JBillAmt = 0.0,   " & _
               "    JInputrID,   " & _
               "    JChkrID,   " & _
               "    JUseID,JSecondDeptID=0   " & _
               "    FROM   TSecondPromoleBill   " & _
               "    WHERE  (JUseID >= 0 OR JUseID % 10 = -5)   " & _
               "    UNION ALL   " & _
               "    SELECT JID,   " & _
               "    JBillType,   " & _
               "    JBillDate,   " & _
               "    JBillCode,   " & _
               "    JDeptID,   " & _
               "    JBillAmt = JBuyAmt,   " & _
               "    JInputrID,   " & _
               "    JChkrID,   " & _
               "    JUseID ,JSecondDeptID=0  " & _
               "    FROM   T100Add1Bill   " & _
               "    WHERE  (JUseID >= 0 OR JUseID % 10 = -5)          " & _
               "  ) AS TChkBillBrow LEFT OUTER JOIN                      " & _
               "  TDepartment ON TChkBillBrow.JDeptID = TDepartment.JID LEFT OUTER JOIN                      " & _
               "  TBillInfo ON TChkBillBrow.JBillType = TBillInfo.JID LEFT OUTER JOIN                      " & _
               "  TUser ON TChkBillBrow.JInputrID = TUser.JID LEFT OUTER JOIN                      " & _
               "  TUser AS TUserChkrID ON TChkBillBrow.JChkrID = TUserChkrID.JID      "
        ' Bank bills carry a blank code, several bill kinds carry a zero amount, and TSettleBill
        ' shows JTotalSettleAmt minus JTotalSubAmt. Lookup columns are blank when the ID is 0, and
        ' JBillName wraps the TBillInfo name in brackets. TUser is joined twice, once for the
        ' inputter and once for the checker, and a NULL JUseID is shown as 0. Every branch keeps
        ' the same ten columns in the same order, because UNION ALL pairs columns by position.
        PRunTransCmd(sSQL)

        'TPosBillHist增加JNetOrderCode字段
        sSQL = "ALTER TABLE TPosBillHist ADD JNetOrderCode varchar(60) DEFAULT '' "
        ' Adds JNetOrderCode to TPosBillHist with an empty-string default. The statement has no
        ' existence check, so it assumes the column is not there yet. Its sixty-character width
        ' bounds any value written later.
        PRunTransCmd(sSQL)

        ' In SQL Server, adding a nullable column with a DEFAULT leaves existing rows NULL unless
        ' WITH VALUES is given; the default applies only to later inserts. This update sets every
        ' existing row to the empty string, so old rows hold the same value new rows get by
        ' default.
        sSQL = "Update TPosBillHist set JNetOrderCode='' "
        ' Runs after the ALTER in a separate call, because SQL Server compiles a whole batch
        ' first, and a column added in that batch would not be known when a later statement of the
        ' same batch referring to it is compiled.
        PRunTransCmd(sSQL)

        '串码表增加订单id
        sSQL = "if exists (Select * From sysobjects where name ='TProductCode') " & _
               " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JOrderID' and id = " & _
               "(Select id From sysobjects where name ='TProductCode')) ALTER TABLE TProductCode ADD JOrderID INT  DEFAULT 0 "
        ' Adds JOrderID only when TProductCode exists and syscolumns lists no column of that name
        ' for it, so this step can be repeated without error. As with JNetOrderCode, existing rows
        ' start as NULL despite DEFAULT 0, and the next update then fills them.
        PRunTransCmd(sSQL)

        ' Copies JOrderID onto each serial code from the stock grid line with the same bill and
        ' goods. Because the join is outer, a code with no such line is set to NULL. When several
        ' grid lines share that bill and goods, SQL Server takes the value from one of them with
        ' no defined choice.
        sSQL = " UPDATE TProductCode  SET  jorderid = b.jorderid  FROM   TProductCode  a  LEFT OUTER JOIN tstockiogrid b  ON  b.jbillid = a.jbillid AND a.jgoodsid = b.jgoodsid "
        ' Sent as its own batch after the ALTER, for the same compile-time reason as the
        ' TPosBillHist update. It runs on every call of the routine, so existing JOrderID values
        ' are recomputed from the grid lines each time.
        PRunTransCmd(sSQL)

        '销售分析
        sSQL = "ALTER VIEW VSaleAnalyse AS SELECT VSaleStatus.JID,        VSaleStatus.JBillDate,        VSaleStatus.JBillCode,        VSaleStatus.JBillType,        VSaleStatus.JRedkey,        VSaleStatus.JDeptID,        VSaleStatus.JStockID,        VSaleStatus.JStockCode,        VSaleStatus.JStockName,        VSaleStatus.JDeptCode,        VSaleStatus.JDeptName,        VSaleStatus.JSecondDeptID,        VSaleStatus.JSecondDeptCode,        VSaleStatus.JSecondDeptName,        VSaleStatus.JHandleID,        VSaleStatus.JHandleCode,        VSaleStatus.JHandleName,        VSaleStatus.JAreaID,        VSaleStatus.JAreaCode,        VSaleStatus.JAreaName,        VSaleStatus.JSupClientClassID,        VSaleStatus.JSupClientID,        VSaleStatus.JSupClientCode,        VSaleStatus.JSupClientName,        VSaleStatus.JSecondDeptType,        VSaleStatus.JMemo,        VSaleStatus.JClassID,        VSaleStatus.JClassCode,        VSaleStatus.JClassName,        VSaleStatus.JGoodsID,        VSaleStatus.JGoodsCode,        VSaleStatus.JGoodsName,        VSaleStatus.JColorID,        VSaleStatus.JColorName,        VSaleStatus.JBillColorName,        VSaleStatus.JModel,        VSaleStatus.JUnit,        VSaleStatus.JSeasonID,        VSaleStatus.JBrandID,        VSaleStatus.JBrandCode,        VSaleStatus.JBrandName,        VSaleStatus.JSex,        VSaleStatus.JPlace,        VSaleStatus.JSaleQty,        JSaleQuantityPercent = 0.0,        VSaleStatus.JSaleAmt,        VSaleStatus.JSaleTax,        JSaleAmountPercent = 0.0,        VSaleStatus.JGridAmt,        VSaleStatus.JClrAmt,               VSaleStatus.JPurchSaleMethod,        JCostPrice = CASE VSaleStatus.JPurchSaleMethod                          WHEN 5002 THEN VSaleStatus.JCostPrice                          ELSE ISNULL(VSaleCostPrice.JCostPrice, 0.0)                     END,        JCostAmt = ROUND(            CASE VSaleStatus.JPurchSaleMethod                 WHEN 5002 THEN VSaleStatus.JCostPrice                 ELSE ISNULL(VSaleCostPrice.JCostPrice, 0.0)            END * VSaleStatus.JSaleQty,            2        ),        JGPAmt = VSaleStatus.JSaleAmt -ROUND(            CASE VSaleStatus.JPurchSaleMethod                 WHEN 5002 THEN VSaleStatus.JCostPrice                 ELSE ISNULL(VSaleCostPrice.JCostPrice, 0.0)            END * VSaleStatus.JSaleQty,            2        ),        JGPPercent = 0.0,        JSingleGPPercent = 0.0,        VSaleStatus.JSupplierID,        VSaleStatus.JSupplyType,        VSaleStatus.JSupplierCode,        VSaleStatus.JSupplierName,        VSaleStatus.JGridType FROM   VSaleStatus        LEFT OUTER JOIN VSaleCostPrice             ON  VSaleCostPrice.JYear = YEAR(VSaleStatus.JBillDate)             AND VSaleCostPrice.JMonth = MONTH(VSaleStatus.JBillDate)             AND VSaleCostPrice.JDeptID = VSaleStatus.JDeptID             AND VSaleCostPrice.JGoodsID = VSaleStatus.JGoodsID "
        ' VSaleAnalyse takes the cost from the sale line itself when JPurchSaleMethod is 5002.
        ' Otherwise it uses VSaleCostPrice for the bill's year, month, department and goods, or 0
        ' when there is none. Cost amount rounds price times quantity to two places, and gross
        ' profit is sale amount minus that: qty 4 at cost 2.345 gives 9.38, and sale amount 12
        ' leaves 2.62. The same CASE appears in three columns, so a change to the cost rule has to
        ' be made in each. The percent columns are fixed at 0.0 here.
        PRunTransCmd(sSQL)

        '生成凭证分录调价单过滤0单据
        sSQL = "alter view VAccGridForAdjPurch  " & _
                        " as select TAdjGrid.JID,JMemo='',TAdjGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                        "   JDebitAmt=TAdjGrid.JGridAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,  " & _
                        "   JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1  " & _
                        "   from TAdjBill  " & _
                        "   left outer join TAdjGrid on TAdjGrid.JBillID=TAdjBill.JID  " & _
                        "   left outer join TGoods on TGoods.JID=TAdjGrid.JGoodsID  " & _
                        "   left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID  " & _
                        "   left outer join     " & _
                        "     (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)  " & _
                        "   as TmpAccForBillTrans   " & _
                        "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID  " & _
                        "   left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)  " & _
                        "   where TAdjBill.JBillType=1404 and TAdjBill.JInventType=1 and TAdjBill.JAccBillID=0 and TAdjBill.JUseID>=0  " & _
                        " union all  " & _
                        "   select TAdjGrid.JID,JMemo='',TAdjGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                        "   JDebitAmt=TAdjGrid.JGridAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,  " & _
                        "   JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1  " & _
                        "   from TAdjBill  " & _
                        "   left outer join TAdjGrid on TAdjGrid.JBillID=TAdjBill.JID  " & _
                        "   left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID  " & _
                        "   left outer join    " & _
                        "     (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=140402)  " & _
                        "   as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID   " & _
                        "   where TAdjBill.JBillType=1404 and TAdjBill.JInventType=0 and TAdjBill.JAccBillID=0 and TAdjBill.JUseID>=0  " & _
                        " union all  " & _
                        "   select JID=0,JMemo='',JBillID=TAdjBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                        "   JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TAdjBill.JBillAmt,JCreditQty=0.0,  " & _
                        "   JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,  " & _
                        "   JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty   " & _
                        "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0)   " & _
                        "   when 0 then 0 else TAdjBill.JSupClientID end,JDCID=-1  " & _
                        "   from TAdjBill  " & _
                        "   left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID  " & _
                        "   left outer join    " & _
                        "     (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=212101)  " & _
                        "   as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID   " & _
                        "   where TAdjBill.JBillType=1404 and TAdjBill.JAccBillID=0 and TAdjBill.JUseID>=0 "
        ' VAccGridForAdjPurch builds voucher lines for 1404 adjustment bills with JAccBillID 0 and
        ' JUseID >= 0. JInventType 1 lines debit the account mapped under 306001 for the
        ' independent department and goods class. JInventType 0 lines debit the 140402 account,
        ' matched by department only. Each bill also gets one credit line, with JID 0 and JDCID
        ' -1, for its JBillAmt from the 212101 mapping. The supplier goes into JAuxSupClientID
        ' only when that account has a TAccountAuxiliaty row with JAuxiliatyID 4. A missing
        ' mapping gives account 0, and each extra matching mapping row repeats the line.
        PRunTransCmd(sSQL)

    End Sub
End Class
