' Rebuilds a set of SQL Server procedures and views and seeds configuration rows by sending a
' sequence of text commands through PRunTransCmd. For each procedure or view it first asks
' PSelectDSWithTrans for sysobjects rows with that name, drops the object when a row comes back,
' then sends the create statement as a separate command. VMultiUnit is rebuilt before VPosGoods
' and CSelecGoods, and the new TOrderGrid columns are added before the updates and the
' VGroupRepairBill view that read them. The remaining steps insert permission, bill-info and
' grid-column rows keyed by 1303, 1313, 20043 and 20044.
Imports System.Data.SqlClient
Partial Public Class AccountSet

    ''' <summary>
    ''' Each step is a separate call, so the statements run in the order written. A later step that
    ''' names something created earlier must stay after it: a view over VMultiUnit, or a view over
    ''' the new TOrderGrid columns.
    ''' </summary>
    Private Sub PAfterCreate2009_11_20091111()

        ' Sql is reused for every command. Each assignment replaces the whole text, so no
        ' statement carries over into the next call.
        Dim Sql As String = ""

        ' bExistProc is recomputed before each drop-and-create pair. It is true when the
        ' sysobjects lookup's first table holds at least one row.
        Dim bExistProc As Boolean

        '2009.11.11
        bExistProc = PSelectDSWithTrans("sysobjects", " where name = 'CSaleDayReport'").Tables(0).Rows.Count > 0
        ' When the lookup returns no row the drop is skipped, so the create below also works on a
        ' database that never had the procedure.
        If bExistProc = True Then
            Sql = " Drop proc CSaleDayReport"
            ' The drop runs as its own command because SQL Server requires CREATE PROCEDURE to be
            ' the first statement of its batch, so the create cannot share a batch with the DROP.
            PRunTransCmd(Sql)
        End If
        ' CSaleDayReport takes @iBillDate as an integer of the form yyyymmdd and converts it
        ' through varchar so SQL Server parses the text as a date. For 20091111, day() is 11, so
        ' @iBeginPreBillDate becomes 2009*10000+11*100+1 = 20091101 and @iEndPreBillDate becomes
        ' the previous day, 20091110. On the first of a month both stay 0. A range of 0 to 0
        ' matches no bill date key, so the earlier-days columns come out 0.
        Sql = " create proc CSaleDayReport(@iBillDate int,@iDeptID int,@iStockID int,@iGoodsClass int,@iGoodsID int) " & _
                   " as " & _
                   " set nocount on  " & _
                   "	 " & _
                   "	declare @iBeginPreBillDate int " & _
                   "	declare @iEndPreBillDate int " & _
                   "	set @iBeginPreBillDate=0 " & _
                   "	set @iEndPreBillDate =0 " & _
                   "	if day(convert(varchar(10),@iBillDate))<>1 " & _
                   "	begin " & _
                   "	set @iBeginPreBillDate=     Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1 " & _
                   "	set @iEndPreBillDate=year(dateadd(day,-1,convert(varchar(10),@iBillDate)))*10000 + month(dateadd(day,-1,convert(varchar(10),@iBillDate)))*100 +day(dateadd(day,-1,convert(varchar(10),@iBillDate)))   " & _
                   "	end  " & _
                   "               if exists(select * from sysobjects where name='tmpTStock')" & _
                   "                       begin" & _
                   "                        drop table tmpTStock" & _
                   "                       end" & _
                   "                   if (@iStockID=0)" & _
                   "                     begin" & _
                   "                        select JID into tmpTStock from tstock where JDeptID=@iDeptID" & _
                   "                     end" & _
                   "                   else" & _
                   "                     begin" & _
                   "                      select JID into tmpTStock from tstock where JID=@iStockID" & _
                   "                     end" & _
                   "                   if exists(select * from sysobjects where name='tmpCurStockQty')" & _
                   "                       begin" & _
                   "                        drop table tmpCurStockQty" & _
                   "                       end" & _
                   "                   if exists(select * from sysobjects where name='tmpTGoods')" & _
                   "                       begin" & _
                   "                        drop table tmpTGoods" & _
                   "                       end" & _
                   "                   if exists(select * from sysobjects where name='tmpTBasicSort')" & _
                   "                       begin" & _
                   "                        drop table tmpTBasicSort" & _
                   "                       end" & _
                   "                   if (@iGoodsClass=0)" & _
                   "                     begin" & _
                   "                       select JID into tmpTBasicSort" & _
                   "                    	from" & _
                   "                    	(" & _
                   "                   	select 0 as JID" & _
                   "                   	union all" & _
                   "                   	select JID from TBasicSort" & _
                   "                   	   where jfunctionid=30600" & _
                   "                   	) as cc" & _
                   "                     end" & _
                   "                   else" & _
                   "                     begin" & _
                   "                      select JID into tmpTBasicSort from TBasicSort where JID=@iGoodsClass" & _
                   "                     end" & _
                   "                   if (@iGoodsID=0)" & _
                   "                     begin" & _
                   "                        select JID into tmpTGoods from TGoods where JNoUse=0 and JClassID in (select JID from tmpTBasicSort )" & _
                   "                     end" & _
                   "                   else" & _
                   "                     begin" & _
                   "                      select JID into tmpTGoods from TGoods where JID=@iGoodsID and JClassID in (select JID from tmpTBasicSort )" & _
                   "                     end" & _
                   "                   declare @iCurYear int" & _
                   "                   declare @iCurMonth int" & _
                   "                   select @iCurYear=JPara from tsystempara where JID=41006" & _
                   "                   select @iCurMonth=JPara from tsystempara where JID=41007" & _
                   "                   if (year(convert(varchar(10),@iBillDate))=@iCurYear and month(convert(varchar(10),@iBillDate))=@iCurMonth)" & _
                   "                      begin" & _
                   "                     select JGoodsID,JOpenQty=sum(JOpenQty) into tmpCurStockQty from tstockacc where JDeptID=@iDeptID and JStockID in (select JID from tmpTStock)" & _
                   "                     group by JGoodsID" & _
                   "                    end" & _
                   "                   else" & _
                   "                    begin" & _
                   "                     select JGoodsID,JOpenQty=sum(JOpenQty) into tmpCurStockQty from tstockacchist where JDeptID=@iDeptID and JStockID in (select JID from tmpTStock)" & _
                   "                     group by JGoodsID" & _
                   "                    end" & _
                   "                   select JGoodsID,JHappenQty=Sum(JOpenQty) into #TCurStockQty" & _
                   "                   from " & _
                   "                   (" & _
                   "                   select JGoodsID, JOpenQty=sum(JCurrentInQty)-sum(JCurrentOutQty) from VGoodsIOSList " & _
                   "                    where JDeptID=@iDeptID and JStockID in (select JID from tmpTStock)" & _
                   "                         and   Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)" & _
                   "                              between  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+1" & _
                   "                              and  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate))" & _
                   "                   group by JGoodsID" & _
                   "                   union all" & _
                   "                   select JGoodsID, JOpenQty from tmpCurStockQty" & _
                   "                   ) as aa group by JGoodsID" & _
                   "                   select JGoodsID,JHappenQty=Sum(JOpenQty) into #TPreStockQty" & _
                   "                   from " & _
                   "                   (" & _
                   "                   select JGoodsID, JOpenQty=-(sum(JCurrentInQty)-sum(JCurrentOutQty)) from VGoodsIOSList " & _
                   "                    where JDeptID=@iDeptID and JStockID in (select JID from tmpTStock)" & _
                   "                         and   Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)" & _
                   "                              between  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate))  " & _
                   "                               and  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate))" & _
                   "                   group by JGoodsID" & _
                   "                   union all" & _
                   "                   select JGoodsID,JHappenQty from #TCurStockQty" & _
                   "                   ) as bb  group by JGoodsID" & _
                   "                   select tgoods.JID,tbasicsort.JID as JClassID,tbasicsort.JClassName as JGoodsClass,JGoodsCode,JGoodsName," & _
                   "                   JPreStockQty=isnull(l.JHappenQty,0),                    JInCostQty=isnull(a.JGridQty,0),JInCostAmt=isnull(a.JGridAmt,0),JChangeAmt=isnull(a.JSharedfeeAmt,0)," & _
                   "                   JChangePrice=isnull(a.JChangePrice,0),JSaleQty=isnull(b.JGridQty,0)," & _
                   "                   JSaleAmt=isnull(b.JGridAmt,0),JSalePrice=isnull(b.JGridPrice,0), JDayQty=isnull(c.JGridQty,0),JMonthQty =isnull(d.JGridQty,0)," & _
                   "                   JPandLQty=isnull(e.JGridQty,0),JPandLTotalQty=isnull(f.JGridQty,0)," & _
                   "                   JCurStockQty=isnull(k.JHappenQty,0),                    JPandLAmt=isnull(m.JGridAmt,0)-isnull(a.JGridAmt,0)-isnull(a.JSharedfeeAmt,0)," & _
                   "                   JPrePandLAmt=isnull(h.JGridAmt,0)-isnull(g.JGridAmt,0)-isnull(g.JSharedfeeAmt,0)," & _
                   "                   JMonthPandLAmt=isnull(j.JGridAmt,0)-isnull(i.JGridAmt,0)-isnull(i.JSharedfeeAmt,0)" & _
                   "                   from tgoods" & _
                   "                   left outer join tbasicsort on tbasicsort.JID=tgoods.JClassID" & _
                   "                   left outer join " & _
                   "                   ( " & _
                   "                   select JGoodsID,JGridQty=isnull(sum(JGridQty),0),JGridAmt=isnull(sum(JGridAmt),0),JSharedfeeAmt=isnull(sum(JSharedfeeAmt),0)," & _
                   "                   JChangePrice=case isnull(sum(JGridQty),0) when 0 then 0 else (isnull(sum(JGridAmt),0)+isnull(sum(JSharedfeeAmt),0))/isnull(sum(JGridQty),0) end" & _
                   "                   from tstockiogrid " & _
                   "                   where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType in (1101,1299)" & _
                   "                                  and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate and JDeptID=@iDeptID" & _
                   "                                  and JStockID in (select JID from tmpTStock) )" & _
                   "                   group by JGoodsID" & _
                   "                   ) as a on a.JGoodsID=tgoods.JID" & _
                   "                   left outer join " & _
                   "                   ( " & _
                   "                   select JGoodsID,JGridQty=isnull(sum(JGridQty),0),JGridAmt=isnull(sum(JGridAmt),0)," & _
                   "                   JGridPrice=case isnull(sum(JGridQty),0) when 0 then 0 else isnull(sum(JGridAmt),0)/isnull(sum(JGridQty),0) end" & _
                   "                   from tstockiogrid " & _
                   "                   where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType in (1201,1199)" & _
                   "                                 and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate  and JDeptID=@iDeptID" & _
                   "                                   and JStockID in (select JID from tmpTStock))                                " & _
                   "                group by JGoodsID" & _
                   "                   ) as b on b.JGoodsID=tgoods.JID" & _
                   "                   left outer join " & _
                   "                   ( " & _
                   "                   select JGoodsID,JGridQty=isnull(sum(JGridQty),0)" & _
                   "                   from tstockiogrid " & _
                   "                   where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1202" & _
                   "                                  and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate  and JDeptID=@iDeptID" & _
                   "                                   and JStockID in (select JID from tmpTStock))" & _
                   "                   group by JGoodsID" & _
                   "                   ) as c on c.JGoodsID=tgoods.JID" & _
                   "                   left outer join" & _
                   "                   ( " & _
                   "                   select JGoodsID,JGridQty=isnull(sum(JGridQty),0)" & _
                   "                   from tstockiogrid " & _
                   "                   where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1202" & _
                   "                                  and Year(JBillDate)*10000 +Month(JBillDate)*100 +Day(JBillDate) between Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1   and @iBillDate" & _
                   "                              and JDeptID=@iDeptID    " & _
                   "                                   and JStockID in (select JID from tmpTStock))" & _
                   "                   group by JGoodsID" & _
                   "                   ) as d on d.JGoodsID=tgoods.JID" & _
                   "                   left outer join " & _
                   "                   ( " & _
                   "                   select JGoodsID,JGridQty=isnull(sum(case JBillType when 1104 then JGridQty else -JGridQty end),0)" & _
                   "                   from tstockiogrid " & _
                   "                   left outer join tstockiobill on tstockiobill.JID=tstockiogrid.JBillID" & _
                   "                   where tstockiobill.JUseID>=0 and JBillType in(1104,1204) " & _
                   "                                                and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate  and JDeptID=@iDeptID    " & _
                   "                                                and JStockID in (select JID from tmpTStock)" & _
                   "                   group by JGoodsID" & _
                   "                   ) as e on e.JGoodsID=tgoods.JID" & _
                   "                   left outer join" & _
                   "                   ( " & _
                   "                   select JGoodsID,JGridQty=isnull(sum(case JBillType when 1104 then JGridQty else -JGridQty end),0)" & _
                   "                   from tstockiogrid " & _
                   "                   left outer join tstockiobill on tstockiobill.JID=tstockiogrid.JBillID" & _
                   "                   where tstockiobill.JUseID>=0 and JBillType in(1104,1204) " & _
                   "                               and  Year(JBillDate)*10000 +Month(JBillDate)*100 +Day(JBillDate) between Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1   and @iBillDate                               and JDeptID=@iDeptID    " & _
                   "                                                and JStockID in (select JID from tmpTStock)" & _
                   "                   group by JGoodsID" & _
                   "                   ) as f on f.JGoodsID=tgoods.JID" & _
                   "                   left outer join" & _
                   "                   ( " & _
                   "                   select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0),JSharedfeeAmt=isnull(sum(JSharedfeeAmt),0)" & _
                   "                   from tstockiogrid " & _
                   "                   where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType in (1101,1299)" & _
                   "                                  and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate) between @iBeginPreBillDate and @iEndPreBillDate  " & _
                   "                              and JDeptID=@iDeptID     " & _
                   "                               and JStockID in (select JID from tmpTStock))" & _
                   "                   group by JGoodsID" & _
                   "                   ) as g on g.JGoodsID=tgoods.JID" & _
                   "                   left outer join" & _
                   "                   ( " & _
                   "                   select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0)" & _
                   "                   from tstockiogrid " & _
                   "                   where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1201 " & _
                   "                                   and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate) between @iBeginPreBillDate and @iEndPreBillDate  " & _
                   "                              and JDeptID=@iDeptID     " & _
                   "                               and JStockID in (select JID from tmpTStock))" & _
                   "                   group by JGoodsID" & _
                   "                   ) as h on h.JGoodsID=tgoods.JID" & _
                   "                   left outer join" & _
                   "                   ( " & _
                   "                   select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0),JSharedfeeAmt=isnull(sum(JSharedfeeAmt),0)" & _
                   "                   from tstockiogrid " & _
                   "                   where JBillID in (select JID from tstockiobill where JUseID>=0 and " & _
                   "                      JBillType in (1101,1299)" & _
                   "                                  and Year(JBillDate)*10000 +Month(JBillDate)*100 +Day(JBillDate) between Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1   and @iBillDate" & _
                   "                                  and JDeptID=@iDeptID" & _
                   "                                  and JStockID in (select JID from tmpTStock) )" & _
                   "                   group by JGoodsID" & _
                   "                   ) as i on i.JGoodsID=tgoods.JID" & _
                   "                   left outer join" & _
                   "                   ( " & _
                   "                   select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0)" & _
                   "                   from tstockiogrid " & _
                   "                   where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1201 " & _
                   "                                   and  Year(JBillDate)*10000 +Month(JBillDate)*100 +Day(JBillDate) between Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1   and @iBillDate" & _
                   "                                 and JDeptID=@iDeptID" & _
                   "                                   and JStockID in (select JID from tmpTStock))" & _
                   "                   group by JGoodsID" & _
                   "                   ) as j on j.JGoodsID=tgoods.JID" & _
                   "                   left outer join " & _
                   "                   ( " & _
                   "                   select JGoodsID,JGridQty=isnull(sum(JGridQty),0),JGridAmt=isnull(sum(JGridAmt),0)," & _
                   "                   JGridPrice=case isnull(sum(JGridQty),0) when 0 then 0 else isnull(sum(JGridAmt),0)/isnull(sum(JGridQty),0) end" & _
                   "                   from tstockiogrid " & _
                   "                   where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1201" & _
                   "                                  and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate  and JDeptID=@iDeptID" & _
                   "                                   and JStockID in (select JID from tmpTStock))                                " & _
                   "                group by JGoodsID" & _
                   "                   ) as m on m.JGoodsID=tgoods.JID" & _
                   "                   left outer join" & _
                   "                    #TCurStockQty as k on k.JGoodsID=tgoods.JID" & _
                   "                   left outer join " & _
                   "                    #TPreStockQty as l on l.JGoodsID=tgoods.JID" & _
                   "                   where tgoods.JID in ( select JID from tmpTGoods) " & _
                   "    and (isnull(a.JGridQty,0) <>0  " & _
                   " or isnull(b.JGridQty,0)<>0  " & _
                   " or isnull(k.JHappenQty,0)<>0  " & _
                   " or isnull(m.JGridAmt,0)-isnull(a.JGridAmt,0)-isnull(a.JSharedfeeAmt,0)<>0  " & _
                   " or isnull(h.JGridAmt,0)-isnull(g.JGridAmt,0)-isnull(g.JSharedfeeAmt,0)<>0  " & _
                   " or isnull(j.JGridAmt,0)-isnull(i.JGridAmt,0)-isnull(i.JSharedfeeAmt,0)<>0 " & _
                   " ) " & _
                   "                  order by tgoods.JClassID,tgoods.JGoodsCode  " & _
                   ""
        ' Only stores the procedure. Its work tables appear only when CSaleDayReport is later
        ' executed, not during this step.
        PRunTransCmd(Sql)

        ' Same check-drop-create pattern. VPosGoods below selects from VMultiUnit, and creating a
        ' view resolves the objects it names, so VMultiUnit has to be in place first.
        bExistProc = PSelectDSWithTrans("sysobjects", " where name = 'VMultiUnit'").Tables(0).Rows.Count > 0
        If bExistProc = True Then
            ' DROP VIEW and the following CREATE VIEW go as separate commands under the same
            ' first-statement-of-batch rule as procedures.
            Sql = " Drop VIEW VMultiUnit"
            PRunTransCmd(Sql)
        End If
        ' VMultiUnit yields one row per TMultiUnit row with its good's attributes attached. The
        ' left join keeps a unit row even when no TGoods row matches, leaving the goods columns
        ' null. TGoods.JSex is exposed as JSexID. JDefaultUnit is unqualified, so it must exist in
        ' only one of the two joined tables or the create fails as ambiguous.
        Sql = "create VIEW VMultiUnit " & _
            "            as select   " & _
            "             TMultiUnit.JID,   " & _
            "            TMultiUnit.JGoodsID,    " & _
            "            TGoods.JGoodsCode, " & _
            "            TGoods.JGoodsName,  " & _
            "            TGoods.JPYCode,    " & _
            "            TGoods.JModel,    " & _
            "            TMultiUnit.JUnit,    " & _
            "            TGoods.JMemo,    " & _
            "            TGoods.JClassID, " & _
            "            TGoods.JSupClientID, " & _
            "            TMultiUnit.JBarCode,  " & _
            "          TMultiUnit.JPointSalePrice,    " & _
            " TMultiUnit.JSale3Price,    " & _
            " TMultiUnit.JSale4Price,   " & _
            " TMultiUnit.JSale5Price,   " & _
            " TMultiUnit.JSale6Price,   " & _
            " TMultiUnit.JSale7Price,   " & _
            " TMultiUnit.JWholesalePrice,    " & _
            " TMultiUnit.JRefCostPrice, " & _
            " TMultiUnit.JTransRate,  " & _
            " TGoods.JNoUse,    " & _
            " TGoods.JDrawingNumber,   " & _
            " TGoods.JRetailDiscRate,   " & _
            " TGoods.JMinInPrice,  " & _
            " TGoods.JMaxInPrice,   " & _
            " TGoods.JMainProductsMark,TGoods.JSupplyType,     TGoods.JEditDeptID,TGoods.JQualityPeriod, " & _
            "    TGoods.JAuthorisationCode,TGoods.JSex as JSexID,    TGoods.JBrandID, " & _
            "    TGoods.JSeasonID,JDefaultUnit,   TGoods.JShareUse    " & _
            "    from TMultiUnit    " & _
            "        left outer join TGoods  " & _
            "         on TMultiUnit.JGoodsID=TGoods.JID  "
        PRunTransCmd(Sql)

        ' VPosGoods is rebuilt after VMultiUnit, so its third branch binds to the freshly created
        ' view's columns.
        bExistProc = PSelectDSWithTrans("sysobjects", " where name = 'VPosGoods'").Tables(0).Rows.Count > 0
        If bExistProc = True Then
            Sql = " Drop VIEW VPosGoods"
            PRunTransCmd(Sql)
        End If
        ' VPosGoods stacks three lookups with UNION ALL, each putting the key to match in
        ' JGoodsMarkCode: every good by its goods code, every good with a non-empty barcode by
        ' that barcode, and every multi-unit row by its own barcode. A good with a barcode
        ' therefore appears at least twice. Multi-unit rows carry the TMultiUnit id and fixed 0
        ' for JSale6Price, JSale7Price and JMainProductsMark. JPriceAttID falls back to 0 without
        ' a class row. UNION ALL matches columns by position, so all branches must keep the same
        ' count and order.
        Sql = " create VIEW VPosGoods  " & _
               "             as select JGoodsID=TGoods.JID,JMultiUnitID=0,JGoodsMarkCode=TGoods.JGoodsCode,TGoods.JGoodsCode,  " & _
               "                TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TGoods.JMemo,TGoods.JClassID, " & _
               "                TGoods.JSupClientID,TGoods.JBarCode,TGoods.JPointSalePrice,TGoods.JSale3Price, " & _
               "                JPriceAttID=isnull(TBasicSort.JPriceAttID,0),TGoods.JNoUse,TGoods.JDrawingNumber,  " & _
                " TGoods.JRetailDiscRate,TGoods.JMinInPrice,TGoods.JWholeSalePrice,TGoods.JSale4Price,TGoods.JRefCostPrice, " & _
                " TGoods.JSale5Price,TGoods.JSale6Price,TGoods.JSale7Price,TGoods.JMainProductsMark,TGoods.JShareUse     " & _
                "         from TGoods  " & _
                "           left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID " & _
                "           union all " & _
                "           select JGoodsID=TGoods.JID,JMultiUnitID=0,JGoodsMarkCode=TGoods.JBarCode,TGoods.JGoodsCode,  " & _
                "               TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TGoods.JMemo,TGoods.JClassID, " & _
                "               TGoods.JSupClientID,TGoods.JBarCode,TGoods.JPointSalePrice, " & _
                "               TGoods.JSale3Price,JPriceAttID=isnull(TBasicSort.JPriceAttID,0),TGoods.JNoUse,TGoods.JDrawingNumber,  " & _
                " JRetailDiscRate,JMinInPrice,JWholeSalePrice,JSale4Price,JRefCostPrice, " & _
                " TGoods.JSale5Price,TGoods.JSale6Price,TGoods.JSale7Price ,TGoods.JMainProductsMark,TGoods.JShareUse   " & _
                "           from TGoods  " & _
                "               left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID " & _
                "                where TGoods.JBarCode<>'' " & _
                "           union all " & _
                "           select  " & _
                "                JGoodsID=VMultiUnit.JGoodsID,JMultiUnitID=VMultiUnit.JID,JGoodsMarkCode=VMultiUnit.JBarCode,VMultiUnit.JGoodsCode,  " & _
                "                VMultiUnit.JGoodsName,VMultiUnit.JModel,VMultiUnit.JUnit,VMultiUnit.JMemo, " & _
                "                VMultiUnit.JClassID,VMultiUnit.JSupClientID,VMultiUnit.JBarCode,VMultiUnit.JPointSalePrice, " & _
                "                VMultiUnit.JSale3Price,JPriceAttID=isnull(TBasicSort.JPriceAttID,0),VMultiUnit.JNoUse,VMultiUnit.JDrawingNumber,  " & _
                " VMultiUnit.JRetailDiscRate,VMultiUnit.JMinInPrice,VMultiUnit.JWholeSalePrice,VMultiUnit.JSale4Price,VMultiUnit.JRefCostPrice, " & _
                " VMultiUnit.JSale5Price,JSale6Price =0,JSale7Price =0,JMainProductsMark=0,VMultiUnit.JShareUse    " & _
                "       from VMultiUnit   " & _
                "       left outer join TBasicSort on TBasicSort.JID=VMultiUnit.JClassID     "
        PRunTransCmd(Sql)

        ' CSelecGoods follows the same drop-then-create pattern.
        bExistProc = PSelectDSWithTrans("sysobjects", " where name = 'CSelecGoods'").Tables(0).Rows.Count > 0
        If bExistProc = True Then
            Sql = " Drop proc CSelecGoods"
            PRunTransCmd(Sql)
        End If
        ' CSelecGoods builds the same three-branch union as VPosGoods inline and adds JTransRate:
        ' 1 for base-unit rows, the TMultiUnit rate otherwise. It returns the rows whose
        ' JGoodsMarkCode or JGoodsName equals @sInputCode exactly, with JNoUse 0 and
        ' JMainProductsMark other than 51. Multi-unit rows always pass the last test because their
        ' JMainProductsMark is fixed at 0.
        Sql = " create proc CSelecGoods(@sInputCode varchar(50),@iUseCode int=0)   " & _
"as   " & _
"  set nocount off   " & _
"  select * from ( select JGoodsID=TGoods.JID,JMultiUnitID=0,JGoodsMarkCode=TGoods.JGoodsCode,TGoods.JGoodsCode,    " & _
"                       TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TGoods.JMemo,TGoods.JClassID,    " & _
"                       TGoods.JSupClientID,TGoods.JBarCode,TGoods.JPointSalePrice,TGoods.JSale3Price,    " & _
"                       JPriceAttID=isnull(TBasicSort.JPriceAttID,0),TGoods.JNoUse,TGoods.JDrawingNumber,  " & _
"                TGoods.JRetailDiscRate,TGoods.JMinInPrice,TGoods.JWholeSalePrice,TGoods.JSale4Price,TGoods.JRefCostPrice,  " & _
"                 TGoods.JSale5Price,TGoods.JSale6Price,TGoods.JSale7Price,TGoods.JMainProductsMark,TGoods.JShareUse,JTransRate=1  " & _
"                         from TGoods    " & _
"                           left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID    " & _
"                  where TGoods.JID not in(select JGoodsID from TMultiUnit where JDefaultUnit=1 and 0=@iUseCode)    " & _
"                           union all   " & _
"                           select JGoodsID=TGoods.JID,JMultiUnitID=0,JGoodsMarkCode=TGoods.JBarCode,TGoods.JGoodsCode,    " & _
"                               TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TGoods.JMemo,TGoods.JClassID,   " & _
"                               TGoods.JSupClientID,TGoods.JBarCode,TGoods.JPointSalePrice,    " & _
"                               TGoods.JSale3Price,JPriceAttID=isnull(TBasicSort.JPriceAttID,0),TGoods.JNoUse,TGoods.JDrawingNumber,  " & _
"                 JRetailDiscRate,JMinInPrice,JWholeSalePrice,JSale4Price,JRefCostPrice,   " & _
"                 TGoods.JSale5Price,TGoods.JSale6Price,TGoods.JSale7Price ,TGoods.JMainProductsMark,TGoods.JShareUse,JTransRate=1    " & _
"                           from TGoods    " & _
"                           left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID    " & _
"                           where TGoods.JBarCode<>'' and TGoods.JID not in(select JGoodsID from TMultiUnit where JDefaultUnit=1 and 0=@iUseCode)    " & _
"                           union all   " & _
"                           select    " & _
"                   JGoodsID=VMultiUnit.JGoodsID,JMultiUnitID=VMultiUnit.JID,JGoodsMarkCode=VMultiUnit.JBarCode,VMultiUnit.JGoodsCode,   " & _
"                   VMultiUnit.JGoodsName,VMultiUnit.JModel,VMultiUnit.JUnit,VMultiUnit.JMemo,    " & _
"                           VMultiUnit.JClassID,VMultiUnit.JSupClientID,VMultiUnit.JBarCode,VMultiUnit.JPointSalePrice,    " & _
"                           VMultiUnit.JSale3Price,JPriceAttID=isnull(TBasicSort.JPriceAttID,0),VMultiUnit.JNoUse,VMultiUnit.JDrawingNumber,  " & _
"                 VMultiUnit.JRetailDiscRate,VMultiUnit.JMinInPrice,VMultiUnit.JWholeSalePrice,VMultiUnit.JSale4Price,VMultiUnit.JRefCostPrice,   " & _
"                  VMultiUnit.JSale5Price,VMultiUnit.JSale6Price,VMultiUnit.JSale7Price ,JMainProductsMark=0,VMultiUnit.JShareUse,VMultiUnit.JTransRate    " & _
"                           from VMultiUnit    " & _
"                           left outer join TBasicSort on TBasicSort.JID=VMultiUnit.JClassID  " & _
" ) as TGoodsMuilt where (JGoodsMarkCode= @sInputCode or JGoodsName=@sInputCode) and JNoUse =0  and JMainProductsMark <>51  "

        PRunTransCmd(Sql)

        ' Two grid-column rows for bill type 1303 are inserted by position, so the values must
        ' follow tbodycol's column order. JDifferenceQty and JConsignInfo name the TOrderGrid
        ' columns added below.
        Sql = " insert tbodycol values(1303,91,'JDifferenceQty','差异数量','差异数量',25,1,1,7) " & _
               " insert tbodycol values(1303,93,'JConsignInfo','发货信息','发货信息',25,1,1,7)"
        PRunTransCmd(Sql)

        ' Each ALTER is a separate command because SQL Server compiles a whole batch before
        ' running it. An UPDATE in the same batch could not refer to a column the batch is still
        ' adding.
        Sql = "alter Table TOrderGrid add JDifferenceQty decimal(18,6) default 0 "
        PRunTransCmd(Sql)

        ' When a nullable column is added with a DEFAULT, SQL Server fills existing rows with
        ' null, not the default, so this update sets them. The value is the grid quantity minus
        ' JChkrQty: 10 and 7 give 3, and a null in either gives null. VGroupRepairBill below keeps
        ' only rows where this value is above 0.
        Sql = "update TOrderGrid set JDifferenceQty=JGridQty -JChkrQty "
        PRunTransCmd(Sql)

        Sql = "alter Table TOrderGrid add JConsignInfo varchar(500) default '' "
        PRunTransCmd(Sql)


        ' For the same reason, existing rows got null from the ALTER; this sets them to an empty
        ' string.
        Sql = "update TOrderGrid set JConsignInfo='' "
        PRunTransCmd(Sql)

        ' JUseID2 and JUseBillType2 are added the same way, then both set to 0 by the update after
        ' them, so existing rows hold 0 rather than null. VGroupRepairBill reads JUseID2 to label
        ' each line.
        Sql = "alter Table TOrderGrid add JUseID2 int default 0 "
        PRunTransCmd(Sql)

        Sql = "alter Table TOrderGrid add JUseBillType2 int default 0 "
        PRunTransCmd(Sql)

        Sql = "update TOrderGrid set JUseID2=0,JUseBillType2=0 "
        PRunTransCmd(Sql)

        ' VGroupRepairBill lists order lines of bill type 1303 whose bill has JUseID other than
        ' -1, a JChkrID above 0 and a positive JDifferenceQty. JUnit takes the good's unit when
        ' JMultiUnitID is 0, and otherwise the TMultiUnit unit, or an empty string if none
        ' matches. JBasicUnitQty multiplies the quantity by the line's JTransRate unless that rate
        ' is 0: 3 at rate 12 gives 36. JCountState is one of two captions, chosen by JUseID2 > 0.
        ' The view must follow the ALTERs, since creating it resolves every column it names.
        Sql = "create view VGroupRepairBill as select b.JID,g.JBillID,g.JID as JGridJID,JBillDate,JBillCode,JDeptID,JDeptName=TDepartment.JClassName,JBillType,JStockID, " & _
               "       JSecondDeptID,JSecondDeptName=TDept2.JClassName, " & _
               "       g.JGoodsID,JGoodsCode,JGoodsName,JModel, " & _
               "        JUnit=case when g.JMultiUnitID=0 then TGoods.JUnit else isnull(TMultiUnit.JUnit,'') end, " & _
               "       JDifferenceQty,JBasicUnitQty=convert(decimal(18,6),case g.JTransRate when 0 then JGridQty else JGridQty*g.JTransRate end), " & _
               "       JGridPrice,JGridAmt,JMultiUnitID,JMultiUnitText,g.JTransRate,g.JUseID2, " & _
               "       JCountState=case when JUseID2 >0 then '已生成' else '未生成' end " & _
               "from TOrderBill b left outer join TOrderGrid g on b.JID=g.JBillID " & _
               "left outer join TDepartment on b.JDeptID=TDepartment.JID " & _
               "left outer join TDepartment as TDept2 on b.JSecondDeptID=TDept2.JID LEFT OUTER JOIN TGoods ON g.JGoodsID = TGoods.JID  left outer join TMultiUnit on TMultiUnit.JID=g.JMultiUnitID where JBillType =1303 and b.JUseID<>-1 and JChkrID>0 and JDifferenceQty>0 "
        PRunTransCmd(Sql)

        ' Seven tuserfunc rows pairing 1 and 1313 with each of the seven listed values go in one
        ' command, without an existence check.
        Sql = "insert into tuserfunc values(1,1313,35010) " & _
                         "insert into tuserfunc values(1,1313,35020) " & _
                         "insert into tuserfunc values(1,1313,35030) " & _
                         "insert into tuserfunc values(1,1313,35040) " & _
                         "insert into tuserfunc values(1,1313,35050) " & _
                         "insert into tuserfunc values(1,1313,35051) " & _
                         "insert into tuserfunc values(1,1313,35060) "
        PRunTransCmd(Sql)

        ' The group table gets the same seven rows as tuserfunc, so the two stay in step.
        Sql = "insert into tusergroupfunc values(1,1313,35010) " & _
                         "insert into tusergroupfunc values(1,1313,35020) " & _
                         "insert into tusergroupfunc values(1,1313,35030) " & _
                         "insert into tusergroupfunc values(1,1313,35040) " & _
                         "insert into tusergroupfunc values(1,1313,35050) " & _
                         "insert into tusergroupfunc values(1,1313,35051) " & _
                         "insert into tusergroupfunc values(1,1313,35060) "
        PRunTransCmd(Sql)

        ' Registers bill type 1313 in tbillinfo. The grid columns and the
        ' PInsTBillNumberForNextYear call below use the same 1313.
        Sql = "insert into tbillinfo values(1313,'产品发布单','PC',0) "
        PRunTransCmd(Sql)

        ' Nine grid-column rows for bill type 1313, with the second value running 10 to 90 in
        ' steps of 10. As with the 1303 rows, the values are positional.
        Sql = "insert into tbodycol values(1313,10,'JGoodsCode','货品编码','货品编码',25,1,1,1) " & _
         "insert into tbodycol values(1313,20,'JBarCode','条形码','条形码',40,0,0,1) " & _
         "insert into tbodycol values(1313,30,'JGoodsName','货品名称','货品名称',45,1,1,1) " & _
         "insert into tbodycol values(1313,40,'JModel','规格','规格',20,1,1,1) " & _
         "insert into tbodycol values(1313,50,'JUnit','单位','单位',15,1,1,1) " & _
         "insert into tbodycol values(1313,60,'JGridQty','数量','数量',20,1,1,1) " & _
         "insert into tbodycol values(1313,70,'JGridPrice','单价','单价',20,1,1,1) " & _
         "insert into tbodycol values(1313,80,'JGridAmt','金额','金额',20,1,1,1) " & _
         "insert into tbodycol values(1313,90,'JReceivingInform','备注','备注',20,1,1,1) "
        PRunTransCmd(Sql)
        ' Called only after the 1313 bill-info and grid-column rows are in place, with the same
        ' bill type.
        Call PInsTBillNumberForNextYear(1313)


        ' The 20043 rows are inserted without a check. The 20044 rows below are guarded by IF NOT
        ' EXISTS, so repeating those two steps adds no duplicate.
        Sql = "INSERT TUserFunc VALUES (1, 20043, 35010)"
        PRunTransCmd(Sql)

        Sql = "INSERT TUserGroupFunc VALUES (1, 20043, 35010)"
        PRunTransCmd(Sql)

        ' The existence test keys on juserid 1 and jfunctionid 20044, matching the first two
        ' values inserted.
        Sql = "if not exists(select * from tuserfunc where juserid=1 and jfunctionid=20044) INSERT TUserFunc VALUES (1, 20044, 35010)"
        PRunTransCmd(Sql)

        ' Same guard for the group table, keyed on JUserGroupID 1 and jfunctionid 20044.
        Sql = "if not exists(select * from tusergroupfunc where JUserGroupID=1 and jfunctionid=20044) INSERT TUserGroupFunc VALUES (1, 20044, 35010)"
        PRunTransCmd(Sql)

    End Sub 'PAfterCreate2009_11_20091111
End Class
