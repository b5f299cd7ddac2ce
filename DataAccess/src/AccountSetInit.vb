Imports System
Partial Public Class AccountSet
#Region "自动生成代码（2010-4-15 18:56:53）"
    ''' <summary>
    ''' Installs one report's stored procedure and its display rows, then replaces the average cost
    ''' price procedure. Each statement group goes to PRunTransCmd in a fixed order: the
    ''' CSendQtyDayGather procedure, then the rows that lay out its columns, then a sysobjects
    ''' check, drop and create for CCostPriceForAvg.
    ''' </summary>
    Private Sub PAfterCreate2009_12_20091230()
        ' Holds one SQL batch at a time. Each assignment below replaces the previous text instead
        ' of appending to it, so every batch has to be sent before the next one is built.
        Dim sSql As String = ""

        ' The whole query sits inside exec(' ... ') so that @sCondition becomes part of the
        ' statement text. It is spliced in after the joins and before group by, so a caller passes
        ' either an empty string or a complete clause that starts with where. JGridPrice is a
        ' quantity-weighted average: lines of 2 units for 10 and 3 units for 20 give 30/5 = 6, and
        ' a zero quantity sum yields 0 instead of dividing by zero. With a JChkrQty sum of 4,
        ' JChkrAmt is then 24. JSendQty counts JChkrQty only where JGoodsConfirmID is non-zero.
        sSql = "create proc CSendQtyDayGather(@sCondition varchar(8000)='') " & _
                "as " & _
                "exec(' " & _
                "        select JDeptID,JSecondDeptID,JGoodsID," & _
                "       JApplyCode=TApplyDept.JClassCode," & _
                "       JApplyName=TApplyDept.JClassName," & _
                "       JSendCode=TSendDept.JClassCode," & _
                "       JSendName=TSendDept.JClassName," & _
                "       JGoodsCode,JGoodsName," & _
                "       JUnit,JModel," & _
                "       JGridQty=sum(JGridQty)," & _
                "       JGridPrice=case sum(JGridQty) when 0 then 0 else sum(JGridAmt)/sum(JGridQty) end," & _
                "       JGridAmt=sum(JGridAmt)," & _
                "       JChkrQty=sum(JChkrQty)," & _
                "       JChkrAmt=sum(JChkrQty)*case sum(JGridQty) when 0 then 0 else sum(JGridAmt)/sum(JGridQty) end," & _
                "       JSendQty=sum(case JGoodsConfirmID when 0 then 0 else JChkrQty end)," & _
                "       JSendAmt=sum(case JGoodsConfirmID when 0 then 0 else JChkrQty end)*case sum(JGridQty) when 0 then 0 else sum(JGridAmt)/sum(JGridQty) end" & _
                "       from tordergrid left outer join torderbill on torderbill.jid=tordergrid.JBillID" & _
                "       left outer join tgoods on tgoods.jid=tordergrid.jgoodsid" & _
                "       left outer join tdepartment as TSendDept on TSendDept.JID=torderbill.JSecondDeptID" & _
                "       left outer join tdepartment as TApplyDept on TApplyDept.JID=torderbill.JDeptID" & _
                " '+ @sCondition +'" & _
                " group by  JDeptID,JSecondDeptID,JGoodsID,JGoodsCode,JGoodsName " & _
                "			,TApplyDept.JClassCode,TApplyDept.JClassName, " & _
                "			TSendDept.JClassCode,TSendDept.JClassName,JUnit,JModel" & _
                " order by JDeptID,JSecondDeptID,JGoodsCode' " & _
                ") "

        ' SQL Server requires CREATE PROC to be the only statement in its batch, so it is sent
        ' alone. No drop is tried before it, unlike the two later procedures, so this step expects
        ' CSendQtyDayGather not to exist yet.
        PRunTransCmd(sSql)

        ' The statements are separated only by spaces, which SQL Server accepts within one batch.
        ' The inserts give no column lists, so each value list must follow its table's column
        ' order. The value 61835 leads every row: three rows each in tuserfunc and tusergroupfunc,
        ' one page setup, and fifteen tbodycol rows. The field names in the tbodycol rows are
        ' exactly the aliases CSendQtyDayGather returns, and their second value steps by 10 from
        ' 10 to 150.
        sSql = "insert tuserfunc values(1,61835,35050) " & _
                     " insert tuserfunc values(1,61835,35060) " & _
                     " insert tuserfunc values(1,61835,35051) " & _
                     " insert tusergroupfunc values(1,61835,35050) " & _
                     " insert tusergroupfunc values(1,61835,35060) " & _
                     "insert tusergroupfunc values(1,61835,35051) " & _
                     "insert tpagesetup values(61835,'A4',0,150,150,200,200) " & _
                      " " & _
                     " insert tbodycol values(61835,10,'JApplyCode','申请机构编码','',20,1,1,0,20) " & _
                     "insert tbodycol values(61835,20,'JApplyName','申请机构名称','',30,1,1,0,30) " & _
                     "insert tbodycol values(61835,30,'JSendCode','发货机构编码','',20,1,1,0,20) " & _
                     "insert tbodycol values(61835,40,'JSendName','发货机构名称','',30,1,1,0,30) " & _
                     "insert tbodycol values(61835,50,'JGoodsCode','货品编码','',25,1,1,0,25) " & _
                     "insert tbodycol values(61835,60,'JGoodsName','货品名称','',40,1,1,0,40) " & _
                     "insert tbodycol values(61835,70,'JUnit','单位','',20,1,1,0,20) " & _
                     "insert tbodycol values(61835,80,'JModel','规格','',20,1,1,0,20) " & _
                     "insert tbodycol values(61835,90,'JGridQty','申请数量','',20,1,1,0,20) " & _
                     "insert tbodycol values(61835,100,'JGridPrice','单价','',20,1,1,0,20) " & _
                     "insert tbodycol values(61835,110,'JGridAmt','申请金额','',25,1,1,0,25) " & _
                     "insert tbodycol values(61835,120,'JChkrQty','审批数量','',20,1,1,0,20) " & _
                     "insert tbodycol values(61835,130,'JChkrAmt','审批金额','',25,1,1,0,25) " & _
                     "insert tbodycol values(61835,140,'JSendQty','已确认数量','',20,1,1,0,20) " & _
                     "insert tbodycol values(61835,150,'JSendAmt','已确认金额','',25,1,1,0,25) "
        ' Sent as a separate call because the preceding CREATE PROC could not share its batch with
        ' these inserts.
        PRunTransCmd(sSql)

        ' Looks the name up in sysobjects so the drop runs only when the procedure is present.
        ' This makes the replace step repeatable whether or not an earlier CCostPriceForAvg
        ' exists.
        If PSelectDSWithTrans("sysobjects", " where name = 'CCostPriceForAvg'").Tables(0).Rows.Count > 0 Then
            ' Dropping instead of altering lets the full CREATE text below be sent unchanged in
            ' both cases.
            sSql = " Drop proc CCostPriceForAvg"
            ' Runs on its own so that the following CREATE PROC can start a fresh batch.
            PRunTransCmd(sSql)
        End If
        ' Builds a work table named 'tmp' + @sMachineCode + 'CostPrice', dropped and recreated on
        ' each call, with one JCostPrice per year, month, department and goods. A department list
        ' is widened first: a nested sp_executesql gathers every tdepartment JID sharing a
        ' JIndieDeptID with any listed department, then trims the trailing comma, so '5' may
        ' become '5,6,7'. Filters collect in @sSeleCon as ' and ...' pieces, and @sSeleCon2 drops
        ' the leading ' and' to form a where clause. Periods compare as year*100+month, and the
        ' current period comes from the tsystempara rows with jid 41006 and 41007.
        sSql = " create  proc CCostPriceForAvg (@sMachineCode varchar(100)='',@sDeptID varchar(8000)='', " & _
                                            "@sGoodsID varchar(8000)='',@sFields varchar(5000)='', " & _
                                            "@sBeginYM int=0,@sEndYM int=0) " & _
                      "  as  " & _
                 "  SET NOCOUNT ON " & _
                 "  declare @sSeleCon varchar(8000) " & _
                 "  declare @sSeleCon2 varchar(8000) " & _
                 "  declare @sSql varchar(8000) " & _
                 "  declare @sBuildTable varchar(100) " & _
                 "  set @sSeleCon='' " & _
                 "  set @sSeleCon2='' " & _
                 "  if @sDeptID<>'' and @sDeptID<>'0'  " & _
                 "      begin " & _
                 "			declare @sSql1 nvarchar(4000) " & _
                 "			declare @sTmpDeptID varchar(8000) " & _
                 "			set @sTmpDeptID='' " & _
                 "			set @sSql1=' " & _
                 "			set @sTmp=''''  " & _
                 "			select @sTmp=@sTmp +convert(varchar(100), JID)+'','' from  tdepartment where JIndieDeptID in  " & _
                 "			(  select JIndieDeptID from tdepartment where jid in ('+ @sDeptID+'))' " & _
                 "			exec sp_executesql @sSql1,N'@sTmp varchar(8000) output',@sTmpDeptID output " & _
                 "			if len(@sTmpDeptID)>0  " & _
                 "			begin  " & _
                 "			  set @sTmpDeptID=substring(@sTmpDeptID,1,len(@sTmpDeptID)-1)  " & _
                 "                          set @sDeptID=@sTmpDeptID  " & _
                 "			end  " & _
                 "          set @sSeleCon=' and JDeptID in ('+@sDeptID+')' " & _
                 "     end " & _
                 "if @sGoodsID<>'' and @sGoodsID<>'0'  " & _
                 "  set @sSeleCon=@sSeleCon+' and JGoodsID in (' +@sGoodsID +')' " & _
                 " if @sSeleCon<>'' " & _
                 "  set @sSeleCon2 =' Where ' + right(@sSeleCon,len(@sSeleCon)-4) " & _
                 " if @sMachineCode<>'' " & _
                 "  begin " & _
                 "    set @sBuildTable='tmp' + @sMachineCode+ 'CostPrice'  " & _
                 "     " & _
                 "    exec('if exists(select * from sysobjects where name =''' + @sBuildTable +''') " & _
                 "            drop table ' + @sBuildTable) " & _
                 " end " & _
                 " exec('select JYear=0,JMonth=0,JIndieDeptID=0,JDeptID=0,JGoodsID=0,JCostPrice=convert(decimal(18,6),0.0 ) " & _
                 " into '+ @sBuildTable +'  from tstockacchist where jid=-1') " & _
                 " if @sFields=''" & _
                 " set @sFields='JYear=isnull(TmpIndieDeptCost.JYear,@iYear),  " & _
                 "           JMonth=isnull(TmpIndieDeptCost.JMonth,@iMonth),  " & _
                 "           TmpDeptGoods.JIndieDeptID,TmpDeptGoods.JDeptID,TmpDeptGoods.JGoodsID," & _
                 "           JCostPrice=case when TmpIndieDeptCost.JCostPrice is null " & _
                 "                            then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice) " & _
                 "            when TmpIndieDeptCost.JCostPrice=0 then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice) " & _
                 "            else TmpIndieDeptCost.JCostPrice end' " & _
                 " declare @iCurYear int " & _
                 " declare @iCurMonth int" & _
                 " select @iCuryear=jpara from tsystempara where jid=41006" & _
                 " select @iCurmonth=jpara from tsystempara where jid=41007" & _
                 " if ((@iCuryear*100+@iCurmonth)>=@sBeginYM and (@iCuryear*100+@iCurmonth)<=@sEndYM) or @sEndYM='0'" & _
                 " begin" & _
                 "   set @sSql= '  " & _
                  " 	declare @iYear int" & _
                 " 	declare @iMonth int" & _
                 " 	select @iyear=jpara from tsystempara where jid=41006" & _
                 " 	select @imonth=jpara from tsystempara where jid=41007 " & _
                 "          " & _
                 "          insert into ' + @sBuildTable+ '  " & _
                 "  	 select " & _
                 "    	       '+@sFields+' " & _
                 "    	 from  " & _
                 " 	 (select VDeptRelation.JIndieDeptID,VDeptRelation.JDeptID," & _
                 "   	  JGoodsID=TGoods.JID,TGoods.JRefCostPrice " & _
                 "   	 from TGoods,VDeptRelation '+replace(@sSeleCon2,'JGoodsID','JID')+ ' )  " & _
                 " 	 as TmpDeptGoods              " & _
                 "               left outer join  " & _
                 "                  (select VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID, " & _
                 "                  JCostPrice=case sum(VSeleRecord.JCostQty) when 0 then 0.0  " & _
                 "                  else sum(VSeleRecord.JCostAmt)/sum(VSeleRecord.JCostQty) end" & _
                 "            	from  " & _
                 "            	   (select JYear,JMonth,JDeptID,JGoodsID,JOpenQty as JCostQty,JOpenAmt as JCostAmt " & _
                 "            		from TStockAcc where JYear*100+JMonth =@iyear *100+@imonth '+@sSeleCon  +'  " & _
                 "                      union all " & _
                 "            		select JYear=year(b.JBillDate),JMonth=month(b.JBillDate), " & _
                 "            		JDeptID =case b.JBillType when 1216 then JSecondDeptID else b.JDeptID end, " & _
                 "                          g.JGoodsID, JCostQty=case b.JBillType " & _
                 "            		                     when 1401 then 0 else case JMultiUnitID when 0 then JGridQty else  JGridQty*JTransRate end end, " & _
                 "            		JCostAmt=round(g.JGridAmt/(1+g.JTaxRate),2)+g.JSharedFeeAmt " & _
                 "            		from TStockIOBill b" & _
                 "           		left outer join TStockIOGrid g on g.JBillID=b.JID  " & _
                 "              		where b.JUseID>=0 and (b.JBillType in (1102,1104,1106,1401,1108,1216)or (b.JBillType in (1101,1299) " & _
                 "            		and b.JDeptID in  (select JDeptID from TDeptPara where JParaID=7007 and JPara=0))) " & _
                 "           		and year(b.JBillDate)*100+month(b.JBillDate)=(@iyear *100+@imonth)  " & _
                 "            		and b.JPurchSaleMethod not in (4002,5002) ' +@sSeleCon + '  " & _
                 "                      union all  " & _
                 "                            select JYear=year(b.JBillDate), " & _
                 "           		JMonth=month(b.JBillDate), b.JDeptID,b.JGoodsID, " & _
                 "            		JCostQty=b.JStrucQty,JCostAmt=b.JBillAmt " & _
                 "            		from TConstructionBill b  " & _
                 "                             where b.JUseID>=0 and b.JBillType in (1110)  " & _
                 "            		and year(b.JBillDate)*100+month(b.JBillDate) " & _
                 "            		=@iyear *100+@imonth ' +@sSeleCon  +' " & _
                 "         	    union all " & _
                 "            		select JYear=year(b.JBillDate),JMonth=month(b.JBillDate), " & _
                 "            		TStock.JDeptID,g.JGoodsID, JCostQty=g.JGridQty, " & _
                 "           		JCostAmt=g.JGridAmt " & _
                 "            		from TConstructionGrid g " & _
                 "           		left outer join TConstructionBill b on b.JID=g.JBillID " & _
                 "            		left outer join TStock on TStock.JID=g.JStockID where b.JUseID>=0 " & _
                 "            		and b.JBillType in (1210)  " & _
                 "            		and year(b.JBillDate)*100+month(b.JBillDate) " & _
                 "            		=@iyear *100+@imonth  ' +replace(replace(@sSeleCon,'JDeptID','TStock.JDeptID'),'JGoodsID','g.JGoodsID')  +' " & _
                 "         	    union all " & _
                 "            		select JYear=year(b.JBillDate),JMonth=month(b.JBillDate), " & _
                 "            		b.JDeptID,g.JGoodsID,JCostQty=0.0,JCostAmt=g.JGridAmt " & _
                 "            		from TAdjBill b" & _
                 "           		left outer join TAdjGrid g on g.JBillID=b.JID  " & _
                 "                           where b.JUseID>=0 " & _
                 "            		and b.JBillType = 1404 and b.JInventType=1 and year(b.JBillDate)*100+month(b.JBillDate) " & _
                 "            		=@iyear *100+@imonth '+ @sSeleCon  +'  " & _
                 "                 ) " & _
                 "            	as VSeleRecord " & _
                 "            	left outer join VDeptRelation on VDeptRelation.JDeptID=VSeleRecord.JDeptID " & _
                 "            	group by VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID) " & _
                 "            	as TmpIndieDeptCost   " & _
                 "    	        on TmpIndieDeptCost.JIndieDeptID=TmpDeptGoods.JIndieDeptID " & _
                 "    	        and TmpIndieDeptCost.JGoodsID=TmpDeptGoods.JGoodsID " & _
                 "    	        left outer join  " & _
                 "    	        	(select JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID, " & _
                 "    	        	JStockPrice=round(avg(JStockPrice),4)  from TStockAcc  " & _
                 "    	        	left outer join VDeptRelation on VDeptRelation.JDeptID=TStockAcc.JDeptID  " & _
                 "    	        	group by JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID) " & _
                 "    	        	as TStockAcc  " & _
                 "    	        on TStockAcc.JYear=TmpIndieDeptCost.JYear and TStockAcc.JMonth=TmpIndieDeptCost.JMonth " & _
                 "    	        and TStockAcc.JIndieDeptID=TmpDeptGoods.JIndieDeptID and TStockAcc.JGoodsID=TmpDeptGoods.JGoodsID ' " & _
                 "       exec(@sSql) " & _
                 " end  " & _
                 " if @sBeginYM<>0 and @sEndYM <>0 and @sBeginYM<(@iCuryear*100+@iCurmonth) " & _
                 " begin " & _
                 " 	  if len(@sSeleCon2)=0  " & _
                 "         begin " & _
                 "             set @sSeleCon2=' where (JYear *100+JMonth) >= '+ convert(varchar(6),@sBeginYM) +' and (JYear *100+JMonth) <='+ convert(varchar(6),@sEndYM)  " & _
                 "         end " & _
                 "          else " & _
                 "         begin " & _
                 "             set @sSeleCon2=replace(@sSeleCon2,'JDeptID','TStockAccHist.JDeptID') + " & _
                 "         ' and (JYear *100+JMonth) >= '+ convert(varchar(6),@sBeginYM) +' and (JYear *100+JMonth) <='+ convert(varchar(6),@sEndYM)  " & _
                 "         end " & _
                 " 	  set @sSql=' insert into ' +@sBuildTable +'  " & _
                 "  	 	     select distinct TStockAccHist.JYear,TStockAccHist.JMonth,VDeptRelation.JIndieDeptID,TStockAccHist.JDeptID,TStockAccHist.JGoodsID,   " & _
                 " 	     JCostPrice=TStockAccHist.JStockPrice  " & _
                 " 	     from TStockAccHist  " & _
                 " 	     left outer join VDeptRelation on VDeptRelation.JDeptID=TStockAccHist.JDeptID " & _
                 " 	     '+ @sSeleCon2 " & _
                 "      exec (@sSql) " & _
                 "  end "

        ' When the current period lies within @sBeginYM..@sEndYM, or @sEndYM is 0, current prices
        ' are written for every filtered goods-department pair. Opening stock, stock bills,
        ' construction rows and adjustments are summed per independent department and goods, and
        ' price is sum(amount)/sum(quantity), or 0 when the quantity sum is 0. Bill amounts are
        ' net of tax plus shared fees: 57.5 at JTaxRate 0.15 gives 50, so 10 opening units worth
        ' 100 plus 5 in give 150/15 = 10. A zero or missing price falls back to the averaged
        ' TStockAcc price, then TGoods.JRefCostPrice. When @sBeginYM is earlier than the current
        ' period and both bounds are non-zero, TStockAccHist prices for the range are appended.
        PRunTransCmd(sSql)

    End Sub
    ''' <summary>
    ''' Replaces the sales-status procedure CSaleStatus, which can join the cost table from
    ''' CCostPriceForAvg, and adds display column rows keyed 30700.
    ''' </summary>
    Private Sub PAfterCreate2009_12_20091231()
        Dim sSql As String = ""

        ' The same sysobjects check as above makes dropping CSaleStatus conditional, so the method
        ' can run on databases with or without it.
        If PSelectDSWithTrans("sysobjects", " where name = 'CSaleStatus'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop proc CSaleStatus"
            ' Kept separate from the create, which must begin its own batch.
            PRunTransCmd(sSql)
        End If
        ' The two leading IFs nest, and T-SQL pairs the first else with the inner IF. @iCostMethod
        ' 0 with @iNeedCost 0 runs the plain listing, and @iCostMethod 0 with any other @iNeedCost
        ' runs the costed listing. Any other @iCostMethod runs the plain listing again from
        ' #VSaleStatus. In every path @sFields is the select list, and @sCon plus @sOrderCon are
        ' appended after the derived table. @sCon must therefore be a full where clause, as its
        ' default ' where JStockID=1' is. @sFields, @sBeginYM and @sEndYM have no defaults and
        ' must be passed.
        sSql = " create PROCEDURE CSaleStatus " & _
                      "( " & _
                      "      @sMachineCode varchar(100)='1', " & _
                     "       @iGroupID int =1, " & _
                      "      @sFields varchar(8000), " & _
                      "  @sCon varchar(8000)=' where JStockID=1', " & _
                      "  @sOrderCon varchar(8000)='', " & _
                      "  @iNeedCost int =1, " & _
                      "  @iCostMethod int =0, " & _
                      "  @sDeptID varchar(8000)='', " & _
                      "  @sGoodsID varchar(8000)='', " & _
                     "   @sBeginYM int,   " & _
                      "      @sEndYM int " & _
                    ") " & _
                  "AS	 " & _
                 "  SET NOCOUNT ON " & _
                 "  if @iCostMethod=0 " & _
                 "  if @iNeedCost=0 " & _
                 "   begin " & _
                     "   select *  into #SaleStatus from  " & _
                     "      (select VSaleStatus.*,TAuxMultiUnit.JMultiUnit from  VSaleStatus " & _
                     " left outer join TAuxMultiUnit on  TAuxMultiUnit.JGoodsID=VSaleStatus.JGoodsID  " & _
                     "      ) as a  " & _
                     "      exec('select ' + @sFields + '  from #SaleStatus  ' + @sCon + @sOrderCon) " & _
                     "  end  " & _
                 " else " & _
                      " begin " & _
                 "  declare @sAuxField varchar(8000) " & _
                 " declare @sAuxTable varchar(8000) " & _
                 " set @sAuxField='' " & _
                 " set @sAuxTable='' " & _
                 " declare @sql varchar(8000)  " & _
                 "  	  declare @sCostPriceTable varchar(100) " & _
                 "  	  set @sCostPriceTable='tmp' + @sMachineCode+ 'CostPrice'   " & _
                 "     " & _
                 "  	  exec CCostPriceForAvg @sMachineCode=@sMachineCode,@sDeptID=@sDeptID,@sGoodsID=@sGoodsID," & _
                 "@sBeginYM=@sBeginYM,@sEndYM=@sEndYM  " & _
                 "   if @iGroupID=6  " & _
                 "    begin  " & _
                 "        set @sAuxField='JAuxQty=isnull(JAuxQty,JSaleQty), " & _
                 "                                      JAuxSaleAmt=(case s.JSaleQty when 0 then 0 else s.JSaleAmt/s.JSaleQty end)* isnull(JAuxQty,JSaleQty) , " & _
                 "                                      JAuxGridAmt=isnull(JAuxQty,JSaleQty)*s.JSalePrice, " & _
                 "                                       JAuxTaxAmt=(case s.JSaleQty when 0 then 0 else s.JSaleTax/s.JSaleQty end)*isnull(JAuxQty,JSaleQty), " & _
                 "                                       JAuxCostAmt=round(case s.JPurchSaleMethod when 5002 then s.JCostPrice " & _
                 "                                                           else isnull('+@sCostPriceTable+'.JCostPrice,0.0) end * isnull(JAuxQty,JSaleQty),2), " & _
                 "                                         JAuxGPAmt=(case s.JSaleQty when 0 then 0 else s.JSaleAmt/s.JSaleQty end)* isnull(JAuxQty,JSaleQty) " & _
                 "                                                  -round(case s.JPurchSaleMethod when 5002 " & _
                 "                                                                 then s.JCostPrice else isnull('+@sCostPriceTable+'.JCostPrice,0.0) " & _
                 "                                                                      end * isnull(JAuxQty,JSaleQty),2), " & _
                 "                                            JAuxAttID1=isnull(JAuxAttID1,0), " & _
                 "                                      JAuxAttID2=isnull(JAuxAttID2,0),JClassName1=isnull(JClassName1,''''),JClassName2=isnull(JClassName2,''''), " & _
                 "                                      JClassCode1=isnull(JClassCode1,''''),JClassCode2=isnull(JClassCode2,''''), ' " & _
                 "      set @sAuxTable=' left outer join vstockiogridaux on vstockiogridaux.jbillid=s.jid  " & _
                 "                                        and vstockiogridaux.jgoodsid=s.jgoodsid ' " & _
                 "      end " & _
                 "   set @sql='select ' + @sFields + ' from  " & _
                 "  	        (" & _
                 "              select s.JID,s.JBillDate,s.JBillCode, " & _
                 "                                 s.JBillType, s.JRedkey,s.JDeptID, " & _
                 "                                 s.JStockID, s.JStockCode,  s.JStockName, " & _
                 "                                s.JDeptCode, s.JDeptName, s.JSecondDeptID, " & _
                 "                                 s.JSecondDeptCode,s.JSecondDeptName, " & _
                 "                                 s.JHandleID,s.JHandleCode,s.JHandleName, " & _
                 "                                 s.JAreaID, s.JAreaCode,s.JAreaName, " & _
                 "                                 s.JSupClientClassID,s.JSupClientID,   " & _
                 "                                 s.JSupClientCode,s.JSupClientName, " & _
                 "                                 s.JSecondDeptType, s.JMemo, " & _
                 "                                 s.JClassID,s.JClassCode,s.JClassName,  " & _
                 "                                  s.JGoodsID,s.JGoodsCode,s.JGoodsName, " & _
                 "                                 s.JModel, s.JUnit,s.JSeasonID, " & _
                 "                                 s.JBrandID,s.JBrandCode,s.JBrandName,s.JSex, s.JPlace, ' + @sAuxField + ' " & _
                 "                              s.JSaleQty,JSaleQuantityPercent=0.0, " & _
                 "                               s.JSaleAmt, " & _
                 "                                s.JSaleTax, " & _
                 "                                 JSaleAmountPercent=0.0, " & _
                 "                               s.JGridAmt, " & _
                 "                               s.JClrAmt, " & _
                 "                                  JCostPrice=case s.JPurchSaleMethod when 5002  then s.JCostPrice " & _
                 "                                            else isnull('+@sCostPriceTable+'.JCostPrice,0.0) end,  " & _
                 "                                 JCostAmt=round(case s.JPurchSaleMethod when 5002 then s.JCostPrice " & _
                 "                                           else isnull('+@sCostPriceTable+'.JCostPrice,0.0) end * s.JSaleQty,2), " & _
                 "                                  JGPAmt=s.JSaleAmt-round(case s.JPurchSaleMethod when 5002 " & _
                 "                                         then s.JCostPrice else isnull('+@sCostPriceTable+'.JCostPrice,0.0) " & _
                 "                                      end * s.JSaleQty,2), " & _
                 "                                  JGPPercent=0.0,JSingleGPPercent=0.0,s.JSupplierID,s.JSupplyType, " & _
                 "                                  s.JSupplierCode,s.JSupplierName,s.JGridType,JMultiUnit " & _
                 "                                from  VSaleStatus s " & _
                 " 				left outer join TAuxMultiUnit on  TAuxMultiUnit.JGoodsID=s.JGoodsID  " & _
                 "                                left outer join '+@sCostPriceTable+' on year(s.JBillDate) ='+ @sCostPriceTable+'.JYear and " & _
                 "                             month(s.JBillDate) ='+ @sCostPriceTable+'.JMonth and s.jdeptid ='+ @sCostPriceTable+'.jdeptid and s.jgoodsid ='+ " & _
                 "                            @sCostPriceTable+'.jgoodsid  " & _
                 "                           ' + @sAuxTable +'" & _
                 " 	 		   ) as a  ' " & _
                 "                           + @sCon + @sOrderCon " & _
                 " 	  exec(@sql)  " & _
                  "   end	 " & _
                 "else" & _
                 " begin " & _
                  " 	    select *  into #VSaleStatus from " & _
                 " 	    (select VSaleStatus.*,TAuxMultiUnit.JMultiUnit from  VSaleStatus" & _
                 " 	    left outer join TAuxMultiUnit on  TAuxMultiUnit.JGoodsID=VSaleStatus.JGoodsID" & _
                 " 	    ) as a " & _
                  " 	    exec('select ' + @sFields + '  from #VSaleStatus  ' + @sCon + @sOrderCon)" & _
                 " 	end   "

        ' The costed path first runs CCostPriceForAvg with the same machine code, so each costed
        ' query rebuilds the table it then joins by the same name. Rows match on bill year, month,
        ' JDeptID and JGoodsID. JPurchSaleMethod 5002 keeps the view's own JCostPrice, and an
        ' unmatched row costs 0. JCostAmt = round(price * JSaleQty, 2) and JGPAmt = JSaleAmt -
        ' JCostAmt, so price 10, quantity 3 and sales 45 give cost 30 and margin 15. With
        ' @iGroupID 6, @sAuxField, which ends in a comma, adds per-unit amounts scaled by JAuxQty,
        ' falling back to JSaleQty.
        PRunTransCmd(sSql)

        ' Nine display columns for key 30700, positioned 10 to 90, with the same caption given for
        ' both text values. The values follow the tbodycol column order, as in the other inserts.
        sSql = "insert tbodycol values(30700,10,'JSupClientCode','编码','编码',90,1,1,0,90) " & _
                    "insert tbodycol values(30700,20,'JSupClientName','名称','名称',100,1,1,0,100) " & _
                    "insert tbodycol values(30700,30,'JTele','电话','电话',80,1,1,0,80) " & _
                    "insert tbodycol values(30700,40,'JAddress','地址','地址',90,1,1,0,90) " & _
                    "insert tbodycol values(30700,50,'JClassName','所属分类','所属分类',60,1,1,0,60) " & _
                    "insert tbodycol values(30700,60,'JDeptName','使用机构','使用机构',60,1,1,0,60) " & _
                    "insert tbodycol values(30700,70,'JUseState','状态','状态',60,1,1,0,60) " & _
                    "insert tbodycol values(30700,80,'JDefaultDisc','默认折扣','默认折扣',60,1,1,0,60) " & _
                    "insert tbodycol values(30700,90,'JPropertiesName','客户属性','客户属性',60,1,1,0,60) "
        ' These rows go in only after CSaleStatus has been replaced, in a call of their own.
        PRunTransCmd(sSql)

    End Sub
    ''' <summary>
    ''' Registers permission, page setup and column rows for two more report keys, adds one more
    ''' permission pairing, then adds the JDontShowInPos column to TBasicSort and sets it to 0 on
    ''' every existing row.
    ''' </summary>
    Private Sub PAfterCreate2010_1_20100105()
        ' Reused for four batches in turn: the report rows, one permission pair, the ALTER and the
        ' UPDATE.
        Dim sSql As String = ""

        ' One batch covers two keys with the pattern used for 61835. Key 61837 gets three
        ' tuserfunc and three tusergroupfunc rows, an A4 page setup and sixteen tbodycol rows. Key
        ' 61836 gets the same permission and page rows plus eleven tbodycol rows. Several field
        ' names, such as JSaleQty, JGPAmt and JSingleGPPercent, match columns that CSaleStatus
        ' returns. The tab characters inside two value lists are only whitespace to SQL Server.
        sSql = "insert tuserfunc values(1,61837,35050) insert tuserfunc values(1,61837,35060) insert tuserfunc values(1,61837,35051) insert tusergroupfunc values(1,61837,35050) insert tusergroupfunc values(1,61837,35060) insert tusergroupfunc values(1,61837,35051) insert tpagesetup values(61837,'A4',0,150,150,200,200) insert tbodycol values(61837,10,'JBillDate','开单日期','',50,1,1,0,50) insert tbodycol values(61837,20,'JBillCode','单据编号','',30	,1,1,0,60) insert tbodycol values(61837,30,'JGoodsCode','货品编码','',20,1,1,0,105) insert tbodycol values(61837,40,'JGoodsName','货品名称','',30,1,1,0,100) insert tbodycol values(61837,50,'JModel','规格','',20,1,1,0,70) insert tbodycol values(61837,60,'JUnit','单位','',20,1,1,0,50) insert tbodycol values(61837,70,'JSaleQty','零售数量','',20,1,1,0,60) insert tbodycol values(61837,80,'JSaleQuantitypercent','数量百分比','',10,1,1,0,80) insert tbodycol values(61837,90,'JSaleAmt','零售金额','',15,1,1,0,80) insert tbodycol values(61837,100,'JSaleAmountPercent','金额百分比','',10,1,1,0,80) insert tbodycol values(61837,110,'JGPAmt','毛利额','',20,1,1,0,80) insert tbodycol values(61837,120,'JGPPercent','毛利百分比','',10,1,1,0,80) insert tbodycol values(61837,130,'JSingleGPPercent','单品毛利率','',10,1,1,0,80) insert tbodycol values(61837,140,'JMachineID','台号','',30,1,1,0,80) insert tbodycol values(61837,150,'JUserName','收款员','',30,1,1,0,80) insert tbodycol values(61837,160,'JStockName','仓库','',30,1,1,0,80) insert tuserfunc values(1,61836,35050) insert tuserfunc values(1,61836,35060) insert tuserfunc values(1,61836,35051) insert tusergroupfunc values(1,61836,35050) insert tusergroupfunc values(1,61836,35060) insert tusergroupfunc values(1,61836,35051) insert tpagesetup values(61836,'A4',0,150,150,200,200) insert tbodycol values(61836,10,'JCode','编号','',20,1,1,0,105) insert tbodycol values(61836,20,'JName','名称','',50	,1,1,0,100) insert tbodycol values(61836,30,'JModel','规格','',30,1,1,0,70) insert tbodycol values(61836,40,'JUnit','单位','',15,1,1,0,50) insert tbodycol values(61836,50,'JSaleQty','零售数量','',20,1,1,0,60) insert tbodycol values(61836,60,'JSaleQuantitypercent','数量百分比','',10,1,1,0,80) insert tbodycol values(61836,70,'JSaleAmt','零售金额','',15,1,1,0,80) insert tbodycol values(61836,80,'JSaleAmountPercent','金额百分比','',10,1,1,0,80) insert tbodycol values(61836,90,'JGPAmt','毛利额','',20,1,1,0,80) insert tbodycol values(61836,100,'JGPPercent','毛利百分比','',10,1,1,0,80) insert tbodycol values(61836,110,'JSingleGPPercent','单品毛利率','',10,1,1,0,80) "
        PRunTransCmd(sSql)

        ' Adds only the 35060 pairing for key 1231, one row in each table, not the three pairings
        ' each report key received above.
        sSql = "insert tuserfunc values(1,1231,35060) " & _
                      " insert tusergroupfunc values(1,1231,35060)"
        PRunTransCmd(sSql)

        ' On SQL Server, adding a nullable column with a DEFAULT fills only rows inserted later,
        ' so existing rows get NULL. The ALTER goes alone because a batch is compiled before it
        ' runs, and an UPDATE naming the new column in the same batch would fail to compile.
        sSql = "ALTER TABLE TBasicSort ADD JDontShowInPos INT DEFAULT 0"
        PRunTransCmd(sSql)

        ' Sets every existing row to 0 so that rows created before the column are not left NULL.
        ' With no where clause, it also resets any row that already held another value.
        sSql = "Update TBasicSort SET JDontShowInPos = 0 "
        PRunTransCmd(sSql)
    End Sub
#End Region
End Class
