Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Partial Public Class AccountSet


#Region " 部门进销存存货单位基本情况建立后,设置月份的执行..."

    Private Sub PAfterCreate2010_5_20100515()
        Dim Sql As String = ""
        Dim mView As DataSet = Nothing
        mView = PSelectDSWithTrans("sysobjects", " where name = 'VCurCostPrice'")
        If mView.Tables(0).Rows.Count > 0 Then
            Sql = " Drop View VCurCostPrice"
            PRunTransCmd(Sql)
        End If
        Sql = "Create  VIEW VCurCostPrice " _
            & " as select " _
            & " JYear=isnull(TmpIndieDeptCost.JYear,(select JPara from TSystemPara where JID=41006)), " _
            & " JMonth=isnull(TmpIndieDeptCost.JMonth,(select JPara from TSystemPara where JID=41007)), " _
            & " TmpDeptGoods.JIndieDeptID,TmpDeptGoods.JDeptID,TmpDeptGoods.JGoodsID, " _
            & " JCostPrice=case when TmpIndieDeptCost.JCostPrice is null  " _
            & " then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice) " _
            & " when TmpIndieDeptCost.JCostPrice=0 then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice)  " _
            & " else TmpIndieDeptCost.JCostPrice end " _
            & " from  " _
            & " 	(select VDeptRelation.JIndieDeptID,VDeptRelation.JDeptID, " _
            & "	JGoodsID=TGoods.JID,TGoods.JRefCostPrice " _
            & "	from TGoods,VDeptRelation)" _
            & " 	as TmpDeptGoods " _
            & " 	left outer join  " _
            & " 	(select VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID, " _
            & " 	JCostPrice=case sum(VSeleRecord.JCostQty) when 0 then 0.0 " _
            & " 	else round(sum(VSeleRecord.JCostAmt)/sum(VSeleRecord.JCostQty),2) end " _
            & " 	from " _
            & " 		(select JYear,JMonth,JDeptID,JGoodsID,JOpenQty as JCostQty,JOpenAmt as JCostAmt " _
            & " 		from TStockAcc where JYear*100+JMonth =(select JPara from TSystemPara " _
            & " 		where JID=41006)*100 +(select JPara from TSystemPara where JID=41007) " _
            & " 		union all " _
            & " 		select JYear=year(TStockIOBill.JBillDate),JMonth=month(TStockIOBill.JBillDate), " _
            & " 		JDeptID =case TStockIOBill.JBillType when 1216 then JSecondDeptID else TStockIOBill.JDeptID end,       TStockIOGrid.JGoodsID, JCostQty=case TStockIOBill.JBillType " _
            & " 		when 1401 then 0 else TStockIOGrid.JGridQty end, " _
            & " 		JCostAmt=round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+TStockIOGrid.JSharedFeeAmt " _
            & " 		from TStockIOBill " _
            & " 		left outer join " _
            & " 			(select JID, JBillID, JGoodsID, " _
            & " 			JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt, " _
            & " 			JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  , " _
            & " 			JOldPrice, JCostPrice, JTaxRate, " _
            & " 			JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten, " _
            & " 			JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice, " _
            & " 			JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid)" _
            & " 		as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " _
            & " 		where TStockIOBill.JUseID>=0 and (TStockIOBill.JBillType in (1102,1104,1106,1401,1108,1216) " _
            & " 		or (TStockIOBill.JBillType in (1101,1299) " _
            & " 		and TStockIOBill.JDeptID in  (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))" _
            & " 		and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " _
            & " 		=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007)" _
            & " 		and TStockIOBill.JPurchSaleMethod not in (4002,5002)             " _
            & " 		union all  " _
            & "                 select JYear=year(TConstructionBill.JBillDate)," _
              & "		JMonth=month(TConstructionBill.JBillDate), TConstructionBill.JDeptID,TConstructionBill.JGoodsID, " _
            & " 		JCostQty=TConstructionBill.JStrucQty,JCostAmt=TConstructionBill.JBillAmt " _
            & " 		from TConstructionBill where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110)   " _
            & " 		and year(TConstructionBill.JBillDate)*100+month(TConstructionBill.JBillDate) " _
            & " 		=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007) " _
            & "	    union all " _
            & " 		select JYear=year(TConstructionBill.JBillDate),JMonth=month(TConstructionBill.JBillDate), " _
            & "		TStock.JDeptID,TConstructionGrid.JGoodsID, JCostQty=TConstructionGrid.JGridQty, " _
            & "		JCostAmt=TConstructionGrid.JGridAmt " _
            & " 		from TConstructionGrid " _
            & " 		left outer join TConstructionBill on TConstructionBill.JID=TConstructionGrid.JBillID " _
            & " 		left outer join TStock on TStock.JID=TConstructionGrid.JStockID where TConstructionBill.JUseID>=0 " _
            & " 		and TConstructionBill.JBillType in (1210)  " _
            & " 		and year(TConstructionBill.JBillDate)*100+month(TConstructionBill.JBillDate) " _
            & " 		=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007)" _
            & "	    union all " _
            & " 		select JYear=year(TAdjBill.JBillDate),JMonth=month(TAdjBill.JBillDate), " _
            & " 		TAdjBill.JDeptID,TAdjGrid.JGoodsID,JCostQty=0.0,JCostAmt=TAdjGrid.JGridAmt " _
            & " 		from TAdjBill " _
            & " 		left outer join " _
            & " 			(select JID, JBillID, JGoodsID, JSaleQty, " _
            & " 			JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt, " _
            & " 			JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end , " _
            & " 			JOldPrice, JUseID, JOrderID,JMultiUnitID, JMultiUnitText, JTransRate " _
            & " 			from TAdjGrid) " _
            & " 			as TAdjGrid  on TAdjGrid.JBillID=TAdjBill.JID                 " _
            & " 		where TAdjBill.JUseID>=0 " _
            & " 		and TAdjBill.JBillType = 1404 and TAdjBill.JInventType=1 and year(TAdjBill.JBillDate)*100+month(TAdjBill.JBillDate) " _
            & " 		=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007))" _
            & " 	as VSeleRecord " _
            & " 	left outer join VDeptRelation on VDeptRelation.JDeptID=VSeleRecord.JDeptID " _
            & " 	group by VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID)" _
            & " 	as TmpIndieDeptCost " _
            & " 	on TmpIndieDeptCost.JIndieDeptID=TmpDeptGoods.JIndieDeptID " _
            & " 	and TmpIndieDeptCost.JGoodsID=TmpDeptGoods.JGoodsID " _
            & " 	left outer join  " _
            & " 	(select JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID, " _
            & "	JStockPrice=round(avg(JStockPrice),4) " _
            & " 	from TStockAcc " _
            & " 	left outer join VDeptRelation on VDeptRelation.JDeptID=TStockAcc.JDeptID " _
            & " 	group by JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID)" _
            & " 	as TStockAcc " _
            & "  on TStockAcc.JYear=TmpIndieDeptCost.JYear and TStockAcc.JMonth=TmpIndieDeptCost.JMonth " _
            & " 	and TStockAcc.JIndieDeptID=TmpDeptGoods.JIndieDeptID and TStockAcc.JGoodsID=TmpDeptGoods.JGoodsID "
        PRunTransCmd(Sql)
        Sql = "alter  proc CCostPriceForAvg (@sMachineCode varchar(100)='',@sDeptID varchar(8000)='', " _
            & "                                 @sGoodsID varchar(8000)='',@sFields varchar(5000)='', " _
            & "                                 @sBeginYM int=0,@sEndYM int=0)  " _
            & "         as  " _
            & "       SET NOCOUNT ON " _
            & "  " _
            & "      declare @sSeleCon varchar(8000) " _
            & "     declare @sSeleCon2 varchar(8000) " _
            & "     declare @sSql varchar(8000) " _
            & "     declare @sBuildTable varchar(100) " _
            & "     set @sSeleCon='' " _
            & "     set @sSeleCon2='' " _
            & "     if @sDeptID<>'' and @sDeptID<>'0'  " _
            & " " _
            & "          begin " _
            & "  " _
            & "    declare @sSql1 nvarchar(4000) " _
            & " declare @sTmpDeptID varchar(8000) " _
            & " set @sTmpDeptID='' " _
            & " set @sSql1=' " _
            & " set @sTmp='''' " _
            & "   " _
            & "   select @sTmp=@sTmp +convert(varchar(100), JID)+'','' from  tdepartment where JIndieDeptID in " _
            & "   ( " _
            & " select JIndieDeptID from tdepartment where jid in ('+ @sDeptID+'))' " _
            & " exec sp_executesql @sSql1,N'@sTmp varchar(8000) output',@sTmpDeptID output " _
            & " if len(@sTmpDeptID)>0 " _
            & "   begin " _
            & "   set @sTmpDeptID=substring(@sTmpDeptID,1,len(@sTmpDeptID)-1)              " _
            & "               " _
            & "   set @sDeptID=@sTmpDeptID " _
            & "   end " _
            & "   else " _
            & "   set @sTmpDeptID=@sDeptID " _
            & "              " _
            & "   set @sSeleCon=' and JDeptID in ('+@sTmpDeptID+')' " _
            & "           end  " _
            & "    if @sGoodsID<>'' and @sGoodsID<>'0' " _
            & "        set @sSeleCon=@sSeleCon+' and JGoodsID in (' +@sGoodsID +')' " _
            & "     if @sSeleCon<>'' " _
            & "        set @sSeleCon2 =' Where ' + right(@sSeleCon,len(@sSeleCon)-4) " _
            & "     if @sMachineCode<>'' " _
            & "         begin  " _
            & "        set @sBuildTable='tmp' + @sMachineCode+ 'CostPrice'    " _
            & "        exec('if exists(select * from sysobjects where name =''' + @sBuildTable +''')  " _
            & "                 drop table ' + @sBuildTable) " _
            & "      end " _
            & "            exec('select JYear=0,JMonth=0,JIndieDeptID=0,JDeptID=0,JGoodsID=0,JCostPrice=convert(decimal(18,6),0.0 )      into '+ @sBuildTable +'       from tstockacchist where jid=-1') " _
            & "  " _
            & "     if @sFields=''  " _
            & "     set @sFields='JYear=isnull(TmpIndieDeptCost.JYear,@iYear), " _
            & "                JMonth=isnull(TmpIndieDeptCost.JMonth,@iMonth), " _
            & "                TmpDeptGoods.JIndieDeptID,TmpDeptGoods.JDeptID,TmpDeptGoods.JGoodsID, " _
            & "                JCostPrice=case when TmpIndieDeptCost.JCostPrice is null  " _
            & "                 then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice) " _
            & "                when TmpIndieDeptCost.JCostPrice=0 then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice)  " _
            & "                 else TmpIndieDeptCost.JCostPrice end' " _
            & "      declare @iCurYear int " _
            & "     declare @iCurMonth int " _
            & "     select @iCuryear=jpara from tsystempara where jid=41006 " _
            & "     select @iCurmonth=jpara from tsystempara where jid=41007 " _
            & "     if ((@iCuryear*100+@iCurmonth)>=@sBeginYM and (@iCuryear*100+@iCurmonth)<=@sEndYM) or @sEndYM='0' " _
            & "     begin " _
            & "       set @sSql= ' " _
            & "       	declare @iYear int " _
            & "      	declare @iMonth int " _
            & "      	select @iyear=jpara from tsystempara where jid=41006 " _
            & "      	select @imonth=jpara from tsystempara where jid=41007 " _
            & "       " _
            & "             insert into ' + @sBuildTable+ ' " _
            & "       	 select  " _
            & "       	       '+@sFields+'  " _
            & "       	 from  " _
            & "       	  (select VDeptRelation.JIndieDeptID,VDeptRelation.JDeptID, " _
            & "       	  JGoodsID=TGoods.JID,TGoods.JRefCostPrice  " _
            & "       	  from TGoods,VDeptRelation '+replace(@sSeleCon2,'JGoodsID','JID')+ ' )  " _
            & "       	  as TmpDeptGoods  " _
            & "                 left outer join  " _
            & "                     (select VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID, " _
            & "                      JCostPrice=case sum(VSeleRecord.JCostQty) when 0 then 0.0 " _
            & "                      else round(sum(VSeleRecord.JCostAmt)/sum(VSeleRecord.JCostQty),6) end " _
            & " 		from  " _
            & " 		   (select JYear,JMonth,JDeptID,JGoodsID,JOpenQty as JCostQty,JOpenAmt as JCostAmt " _
            & " 			from TStockAcc where JYear*100+JMonth =@iyear *100+@imonth '+@sSeleCon  +' " _
            & "          " _
            & "                           union all  " _
            & " 			select JYear=year(b.JBillDate),JMonth=month(b.JBillDate), " _
            & " 			JDeptID =case b.JBillType when 1216 then JSecondDeptID else b.JDeptID end, " _
            & "              g.JGoodsID, JCostQty=case b.JBillType " _
            & " 			                     when 1401 then 0 else case JMultiUnitID when 0 then JGridQty else  JGridQty*JTransRate end end, " _
            & " 			JCostAmt=round(g.JGridAmt/(1+g.JTaxRate),2)+g.JSharedFeeAmt " _
            & " 			from TStockIOBill b " _
            & " 			left outer join TStockIOGrid g on g.JBillID=b.JID  " _
            & "  " _
            & " 			where b.JUseID>=0 and (b.JBillType in (1102,1104,1106,1401,1108,1216) " _
            & " 			or (b.JBillType in (1101,1299) " _
            & " 			and b.JDeptID in  (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))" _
            & " 			and year(b.JBillDate)*100+month(b.JBillDate)=(@iyear *100+@imonth) " _
            & "  " _
            & " 			and b.JPurchSaleMethod not in (4002,5002) ' +@sSeleCon + ' " _
            & "  " _
            & "                           union all  " _
            & "                 select JYear=year(b.JBillDate),  " _
            & " 			JMonth=month(b.JBillDate), b.JDeptID,b.JGoodsID, " _
            & " 			JCostQty=b.JStrucQty,JCostAmt=b.JBillAmt " _
            & " 			from TConstructionBill b              " _
            & "                 where b.JUseID>=0 and b.JBillType in (1110)  " _
            & " 			and year(b.JBillDate)*100+month(b.JBillDate) " _
            & " 			=@iyear *100+@imonth ' +@sSeleCon  +' " _
            & "             " _
            & " 	    union all  " _
            & " 			select JYear=year(b.JBillDate),JMonth=month(b.JBillDate), " _
            & " 			TStock.JDeptID,g.JGoodsID, JCostQty=g.JGridQty, " _
            & "        			JCostAmt=g.JGridAmt " _
            & " 			from TConstructionGrid g " _
            & "        			left outer join TConstructionBill b on b.JID=g.JBillID  " _
            & " 			left outer join TStock on TStock.JID=g.JStockID where b.JUseID>=0 " _
            & " 			and b.JBillType in (1210)  " _
            & " 			and year(b.JBillDate)*100+month(b.JBillDate) " _
            & " 			=@iyear *100+@imonth  ' +replace(replace(@sSeleCon,'JDeptID','TStock.JDeptID'),'JGoodsID','g.JGoodsID') " _
            & "  +' " _
            & "            " _
            & "       	    union all  " _
            & " 			select JYear=year(b.JBillDate),JMonth=month(b.JBillDate), " _
            & " 			b.JDeptID,g.JGoodsID,JCostQty=0.0,JCostAmt=g.JGridAmt " _
            & " 			from TAdjBill b " _
            & "        			left outer join TAdjGrid g on g.JBillID=b.JID                 " _
            & "                 where b.JUseID>=0  " _
            & " 			and b.JBillType = 1404 and b.JInventType=1 and year(b.JBillDate)*100+month(b.JBillDate) " _
            & " 			=@iyear *100+@imonth '+ @sSeleCon  +'                 )  " _
      & "               		as VSeleRecord  " _
      & "               		left outer join VDeptRelation on VDeptRelation.JDeptID=VSeleRecord.JDeptID  " _
      & "               		group by VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID)  " _
      & "               		as TmpIndieDeptCost  " _
      & "       	        on TmpIndieDeptCost.JIndieDeptID=TmpDeptGoods.JIndieDeptID  " _
      & "       	        and TmpIndieDeptCost.JGoodsID=TmpDeptGoods.JGoodsID  " _
      & "       	        left outer join   " _
      & "       	        	(select JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID, " _
      & "       	        	JStockPrice=round(avg(JStockPrice),6)  from TStockAcc  " _
      & "       	        	left outer join VDeptRelation on VDeptRelation.JDeptID=TStockAcc.JDeptID  " _
      & "       	        	group by JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID)  " _
      & "       	        as TStockAcc   " _
      & "       	        on TStockAcc.JYear=TmpIndieDeptCost.JYear and TStockAcc.JMonth=TmpIndieDeptCost.JMonth  " _
      & "       	        and TStockAcc.JIndieDeptID=TmpDeptGoods.JIndieDeptID and TStockAcc.JGoodsID=TmpDeptGoods.JGoodsID ' " _
      & "      exec(@sSql) " _
      & "    end " _
      & "     " _
      & "   if @sBeginYM<>0 and @sEndYM <>0 and @sBeginYM<(@iCuryear*100+@iCurmonth) " _
      & "   begin " _
      & "     if len(@sSeleCon2)=0 " _
      & "      begin " _
      & "         set @sSeleCon2=' where (JYear *100+JMonth) >= '+ convert(varchar(6),@sBeginYM) +' and (JYear *100+JMonth) <='+ convert(varchar(6),@sEndYM) " _
      & "      end   " _
      & "        else " _
      & "      begin " _
      & "         set @sSeleCon2=replace(@sSeleCon2,'JDeptID','TStockAccHist.JDeptID') +  " _
      & "          ' and (JYear *100+JMonth) >= '+ convert(varchar(6),@sBeginYM) +' and (JYear *100+JMonth) <='+ convert(varchar(6),@sEndYM) " _
      & "      end          " _
      & "      set @sSql=' insert into ' +@sBuildTable +'       " _
      & "           select distinct TStockAccHist.JYear,TStockAccHist.JMonth,VDeptRelation.JIndieDeptID,TStockAccHist.JDeptID,TStockAccHist.JGoodsID, " _
      & "             JCostPrice=TStockAccHist.JStockPrice " _
      & "       from TStockAccHist " _
      & "       left outer join VDeptRelation on VDeptRelation.JDeptID=TStockAccHist.JDeptID " _
      & "       '+ @sSeleCon2   " _
      & "       exec (@sSql)" _
      & "   end " _
      & " "
        PRunTransCmd(Sql)

        Sql = "alter proc CCurCostPrice (@sMachineCode varchar(100)='',@sDeptID varchar(200)='', " _
           & "                          @sGoodsID varchar(1000)='',@sFields varchar(1000)='' )   " _
           & "   as " _
           & " " _
           & "   SET NOCOUNT ON     " _
           & " " _
           & "  declare @sSeleCon varchar(8000)  " _
           & "  declare @sSeleCon2 varchar(8000)  " _
           & "  declare @sSql varchar(8000)  " _
           & "  declare @sBuildTable varchar(500)  " _
           & "  declare @sBuildTableStr varchar(500)  " _
           & "  set @sSeleCon=''  " _
           & "  set @sSeleCon2=''  " _
           & "  set @sBuildTableStr=''  " _
           & "  if @sDeptID<>'' and @sDeptID<>'0'  " _
           & "  set @sSeleCon=' and JDeptID in (' +@sDeptID +')'  " _
           & "  if @sGoodsID<>'' and @sGoodsID<>'0'  " _
           & "  set @sSeleCon=@sSeleCon+' and JGoodsID in (' +@sGoodsID +')'  " _
           & "  if @sSeleCon<>''  " _
           & "  set @sSeleCon2 =' Where ' + right(@sSeleCon,len(@sSeleCon)-4)  " _
           & "  if @sMachineCode<>''  " _
           & "  begin  " _
           & "  set @sBuildTable='tmp' + @sMachineCode+ 'CostPrice'   " _
           & "    set @sBuildTableStr=' into ' +@sBuildTable  " _
           & "     exec('if exists(select * from sysobjects where name =''' + @sBuildTable +''')  " _
           & "          drop table ' + @sBuildTable)  " _
           & "   end  " _
           & "  if @sFields=''  " _
           & "  set @sFields='JYear=isnull(TmpIndieDeptCost.JYear,@iYear), " _
           & "          JMonth=isnull(TmpIndieDeptCost.JMonth,@iMonth), " _
           & "          TmpDeptGoods.JIndieDeptID,TmpDeptGoods.JDeptID,TmpDeptGoods.JGoodsID, " _
           & "          JCostPrice=case when TmpIndieDeptCost.JCostPrice is null  " _
           & "           then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice) " _
           & "          when TmpIndieDeptCost.JCostPrice=0 then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice)  " _
           & "           else TmpIndieDeptCost.JCostPrice end' " _
           & "  set @sSql= '    declare @iYear int  " _
           & "  declare @iMonth int  " _
           & "  select @iyear=jpara from tsystempara where jid=41006  " _
           & "  select @imonth=jpara from tsystempara where jid=41007  " _
           & "   " _
           & "     select  " _
           & "        '+@sFields+' " _
           & "          '+@sBuildTableStr +'  " _
           & "       from  " _
           & "        (select VDeptRelation.JIndieDeptID,VDeptRelation.JDeptID, " _
           & "       JGoodsID=TGoods.JID,TGoods.JRefCostPrice  " _
           & "       from TGoods,VDeptRelation '+replace(@sSeleCon2,'JGoodsID','JID')+ ' )  " _
           & "        as TmpDeptGoods  " _
           & "             left outer join  " _
           & "                 (select VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID, " _
           & "                 JCostPrice=case sum(VSeleRecord.JCostQty) when 0 then 0.0 " _
           & "                 else round(sum(VSeleRecord.JCostAmt)/sum(VSeleRecord.JCostQty),6) end " _
           & " 	from  " _
           & " 	   (select JYear,JMonth,JDeptID,JGoodsID,JOpenQty as JCostQty,JOpenAmt as JCostAmt " _
           & " 		from TStockAcc where JYear*100+JMonth =@iyear *100+@imonth '+@sSeleCon  +' " _
           & "         		 " _
           & "                          union all  " _
           & " 		select JYear=year(b.JBillDate),JMonth=month(b.JBillDate), " _
           & " 		JDeptID =case b.JBillType when 1216 then JSecondDeptID else b.JDeptID end, " _
           & "                        g.JGoodsID, JCostQty=case when JMultiUnitID>0 then case b.JBillType " _
           & " 		                     when 1401 then 0 else JGridQty*JTransRate end  " _
           & "                                          else case b.JBillType   when 1401 then 0 else JGridQty end end, " _
           & " 		JCostAmt=round(g.JGridAmt/(1+g.JTaxRate),2)+g.JSharedFeeAmt " _
           & " 		from TStockIOBill b " _
           & "        		left outer join TStockIOGrid g on g.JBillID=b.JID   " _
           & " 		where b.JUseID>=0 and (b.JBillType in (1102,1104,1106,1401,1108,1216) " _
           & " 		or (b.JBillType in (1101,1299) " _
           & " 		and b.JDeptID in  (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))" _
           & "        		and year(b.JBillDate)*100+month(b.JBillDate)=(@iyear *100+@imonth)  " _
           & " 		and b.JPurchSaleMethod not in (4002,5002) ' +@sSeleCon + ' " _
           & "                          union all  " _
           & "                          select JYear=year(b.JBillDate), " _
           & "       		JMonth=month(b.JBillDate), b.JDeptID,b.JGoodsID, " _
           & " 		JCostQty=b.JStrucQty,JCostAmt=b.JBillAmt " _
           & " 		from TConstructionBill b              " _
           & "                          where b.JUseID>=0 and b.JBillType in (1110)  " _
           & " 		and year(b.JBillDate)*100+month(b.JBillDate) " _
           & " 		=@iyear *100+@imonth ' +@sSeleCon  +' " _
           & "         	    union all  " _
           & " 		select JYear=year(b.JBillDate),JMonth=month(b.JBillDate), " _
           & " 		TStock.JDeptID,g.JGoodsID, JCostQty=g.JGridQty, " _
           & "       		JCostAmt=g.JGridAmt " _
           & " 		from TConstructionGrid g " _
           & "       		left outer join TConstructionBill b on b.JID=g.JBillID  " _
           & " 		left outer join TStock on TStock.JID=g.JStockID where b.JUseID>=0  " _
           & " 		and b.JBillType in (1210)  " _
           & " 		and year(b.JBillDate)*100+month(b.JBillDate) " _
           & " 		=@iyear *100+@imonth  ' +replace(replace(@sSeleCon,'JDeptID','TStock.JDeptID'),'JGoodsID','g.JGoodsID')  " _
           & " +' " _
           & "             " _
           & " 	    union all  " _
           & " 		select JYear=year(b.JBillDate),JMonth=month(b.JBillDate), " _
           & " 		b.JDeptID,g.JGoodsID,JCostQty=0.0,JCostAmt=g.JGridAmt " _
           & " 		from TAdjBill b " _
           & "       		left outer join TAdjGrid g on g.JBillID=b.JID                  " _
           & "                         where b.JUseID>=0  " _
           & " 		and b.JBillType = 1404 and b.JInventType=1 and year(b.JBillDate)*100+month(b.JBillDate) " _
           & " 		=@iyear *100+@imonth '+ @sSeleCon  +'               " _
           & "          )  " _
           & "           	as VSeleRecord  " _
           & "           	left outer join VDeptRelation on VDeptRelation.JDeptID=VSeleRecord.JDeptID  " _
           & "           	group by VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID)  " _
           & "           	as TmpIndieDeptCost  " _
           & "           on TmpIndieDeptCost.JIndieDeptID=TmpDeptGoods.JIndieDeptID  " _
           & "           and TmpIndieDeptCost.JGoodsID=TmpDeptGoods.JGoodsID  " _
           & "           left outer join   " _
           & "           	(select JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID, " _
           & "           	JStockPrice=round(avg(JStockPrice),6)  from TStockAcc  " _
           & "           	left outer join VDeptRelation on VDeptRelation.JDeptID=TStockAcc.JDeptID  " _
           & "           	group by JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID)  " _
           & "           as TStockAcc   " _
           & "           on TStockAcc.JYear=TmpIndieDeptCost.JYear and TStockAcc.JMonth=TmpIndieDeptCost.JMonth  " _
           & "           and TStockAcc.JIndieDeptID=TmpDeptGoods.JIndieDeptID and TStockAcc.JGoodsID=TmpDeptGoods.JGoodsID ' " _
           & "   exec(@sSql) " _
           & "  "
        PRunTransCmd(Sql)
        Sql = "alter VIEW VSaleOrderCarryOutStatus  " _
            & "     as select VSaleOrderBill.JID,VSaleOrderBill.JBillType,VSaleOrderBill.JBillDate, " _
            & "     VSaleOrderBill.JBillCode,VSaleOrderBill.JDeptID,JDeptName=isnull(TDepartment.JClassName,''), " _
            & "     VSaleOrderBill.JStockID,JStockName=isnull(TStock.JClassName,''),VSaleOrderBill.JSupClientID, " _
            & "     JSupClientName=isnull(TSupClient.JSupClientName,''),JUseBillType=isnull(VSaleBill.JBillType,0), " _
            & "     VSaleOrderBill.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode,TGoods.JGoodsName, " _
            & "     TGoods.JModel,JDiscRate, " _
            & "     JUnit=case VSaleOrderBill.JMultiUnitID when 0 then TGoods.JUnit else  TMultiUnit.JUnit  end, " _
            & "     VSaleOrderBill.JMultiUnitID,VSaleOrderBill.JMultiUnitText,VSaleOrderBill.JTransRate, " _
            & "     VSaleOrderBill.JGridQty,VSaleOrderBill.JGridPrice,JCarryOutQty=isnull(VSaleBill.JGridQty,0.0), " _
            & "     JBalanceQty=case when VSaleOrderBill.JGridQty>isnull(VSaleBill.JGridQty,0.0)  " _
            & "      then VSaleOrderBill.JGridQty-isnull(VSaleBill.JGridQty,0.0) else 0 end, " _
            & "     JCarryOutStatus=case when VSaleOrderBill.JGridQty>isnull(VSaleBill.JGridQty,0) then 0 else 1 end, " _
            & "     VSaleOrderBill.JChkrID " _
            & "     from  " _
            & "      (  " _
            & "      	select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode, " _
            & "     	TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JSupClientID,TOrderGrid.JGoodsID, " _
            & "     	JGridQty=sum(TOrderGrid.JGridQty), " _
            & "     	JGridPrice=case sum(TOrderGrid.JGridQty) when 0 then 0.0  " _
            & "      	else round(sum(case JDiscRate when 0 then  TOrderGrid.JGridAmt else  TOrderGrid.JGridAmt/JDiscRate end)/sum(TOrderGrid.JGridQty),6) end, " _
            & "     	TOrderGrid.JMultiUnitID,TOrderGrid.JMultiUnitText,TOrderGrid.JTransRate,JDiscRate, " _
            & "    	TOrderBill.JChkrID " _
            & "     	from TOrderBill  " _
            & "     	left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID " _
            & "     	where TOrderBill.JBillType=1302 and TOrderBill.JUseID>=0 " _
            & "     	group by TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode, " _
            & "     	TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JSupClientID,TOrderGrid.JGoodsID,TOrderBill.JChkrID, " _
            & "    	TOrderGrid.JMultiUnitID,TOrderGrid.JMultiUnitText,TOrderGrid.JTransRate,JDiscRate " _
            & "     	) " _
            & "     	as VSaleOrderBill " _
            & "     	left outer join  " _
            & "     	( " _
            & "        select TStockIOBill.JBillType,TStockIOBill.JUseBillType,JUseID=case when TStockIOBill.JUseID>0 then TStockIOBill.JUseID else abs(TStockIOBill.JUseID/10) end,TStockIOGrid.JGoodsID,TStockIOGrid.JMultiUnitID, " _
            & "     	JGridQty=sum(TStockIOGrid.JGridQty) " _
            & "     	from TStockIOBill  " _
            & "     	left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " _
            & "     	where TStockIOBill.JBillType = 1201 and TStockIOBill.JUseBillType=1302 and TStockIOBill.JUseID<>-1 " _
            & "     	group by TStockIOBill.JBillType,TStockIOBill.JUseBillType,case when TStockIOBill.JUseID>0 then TStockIOBill.JUseID else abs(TStockIOBill.JUseID/10) end,TStockIOGrid.JGoodsID,TStockIOGrid.JMultiUnitID )  " _
            & "     as VSaleBill " _
            & "     on VSaleBill.JUseID=VSaleOrderBill.JID and VSaleBill.JUseBillType=VSaleOrderBill.JBillType  " _
            & "      and VSaleBill.JGoodsID=VSaleOrderBill.JGoodsID and VSaleBill.JMultiUnitID=VSaleOrderBill.JMultiUnitID  " _
            & "      left outer join TDepartment on TDepartment.JID=VSaleOrderBill.JDeptID " _
            & "     left outer join TStock on TStock.JID=VSaleOrderBill.JStockID " _
            & "     left outer join TSupClient on TSupClient.JID=VSaleOrderBill.JSupClientID " _
            & "     left outer join TGoods on TGoods.JID=VSaleOrderBill.JGoodsID " _
            & "     LEFT outer join TMultiUnit on TMultiUnit.JID=VSaleOrderBill.JMultiUnitID " _
            & "    "
        PRunTransCmd(Sql)
        Sql = "alter VIEW VSOrderCarryOutStatus     " _
            & "  	as select VSaleOrderBill.JID,VSaleOrderBill.JBillType,VSaleOrderBill.JBillDate, " _
            & "  	VSaleOrderBill.JBillCode,VSaleOrderBill.JDeptID,JDeptCode=isnull(TDepartment.JClassCode,''), " _
            & "  	JDeptName=isnull(TDepartment.JClassName,''),VSaleOrderBill.JStockID,  " _
            & "               JStockCode=TStock.JClassCode,JStockName=TStock.JClassName,VSaleOrderBill.JHandleID, " _
            & "               JHandleName=isnull(TEmployee.JEmpName,''),   " _
            & "  	VSaleOrderBill.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''), " _
            & "  	JSupClientName=isnull(TSupClient.JSupClientName,''),JUseBillType=isnull(VSaleBill.JBillType,0), " _
            & "  	TGoods.JClassID,VSaleOrderBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, " _
            & "  	TGoods.JModel,TGoods.JUnit,     " _
            & "          VSaleOrderBill.JGridQty,        " _
            & "          JGridPrice=case VSaleOrderBill.JGridQty when 0 then 0 else round(VSaleOrderBill.JGridAmt/VSaleOrderBill.JGridQty,6) end, " _
            & "          VSaleOrderBill.JGridAmt,        " _
            & "          JCarryOutQty=isnull(VSaleBill.JGridQty,0.0), " _
            & "  	JCarryOut1Amt=  " _
            & " 	isnull(VSaleBill.JGridQty,0.0)  " _
            & " 	* isnull(round(VSaleOrderBill.JGridAmt/nullif(VSaleOrderBill.JGridQty,0),6),0), " _
            & "           JBalanceQty=VSaleOrderBill.JGridQty-isnull(VSaleBill.JGridQty,0.0),            " _
            & "              JBalanceAmt=   " _
            & "                VSaleOrderBill.JGridAmt    " _
            & " 	- isnull(VSaleBill.JGridQty,0.0)    " _
            & " 	* isnull(round(VSaleOrderBill.JGridAmt/nullif(VSaleOrderBill.JGridQty,0),6),0), " _
            & "          JCarryOutID=case when VSaleOrderBill.JGridQty>isnull(VSaleBill.JGridQty,0) then 0 else 1 end, " _
            & "  	JCarryOutStatus=case when VSaleOrderBill.JGridQty>isnull(VSaleBill.JGridQty,0) then '未完成' else '完成' end, " _
            & "  	JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 end " _
            & "  	from  " _
            & " 	(select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate, " _
            & "  	TOrderBill.JBillCode,TOrderBill.JDeptID,TOrderBill.JStockID,JHandleID,TOrderBill.JSupClientID, " _
            & "  	TOrderGrid.JGoodsID,JGridQty=sum(TOrderGrid.JGridQty),JGridAmt=sum(TOrderGrid.JGridAmt) " _
            & "  	from TOrderBill  " _
            & "  	left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID " _
            & "  	where TOrderBill.JBillType=1302 and TOrderBill.JUseID<>-1 " _
            & " 	group by TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode, " _
            & "  	TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JHandleID,TOrderBill.JSupClientID,TOrderGrid.JGoodsID) " _
            & "  	as VSaleOrderBill " _
            & "  	left outer join  " _
            & " 	(select TStockIOBill.JBillType,TStockIOBill.JUseBillType,JUseID=case when TStockIOBill.JUseID>0 then TStockIOBill.JUseID else abs(TStockIOBill.JUseID/10) end,TStockIOGrid.JGoodsID, " _
            & "  	JGridQty=sum(TStockIOGrid.JGridQty) " _
            & "  	from TStockIOBill  " _
            & "  	left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " _
            & "  	where TStockIOBill.JBillType = 1201 and TStockIOBill.JUseBillType=1302 and TStockIOBill.JUseID<>-1 " _
            & "  	group by TStockIOBill.JBillType,TStockIOBill.JUseBillType,case when TStockIOBill.JUseID>0 then TStockIOBill.JUseID else abs(TStockIOBill.JUseID/10) end,TStockIOGrid.JGoodsID) " _
            & "  	as VSaleBill " _
            & "  	on VSaleBill.JUseID=VSaleOrderBill.JID and VSaleBill.JGoodsID=VSaleOrderBill.JGoodsID  " _
            & "  	left outer join TDepartment on TDepartment.JID=VSaleOrderBill.JDeptID " _
            & "  	left outer join TSupClient on TSupClient.JID=VSaleOrderBill.JSupClientID " _
            & "  	left outer join TGoods on TGoods.JID=VSaleOrderBill.JGoodsID " _
            & " 	 left outer join TStock on TStock.JID=VSaleOrderBill.JStockID  " _
            & "       left outer join TEmployee on TEmployee.JID=VSaleOrderBill.JHandleID " _
            & "   "
        PRunTransCmd(Sql)

        Sql = "alter view VPOrderCarryOutStatus   " _
            & "      as   " _
            & "      SELECT VPurchOrderBill.JID, VPurchOrderBill.JBillType, VPurchOrderBill.JBillDate, " _
            & "               VPurchOrderBill.JBillCode, VPurchOrderBill.JDeptID, " _
            & "               ISNULL(dbo.TDepartment.JClassCode, '') AS JDeptCode, " _
            & "               ISNULL(dbo.TDepartment.JClassName, '') AS JDeptName, VPurchOrderBill.JStockID, " _
            & "               dbo.TStock.JClassCode AS JStockCode, dbo.TStock.JClassName AS JStockName, " _
            & "               VPurchOrderBill.JHandleID, ISNULL(dbo.TEmployee.JEmpName, '') AS JHandleName, " _
            & "               VPurchOrderBill.JChkrID, VPurchOrderBill.JSupClientID, " _
            & "               ISNULL(dbo.TSupClient.JSupClientCode, '') AS JSupClientCode, " _
            & "               ISNULL(dbo.TSupClient.JSupClientName, '') AS JSupClientName, " _
            & "               ISNULL(VPurchBill.JBillType, 0) AS JUseBillType, dbo.TGoods.JClassID, " _
            & "               VPurchOrderBill.JGoodsID, dbo.TGoods.JGoodsCode, dbo.TGoods.JGoodsName, " _
            & "               dbo.TGoods.JModel, dbo.TGoods.JUnit, VPurchOrderBill.JGridQty, " _
            & "               CASE VPurchOrderBill.JGridQty WHEN 0 THEN 0 ELSE round(VPurchOrderBill.JGridAmt " _
            & "               / VPurchOrderBill.JGridQty, 6) END AS JGridPrice, VPurchOrderBill.JGridAmt, " _
            & "               ISNULL(VPurchBill.JGridQty, 0.0) AS JCarryOutQty, " _
            & "               ISNULL(VPurchBill.JGridQty, 0.0) * ISNULL(ROUND(VPurchOrderBill.JGridAmt " _
            & "               / NULLIF(VPurchOrderBill.JGridQty, 0), 6), 0) AS JCarryOut1Amt, VPurchOrderBill.JGridQty " _
            & "               - ISNULL(VPurchBill.JGridQty, 0.0) AS JBalanceQty, VPurchOrderBill.JGridAmt " _
            & "               - ISNULL(VPurchBill.JGridQty, 0.0) * ISNULL(ROUND(VPurchOrderBill.JGridAmt " _
            & "               / NULLIF(VPurchOrderBill.JGridQty, 0), 6), 0) AS JBalanceAmt, CASE WHEN VPurchOrderBill.JGridQty > isnull(VPurchBill.JGridQty, " _
            & "               0) THEN 0 ELSE 1 END AS JCarryOutID, " _
            & "               CASE WHEN VPurchOrderBill.JGridQty > isnull(VPurchBill.JGridQty, 0) " _
            & "               THEN '未完成' ELSE '完成' END AS JCarryOutStatus, " _
            & " CASE WHEN (JAuxClassID1 > 0 " _
            & " 			OR JAuxClassID2 > 0 " _
            & " 			OR JUseAuxID > 0) " _
            & " 		THEN 1 ELSE 0 END AS JUseAuxID " _
            & " FROM (" _
            & " SELECT TOrderBill.JID, TOrderBill.JBillType, TOrderBill.JBillDate, " _
            & "                        TOrderBill.JBillCode, TOrderBill.JDeptID, TOrderBill.JStockID, JHandleID, " _
            & "                        TOrderBill.JChkrID, TOrderBill.JSupClientID, TOrderGrid.JGoodsID, " _
            & "                        JGridQty = SUM(TOrderGrid.JGridQty), JGridAmt = SUM(TOrderGrid.JGridAmt) " _
            & "                 FROM TOrderBill LEFT OUTER JOIN " _
            & "                       TOrderGrid ON TOrderGrid.JBillID = TOrderBill.JID " _
            & "                 WHERE TOrderBill.JBillType in(1301) AND TOrderBill.JUseID <> - 1 " _
            & "                 GROUP BY TOrderBill.JID, TOrderBill.JBillType, TOrderBill.JBillDate, " _
            & "                        TOrderBill.JBillCode, TOrderBill.JDeptID, TOrderBill.JStockID, " _
            & "                        TOrderBill.JHandleID, TOrderBill.JChkrID, TOrderBill.JSupClientID, " _
            & "                        TOrderGrid.JGoodsID) VPurchOrderBill LEFT OUTER JOIN " _
            & "                   (SELECT TStockIOBill.JBillType, TStockIOBill.JUseBillType, JUseID =case when TStockIOBill.JUseID>0 then TStockIOBill.JUseID else abs(TStockIOBill.JUseID/10) end, " _
            & "                        TStockIOGrid.JGoodsID, JGridQty = SUM(TStockIOGrid.JGridQty) " _
            & "                  FROM TStockIOBill LEFT OUTER JOIN " _
            & "                        TStockIOGrid ON TStockIOGrid.JBillID = TStockIOBill.JID " _
            & "                  WHERE ((TStockIOBill.JBillType = 1101 AND JDeptID IN " _
            & "                           (SELECT JDeptID " _
            & "                          FROM TDeptPara " _
            & "                          WHERE JParaID = 7007 AND JPara = 0)) OR " _
            & "                       (TStockIOBill.JBillType = 1102 AND JDeptID IN " _
            & "                           (SELECT JDeptID " _
            & "                          FROM TDeptPara " _
            & "                          WHERE JParaID = 7007 AND JPara = 1))) AND " _
            & "                        TStockIOBill.JUseBillType in(1301) AND TStockIOBill.JUseID <>-1 " _
            & "                 GROUP BY TStockIOBill.JBillType, TStockIOBill.JUseBillType, " _
            & "                        case when TStockIOBill.JUseID>0 then TStockIOBill.JUseID else abs(TStockIOBill.JUseID/10) end, TStockIOGrid.JGoodsID " _
            & "        )  " _
            & "         VPurchBill ON " _
            & "               VPurchBill.JUseID = VPurchOrderBill.JID AND " _
            & "               VPurchBill.JGoodsID = VPurchOrderBill.JGoodsID LEFT OUTER JOIN " _
            & "              dbo.TDepartment ON " _
            & "               dbo.TDepartment.JID = VPurchOrderBill.JDeptID LEFT OUTER JOIN " _
            & "              dbo.TSupClient ON " _
            & "               dbo.TSupClient.JID = VPurchOrderBill.JSupClientID LEFT OUTER JOIN " _
            & "              dbo.TGoods ON dbo.TGoods.JID = VPurchOrderBill.JGoodsID LEFT OUTER JOIN " _
            & "              dbo.TStock ON dbo.TStock.JID = VPurchOrderBill.JStockID LEFT OUTER JOIN " _
            & "              dbo.TEmployee ON dbo.TEmployee.JID = VPurchOrderBill.JHandleID " _
            & " "
        PRunTransCmd(Sql)
        Sql = "alter VIEW VPurchOrderCarryOutStatus   " _
            & "                  as select VPurchOrderBill.JID,VPurchOrderBill.JBillType,VPurchOrderBill.JBillDate, " _
            & "                   VPurchOrderBill.JBillCode,VPurchOrderBill.JDeptID,JDeptName=isnull(TDepartment.JClassName,''), " _
            & "                   VPurchOrderBill.JStockID,JStockName=isnull(TStock.JClassName,''),VPurchOrderBill.JSupClientID, " _
            & "                   JSupClientName=isnull(TSupClient.JSupClientName,''),JUseBillType=isnull(VPurchBill.JBillType,0), " _
            & "                   VPurchOrderBill.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode,TGoods.JGoodsName, " _
            & "                   TGoods.JModel,TGoods.JUnit,VPurchOrderBill.JGridQty,VPurchOrderBill.JGridPrice,VPurchOrderBill.JTaxRate, " _
            & "                   JCarryOutQty=isnull(VPurchBill.JGridQty,0.0), JDiscRate, " _
            & "                  JBalanceQty=case when VPurchOrderBill.JGridQty>isnull(VPurchBill.JGridQty,0.0)  " _
            & "                    then VPurchOrderBill.JGridQty-isnull(VPurchBill.JGridQty,0.0) else 0 end, " _
            & "                   JCarryOutStatus=case when VPurchOrderBill.JGridQty>isnull(VPurchBill.JGridQty,0) then 0 else 1 end, " _
            & "                   VPurchOrderBill.JChkrID " _
            & "                   from  " _
            & "                    	(select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode, " _
            & "                   	TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JSupClientID,TOrderGrid.JGoodsID, " _
            & "                   	JGridQty=sum(TOrderGrid.JGridQty), " _
            & "                  	JGridPrice=case sum(TOrderGrid.JGridQty) when 0 then 0.0  " _
            & "                   	else round(sum(TOrderGrid.JGridAmt)/sum(TOrderGrid.JGridQty),6) end, " _
            & "                      TOrderGrid.JTaxRate, JDiscRate,      " _
            & "                 	TOrderBill.JChkrID  " _
            & "                    	from TOrderBill  " _
            & "                    	left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID " _
            & "                   	where TOrderBill.JBillType=1301 and TOrderBill.JUseID>=0 " _
            & "                	group by TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode,JDiscRate,  " _
            & "                    	TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JSupClientID,TOrderGrid.JGoodsID,TOrderGrid.JTaxRate,TOrderBill.JChkrID) " _
            & "                   	as VPurchOrderBill " _
            & "                   	left outer join  " _
            & "                   	( " _
            & "            select TStockIOBill.JBillType,TStockIOBill.JUseBillType,JUseID =case when TStockIOBill.JUseID>0 then TStockIOBill.JUseID else abs(TStockIOBill.JUseID/10) end,TStockIOGrid.JGoodsID, " _
            & "                   	JGridQty=sum(TStockIOGrid.JGridQty) " _
            & "                   	from TStockIOBill  " _
            & "                   	left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " _
            & "                  	where ((TStockIOBill.JBillType = 1101 and JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)) " _
            & "                           or (TStockIOBill.JBillType = 1108) " _
            & "                  	or (TStockIOBill.JBillType = 1102 and JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1)))  " _
            & "                  	and TStockIOBill.JUseBillType=1301 and TStockIOBill.JUseID<>-1 " _
            & "                   	group by TStockIOBill.JBillType,TStockIOBill.JUseBillType,case when TStockIOBill.JUseID>0 then TStockIOBill.JUseID else abs(TStockIOBill.JUseID/10) end,TStockIOGrid.JGoodsID           ) " _
            & "                   	as VPurchBill " _
            & "                   	on VPurchBill.JUseID=VPurchOrderBill.JID and VPurchBill.JUseBillType=VPurchOrderBill.JBillType " _
            & "                    and VPurchBill.JGoodsID=VPurchOrderBill.JGoodsID  " _
            & "                    left outer join TDepartment on TDepartment.JID=VPurchOrderBill.JDeptID " _
            & "                   left outer join TStock on TStock.JID=VPurchOrderBill.JStockID " _
            & "                   left outer join TSupClient on TSupClient.JID=VPurchOrderBill.JSupClientID " _
            & "                   left outer join TGoods on TGoods.JID=VPurchOrderBill.JGoodsID   " _
            & " "
        PRunTransCmd(Sql)
        Sql = "alter VIEW VInPurchByInSaleStatus  " _
            & "                    as select VInSaleBill.JID,VInSaleBill.JBillType,VInSaleBill.JBillDate,VInSaleBill.JBillCode, " _
            & "                       VInSaleBill.JDeptID,JDeptName=TDepartment.JClassName,VInSaleBill.JStockID, " _
            & "                     JStockName=isnull(TStock.JClassName,''),VInSaleBill.JSecondDeptID, " _
            & "                     JSecondDeptName=isnull(TSecondDepartment.JClassName,''),VInSaleBill.JGridUseBillType, " _
            & "                       VInSaleBill.JGridUseID,VInSaleBill.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode, " _
            & "                     TGoods.JGoodsName,TGoods.JModel,JDiscRate, " _
            & "                   JUnit =case VInSaleBill.JMultiUnitID when 0 then TGoods.JUnit else TMultiUnit.JUnit end, " _
            & "                   VInSaleBill.JMultiUnitID,VInSaleBill.JMultiUnitText,VInSaleBill.JTransRate, " _
            & "                   VInSaleBill.JGridQty,VInSaleBill.JGridPrice, " _
            & "                     VInSaleBill.JGridAmt,JCarryOutQty=isnull(VInPurchBill.JGridQty,0), " _
            & "                       JCarryOutAmt=round(isnull(VInPurchBill.JGridQty,0)*VInSaleBill.JGridPrice,2), " _
            & "                       JBalanceQty=case when VInSaleBill.JGridQty>=0 then case  " _
            & "                      when VInSaleBill.JGridQty>isnull(VInPurchBill.JGridQty,0)  " _
            & "                        then VInSaleBill.JGridQty-isnull(VInPurchBill.JGridQty,0) else 0 end else  " _
            & "                       case when VInSaleBill.JGridQty<isnull(VInPurchBill.JGridQty,0)  " _
            & "                        then VInSaleBill.JGridQty-isnull(VInPurchBill.JGridQty,0) else 0 end end, " _
            & "                       JBalanceAmt=case when VInSaleBill.JGridAmt>=0 then  " _
            & "                       case when VInSaleBill.JGridAmt>round(isnull(VInPurchBill.JGridQty,0)*VInSaleBill.JGridPrice,2)  " _
            & "                       then VInSaleBill.JGridAmt-round(isnull(VInPurchBill.JGridQty,0)*VInSaleBill.JGridPrice,2) else 0 end  " _
            & "                        else case when VInSaleBill.JGridAmt<round(isnull(VInPurchBill.JGridQty,0)*VInSaleBill.JGridPrice,2)  " _
            & "                       then VInSaleBill.JGridAmt-round(isnull(VInPurchBill.JGridQty,0)*VInSaleBill.JGridPrice,2) else 0 end end, " _
            & "                       JCarryOutStatus=case when VInSaleBill.JGridQty>=0 then  " _
            & "                       case when VInSaleBill.JGridQty>isnull(VInPurchBill.JGridQty,0) then 0 else 1 end else  " _
            & "                        case when VInSaleBill.JGridQty<isnull(VInPurchBill.JGridQty,0) then 0 else 1 end end, " _
            & "                     JInClientID=isnull(VRepairBill.JInClientID,0),JInClientName=isnull(TInClient.JClassName,''),VInSaleBill.JMemo " _
            & "                     from  " _
            & "                      (select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode, " _
            & "                       TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JSecondDeptID,TStockIOBill.JUseID, " _
            & "                       JGridUseBillType=TStockIOGrid.JUseBillType,JGridUseID=TStockIOGrid.JUseID,JDiscRate, TStockIOBill.JMemo, " _
            & "                      TStockIOGrid.JGoodsID,TStockIOGrid.JMultiUnitID,TStockIOGrid.JMultiUnitText,TStockIOGrid.JTransRate, " _
            & "                   JGridQty=sum(TStockIOGrid.JGridQty),JGridPrice=case sum(TStockIOGrid.JGridQty) when 0 then 0 " _
            & "                        else sum(TStockIOGrid.JGridAmt)/sum(TStockIOGrid.JGridQty) end,JGridAmt=sum(TStockIOGrid.JGridAmt) " _
            & "                     from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " _
            & "                       where TStockIOBill.JBillType=1206 and TStockIOBill.JUseID>=0 and TStockIOBill.jid not in                 " _
            & "                (select JUseID1=case when TStockIOBill.JUseID%10=-5 then abs(TStockIOBill.JUseID)/10 else  TStockIOBill.JUseID end " _
            & "                  from TstockioBill where jbilltype=1106 and JUseBillType=1206  and (JUseID <>-1 or JUseID<>-5)) " _
            & "                       group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode, TStockIOBill.JMemo, " _
            & "                       TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JSecondDeptID,TStockIOBill.JUseID,JDiscRate, " _
            & "                       TStockIOGrid.JUseBillType,TStockIOGrid.JUseID,TStockIOGrid.JGoodsID, " _
            & "                   TStockIOGrid.JMultiUnitID,TStockIOGrid.JMultiUnitText,TStockIOGrid.JTransRate )  " _
            & "                       as VInSaleBill left outer join  " _
            & "                        (select TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,JGridUseBillType=TStockIOGrid.JUseBillType, " _
            & "                       JGridUseID=TStockIOGrid.JUseID,TStockIOGrid.JGoodsID, " _
            & "                 JGridQty=sum(TStockIOGrid.JGridQty) from TStockIOBill " _
            & "                       left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " _
            & "                       where TStockIOBill.JBillType=1106 and TStockIOBill.JUseBillType=1206 and TStockIOBill.JUseID>=0  " _
            & "                 group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType, " _
            & "                       TStockIOGrid.JUseBillType,TStockIOGrid.JUseID,TStockIOGrid.JGoodsID)  " _
            & "                       as VInPurchBill on VInPurchBill.JUseID=VInSaleBill.JID and VInPurchBill.JUseBillType=VInSaleBill.JBillType " _
            & "                       and VInPurchBill.JGridUseBillType=VInSaleBill.JGridUseBillType  " _
            & "                       and VInPurchBill.JGridUseID=VInSaleBill.JGridUseID and VInPurchBill.JGoodsID=VInSaleBill.JGoodsID " _
            & "                       left outer join  " _
            & "                      (select JID,JBillType,JInClientID=JDeptID from TOrderBill where JBillType=1303  " _
            & "                       and JDeptID in (select JID from TDepartment where JDeptType = 20) " _
            & "                     and JSecondDeptID in (select JID from TDepartment where JDeptType between 1 and 19) and JUseID>=0)  " _
            & "                      as VRepairBill on VRepairBill.JID=VInSaleBill.JGridUseID and VRepairBill.JBillType=VInSaleBill.JGridUseBillType " _
            & "                     left outer join TStock on TStock.JID=VInSaleBill.JStockID  " _
            & "                       left outer join TDepartment on TDepartment.JID=VInSaleBill.JDeptID  " _
            & "                       left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=VInSaleBill.JSecondDeptID  " _
            & "                       left outer join TGoods on TGoods.JID=VInSaleBill.JGoodsID " _
            & "                     left outer join TDepartment as TInClient on TInClient.JID=VRepairBill.JInClientID  " _
            & "                   left outer join TMultiUnit on TMultiUnit.JID=VInSaleBill.JMultiUnitID   " _
            & "  "
        PRunTransCmd(Sql)
    End Sub

#End Region

End Class
