Imports System.Data.SqlClient
Imports System.Math
Partial Public Class AccountSet

#Region "生成2010.4.20版本"
    Private Sub PAfterCreate2010_4_20100410()
        Dim sSql As String = ""
        sSql = "   alter proc CSaleDayReport(@iBillDate int,@iDeptID int,@iStockID int,@sGoodsClass varchar(8000),@iGoodsID int) " & _
                "   as  " & _
                "   set nocount on " & _
            "	 	declare @iBeginPreBillDate int " & _
            "	 	declare @iEndPreBillDate int " & _
            "	 	set @iBeginPreBillDate=0 " & _
            "	 	set @iEndPreBillDate =0 " & _
            "	 	if day(convert(varchar(10),@iBillDate))<>1 " & _
            "	 	begin " & _
            "	 	set @iBeginPreBillDate= Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1 " & _
            "	 	set @iEndPreBillDate=year(dateadd(day,-1,convert(varchar(10),@iBillDate)))*10000 + month(dateadd(day,-1,convert(varchar(10),@iBillDate)))*100 +day(dateadd(day,-1,convert(varchar(10),@iBillDate))) " & _
            "		end " & _
            "	 	if exists(select * from sysobjects where name='tmpTStock') " & _
            "			begin " & _
            "			 drop table tmpTStock " & _
            "			end " & _
            "		create table tmpTStock (JID int) " & _
            "		if (@iStockID=0) " & _
            "		  begin " & _
            "			 insert into tmpTStock select JID from tstock where JDeptID=@iDeptID " & _
            "		  end " & _
            "		else " & _
            "		  begin " & _
            "		   insert into tmpTStock select JID from tstock where JID=@iStockID " & _
            "		  end " & _
            "		if exists(select * from sysobjects where name='tmpCurStockQty') " & _
            "			begin " & _
            "			 drop table tmpCurStockQty " & _
            "			end " & _
            "		if exists(select * from sysobjects where name='tmpTGoods') " & _
            "			begin " & _
            "			 drop table tmpTGoods " & _
            "			end " & _
            "		if exists(select * from sysobjects where name='tmpTBasicSort') " & _
            "			begin " & _
            "			 drop table tmpTBasicSort " & _
            "			end " & _
            "		create table tmpTBasicSort (JID int) " & _
           "		if (@sGoodsClass='0') "
        sSql = sSql & _
            "		  begin " & _
              "		    insert into tmpTBasicSort select JID " & _
            "	 	from " & _
            "	 	( " & _
           "		select 0 as JID " & _
           "		union all " & _
           "		select JID from TBasicSort " & _
           "		   where jfunctionid=30600 " & _
           "		) as cc   " & _
            "	  end " & _
            "		else " & _
            "		  begin " & _
            "		  insert into tmpTBasicSort exec(' select JID from TBasicSort  ' + @sGoodsClass )  " & _
            "	 	 end   " & _
            "		create table tmpTGoods (JID int) " & _
                 "		if (@iGoodsID=0) " & _
            "		  begin " & _
            "		    insert into tmpTGoods select JID from TGoods where " & _
                   " JClassID in (select JID from tmpTBasicSort ) " & _
                "	  end " & _
                "		else " & _
                "		  begin " & _
                "	 	insert into tmpTGoods select JID from TGoods where JID=@iGoodsID and JClassID in (select JID from tmpTBasicSort ) " & _
                "		  end " & _
                 "		declare @iCurYear int " & _
                "		declare @iCurMonth int " & _
                 "		select @iCurYear=JPara from tsystempara where JID=41006 " & _
                "		select @iCurMonth=JPara from tsystempara where JID=41007 " & _
                "		select JGoodsID,JOpenQty=sum(JOpenQty) into tmpCurStockQty from tstockacc where 1=0 group by JGoodsID " & _
                "		if (year(convert(varchar(10),@iBillDate))=@iCurYear and month(convert(varchar(10),@iBillDate))=@iCurMonth) " & _
                "   	   begin " & _
                "		insert into tmpCurStockQty select JGoodsID,JOpenQty=sum(JOpenQty) from tstockacc where JDeptID=@iDeptID and JStockID in (select JID from tmpTStock) " & _
                "		group by JGoodsID  " & _
                "	   end " & _
                "		else " & _
                "	   begin " & _
                "		insert into tmpCurStockQty select JGoodsID,JOpenQty=sum(JOpenQty) from tstockacchist where JDeptID=@iDeptID and JStockID in (select JID from tmpTStock) " & _
                "		group by JGoodsID " & _
                "	   end " & _
                 "		select JGoodsID,JHappenQty=Sum(JOpenQty) into #TCurStockQty " & _
                "		from " & _
                "	 	( " & _
                "		select JGoodsID, JOpenQty=sum(JCurrentInQty)-sum(JCurrentOutQty) from VGoodsIOSList " & _
                "	     where JDeptID=@iDeptID and JStockID in (select JID from tmpTStock)  " & _
                "	          and   Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate) " & _
                "	               between  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+1 " & _
                "	               and  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate)) " & _
                "		group by JGoodsID " & _
                "		union all " & _
                "		select JGoodsID, JOpenQty from tmpCurStockQty " & _
                "		) as aa group by JGoodsID " & _
                "		select JGoodsID,JHappenQty=Sum(JOpenQty) into #TPreStockQty " & _
                "		from " & _
                "	 	( " & _
                "		select JGoodsID, JOpenQty=-(sum(JCurrentInQty)-sum(JCurrentOutQty)) from VGoodsIOSList " & _
                "	     where JDeptID=@iDeptID and JStockID in (select JID from tmpTStock)  " & _
                "	          and   Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate) " & _
                "	               between  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate)) " & _
                "	                and  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate)) " & _
                "		group by JGoodsID " & _
                "		union all " & _
                "		select JGoodsID,JHappenQty from #TCurStockQty " & _
                "		) as bb  group by JGoodsID " & _
                "		select tgoods.JID,tbasicsort.JID as JClassID,tbasicsort.JClassName as JGoodsClass,JGoodsCode,JGoodsName, " & _
                "		JPreStockQty=isnull(l.JHappenQty,0), " & _
                "		JInCostQty=isnull(a.JGridQty,0),JInCostAmt=isnull(a.JGridAmt,0),JChangeAmt=isnull(a.JSharedfeeAmt,0), " & _
                "		JChangePrice=isnull(a.JChangePrice,0),JSaleQty=isnull(b.JGridQty,0), " & _
                "		JSaleAmt=isnull(b.JGridAmt,0),JSalePrice=isnull(b.JGridPrice,0), JDayQty=isnull(c.JGridQty,0),JMonthQty =isnull(d.JGridQty,0), " & _
                "		JPandLQty=isnull(e.JGridQty,0),JPandLTotalQty=isnull(f.JGridQty,0), " & _
                "		JCurStockQty=isnull(k.JHappenQty,0), " & _
                "		JPandLAmt=isnull(m.JGridAmt,0)-isnull(a.JGridAmt,0)-isnull(a.JSharedfeeAmt,0), " & _
                "		JPrePandLAmt=isnull(h.JGridAmt,0)-isnull(g.JGridAmt,0)-isnull(g.JSharedfeeAmt,0), " & _
                "		JMonthPandLAmt=isnull(j.JGridAmt,0)-isnull(i.JGridAmt,0)-isnull(i.JSharedfeeAmt,0) " & _
                "		from tgoods  " & _
                "		left outer join tbasicsort on tbasicsort.JID=tgoods.JClassID " & _
                "		left outer join  " & _
                "		( " & _
                "		select JGoodsID,JGridQty=isnull(sum(JGridQty),0),JGridAmt=isnull(sum(JGridAmt),0),JSharedfeeAmt=isnull(sum(JSharedfeeAmt),0), " & _
                "		JChangePrice=case isnull(sum(JGridQty),0) when 0 then 0 else (isnull(sum(JGridAmt),0)+isnull(sum(JSharedfeeAmt),0))/isnull(sum(JGridQty),0) end " & _
                "		from tstockiogrid  " & _
                "		where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType in (1101,1299) " & _
                "	               and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate and JDeptID=@iDeptID " & _
                "	                and JStockID in (select JID from tmpTStock) ) " & _
                "		group by JGoodsID " & _
                "		) as a on a.JGoodsID=tgoods.JID " & _
                "		left outer join  " & _
                "		( " & _
                "		select JGoodsID,JGridQty=isnull(sum(JGridQty),0),JGridAmt=isnull(sum(JGridAmt),0), " & _
                "		JGridPrice=case isnull(sum(JGridQty),0) when 0 then 0 else isnull(sum(JGridAmt),0)/isnull(sum(JGridQty),0) end " & _
                "		from tstockiogrid  " & _
                "		where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType in (1201,1199) " & _
                 "	               and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate  and JDeptID=@iDeptID " & _
                 "	                and JStockID in (select JID from tmpTStock))  " & _
                 "	             group by JGoodsID  " & _
                 "		) as b on b.JGoodsID=tgoods.JID  " & _
                 "		left outer join  " & _
                 "		( " & _
                 "		select JGoodsID,JGridQty=isnull(sum(JGridQty),0)  " & _
                 "		from tstockiogrid  " & _
                 "		where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1202  " & _
                 "	               and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate  and JDeptID=@iDeptID " & _
                 "	                and JStockID in (select JID from tmpTStock))  " & _
                 "		group by JGoodsID " & _
                 "		) as c on c.JGoodsID=tgoods.JID " & _
                 "		left outer join " & _
                 "		( " & _
                 "		select JGoodsID,JGridQty=isnull(sum(JGridQty),0)  " & _
                 "		from tstockiogrid  " & _
                 "		where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1202  " & _
                 "	               and Year(JBillDate)*10000 +Month(JBillDate)*100 +Day(JBillDate) between Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1   and @iBillDate " & _
                 "	                and JDeptID=@iDeptID  " & _
                 "	                 and JStockID in (select JID from tmpTStock))  " & _
                 "		group by JGoodsID " & _
                 "		) as d on d.JGoodsID=tgoods.JID "
        sSql = sSql & _
                 "		left outer join  " & _
                 "		( " & _
                 "		select JGoodsID,JGridQty=isnull(sum(case JBillType when 1104 then JGridQty else -JGridQty end),0)  " & _
                 "		from tstockiogrid  " & _
                  "	     left outer join tstockiobill on tstockiobill.JID=tstockiogrid.JBillID " & _
                "		where tstockiobill.JUseID>=0 and JBillType in(1104,1204) " & _
                 "	              and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate  and JDeptID=@iDeptID " & _
                 "	              and JStockID in (select JID from tmpTStock)  " & _
                 "		group by JGoodsID " & _
                 "		) as e on e.JGoodsID=tgoods.JID " & _
                 "		left outer join  " & _
                 "		( " & _
                 "		select JGoodsID,JGridQty=isnull(sum(case JBillType when 1104 then JGridQty else -JGridQty end),0)  " & _
                 "		from tstockiogrid  " & _
                 "	     left outer join tstockiobill on tstockiobill.JID=tstockiogrid.JBillID " & _
                  "		where tstockiobill.JUseID>=0 and JBillType in(1104,1204) " & _
                 "	              and  Year(JBillDate)*10000 +Month(JBillDate)*100 +Day(JBillDate) between Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1   and @iBillDate " & _
                 "	             and JDeptID=@iDeptID  " & _
                 "	             and JStockID in (select JID from tmpTStock)  " & _
                 "		group by JGoodsID " & _
                 "		) as f on f.JGoodsID=tgoods.JID " & _
                 "		left outer join " & _
                 "		( " & _
                 "		select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0),JSharedfeeAmt=isnull(sum(JSharedfeeAmt),0) " & _
                 "		from tstockiogrid  " & _
                 "		where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType in (1101,1299) " & _
                 "	               and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate) between @iBeginPreBillDate and @iEndPreBillDate " & _
                  "	                and JDeptID=@iDeptID  " & _
                  "	                and JStockID in (select JID from tmpTStock)) " & _
                  "		group by JGoodsID " & _
                  "		) as g on g.JGoodsID=tgoods.JID " & _
                  "		left outer join " & _
                  "		( " & _
                  "		select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0) " & _
                  "		from tstockiogrid  " & _
                  "		where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1201 " & _
                 "	                and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate) between @iBeginPreBillDate and @iEndPreBillDate " & _
                   "	                and JDeptID=@iDeptID  " & _
                  "	                and JStockID in (select JID from tmpTStock))  " & _
                  "						group by JGoodsID " & _
                  "		) as h on h.JGoodsID=tgoods.JID " & _
                  "		left outer join " & _
                  "		( " & _
                  "		select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0),JSharedfeeAmt=isnull(sum(JSharedfeeAmt),0) " & _
                  "		from tstockiogrid  " & _
                  "		where JBillID in  " & _
                  "	            (select JID from tstockiobill where JUseID>=0 and JBillType in (1101,1299) " & _
                  "	               and Year(JBillDate)*10000 +Month(JBillDate)*100 +Day(JBillDate) between Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1   and @iBillDate  " & _
                  "	                and JDeptID=@iDeptID " & _
                  "	                and JStockID in (select JID from tmpTStock) ) " & _
                  "		group by JGoodsID " & _
                  "		) as i on i.JGoodsID=tgoods.JID " & _
                  "		left outer join " & _
                  "		(  " & _
                  "		select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0) " & _
                  "		from tstockiogrid  " & _
                  "		where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1201  " & _
                 "	                and  Year(JBillDate)*10000 +Month(JBillDate)*100 +Day(JBillDate) between Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1   and @iBillDate " & _
                 "	             and JDeptID=@iDeptID  " & _
                  "	                and JStockID in (select JID from tmpTStock))  " & _
                  "		group by JGoodsID  " & _
                  "		) as j on j.JGoodsID=tgoods.JID " & _
                  "		left outer join " & _
                  "		( " & _
                  "		select JGoodsID,JGridQty=isnull(sum(JGridQty),0),JGridAmt=isnull(sum(JGridAmt),0), " & _
                  "		JGridPrice=case isnull(sum(JGridQty),0) when 0 then 0 else isnull(sum(JGridAmt),0)/isnull(sum(JGridQty),0) end " & _
                  "		from tstockiogrid  " & _
                  "		where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1201  " & _
                 "	               and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate  and JDeptID=@iDeptID  " & _
                  "	                and JStockID in (select JID from tmpTStock))  " & _
                  "	             group by JGoodsID  " & _
                  "		) as m on m.JGoodsID=tgoods.JID  " & _
                  "		left outer join  " & _
                  "		#TCurStockQty as k on k.JGoodsID=tgoods.JID  " & _
                  "		left outer join  " & _
                  "		#TPreStockQty as l on l.JGoodsID=tgoods.JID  " & _
                  "		where tgoods.JID in ( select JID from tmpTGoods)" & _
           "  and (isnull(a.JGridQty,0) <>0" & _
                  "		or isnull(b.JGridQty,0)<>0" & _
                  "		or isnull(k.JHappenQty,0)<>0" & _
                  "		or isnull(m.JGridAmt,0)-isnull(a.JGridAmt,0)-isnull(a.JSharedfeeAmt,0)<>0" & _
                   "		or isnull(h.JGridAmt,0)-isnull(g.JGridAmt,0)-isnull(g.JSharedfeeAmt,0)<>0" & _
                 "		or isnull(j.JGridAmt,0)-isnull(i.JGridAmt,0)-isnull(i.JSharedfeeAmt,0)<>0" & _
                  "		)  " & _
                  "		order by tgoods.JClassID,tgoods.JGoodsCode       "
        ' 工作表使用会话级临时表
        sSql = sSql.Replace("tmpTStock", "#tmpTStock").Replace("tmpCurStockQty", "#tmpCurStockQty").Replace("tmpTGoods", "#tmpTGoods").Replace("tmpTBasicSort", "#tmpTBasicSort")
        PRunTransCmd(sSql)

        sSql = "create VIEW VInStockPurchStatus " & _
             " as select VStockInBill.JID,VStockInBill.JBillType,VStockInBill.JRedKey,VStockInBill.JBillDate," & _
             " VStockInBill.JBillCode,VStockInBill.JDeptID,JDeptName=TDepartment.JClassName,VStockInBill.JStockID," & _
             " JStockName=TStock.JClassName,VStockInBill.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode," & _
             " TGoods.JGoodsName,TGoods.JModel,              " & _
             " JUnit=case VStockInBill.JMultiUnitID when 0 then TGoods.JUnit else  TMultiUnit.JUnit  end,               " & _
             " VStockInBill.JMultiUnitID,VStockInBill.JMultiUnitText,VStockInBill.JTransRate,JDiscRate, " & _
            "  VStockInBill.JGridQty, " & _
             " VStockInBill.JGridPrice,VStockInBill.JTaxRate,JCarryOutQty=isnull(VPurchBill.JGridQty,0), " & _
             " JBalanceQty=case VStockInBill.JRedKey when 0 then case when VStockInBill.JGridQty>isnull(VPurchBill.JGridQty,0) " & _
              " then VStockInBill.JGridQty-isnull(VPurchBill.JGridQty,0) else 0 end else " & _
             " case when VStockInBill.JGridQty<isnull(VPurchBill.JGridQty,0) " & _
              " then VStockInBill.JGridQty-isnull(VPurchBill.JGridQty,0) else 0 end end," & _
             " JCarryOutStatus=case VStockInBill.JRedKey when 0 then " & _
             " case when VStockInBill.JGridQty>isnull(VPurchBill.JGridQty,0) then 0 else 1 end else  " & _
             " case when VStockInBill.JGridQty<isnull(VPurchBill.JGridQty,0) then 0 else 1 end end " & _
             " from " & _
             " ( " & _
             "   select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JRedKey,TStockIOBill.JBillDate, " & _
             "             TStockIOBill.JBillCode,TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JUseID, " & _
             "             TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty), " & _
             "             TStockIOGrid.JMultiUnitID,TStockIOGrid.JMultiUnitText,TStockIOGrid.JTransRate,JDiscRate," & _
              " JGridPrice=case sum(TStockIOGrid.JGridQty) when 0 then 0 " & _
             "              else round(sum(TStockIOGrid.JGridAmt)/sum(TStockIOGrid.JGridQty),6) end,TStockIOGrid.JTaxRate " & _
             "             from TStockIOBill " & _
             "             left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
             "             group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JRedKey,TStockIOBill.JBillDate, " & _
             "             TStockIOBill.JBillCode,TStockIOBill.JOperType,TStockIOBill.JDeptID,TStockIOBill.JStockID, " & _
             "             TStockIOBill.JUseID,TStockIOGrid.JGoodsID,TStockIOGrid.JTaxRate,JDiscRate, " & _
              "             TStockIOGrid.JMultiUnitID,TStockIOGrid.JMultiUnitText,TStockIOGrid.JTransRate,JSecondDeptID " & _
              "             having TStockIOBill.JBillType=1101 and JSecondDeptID>0  " & _
              " and TStockIOBill.JUseID>=0 " & _
           " ) " & _
              " as VStockInBill " & _
             " left outer join " & _
             "      (select TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGrid.JGoodsID, " & _
             "      JGridQty=sum(TStockIOGrid.JGridQty) " & _
              "     from TStockIOBill  " & _
             "      left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
             "      group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGrid.JGoodsID " & _
             "      having TStockIOBill.JBillType =1102 and TStockIOBill.JUseBillType=1101 and TStockIOBill.JUseID>0)  " & _
             "      as VPurchBill on VPurchBill.JUseID=VStockInBill.JID and VPurchBill.JGoodsID=VStockInBill.JGoodsID " & _
             " left outer join TStock on TStock.JID=VStockInBill.JStockID " & _
             " left outer join TDepartment on TDepartment.JID=VStockInBill.JDeptID " & _
             " left outer join TGoods on TGoods.JID=VStockInBill.JGoodsID " & _
           " LEFT outer join TMultiUnit on TMultiUnit.JID=VStockInBill.JMultiUnitID   "
        PRunTransCmd(sSql)

        sSql = "CREATE VIEW VAuxInStockPurchStatus " & _
     "  as select JBillID=VStockInBill.JID,VStockInBill.JGoodsID,VStockInBill.JAuxAttID1, " & _
     " JClassCode1=isnull(TGoodsAuxAtt1.JClassCode,''), " & _
     " JClassName1=isnull(TGoodsAuxAtt1.JClassName,''),VStockInBill.JAuxAttID2,JClassCode2=isnull(TGoodsAuxAtt2.JClassCode,''), " & _
     " JClassName2=isnull(TGoodsAuxAtt2.JClassName,''),VStockInBill.JAuxQty,JCarryOutQty=isnull(VPurchBill.JAuxQty,0), " & _
     " JBalanceQty=case VStockInBill.JRedKey when 0 then case when VStockInBill.JAuxQty>isnull(VPurchBill.JAuxQty,0) " & _
     "  then VStockInBill.JAuxQty-isnull(VPurchBill.JAuxQty,0) else 0 end else " & _
     " case when VStockInBill.JAuxQty<isnull(VPurchBill.JAuxQty,0) " & _
     "  then VStockInBill.JAuxQty-isnull(VPurchBill.JAuxQty,0) else 0 end end, " & _
     " JCarryOutStatus=case VStockInBill.JRedKey when 0 then " & _
     " case when VStockInBill.JAuxQty>isnull(VPurchBill.JAuxQty,0) then 0 else 1 end else  " & _
     " case when VStockInBill.JAuxQty<isnull(VPurchBill.JAuxQty,0) then 0 else 1 end end  " & _
     "  from " & _
     " (select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JRedKey,TStockIOBill.JUseID,TStockIOGridAux.JGoodsID, " & _
     "     TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2,JAuxQty=sum(TStockIOGridAux.JAuxQty) " & _
     "     from TStockIOBill " & _
     "     left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
     "     group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JRedKey,TStockIOBill.JOperType,TStockIOBill.JDeptID, " & _
     "     TStockIOBill.JUseID,TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2,JSecondDeptID " & _
     "     having TStockIOBill.JBillType=1101 and JSecondDeptID>0  " & _
      " and TStockIOBill.JUseID>=0  " & _
     " ) " & _
     "  as VStockInBill " & _
     " left outer join " & _
     "      (select TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGridAux.JGoodsID, " & _
     "     TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2,JAuxQty=sum(TStockIOGridAux.JAuxQty) " & _
     "     from TStockIOBill  " & _
     "     left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
     "     group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGridAux.JGoodsID, " & _
     "    TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2            " & _
     "     having TStockIOBill.JBillType =1102 and TStockIOBill.JUseBillType=1101 and TStockIOBill.JUseID>0) " & _
     "      as VPurchBill on VPurchBill.JUseID=VStockInBill.JID and VPurchBill.JGoodsID=VStockInBill.JGoodsID " & _
     "     and VPurchBill.JAuxAttID1=VStockInBill.JAuxAttID1 and VPurchBill.JAuxAttID2=VStockInBill.JAuxAttID2 " & _
     "  left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=VStockInBill.JAuxAttID1 " & _
     "  left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=VStockInBill.JAuxAttID2  "
        PRunTransCmd(sSql)
    End Sub
#End Region

End Class
