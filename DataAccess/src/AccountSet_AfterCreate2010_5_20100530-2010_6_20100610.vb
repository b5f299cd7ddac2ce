Imports System
Imports System.Data.SqlClient

Partial Public Class AccountSet

#Region "账套创建"
    Private Sub PAfterCreate2010_5_20100530()

        Dim sSql As String = ""

        sSql = "alter view VPOrderCarryOutStatus " & _
         "     as " & _
         "     SELECT VPurchOrderBill.JID, VPurchOrderBill.JBillType, VPurchOrderBill.JBillDate, " & _
         " VPurchOrderBill.JBillCode, VPurchOrderBill.JDeptID, " & _
         "                ISNULL(dbo.TDepartment.JClassCode, '') AS JDeptCode, " & _
         "                ISNULL(dbo.TDepartment.JClassName, '') AS JDeptName, VPurchOrderBill.JStockID, " & _
         "                dbo.TStock.JClassCode AS JStockCode, dbo.TStock.JClassName AS JStockName, " & _
         "                VPurchOrderBill.JHandleID, ISNULL(dbo.TEmployee.JEmpName, '') AS JHandleName, " & _
         "                VPurchOrderBill.JChkrID, VPurchOrderBill.JSupClientID, " & _
         "                ISNULL(dbo.TSupClient.JSupClientCode, '') AS JSupClientCode, " & _
         "                ISNULL(dbo.TSupClient.JSupClientName, '') AS JSupClientName, " & _
         "                ISNULL(VPurchBill.JBillType, 0) AS JUseBillType, dbo.TGoods.JClassID, " & _
         "                VPurchOrderBill.JGoodsID, dbo.TGoods.JGoodsCode, dbo.TGoods.JGoodsName, " & _
         "                dbo.TGoods.JModel, dbo.TGoods.JUnit," & _
         "JBillColorName , JColorName=case when TGoods.JColorID=0 then '' else TGoodsAuxAtt.JClassName end , " & _
         "             VPurchOrderBill.JGridQty, " & _
         "                CASE VPurchOrderBill.JGridQty WHEN 0 THEN 0 ELSE round(VPurchOrderBill.JGridAmt " & _
         "                / VPurchOrderBill.JGridQty, 6) END AS JGridPrice, VPurchOrderBill.JGridAmt, " & _
         "                ISNULL(VPurchBill.JGridQty, 0.0) AS JCarryOutQty, ISNULL(VPurchBill.JGridQty, 0.0) " & _
         "                * ISNULL(ROUND(VPurchOrderBill.JGridAmt / NULLIF(VPurchOrderBill.JGridQty, 0), 6), 0) " & _
         "                AS JCarryOut1Amt, VPurchOrderBill.JGridQty - ISNULL(VPurchBill.JGridQty, 0.0) " & _
         "                AS JBalanceQty, VPurchOrderBill.JGridAmt - ISNULL(VPurchBill.JGridQty, 0.0) " & _
         "                * ISNULL(ROUND(VPurchOrderBill.JGridAmt / NULLIF(VPurchOrderBill.JGridQty, 0), 6), 0) " & _
         "                AS JBalanceAmt, CASE WHEN VPurchOrderBill.JGridQty > isnull(VPurchBill.JGridQty, " & _
         "                0) THEN 0 ELSE 1 END AS JCarryOutID, " & _
         "                CASE WHEN VPurchOrderBill.JGridQty > isnull(VPurchBill.JGridQty, 0) " & _
         "                THEN '未完成' ELSE '完成' END AS JCarryOutStatus, " & _
         "                CASE WHEN (JAuxClassID1 > 0 OR " & _
         "               JAuxClassID2 > 0 OR " & _
         "               JUseAuxID > 0) THEN 1 ELSE 0 END AS JUseAuxID " & _
         "         FROM (" & _
         "         SELECT TOrderBill.JID, TOrderBill.JBillType, TOrderBill.JBillDate, " & _
         "                        TOrderBill.JBillCode, TOrderBill.JDeptID, TOrderBill.JStockID, JHandleID, " & _
         "                        TOrderBill.JChkrID, TOrderBill.JSupClientID, TOrderGrid.JGoodsID,JBillColorName = JColorName , " & _
         "                        JGridQty = SUM(TOrderGrid.JGridQty), JGridAmt = SUM(TOrderGrid.JGridAmt) " & _
         "                 FROM TOrderBill LEFT OUTER JOIN " & _
         "                       TOrderGrid ON TOrderGrid.JBillID = TOrderBill.JID " & _
         "                 WHERE TOrderBill.JBillType in(1301) AND TOrderBill.JUseID <> - 1 " & _
         "                 GROUP BY TOrderBill.JID, TOrderBill.JBillType, TOrderBill.JBillDate, " & _
         "                        TOrderBill.JBillCode, TOrderBill.JDeptID, TOrderBill.JStockID, " & _
         "                        TOrderBill.JHandleID, TOrderBill.JChkrID, TOrderBill.JSupClientID,JColorName, " & _
         "                        TOrderGrid.JGoodsID) VPurchOrderBill LEFT OUTER JOIN " & _
         "                   (SELECT TStockIOBill.JBillType, TStockIOBill.JUseBillType, JUseID =case when TStockIOBill.JUseID>0 then TStockIOBill.JUseID else abs(TStockIOBill.JUseID/10) end, " & _
         "                         TStockIOGrid.JGoodsID, JGridQty = SUM(TStockIOGrid.JGridQty) " & _
         "                  FROM TStockIOBill LEFT OUTER JOIN " & _
         "                        TStockIOGrid ON TStockIOGrid.JBillID = TStockIOBill.JID " & _
         "                  WHERE ((TStockIOBill.JBillType = 1101 AND JDeptID IN " & _
         "                            (SELECT JDeptID " & _
         "                           FROM TDeptPara " & _
         "                           WHERE JParaID = 7007 AND JPara = 0)) OR " & _
         "                        (TStockIOBill.JBillType = 1102 AND JDeptID IN " & _
         "                            (SELECT JDeptID " & _
         "                           FROM TDeptPara " & _
         "                           WHERE JParaID = 7007 AND JPara = 1))) AND " & _
         "                         TStockIOBill.JUseBillType in(1301) AND TStockIOBill.JUseID <>-1 " & _
         "                  GROUP BY TStockIOBill.JBillType, TStockIOBill.JUseBillType, " & _
         "                         case when TStockIOBill.JUseID>0 then TStockIOBill.JUseID else abs(TStockIOBill.JUseID/10) end, TStockIOGrid.JGoodsID " & _
         "         )  " & _
         "VPurchBill ON " & _
         "                VPurchBill.JUseID = VPurchOrderBill.JID AND " & _
         "                VPurchBill.JGoodsID = VPurchOrderBill.JGoodsID LEFT OUTER JOIN " & _
         "               dbo.TDepartment ON " & _
         "                dbo.TDepartment.JID = VPurchOrderBill.JDeptID LEFT OUTER JOIN " & _
         "               dbo.TSupClient ON " & _
         "                dbo.TSupClient.JID = VPurchOrderBill.JSupClientID LEFT OUTER JOIN " & _
         "               dbo.TGoods ON dbo.TGoods.JID = VPurchOrderBill.JGoodsID " & _
         "             left outer join (select JID,JClassName from TGoodsAuxAtt where JFunctionID=30020) as TGoodsAuxAtt " & _
         "            on TGoodsAuxAtt.JID=TGoods.JColorID " & _
         "            LEFT OUTER JOIN " & _
         "               dbo.TStock ON dbo.TStock.JID = VPurchOrderBill.JStockID LEFT OUTER JOIN " & _
         "               dbo.TEmployee ON dbo.TEmployee.JID = VPurchOrderBill.JHandleID   " & _
         "	WHERE JChkrID>0"

        PRunTransCmd(sSql)

        sSql = "alter VIEW VSOrderCarryOutStatus " & _
           "	as select VSaleOrderBill.JID,VSaleOrderBill.JBillType,VSaleOrderBill.JBillDate, " & _
           "	VSaleOrderBill.JBillCode,VSaleOrderBill.JDeptID,JDeptCode=isnull(TDepartment.JClassCode,''), " & _
           "	JDeptName=isnull(TDepartment.JClassName,''),VSaleOrderBill.JStockID, " & _
           "      JStockCode=TStock.JClassCode,JStockName=TStock.JClassName,VSaleOrderBill.JHandleID, " & _
           "     JHandleName=isnull(TEmployee.JEmpName,''),     " & _
           "		VSaleOrderBill.JChkrID,	 " & _
           "   	VSaleOrderBill.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''), " & _
           "	JSupClientName=isnull(TSupClient.JSupClientName,''),JUseBillType=isnull(VSaleBill.JBillType,0), " & _
           "	TGoods.JClassID,VSaleOrderBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, " & _
           "	TGoods.JModel,TGoods.JUnit,JBillColorName , JColorName=case when TGoods.JColorID=0 then '' else TGoodsAuxAtt.JClassName end , " & _
           "    VSaleOrderBill.JGridQty, " & _
           "    JGridPrice=case VSaleOrderBill.JGridQty when 0 then 0 else round(VSaleOrderBill.JGridAmt/VSaleOrderBill.JGridQty,6) end, " & _
           "    VSaleOrderBill.JGridAmt, " & _
           "    JCarryOutQty=isnull(VSaleBill.JGridQty,0.0),	" & _
           "	JCarryOut1Amt= isnull(VSaleBill.JGridQty,0.0) * isnull(round(VSaleOrderBill.JGridAmt/nullif(VSaleOrderBill.JGridQty,0),6),0), " & _
           "     JBalanceQty=VSaleOrderBill.JGridQty-isnull(VSaleBill.JGridQty,0.0),   " & _
           " JBalanceAmt= VSaleOrderBill.JGridAmt-isnull(VSaleBill.JGridQty,0.0) * isnull(round(VSaleOrderBill.JGridAmt/nullif(VSaleOrderBill.JGridQty,0),6),0), " & _
           "    JCarryOutID=case when VSaleOrderBill.JGridQty>isnull(VSaleBill.JGridQty,0) then 0 else 1 end, " & _
           "	JCarryOutStatus=case when VSaleOrderBill.JGridQty>isnull(VSaleBill.JGridQty,0) then '未完成' else '完成' end, " & _
           "	JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 end" & _
           "  from  " & _
           "	(select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate, " & _
           "	TOrderBill.JBillCode,TOrderBill.JDeptID,TOrderBill.JStockID,JHandleID,TOrderBill.JChkrID,TOrderBill.JSupClientID, " & _
           "	TOrderGrid.JGoodsID,JGridQty=sum(TOrderGrid.JGridQty),JGridAmt=sum(TOrderGrid.JGridAmt),JBillColorName = JColorName " & _
           "	from TOrderBill  " & _
           "	left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID " & _
           "	where TOrderBill.JBillType=1302 and TOrderBill.JUseID<>-1" & _
           "	group by TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode, " & _
           "	TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JHandleID,TOrderBill.JChkrID,TOrderBill.JSupClientID,TOrderGrid.JGoodsID,JColorName)   " & _
           "	as VSaleOrderBill " & _
           "	left outer join  " & _
           "	(select TStockIOBill.JBillType,TStockIOBill.JUseBillType,JUseID=case when TStockIOBill.JUseID>0 then TStockIOBill.JUseID else abs(TStockIOBill.JUseID/10) end,TStockIOGrid.JGoodsID, " & _
           "	JGridQty=sum(TStockIOGrid.JGridQty) " & _
           "	from TStockIOBill  " & _
           "	left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
           "	where TStockIOBill.JBillType = 1201 and TStockIOBill.JUseBillType=1302 and TStockIOBill.JUseID<>-1 " & _
           "	group by TStockIOBill.JBillType,TStockIOBill.JUseBillType,case when TStockIOBill.JUseID>0 then TStockIOBill.JUseID else abs(TStockIOBill.JUseID/10) end,TStockIOGrid.JGoodsID) " & _
           "	 as VSaleBill " & _
           "	 on VSaleBill.JUseID=VSaleOrderBill.JID and VSaleBill.JGoodsID=VSaleOrderBill.JGoodsID  " & _
           "	 left outer join TDepartment on TDepartment.JID=VSaleOrderBill.JDeptID " & _
           "	 left outer join TSupClient on TSupClient.JID=VSaleOrderBill.JSupClientID " & _
           "	 left outer join TGoods on TGoods.JID=VSaleOrderBill.JGoodsID  " & _
           "    left outer join (select JID,JClassName from TGoodsAuxAtt where JFunctionID=30020) as TGoodsAuxAtt  " & _
           "   on TGoodsAuxAtt.JID=TGoods.JColorID  " & _
           "   left outer join TStock on TStock.JID=VSaleOrderBill.JStockID  " & _
           "	 left outer join TEmployee on TEmployee.JID=VSaleOrderBill.JHandleID    " & _
           "	WHERE  JChkrID > 0"
        PRunTransCmd(sSql)

        sSql = "INSERT INTO TCustomFieldsName  VALUES(12454,'JAuthorisationCode','JAuthorisationCode','批准文号','批准文号',30186) "
        PRunTransCmd(sSql)
        sSql = "INSERT INTO TCustomFieldsName  VALUES(12455,'JDrawingNumber','JDrawingNumber','图纸号','图纸号',30186)"
        PRunTransCmd(sSql)

    End Sub

    Private Sub PAfterCreate2010_6_20100610()
        Dim sSql As String = ""

        sSql = "alter proc CSaleGoodsStock(@sBuildTable varchar(50)='TB12345', @sDeptID varchar(8000)='',@sStockID varchar(8000)='',    " & _
        "                           @sGoodsID varchar(8000)='',@sCondtion varchar(8000)='',@iBeginDate varchar(20) ,@iEndDate varchar(20) )      " & _
        "                as      " & _
        "                declare @sLCondition varchar(8000)     " & _
        "                declare @sSQl varchar(8000)     " & _
        "                declare @iVer varchar(10)      " & _
        "                select @iVer=jpara from tsystempara where jid=41018      " & _
        "                if @iVer='60'      " & _
        "                set @sLCondition='left outer join       " & _
        "                                  (select JDeptID as JStockDeptID,JGoodsID as JTAuxGoodsStockGoodsID,JAuxAttID1,JAuxAttID2,JStockQty=isnull(sum(JStockQty),0.0) from #TAuxGoodsStock      " & _
        "                                  group by JDeptID,JGoodsID,JAuxAttID1,JAuxAttID2 )      " & _
        "                                  as TAuxGoodsStock on TAuxGoodsStock.JStockDeptID=TSaleGrid.JDeptID       " & _
        "                                  and TAuxGoodsStock.JTAuxGoodsStockGoodsID=TSaleGrid.JGoodsID       " & _
        "                                  and TAuxGoodsStock.JAuxAttID1=TSaleGrid.JAuxAttID1      " & _
        "                                  and TAuxGoodsStock.JAuxAttID2=TSaleGrid.JAuxAttID2 '      " & _
        "                else      " & _
        "                set @sLCondition='left outer join       " & _
        "                                  (select JDeptID as JStockDeptID,JGoodsID as JTGoodsStockGoodsID,JAuxAttID1=0,JAuxAttID2=0,JStockQty=isnull(sum(JStockQty),0.0) from #TGoodsStock      " & _
        "                                  group by JDeptID,JGoodsID )      " & _
        "                                  as TGoodsStock on TGoodsStock.JStockDeptID=TSaleGrid.JDeptID       " & _
        "                                  and TGoodsStock.JTGoodsStockGoodsID=TSaleGrid.JGoodsID       " & _
        "                                  and TGoodsStock.JAuxAttID1=TSaleGrid.JAuxAttID1      " & _
        "                                  and TGoodsStock.JAuxAttID2=TSaleGrid.JAuxAttID2 '      " & _
        "                if exists(select * from sysobjects where name=@sBuildTable)      " & _
        "                exec('drop table  '+@sBuildTable)      " & _
        "                exec(     " & _
        "                'set nocount on      " & _
        "                declare @iAux1402 int      " & _
        "                declare @iVer varchar(10)      " & _
        "                select @iVer=jpara from tsystempara where jid=41018      " & _
        "                if @iVer=''60''      " & _
        "                begin      " & _
        "                    set @iAux1402=-1      " & _
        "                    select top 0 JDeptID=0,JStockID=0,JClassID=0,JGoodsID=0,JAuxAttID1=0,JAuxAttID2=0,JStockQty=convert(dec(18,6),0),JNoUse=0 into #TAuxGoodsStock      " & _
        "                	insert into #TAuxGoodsStock      " & _
        "                    exec CCoreAuxGoodsStockCost @sDeptID='''+@sDeptID+''',@sStockID='''+@sStockID+''',@sGoodsID='''+@sGoodsID+''',@NeedCost=0       " & _
        "                end      " & _
        "                else      " & _
        "                begin      " & _
        "                    set @iAux1402=0      " & _
        "                	select top 0 JDeptID=0,JStockID=0,JGoodsID=0,JStockQty=convert(dec(18,6),0)  into #TGoodsStock      " & _
        "                 	insert into #TGoodsStock      " & _
        "                	exec CCoreGoodsStockCost  @sDeptID='''+@sDeptID+''',@sStockID='''+@sStockID+''',@sGoodsID='''+@sGoodsID+''',@NeedCost=0       " & _
        "                end       " & _
        "                select TSaleGrid.JDeptID,TSaleGrid.JGoodsID,TSaleGrid.JAuxAttID1,TSaleGrid.JAuxAttID2,      " & _
        "                JGoodsCode,JGoodsName=case TSaleGrid.JAuxAttID1 when -1 then JGoodsName+''[销售调价单]'' else JGoodsName end,      " & _
        "                JClassName=isnull(TBasicSort.JClassName,''''),JUnit,JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''''),       " & _
        "                JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''''),       " & _
        "                JGridQty,JStockQty=isnull(JStockQty,0.0),JLastPrice=isnull(JLastPrice,0),JGridAmt into  '+ @sBuildTable +'      " & _
        "                from      " & _
        "                (      " & _
        "                 select  JDeptID,JStockID,JGoodsID,JGridQty=sum(JGridQty),JGridAmt=sum(JGridAmt),JAuxAttID1,JAuxAttID2      " & _
        "                 from      " & _
        "                  (      " & _
        "                	select JBillDate,JDeptID=tdepartment.JID,JStockID,JGoodsID,      " & _
        "                	JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end,      " & _
        "                	JGridAmt,JAuxAttID1,JAuxAttID2      " & _
        "                	from tposgrid      " & _
        "                	left outer join tposbill on tposbill.jid=tposgrid.jbillid      " & _
        "                	left outer join tstock on tstock.jid=tposbill.jstockid      " & _
        "                	left outer join tdepartment on tdepartment.jid=tstock.jdeptid      " & _
        "                	union all      " & _
        "                	select  JBillDate,JDeptID=tdepartment.JID,JStockID,JGoodsID,      " & _
        "                	JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end,      " & _
        "                	JGridAmt,JAuxAttID1,JAuxAttID2      " & _
        "                	from tposgridhist      " & _
        "                	left outer join tposbillhist on tposbillhist.jbillid=tposgridhist.jbillid      " & _
        "                	left outer join tstock on tstock.jid=tposbillhist.jstockid      " & _
        "                	left outer join tdepartment on tdepartment.jid=tstock.jdeptid      " & _
        "                	union all      " & _
        "                	select  JBillDate,JDeptID,JStockID,tstockiogrid.JGoodsID,      " & _
        "                	JGridQty=case when JMultiUnitID>0 then isnull(JAuxQty,JGridQty)*JTransRate else isnull(JAuxQty,JGridQty) end,      " & _
        "                	JGridAmt=case JGridQty when 0 then 0 else (JGridAmt/JGridQty)*isnull(JAuxQty,JGridQty) end ,      " & _
        "                	JAuxAttID1=isnull(JAuxAttID1,0),JAuxAttID2=isnull(JAuxAttID2,0)      " & _
        "                	from tstockiogrid      " & _
        "                	left outer join tstockiobill on tstockiobill.jid=tstockiogrid.jbillid      " & _
        "                	left outer join tstockiogridaux on tstockiogridaux.jbillid=tstockiogrid.jbillid       " & _
        "                					and  tstockiogridaux.jgoodsid=tstockiogrid.jgoodsid      " & _
        "                	where tstockiobill.juseid>=0 and (TStockIOBill.JBillType in (1202,1206,1208) or (TStockIOBill.JBillType in (1199,1201)            " & _
        "                                   and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))    " & _
        "                	union all      " & _
        "                	select  JBillDate,JDeptID,JStockID,JGoodsID,      " & _
        "                	JGridQty=0,      " & _
        "                	JGridAmt,JAuxAttID1=@iAux1402,JAuxAttID2=@iAux1402      " & _
        "                	 from tadjgrid      " & _
        "                	left outer join TAdjBill on TAdjBill.jid=tadjgrid.jbillid      " & _
        "                	 where TAdjBill.JUseID>=0 and TAdjBill.JBillType=1402            " & _
        "                    ) as TB    where year(JBillDate)*10000+month(jbilldate)*100+day(jbilldate)  between '+ @iBeginDate +' and '+@iEndDate+ '     " & _
        "                     group by JDeptID,JStockID, JGoodsID,JAuxAttID1,JAuxAttID2      " & _
        "                   ) as TSaleGrid      " & _
        "                   left outer join tgoods on tgoods.jid=TSaleGrid.jgoodsid       " & _
        "                   left outer join tbasicsort on tbasicsort.jid=tgoods.jclassid    " & _
        "                   left outer join (   " & _
        "                  	 select jid=max(tstockiobill.jid), JDeptBillID=JDeptID,JLastGoodsID=JGoodsID,JLastPrice=(select top 1 jgridprice*JDiscRate from tstockiogrid g2 inner join tstockiobill b2 on b2.jid=g2.jbillid where b2.JDeptID=tstockiobill.JDeptID and g2.JGoodsID=tstockiogrid.JGoodsID and b2.jbilltype in(1101,1102,1106) and b2.JUseID<>-1 order by b2.jid desc) from  tstockiobill    " & _
        "                  	 left outer join tstockiogrid   " & _
        "                  	 on jbillid=tstockiobill.jid   " & _
        "                  	 where jbilltype in(1101,1102,1106) and TStockIOBill.JUseID<>-1    " & _
        "                  	 group by JDeptID,JGoodsID) as TLastBill    " & _
        "                  on  TSaleGrid.JDeptID=TLastBill.JDeptBillID and  TSaleGrid.JGoodsID=TLastBill.JLastGoodsID    " & _
        "                  LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1 ON TGoodsAuxAtt1.JID = TSaleGrid.JAuxAttID1           " & _
        "                  LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = TSaleGrid.JAuxAttID2            " & _
        "                  '      " & _
        "                  +@sLCondition + @sCondtion    " & _
        "  )   "
        PRunTransCmd(sSql)


        sSql = "IF NOT EXISTS (SELECT * FROM TPageSetup ts WHERE jreportid=61315) " & _
        "INSERT INTO TPageSetup VALUES (61315,'A4',0,150,150,200,200)"
        PRunTransCmd(sSql)


        sSql = " alter  View VMerberCardBrows  " & _
        "                         as  " & _
        "select   " & _
        "                             TMemberCard.JID,  " & _
        "                            TMemberCard.JEmpCode,  " & _
        "                          TMemberCard.JEmpName,  " & _
        "                    TMemberCard.JBuildDeptID, " & _
        "                   JBuildDeptName = case TMemberCard.JBuildDeptID when 0 then '' else TBuildDept.JClassName end,  " & _
        "                       TMemberCard.JDeptID,  " & _
        "                              JDeptName = case TMemberCard.JDeptID when 0 then '' else TDepartment.JClassName end,  " & _
        "                           TMemberCard.JCardClassID,  " & _
        "                            JSortName= case TMemberCard.JCardClassID when 0 then '' else TMemberCardClass.JClassName end,  " & _
        "                          TMemberCard.JTele,  " & _
        "                               JCustomSex =case TMemberCard.JCustomSex when 0 then '男' else '女' end,  " & _
        "                        TMemberCard.JCardType,  " & _
        "                    JCustomAddress=isnull(TCountryCity2.JClassName,'')+isnull(TCountryCity3.JClassName,'')+ " & _
        "                isnull(TCountryCity4.JClassName,'')+TMemberCard.JCustomAddress, " & _
        "                TMemberCard.JIdentityCode, " & _
        "                          TMemberCard.JBirthday,  " & _
        "                             TMemberCard.JSendOutDaten, " & _
        "                       TMemberCard.JNoUse,  " & _
        "                      TMemberCard.JPassword,  " & _
        "                TMemberCard.JEmail, " & _
        "                      TMemberCard.JMobileNumber,  " & _
        "                            TMemberCardClass.JDiscID,  " & _
        "                          TMemberCardClass.JDiscRate,  " & _
        "                           JDiscIDText = case TMemberCardClass.JDiscID  " & _
        "                       When 0 then '会员折扣' when 1 then '会员价' when 2 then '按消费金额折扣' else '' end,  " & _
        "                           TMemberCardClass.JIntegralID,  " & _
        "                              TMemberCard.JFillID,  " & _
        "                    TMemberCard.JBuildDate,  " & _
        "                    TMemberCard.JBuildBatchCode,  " & _
        "                    TMemberCard.JInputrID,  " & _
        "                    JInputrName=case TMemberCard.JInputrID when 0 then '' else TUser.JUserName end,  " & _
        "                  TMemberCard.JChkrID,  " & _
        "                    JChkrName=case TMemberCard.JChkrID when 0 then '' else TChkUser.JUserName end,  " & _
        "                  TMemberCard.JChkDate,  " & _
        "                    TMemberCard.JBeginDate,  " & _
        "                    TMemberCard.JEndDate,  " & _
        "                    TMemberCard.JSendOutDate,  " & _
        "                    TMemberCard.JBuildUserID,  " & _
        "                    JBuildUserName =case TMemberCard.JBuildUserID when 0 then '' else TBuildUser.JUserName end,  " & _
        "                   TMemberCard.JHandleID,  " & _
        "                   JHandleName =case TMemberCard.JHandleID when 0 then '' else TEmployee.JEmpName end,  " & _
        "                   VMemberCardFillAmt.JOpenFillAmt, " & _
        "                  VMemberCardFillAmt.JInFillAmt,  " & _
        "                  VMemberCardFillAmt.JOutFillAmt,  " & _
        "                  VMemberCardFillAmt.JEndFillAmt,  " & _
        "                  TMemberCard.JStateID,  " & _
        "                   JUseState=case TMemberCard.JStateID When -3 then '作废' when -2 then '挂失' when -1 then '停用'  " & _
        "                              when 0 then '未使用' when 1 then '领用中' when 2 then '已发放' when 3 then '已使用' end,  " & _
        "				TMemberCard.JCustomField1, " & _
        "				TMemberCard.JCustomField2, " & _
        "				TMemberCard.JCustomField3, " & _
        "				TMemberCard.JCustomField4, " & _
        "				TMemberCard.JCustomField5, " & _
        "				TMemberCard.JCustomField6, " & _
        "				TMemberCard.JCustomField7, " & _
        "				TMemberCard.JCustomField8, " & _
        "				TMemberCard.JCustomField9, " & _
        "				TMemberCard.JQQNumber " & _
        "                from TMemberCard   " & _
        "                        LEFT OUTER JOIN TDepartment on TMemberCard.JDeptID = TDepartment.JID      " & _
        "                         LEFT OUTER JOIN TDepartment as TBuildDept on TMemberCard.JBuildDeptID = TBuildDept.JID       " & _
        "                   LEFT OUTER JOIN TMemberCardClass on TMemberCard.JCardClassID = TMemberCardClass.JID      " & _
        "                      LEFT OUTER JOIN TUser on TMemberCard.JInputrID = TUser.JID    " & _
        "                          LEFT OUTER JOIN TUser as TChkUser on TMemberCard.JChkrID= TChkUser.JID   " & _
        "                             LEFT OUTER JOIN TUser as TBuildUser on TMemberCard.JBuildUserID= TBuildUser.JID   " & _
        "                    LEFT OUTER JOIN TEmployee on TMemberCard.JHandleID= TEmployee.JID   " & _
        "                    LEFT OUTER JOIN VMemberCardFillAmt on TMemberCard.JID= VMemberCardFillAmt.JID  " & _
        "                  left outer join  TCountryCity as TCountryCity2 on TMemberCard.JProvinceCode=TCountryCity2.JClassCode " & _
        "                  left outer join  TCountryCity as TCountryCity3 on TMemberCard.JCityCode=TCountryCity3.JClassCode " & _
        "                  left outer join  TCountryCity as TCountryCity4 on TMemberCard.JCountyCode=TCountryCity4.JClassCode   "
        PRunTransCmd(sSql)


    End Sub

#End Region

End Class
