Option Explicit On

Partial Public Class AccountSet
    Private Sub PAfterCreate2010_4_20100510()
        Dim sTemp As String = ""
        sTemp = "alter proc CSaleGoodsStock(@sBuildTable varchar(50)='TB12345', @sDeptID varchar(8000)='',@sStockID varchar(8000)='', " _
                + " @sGoodsID varchar(8000)='',@sCondtion varchar(8000)='',@iBeginDate varchar(20) ,@iEndDate varchar(20) ) " _
                + "as " _
                + "declare @sLCondition varchar(8000) " _
                + "declare @sSQl varchar(8000) " _
                + "declare @iVer varchar(10) " _
                + "select @iVer=jpara from tsystempara where jid=41018 " _
                + "if @iVer='60' " _
                + "set @sLCondition='left outer join " _
                + "				   (select JDeptID as JStockDeptID,JGoodsID as JTAuxGoodsStockGoodsID,JAuxAttID1,JAuxAttID2,JStockQty=isnull(sum(JStockQty),0.0) from #TAuxGoodsStock " _
                + "				  group by JDeptID,JGoodsID,JAuxAttID1,JAuxAttID2 ) " _
                + "				  as TAuxGoodsStock on TAuxGoodsStock.JStockDeptID=TSaleGrid.JDeptID  " _
                + "				   and TAuxGoodsStock.JTAuxGoodsStockGoodsID=TSaleGrid.JGoodsID  " _
                + "				   and TAuxGoodsStock.JAuxAttID1=TSaleGrid.JAuxAttID1 " _
                + "				  and TAuxGoodsStock.JAuxAttID2=TSaleGrid.JAuxAttID2 ' " _
                + "else " _
                + "set @sLCondition='left outer join " _
                + "				   (select JDeptID as JStockDeptID,JGoodsID as JTGoodsStockGoodsID,JAuxAttID1=0,JAuxAttID2=0,JStockQty=isnull(sum(JStockQty),0.0) from #TGoodsStock " _
                + "				  group by JDeptID,JGoodsID ) " _
                + "				  as TGoodsStock on TGoodsStock.JStockDeptID=TSaleGrid.JDeptID  " _
                + "				   and TGoodsStock.JTGoodsStockGoodsID=TSaleGrid.JGoodsID  " _
                + "				   and TGoodsStock.JAuxAttID1=TSaleGrid.JAuxAttID1 " _
                + "				  and TGoodsStock.JAuxAttID2=TSaleGrid.JAuxAttID2 '  " _
                + "if exists(select * from sysobjects where name=@sBuildTable)  " _
                + "exec('drop table  '+@sBuildTable)  " _
                + "exec( " _
                + "'set nocount on  " _
                + "declare @iAux1402 int   " _
                + "declare @iVer varchar(10)   " _
                + "select @iVer=jpara from tsystempara where jid=41018  " _
                + "if @iVer=''60''  " _
                + "begin  " _
                + "    set @iAux1402=-1  " _
                + "	select top 0 JDeptID=0,JStockID=0,JClassID=0,JGoodsID=0,JAuxAttID1=0,JAuxAttID2=0,JStockQty=convert(dec(18,6),0),JNoUse=0 into #TAuxGoodsStock " _
                + "	insert into #TAuxGoodsStock   " _
                + "	exec CCoreAuxGoodsStockCost @sDeptID='''+@sDeptID+''',@sStockID='''+@sStockID+''',@sGoodsID='''+@sGoodsID+''',@NeedCost=0 " _
                + " end  " _
                + "else  " _
                + "begin  " _
                + "	set @iAux1402=0  " _
                + "	select top 0 JDeptID=0,JStockID=0,JGoodsID=0,JStockQty=convert(dec(18,6),0)  into #TGoodsStock " _
                + " 	insert into #TGoodsStock  " _
                + "	exec CCoreGoodsStockCost  @sDeptID='''+@sDeptID+''',@sStockID='''+@sStockID+''',@sGoodsID='''+@sGoodsID+''',@NeedCost=0 " _
                + " end  " _
                + " select TSaleGrid.JDeptID,TSaleGrid.JGoodsID,TSaleGrid.JAuxAttID1,TSaleGrid.JAuxAttID2, " _
                + "JGoodsCode,JGoodsName=case TSaleGrid.JAuxAttID1 when -1 then JGoodsName+''[销售调价单]'' else JGoodsName end, " _
                + "JClassName=isnull(TBasicSort.JClassName,''''),JUnit,JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''''), " _
                + " JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''''), " _
                + " JGridQty,JStockQty=isnull(JStockQty,0.0),JLastPrice=isnull(JLastPrice,0),JGridAmt into  '+ @sBuildTable +' " _
                + "from " _
                + "( " _
                + " select  JDeptID,JGoodsID,JGridQty=sum(JGridQty),JGridAmt=sum(JGridAmt),JAuxAttID1,JAuxAttID2 " _
                + " from  " _
                + " ( " _
                + "	select JBillDate,JDeptID=tdepartment.JID,JGoodsID, " _
                + "	JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, " _
                + "	JGridAmt,JAuxAttID1,JAuxAttID2 " _
                + "	from tposgrid " _
                + "	left outer join tposbill on tposbill.jid=tposgrid.jbillid " _
                + "	left outer join tstock on tstock.jid=tposbill.jstockid " _
                + "	left outer join tdepartment on tdepartment.jid=tstock.jdeptid " _
                + "	union all " _
                + "	select  JBillDate,JDeptID=tdepartment.JID,JGoodsID, " _
                + "	JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, " _
                + "	JGridAmt,JAuxAttID1,JAuxAttID2 " _
                + "	from tposgridhist " _
                + "	left outer join tposbillhist on tposbillhist.jbillid=tposgridhist.jbillid " _
                + "	left outer join tstock on tstock.jid=tposbillhist.jstockid " _
                + "	left outer join tdepartment on tdepartment.jid=tstock.jdeptid " _
                + "	union all " _
                + "	select  JBillDate,JDeptID,tstockiogrid.JGoodsID, " _
                + "	JGridQty=case when JMultiUnitID>0 then isnull(JAuxQty,JGridQty)*JTransRate else isnull(JAuxQty,JGridQty) end, " _
                + "	JGridAmt=case JGridQty when 0 then 0 else (JGridAmt/JGridQty)*isnull(JAuxQty,JGridQty) end , " _
                + "	JAuxAttID1=isnull(JAuxAttID1,0),JAuxAttID2=isnull(JAuxAttID2,0) " _
                + "	from tstockiogrid " _
                + "	left outer join tstockiobill on tstockiobill.jid=tstockiogrid.jbillid " _
                + "	left outer join tstockiogridaux on tstockiogridaux.jbillid=tstockiogrid.jbillid  " _
                + "					and  tstockiogridaux.jgoodsid=tstockiogrid.jgoodsid " _
                + "	where tstockiobill.juseid>=0 and (TStockIOBill.JBillType in (1202,1206,1208) or (TStockIOBill.JBillType in (1199,1201) " _
                + "                      and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0))) " _
                + "union all " _
                + "	select  JBillDate,JDeptID,JGoodsID, " _
                + "	JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, " _
                + "	JGridAmt,JAuxAttID1=@iAux1402,JAuxAttID2=@iAux1402 " _
                + "	 from tadjgrid " _
                + "	left outer join TAdjBill on TAdjBill.jid=tadjgrid.jbillid " _
                + "	 where TAdjBill.JUseID>=0 and TAdjBill.JBillType=1402 " _
                + "       ) as TB " _
                + "   where year(JBillDate)*10000+month(jbilldate)*100+day(jbilldate)  between '+ @iBeginDate +' and '+@iEndDate+ ' " _
                + " " _
                + "	 group by JDeptID,JGoodsID,JAuxAttID1,JAuxAttID2 " _
                + ") as TSaleGrid " _
                + "left outer join tgoods on tgoods.jid=TSaleGrid.jgoodsid " _
                + "left outer join tbasicsort on tbasicsort.jid=tgoods.jclassid " _
                + "left outer join ( " _
                + "		 select jid=max(tstockiobill.jid), JDeptBillID=JDeptID,JGoodsID,JLastPrice=(select top 1 jgridprice*JDiscRate from tstockiogrid g2 inner join tstockiobill b2 on b2.jid=g2.jbillid where b2.JDeptID=tstockiobill.JDeptID and g2.JGoodsID=tstockiogrid.JGoodsID and b2.jbilltype in(1101,1102,1106) and b2.JUseID<>-1 order by b2.jid desc) from  tstockiobill  " _
                + "		 left outer join tstockiogrid " _
                + "		 on jbillid=tstockiobill.jid " _
                + "		 where jbilltype in(1101,1102,1106) and TStockIOBill.JUseID<>-1  " _
                + "		 group by JDeptID,JGoodsID ) as TLastBill " _
                + "  on  TSaleGrid.JDeptID=TLastBill.JDeptBillID and  TSaleGrid.JGoodsID=TLastBill.JGoodsID " _
                + "  LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1 ON TGoodsAuxAtt1.JID = TSaleGrid.JAuxAttID1 " _
                + "  LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = TSaleGrid.JAuxAttID2  " _
                + " '" _
                + "+@sLCondition + @sCondtion " _
                + " ) "
        PRunTransCmd(sTemp)


        sTemp = "IF NOT EXISTS(SELECT * FROM tuserfunc WHERE JFunctionID = 1314) " & vbLf & _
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
        PRunTransCmd(sTemp)

        sTemp = "ALTER VIEW VPOrderCarryOutStatus " & vbLf & _
"AS " & vbLf & _
"SELECT VPurchOrderBill.JID, " & vbLf & _
"       VPurchOrderBill.JBillType, " & vbLf & _
"       VPurchOrderBill.JBillDate, " & vbLf & _
"       VPurchOrderBill.JBillCode, " & vbLf & _
"       VPurchOrderBill.JDeptID, " & vbLf & _
"       ISNULL(dbo.TDepartment.JClassCode, '') AS JDeptCode, " & vbLf & _
"       ISNULL(dbo.TDepartment.JClassName, '') AS JDeptName, " & vbLf & _
"       VPurchOrderBill.JStockID, " & vbLf & _
"       dbo.TStock.JClassCode AS JStockCode, " & vbLf & _
"       dbo.TStock.JClassName AS JStockName, " & vbLf & _
"       VPurchOrderBill.JHandleID, " & vbLf & _
"       ISNULL(dbo.TEmployee.JEmpName, '') AS JHandleName, " & vbLf & _
"       VPurchOrderBill.JChkrID, " & vbLf & _
"       VPurchOrderBill.JSupClientID, " & vbLf & _
"       ISNULL(dbo.TSupClient.JSupClientCode, '') AS JSupClientCode, " & vbLf & _
"       ISNULL(dbo.TSupClient.JSupClientName, '') AS JSupClientName, " & vbLf & _
"       ISNULL(VPurchBill.JBillType, 0) AS JUseBillType, " & vbLf & _
"       dbo.TGoods.JClassID, " & vbLf & _
"       VPurchOrderBill.JGoodsID, " & vbLf & _
"       dbo.TGoods.JGoodsCode, " & vbLf & _
"       dbo.TGoods.JGoodsName, " & vbLf & _
"       dbo.TGoods.JModel, " & vbLf & _
"       dbo.TGoods.JUnit, " & vbLf & _
"       VPurchOrderBill.JGridQty, " & vbLf & _
"       CASE VPurchOrderBill.JGridQty " & vbLf & _
"            WHEN 0 THEN 0 " & vbLf & _
"            ELSE ROUND(VPurchOrderBill.JGridAmt / VPurchOrderBill.JGridQty, 6) " & vbLf & _
"       END AS JGridPrice, " & vbLf & _
"       VPurchOrderBill.JGridAmt, " & vbLf & _
"       ISNULL(VPurchBill.JGridQty, 0.0) AS JCarryOutQty, " & vbLf & _
"       ISNULL(VPurchBill.JGridQty, 0.0) " & vbLf & _
"       * ISNULL( " & vbLf & _
"           ROUND(VPurchOrderBill.JGridAmt / NULLIF(VPurchOrderBill.JGridQty, 0), 6), " & vbLf & _
"           0 " & vbLf & _
"       ) AS JCarryOut1Amt, " & vbLf & _
"       VPurchOrderBill.JGridQty - ISNULL(VPurchBill.JGridQty, 0.0) AS JBalanceQty, " & vbLf & _
"       VPurchOrderBill.JGridAmt - ISNULL(VPurchBill.JGridQty, 0.0) " & vbLf & _
"       * ISNULL( " & vbLf & _
"           ROUND(VPurchOrderBill.JGridAmt / NULLIF(VPurchOrderBill.JGridQty, 0), 6), " & vbLf & _
"           0 " & vbLf & _
"       ) AS JBalanceAmt, " & vbLf & _
"       CASE  " & vbLf & _
"            WHEN VPurchOrderBill.JGridQty > ISNULL(VPurchBill.JGridQty, 0) THEN 0 " & vbLf & _
"            ELSE 1 " & vbLf & _
"       END AS JCarryOutID, " & vbLf & _
"       CASE  " & vbLf & _
"            WHEN VPurchOrderBill.JGridQty > ISNULL(VPurchBill.JGridQty, 0) THEN '未完成' " & vbLf & _
"            ELSE '完成' " & vbLf & _
"       END AS JCarryOutStatus, " & vbLf & _
"       CASE  " & vbLf & _
"            WHEN (JAuxClassID1 > 0 OR JAuxClassID2 > 0 OR JUseAuxID > 0) THEN 1 " & vbLf & _
"            ELSE 0 " & vbLf & _
"       END AS JUseAuxID " & vbLf & _
"FROM   ( " & vbLf & _
"           SELECT TOrderBill.JID, " & vbLf & _
"                  TOrderBill.JBillType, " & vbLf & _
"                  TOrderBill.JBillDate, " & vbLf & _
"                  TOrderBill.JBillCode, " & vbLf & _
"                  TOrderBill.JDeptID, " & vbLf & _
"                  TOrderBill.JStockID, " & vbLf & _
"                  JHandleID, " & vbLf & _
"                  TOrderBill.JChkrID, " & vbLf & _
"                  TOrderBill.JSupClientID, " & vbLf & _
"                  TOrderGrid.JGoodsID, " & vbLf & _
"                  JGridQty = SUM(TOrderGrid.JGridQty), " & vbLf & _
"                  JGridAmt = SUM(TOrderGrid.JGridAmt) " & vbLf & _
"           FROM   TOrderBill " & vbLf & _
"                  LEFT OUTER JOIN TOrderGrid " & vbLf & _
"                       ON  TOrderGrid.JBillID = TOrderBill.JID " & vbLf & _
"           WHERE  TOrderBill.JBillType = 1301 " & vbLf & _
"                  AND TOrderBill.JUseID <> - 1 " & vbLf & _
"           GROUP BY " & vbLf & _
"                  TOrderBill.JID, " & vbLf & _
"                  TOrderBill.JBillType, " & vbLf & _
"                  TOrderBill.JBillDate, " & vbLf & _
"                  TOrderBill.JBillCode, " & vbLf & _
"                  TOrderBill.JDeptID, " & vbLf & _
"                  TOrderBill.JStockID, " & vbLf & _
"                  TOrderBill.JHandleID, " & vbLf & _
"                  TOrderBill.JChkrID, " & vbLf & _
"                  TOrderBill.JSupClientID, " & vbLf & _
"                  TOrderGrid.JGoodsID " & vbLf & _
"       ) VPurchOrderBill " & vbLf & _
"       LEFT OUTER JOIN ( " & vbLf & _
"                SELECT TStockIOBill.JBillType, " & vbLf & _
"                       TStockIOBill.JUseBillType, " & vbLf & _
"                       TStockIOBill.JUseID, " & vbLf & _
"                       TStockIOGrid.JGoodsID, " & vbLf & _
"                       JGridQty = SUM(TStockIOGrid.JGridQty) " & vbLf & _
"                FROM   TStockIOBill " & vbLf & _
"                       LEFT OUTER JOIN TStockIOGrid " & vbLf & _
"                            ON  TStockIOGrid.JBillID = TStockIOBill.JID " & vbLf & _
"                WHERE  ( " & vbLf & _
"                           ( " & vbLf & _
"                               TStockIOBill.JBillType = 1101 " & vbLf & _
"                               AND JDeptID IN (SELECT JDeptID " & vbLf & _
"                                               FROM   TDeptPara " & vbLf & _
"                                               WHERE  JParaID = 7007 " & vbLf & _
"                                                      AND JPara = 0) " & vbLf & _
"                           ) " & vbLf & _
"                           OR ( " & vbLf & _
"                                  TStockIOBill.JBillType = 1102 " & vbLf & _
"                                  AND JDeptID IN (SELECT JDeptID " & vbLf & _
"                                                  FROM   TDeptPara " & vbLf & _
"                                                  WHERE  JParaID = 7007 " & vbLf & _
"                                                         AND JPara = 1) " & vbLf & _
"                              ) " & vbLf & _
"                       ) " & vbLf & _
"                       AND TStockIOBill.JUseBillType = 1301 " & vbLf & _
"                       AND TStockIOBill.JUseID > 0 " & vbLf & _
"                GROUP BY " & vbLf & _
"                       TStockIOBill.JBillType, " & vbLf & _
"                       TStockIOBill.JUseBillType, " & vbLf & _
"                       TStockIOBill.JUseID, " & vbLf & _
"                       TStockIOGrid.JGoodsID " & vbLf & _
"            ) " & vbLf & _
"            VPurchBill " & vbLf & _
"            ON  VPurchBill.JUseID = VPurchOrderBill.JID " & vbLf & _
"            AND VPurchBill.JGoodsID = VPurchOrderBill.JGoodsID " & vbLf & _
"       LEFT OUTER JOIN dbo.TDepartment " & vbLf & _
"            ON  dbo.TDepartment.JID = VPurchOrderBill.JDeptID " & vbLf & _
"       LEFT OUTER JOIN dbo.TSupClient " & vbLf & _
"            ON  dbo.TSupClient.JID = VPurchOrderBill.JSupClientID " & vbLf & _
"       LEFT OUTER JOIN dbo.TGoods " & vbLf & _
"            ON  dbo.TGoods.JID = VPurchOrderBill.JGoodsID " & vbLf & _
"       LEFT OUTER JOIN dbo.TStock " & vbLf & _
"            ON  dbo.TStock.JID = VPurchOrderBill.JStockID " & vbLf & _
"       LEFT OUTER JOIN dbo.TEmployee " & vbLf & _
"            ON  dbo.TEmployee.JID = VPurchOrderBill.JHandleID"
        PRunTransCmd(sTemp)

        If PSelectDSWithTrans("syscolumns", " where name = 'JPassword' and id = (select id from sysobjects where name = 'TSupClient')").Tables(0).Rows.Count = 0 Then
            sTemp = "alter table TSupClient add JPassword varchar(60) default ''"
            PRunTransCmd(sTemp)

            sTemp = "update TSupClient set JPassword = ''"
            PRunTransCmd(sTemp)
        End If

        sTemp = "CREATE TABLE TMobilePOSFunction( " & vbTab & _
                "JID int IDENTITY(1,1) PRIMARY KEY, " & vbTab & _
                "JFunctionID int DEFAULT (0), " & vbTab & _
                "JChkID int DEFAULT (0))"
        PRunTransCmd(sTemp)

        sTemp = " ALTER TABLE TBasicSort ADD JDispInNet int DEFAULT 0"
        PRunTransCmd(sTemp)

        sTemp = "UPDATE TBasicSort SET JDispInNet =0"
        PRunTransCmd(sTemp)

        sTemp = "INSERT TMobilePOSFunction select 2002,1 UNION ALL " & _
                " select 2009,1 UNION ALL " & _
                " select 2020,1 "
        PRunTransCmd(sTemp)

        sTemp = "                         alter  proc CCoreGoodsStockCost  " & _
                 "                                  (@sMachineCode varchar(100)='1',@sDeptID varchar(2000)='',@sStockID varchar(2000)='',  " & _
                 "                                  @sGoodsID varchar(5000)='',@sBuildTable varchar(50)='',@NeedCost int=1,@sMoblieCondition varchar(500) ='',@sSupClientPriceType varchar(20)='0' )  " & _
                 "                                         as  " & _
                 "                                   set nocount on  " & _
                 "                                   declare @sBuildTableStr varchar(50)  " & _
                 "                                    declare @sCostPriceTable varchar(50)  " & _
                 "                                   declare @sSeleCon varchar(8000) " & _
                 "                                    declare @sSQL varchar(8000) " & _
                 "                                    if @sBuildTable<>''  " & _
                 "                                   begin  " & _
                 "                                    set @sSQL='if exists(select * from sysobjects where name =''' + @sBuildTable +''')  " & _
                 "                                             drop table ' + @sBuildTable  " & _
                 "                                    exec (@sSQL)  " & _
                 "                                   end  " & _
                 "                                   if @sBuildTable<>''  " & _
                 "                                    set @sBuildTableStr=' into ' +@sBuildTable  " & _
                 "                                   else  " & _
                 "                                    set @sBuildTableStr=''  " & _
                 "                                  set  @sSeleCon =''  " & _
                 "                                   if @sDeptID<>'' and @sDeptID<>'0'  " & _
                 "                                   set  @sSeleCon =' and JDeptID in (' +@sDeptID +')'  " & _
                 "                                   if @sStockID<>'' and @sStockID<>'0'  " & _
                 "                                   set  @sSeleCon =@sSeleCon + ' and JStockID in (' +@sStockID +')'  " & _
                 "                                   if @sGoodsID<>'' and @sGoodsID<>'0'  " & _
                 "                                   begin  " & _
                 "                                    set  @sSeleCon =@sSeleCon + ' and JGoodsID in (' +@sGoodsID +')'  " & _
                 "                                   end  " & _
                 "                                   if @sSeleCon<>''  " & _
                 "                                    begin  " & _
                 "                                      set @sSeleCon=' Where ' +right(@sSeleCon,len(@sSeleCon)-4)  " & _
                 "                                    end  " & _
                 "                                   if @NeedCost=1  " & _
                 "                                    begin  " & _
                 "                                       set @sCostPriceTable='tmp' + @sMachineCode+ 'CostPrice' " & _
                 "                                         exec CCurCostPrice @sMachineCode,@sDeptID,@sGoodsID " & _
                 "                                    end  " & _
                 "                                    " & _
                 "                                   set @sSQL ='declare @iyear int            " & _
                 "                                    declare @imonth int            " & _
                 "                                    select @iyear=jpara from tsystempara where jid=41006           " & _
                 "                                    select @imonth=jpara from tsystempara where jid=41007           " & _
                 "                                   select isnull(JDeptID,0) as JDeptID,JStockID,JGoodsID,JStockQty=sum(JStockQty)                 " & _
                 "                                   into #aa              " & _
                 "                             from (           " & _
                 "                                select JDeptID,JStockID,JGoodsID,JStockQty=JOpenQty           " & _
                 "                                 from TStockAcc              " & _
                 "                               union all                 " & _
                 "                                 select JDeptID,JStockID,JGoodsID,                 " & _
                 "                                  JStockQty= case when JMultiUnitID>0 then    " & _
                 "                                             case when JBillType in (1101,1102,1103,1104,1299,1106,1108) then JGridQty*JTransRate else -JGridQty*JTransRate end    " & _
                 "                                        else   case when JBillType in (1101,1102,1103,1104,1299,1106,1108)                " & _
                 "                                            then JGridQty else -JGridQty end   " & _
                 "                                          end          " & _
                 "                                  from TStockIOBill b                  " & _
                 "                                  left outer join              " & _
                 "                                  TStockIOGrid g on g.JBillID=b.JID                " & _
                 "                                  where b.JUseID>=0 and (b.JBillType in (1102,1103,1104,1106,1108,1202,1203,1204,1205,1216,1206,1208)                  " & _
                 "                                  or (b.JBillType in (1101,1199,1201,1299) and b.JDeptID                  " & _
                 "                                   in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))                 " & _
                 "                                  and year(JBillDate)*100+month(JBillDate) in (@iYear*100 +@iMonth)              " & _
                 "                                  and b.JPurchSaleMethod not in (4002,5002)              " & _
                 "                       union all                 " & _
                 "                                  select JDeptID=b.JSecondDeptID,JStockID=b.JMoveInStockID,                 " & _
                 "                                   g.JGoodsID,             " & _
                 "                                  JStockQty= case when JMultiUnitID >0 then JGridQty*JTransRate else JGridQty end           " & _
                 "                                  from TStockIOBill b                 " & _
                 "                                   left outer join            " & _
                 "                                     TStockIOGrid g on g.JBillID=b.JID                 " & _
                 "                                   where b.JBillType in (1205,1216) and b.JUseID>=0                 " & _
                 "                                   and year(JBillDate)*100+month(JBillDate) in (@iYear*100 +@iMonth)            " & _
                 "                                  union all                 " & _
                 "                                  select b.JDeptID,b.JStockID,b.JGoodsID,                 " & _
                 "                                   JStockQty=case when b.JBillType in (1110) then b.JStrucQty                  " & _
                 "                                  else -b.JStrucQty end                 " & _
                 "                                 from TConstructionBill b                 " & _
                 "                                 where b.JUseID>=0 and b.JBillType in (1110,1210)                  " & _
                 "                                  and year(JBillDate)*100+month(JBillDate) in (@iYear*100 +@iMonth)             " & _
                 "                               union all                 " & _
                 "                                  select TStock.JDeptID,g.JStockID,g.JGoodsID,                 " & _
                 "                                   JStockQty= case when b.JBillType in (1210) then g.JGridQty                  " & _
                 "                                   else -g.JGridQty end            " & _
                 "                                  from TConstructionGrid g                " & _
                 "                                   left outer join TConstructionBill b on b.JID=g.JBillID                 " & _
                 "                                   left outer join TStock on TStock.JID=g.JStockID                 " & _
                 "                                   where b.JUseID>=0 and b.JBillType in (1110,1210)                  " & _
                 "                                    and year(JBillDate)*100+month(JBillDate) in (@iYear*100 +@iMonth)                 " & _
                 "                                   union all              " & _
                 "                                   select TStock.JDeptID,b.JStockID,g.JGoodsID,                 " & _
                 "                                  JStockQty=sum(case g.JMultiUnitID when 0 then -g.JGridQty                  " & _
                 "                                   else -g.JGridQty*JTransRate end )                " & _
                 "                                   from TPosBill b                " & _
                 "                                   left outer join TPosGrid g on g.JBillID=b.JID                 " & _
                 "                                   left outer join TStock on b.JStockID=TStock.JID                 " & _
                 "                                  where year(JBillDate)*100+month(JBillDate) in (@iYear*100 +@iMonth)            " & _
                 "                                   group by TStock.JDeptID,b.JStockID,g.JGoodsID           " & _
                 "                                  union all                 " & _
                 "                                 select TStock.JDeptID,b.JStockID,g.JGoodsID,                 " & _
                 "                                  JStockQty=sum(case g.JMultiUnitID when 0 then -g.JGridQty                  " & _
                 "                                           else -g.JGridQty*JTransRate end )                " & _
                 "                                   from TPosBillHist b                " & _
                 "                                   left outer join TPosGridHist g on g.JBillID=b.JBillID                 " & _
                 "                                   left outer join TStock on b.JStockID=TStock.JID                       " & _
                 "                                   where year(JBillDate)*100+month(JBillDate) in (@iYear*100 +@iMonth)            " & _
                 "                                   group by TStock.JDeptID,b.JStockID,g.JGoodsID           " & _
                 "                          )  as TGoodsStock '+@sSeleCon +'           " & _
                 "                                    group by JDeptID,JStockID,JGoodsID'  " & _
                 "                                    " & _
                 "                                     if @NeedCost=1  " & _
                 "                                    begin  " & _
                 "                                       set @sSQL=@sSQL+' select #aa.*,isnull(jcostprice,0) as jcostprice,jcostamt=isnull(#aa.jstockqty*jcostprice,0) '+ @sBuildTableStr +' " & _
                 "                                             from #aa " & _
                 "                                             left outer join '+@sCostPriceTable+' on #aa.jdeptid ='+ @sCostPriceTable+'.jdeptid and #aa.jgoodsid ='+@sCostPriceTable+'.jgoodsid '  " & _
                 "                                   end  " & _
                 "                                  else  " & _
                 "                                      if len(@sMoblieCondition)=0   " & _
                 "                                          set @sSQL=@sSQL+' select * '+ @sBuildTableStr +' from #aa' " & _
                 "                                       else  " & _
                 "                                            " & _
                 "                                   set @sSQL=@sSQL+'  select tgoods.JID as JGoodsID, tgoods.JGoodsCode,tgoods.JGoodsName,JPointSalePrice=case '   " & _
                 "                                        + @sSupClientPriceType + '                                                                            " & _
                 "                                           when 0 then tgoods.JPointSalePrice  " & _
                 "                                           when 1 then  tgoods.JPointSalePrice  " & _
                 "                                           when 2 then tgoods.JWholesaleprice                                                                             " & _
                 "                                           when 3 then tgoods.JSale3Price  " & _
                 "                                           when 4 then tgoods.JSale4Price  " & _
                 "                                           when 5 then  tgoods.JSale5Price                                                                             " & _
                 "                                           when 6 then tgoods.JSale6Price  " & _
                 "                                           else  tgoods.JSale7Price end ,tgoods.JClassID,     " & _
                 "                               JStockID=isnull(aa.JStockID,0),JStockQty=isnull(JStockQty,0), " & _
                 "                                " & vbTab & vbTab & "tgoods.JModel,tgoods.JUnit, tgoods.JBarCode, tgoods.JPosIntegral, " & _
                 "       tgoods.JClrPrice, tgoods.JMemo, tgoods.JSale3Price, tgoods.JWholesalePrice, " & _
                 "       tgoods.JRefCostPrice, tgoods.JMinInPrice, tgoods.JTaxRate, " & _
                 "       tgoods.JMaxInPrice, tgoods.JRetailDiscRate, " & _
                 "       tgoods.JTaxPointSalePrice, tgoods.JTaxWholesalePrice  " & _
                 vbTab & vbTab & "from tgoods  " & _
                 "                         " & _
                 "                  left outer join                                                 " & _
                 "                                  (select * from #aa where JStockid='+ @sStockID +') as aa  " & _
                 "                                   on tgoods.jid =aa.JGoodsID ' + @sMoblieCondition " & _
                 "                          " & _
                 "                               " & _
                 "                                   exec(@sSQL)       "
        PRunTransCmd(sTemp)

        sTemp = "alter table tStockIOGrid add JGridStockID int default 0 "
        PRunTransCmd(sTemp)

        sTemp = "update tStockIOGrid set JGridStockID=0  "
        PRunTransCmd(sTemp)
        
        sTemp = "insert into tbodycol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) " & _
                " values(1401,0,'JStockName','仓库名称','仓库名称',25,1,1,1,80) "
        PRunTransCmd(sTemp)

        sTemp = "alter  view VStockIOGrid  " & _
               "              as                        " & _
               "                 SELECT JGridStockID,JStockName=case when JGridStockID=0 then '' else  TStock.JClassName end ,TGoods.JGoodsCode, TGoods.JGoodsName, TGoods.JModel, " & _
               "                        JBrandName = CASE TGoods.JBrandID WHEN 0 THEN '' ELSE TBrand.JClassName END," & _
               "                       JUnit=case when TStockIOGrid.JMultiUnitID=0 then TGoods.JUnit else isnull(TMultiUnit.JUnit,'') end," & _
               "           JBarCode=case when TStockIOGrid.JMultiUnitID=0 then TGoods.JBarCode else isnull(TMultiUnit.JBarCode,'') end,   TStockIOGrid.JID, TStockIOGrid.JBillID, " & _
               "          TStockIOGrid.JOrderID, TStockIOGrid.JGoodsID, TStockIOGrid.JGridQty, " & _
               "                        TStockIOGrid.JGridPrice,       " & _
               "                      TStockIOGrid.JFCurrencyPrice,               " & _
               "               TStockIOGrid.JExchangeRate,               " & _
               "               TStockIOGrid.JGridQty * TStockIOGrid.JGridPrice AS JPreDiscAmt, " & _
               "                       TStockIOGrid.JDiscRate,      " & _
               "              TStockIOGrid.JGridPrice * TStockIOGrid.JDiscRate AS JDiscedPrice, " & _
               "                       " & _
               "                        JTaxGridPrice =case TStockIOGrid.JGridQty * TStockIOGrid.JDiscRate when 0 then 0 else  " & _
               "                          round(TStockIOGrid.JGridAmt/TStockIOGrid.JDiscRate/TStockIOGrid.JGridQty,6) end, " & _
               "                        TStockIOGrid.JGridAmt,                " & _
                "               TStockIOGrid.JFCurrencyAmt,               " & _
               "               TStockIOGrid.JOldPrice,                " & _
               "               TStockIOGrid.JCostPrice,          " & _
               "                       TStockIOGrid.JGridPrice * 0 AS JInPrice,      " & _
               "         TStockIOGrid.JClrPrice,         " & _
               "                TGoods.JRefCostPrice,    " & _
               "          TStockIOGrid.JPointSalePrice, " & _
               "             JPointSaleAmt=TStockIOGrid.JGridQty* isnull(TStockIOGrid.JPointSalePrice,0.0), " & _
               "           TStockIOGrid.JTaxRate,                        " & _
               "                        ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2) AS JNoTaxAmt, " & _
               "                        TStockIOGrid.JGridAmt - ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate),2) AS JTaxAmt,   " & _
               "               TStockIOGrid.JBatchCode, TStockIOGrid.JProductiveDaten,      " & _
               "                        TStockIOGrid.JExpirationDaten, TGoods.JAuthorisationCode, " & _
               "                TGoods.JQualityPeriod, " & _
               "                      TStockIOGrid.JUseID, TStockIOGrid.JUseBillType, " & _
               "           TStockIOGrid.JMemo, " & _
               "           TStockIOGrid.JSharedFeeAmt, TStockIOGrid.JStockOutQty, " & _
               "                      TStockIOGrid.JIsPresent,        TStockIOGrid.JMultiUnitID,      TStockIOGrid.JMultiUnitText,      TStockIOGrid.JTransRate, " & _
               "                  JIsPresentName = case TStockIOGrid.JIsPresent when 0 then '' when 1 then '' when 2 then '赠' end, " & _
               "                    TStockIOGrid.JSetID                  FROM TStockIOGrid " & _
               "             LEFT OUTER JOIN TGoods ON TStockIOGrid.JGoodsID = TGoods.JID " & _
               "          LEFT OUTER JOIN TBrand ON TGoods.JBrandID = TBrand.JID " & _
               "             left outer join TMultiUnit on TMultiUnit.JID=TStockIOGrid.JMultiUnitID " & _
               "       left outer join TStock on TStock.JID=JGridStockID  "
        PRunTransCmd(sTemp)

        sTemp = "alter VIEW VGoodsIOSList   " & _
                "     as select TGoodsIOSList.JID,TGoodsIOSList.JBillDate,TGoodsIOSList.JBillCode,TGoodsIOSList.JBillType, " & _
                "             TStock.JDeptID,TGoodsIOSList.JStockID,TGoods.JClassID,TGoodsIOSList.JGoodsID, " & _
                "             TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit, " & _
                "             TGoodsIOSList.JCurrentInQty,TGoodsIOSList.JCurrentInPrice,TGoodsIOSList.JCurrentInAmt, " & _
                "             TGoodsIOSList.JCurrentOutQty,TGoodsIOSList.JCurrentOutPrice,TGoodsIOSList.JCurrentOutAmt, " & _
                "             TGoodsIOSList.JUseID,TGoodsIOSList.JChkrID,TGoodsIOSList.JSupClientID, " & _
                "             JMemo=TGoodsIOSList.JMemo,TGoodsIOSList.JOperType, " & _
                "       TGoods.JNoUse, " & _
                "            JSummary='['+case TGoodsIOSList.JBillType when 1207 then '零售单据'  " & _
                "                when 1107 then '转仓单' when 1116 then '变价调拨单' when 1111 then '拆卸单' when 1211 then '组装单' else TBillInfo.JName end+']' " & _
                "               +case when TGoodsIOSList.JBillType in (1101,1102,1299,1108,1201,1202,1199,1208)  " & _
                "                then case TGoodsIOSList.JSupClientID when 0 then '' else '['+TSupClient.JSupClientName+']' end " & _
                "               when TGoodsIOSList.JBillType in (1106,1206) then case TGoodsIOSList.JSupClientID when 0 then '' " & _
                "                else '['+TDepartment.JClassName+']' end " & _
                "               when TGoodsIOSList.JBillType = 1103 then case TGoodsIOSList.JSecondDeptID when 0 then '' " & _
                "                else '[从'+TSecondDept.JClassName+'调入]' end " & _
                "               when TGoodsIOSList.JBillType = 1203 then case TGoodsIOSList.JSecondDeptID when 0 then '' " & _
                "                else '[调出到'+TSecondDept.JClassName+']' end " & _
                "               when TGoodsIOSList.JBillType in (1107,1116) then '[从'+TSecondStock.JClassName+'转入'+TStock.JClassName+']' " & _
                "               when TGoodsIOSList.JBillType = 1205 then '[从'+TStock.JClassName+'转入'+TSecondStock.JClassName+']' " & _
                "               else '' end+case TGoodsIOSList.JHandleID when 0 then '' else '['+TEmployee.JEmpName+']' end " & _
                "               +TGoodsIOSList.JMemo " & _
                "             from  " & _
                "                 (select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode, " & _
                "                 TStockIOBill.JBillType,TStockIOBill.JDeptID, " & _
                "         JStockID = case when JBillType=1401 then JGridStockID else  TStockIOBill.JStockID end , " & _
                "                  TStockIOBill.JSecondDeptID,JSecondStockID=TStockIOBill.JMoveInStockID,TStockIOGrid.JGoodsID, " & _
                "                 JCurrentInQty=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106) " & _
                "                     then TStockIOGrid.JGridQty  else 0.0 end, " & _
                "                 JCurrentInPrice=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106) " & _
                "                     then TStockIOGrid.JGridPrice/(1+TStockIOGrid.JTaxRate)*TStockIOGrid.JDiscRate +  " & _
                "                 case TStockIOGrid.JGridQty when 0 then 0.0  " & _
                "                 else TStockIOGrid.JSharedFeeAmt/TStockIOGrid.JGridQty end else 0.0 end, " & _
                "                 JCurrentInAmt=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106,1401)  " & _
                "                  then round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+ TStockIOGrid.JSharedFeeAmt else 0.0 end, " & _
                "                 JCurrentOutQty=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,1201,1206,1216)  " & _
                "                  then TStockIOGrid.JGridQty else 0.0 end, " & _
                "                 JCurrentOutPrice=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,1201, " & _
                "                 1206,1216) then TStockIOGrid.JGridPrice/(1+TStockIOGrid.JTaxRate)*TStockIOGrid.JDiscRate else 0.0 end, " & _
                "                 JCurrentOutAmt=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199, " & _
                "                 1201,1206,1216) then round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2) else 0.0 end, " & _
                "                 JUseID=TStockIOBill.JUseID,TStockIOBill.JChkrID, " & _
                "                 JSupClientID=case when TStockIOBill.JBillType in (1106,1206) then TStockIOBill.JSecondDeptID  " & _
                "                 else TStockIOBill.JSupClientID end,TStockIOBill.JHandleID,TStockIOBill.JMemo,TStockIOBill.JOperType " & _
                "                 from TStockIOBill " & _
                "                 left outer join " & _
                "                  (select JID,JGridStockID, JBillID, JGoodsID,     " & _
                "      JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt,      " & _
                "      JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ,      " & _
                "     JOldPrice, JCostPrice, JTaxRate,      " & _
                "      JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten,      " & _
                "     JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice,      " & _
                "      JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid)      " & _
                "         as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                "                 where TStockIOBill.JUseID>=0 and (TStockIOBill.JBillType in (1102,1104,1106,1401,1108,1202, " & _
                "                 1203,1204,1205,1206,1208,1216) or (TStockIOBill.JBillType in (1101,1299,1199,1201)  " & _
                "                 and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))" & _
                "                 and TStockIOBill.JPurchSaleMethod not in (4002,5002) " & _
                "               union all  " & _
                "                 select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode, " & _
                "                 JBillType=case TStockIOBill.JBillType when 1205 then 1107 when 1216 then 1116 else TStockIOBill.JBillType end, " & _
                "                 JDeptID=case TStockIOBill.JBillType when 1103 then TStockIOBill.JDeptID  " & _
                "                 else TStockIOBill.JSecondDeptID end, " & _
                "                 JStockID=case  TStockIOBill.JBillType when 1103 then TStockIOBill.JStockID  " & _
                "                 else TStockIOBill.JMoveInStockID end, " & _
                "                 JSecondDeptID=case TStockIOBill.JBillType when 1103 then TStockIOBill.JSecondDeptID  " & _
                "                 else TStockIOBill.JDeptID end, " & _
                "                 JSecondStockID=case TStockIOBill.JBillType when 1103 then TStockIOBill.JMoveInStockID  " & _
                "                 else TStockIOBill.JStockID end, " & _
                "                 TStockIOGrid.JGoodsID,JCurrentInQty=TStockIOGrid.JGridQty, " & _
                "                 JCurrentInPrice=case  TStockIOBill.JBillType when 1216 then TStockIOGrid.JGridPrice else isnull(VSaleCostPrice.JCostPrice,0) end, " & _
                "                 JCurrentInAmt=case  TStockIOBill.JBillType when 1216 then TStockIOGrid.JGridAmt else round(TStockIOGrid.JGridQty*isnull(VSaleCostPrice.JCostPrice,0),2) end, " & _
                "           JCurrentOutQty=0.0, " & _
                "                 JCurrentOutPrice=0.0,JCurrentOutAmt=0.0,JUseID=TStockIOBill.JUseID,TStockIOBill.JChkrID, " & _
                "                 TStockIOBill.JSupClientID,TStockIOBill.JHandleID,TStockIOBill.JMemo,TStockIOBill.JOperType " & _
                "                 from TStockIOBill " & _
                "                 left outer join " & _
                "                 (select JID, JBillID, JGoodsID,     " & _
                "      JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt,      " & _
                "      JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ,      " & _
                "     JOldPrice, JCostPrice, JTaxRate,      " & _
                "      JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten,      " & _
                "     JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice,      " & _
                "      JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid)      " & _
                "         as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
                " " & _
                "                 left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate) " & _
                "                 and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate) " & _
                "                 and VSaleCostPrice.JDeptID=case TStockIOBill.JBillType when 1103 then TStockIOBill.JSecondDeptID  " & _
                "                 else TStockIOBill.JDeptID end " & _
                "                 and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID " & _
                "           where TStockIOBill.JUseID>=0 and JBillType in (1103,1205,1216) " & _
                "            " & _
                "              union all " & _
                "                 select TConstructionBill.JID,TConstructionBill.JBillDate,TConstructionBill.JBillCode, " & _
                "                 TConstructionBill.JBillType,TConstructionBill.JDeptID,TConstructionBill.JStockID, " & _
                "                 JSecondDeptID=0,JSecondStockID=0,TConstructionBill.JGoodsID, " & _
                "                 JCurrentInQty=case TConstructionBill.JBillType when 1110 then TConstructionBill.JStrucQty else 0.0 end, " & _
                "                 JCurrentInPrice=case TConstructionBill.JBillType when 1110 then case when TConstructionBill.JStrucQty<>0  " & _
                "                 then TConstructionBill.JBillAmt/TConstructionBill.JStrucQty else 0.0 end else 0.0 end, " & _
                "                 JCurrentInAmt=case TConstructionBill.JBillType when 1110 then TConstructionBill.JBillAmt else 0.0 end, " & _
                "                 JCurrentOutQty=case TConstructionBill.JBillType when 1210 then TConstructionBill.JStrucQty else 0.0 end, " & _
                "                 JCurrentOutPrice=case TConstructionBill.JBillType when 1210 then case when TConstructionBill.JStrucQty<>0  " & _
                "                 then TConstructionBill.JBillAmt/TConstructionBill.JStrucQty else 0.0 end else 0.0 end, " & _
                "                 JCurrentOutAmt=case TConstructionBill.JBillType when 1210 then TConstructionBill.JBillAmt else 0.0 end, " & _
                "                 TConstructionBill.JUseID,TConstructionBill.JChkrID,JSupClientID=0, " & _
                "                 TConstructionBill.JHandleID,TConstructionBill.JMemo,JOperType=0 " & _
                "                 from TConstructionBill " & _
                "                 where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210) " & _
                "               union all " & _
                "                 select TConstructionBill.JID,TConstructionBill.JBillDate,TConstructionBill.JBillCode, " & _
                "                 JBillType=case TConstructionBill.JBillType when 1110 then 1211 when 1210 then 1111 else 0 end, " & _
                "                 TStock.JDeptID,TConstructionGrid.JStockID,JSecondDeptID=0,JSecondStockID=0,TConstructionGrid.JGoodsID, " & _
                "                 JCurrentInQty=case TConstructionBill.JBillType when 1210 then TConstructionGrid.JGridQty else 0.0 end, " & _
                "                 JCurrentInPrice=case TConstructionBill.JBillType when 1210 then TConstructionGrid.JGridPrice else 0.0 end, " & _
                "                 JCurrentInAmt=case TConstructionBill.JBillType when 1210 then TConstructionGrid.JGridAmt else 0.0 end, " & _
                "                 JCurrentOutQty=case TConstructionBill.JBillType when 1110 then TConstructionGrid.JGridQty else 0.0 end, " & _
                "                 JCurrentOutPrice=case TConstructionBill.JBillType when 1110 then TConstructionGrid.JGridPrice else 0.0 end, " & _
                "                 JCurrentOutAmt=case TConstructionBill.JBillType when 1110 then TConstructionGrid.JGridAmt else 0.0 end, " & _
                "                 TConstructionBill.JUseID,TConstructionBill.JChkrID,JSupClientID=0, " & _
                "                 TConstructionBill.JHandleID,TConstructionGrid.JMemo,JOperType=0 " & _
                "                 from TConstructionGrid " & _
                "                 left outer join TConstructionBill on TConstructionGrid.JBillID=TConstructionBill.JID " & _
                "                 left outer join TStock on TStock.JID=TConstructionGrid.JStockID " & _
                "                 where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210) " & _
                "               union all " & _
                "                 select JID=0,JBillDate=convert(char(20),JBillDate,120),JBillCode='', " & _
                "                 JBillType=1207,JDeptID,JStockID,JSecondDeptID=0,JSecondStockID=0,JGoodsID,JCurrentInQty=0.0, " & _
                "                 JCurrentInPrice=0.0,JCurrentInAmt=0.0,JCurrentOutQty=sum(JGridQty), " & _
                "                 JCurrentOutPrice=case sum(JGridQty) when 0 then 0 else sum(JGridAmt)/sum(JGridQty) end, " & _
                "                 JCurrentOutAmt=sum(JGridAmt),JUseID=0,JChkrID=0,JSupClientID=0,JHandleID=0,JMemo='',JOperType=0 " & _
                "                 from VPosBillList " & _
                "                 group by convert(char(20),JBillDate,120),JDeptID,JStockID,JGoodsID " & _
                "            " & _
                "                union all " & _
                "                 select TAdjBill.JID,TAdjBill.JBillDate,TAdjBill.JBillCode,TAdjBill.JBillType,TAdjBill.JDeptID, " & _
                "                 TAdjBill.JStockID,JSecondDeptID=0,JSecondStockID=0,TAdjGrid.JGoodsID,JCurrentInQty=0.0, " & _
                "                 JCurrentInPrice=0.0,JCurrentInAmt=TAdjGrid.JGridAmt,JCurrentOutQty=0.0,JCurrentOutPrice=0.0, " & _
                "                 JCurrentOutAmt=0.0,JUseID=TAdjBill.JUseID,TAdjBill.JChkrID,TAdjBill.JSupClientID, " & _
                "                 TAdjBill.JHandleID,TAdjBill.JMemo,JOperType=0 " & _
                "                 from TAdjBill " & _
                "                 left outer join " & _
                "                 (select JID, JBillID, JGoodsID, JSaleQty,     " & _
                "      JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt,      " & _
                "      JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end ,      " & _
                "     JOldPrice, JUseID, JOrderID,JMultiUnitID, JMultiUnitText, JTransRate    " & _
                "     from TAdjGrid)    " & _
                "         as TAdjGrid  on TAdjGrid.JBillID=TAdjBill.JID " & _
                "                 where TAdjBill.JUseID>=0 and TAdjBill.JBillType = 1404 and TAdjBill.JInventType=1)  " & _
                "           as TGoodsIOSList " & _
                "                 left outer join TGoods on TGoods.JID=TGoodsIOSList.JGoodsID " & _
                "            left outer join TBillInfo on TGoodsIOSList.JBillType=TBillInfo.JID " & _
                "                 left outer join TSupClient on TSupClient.JID=TGoodsIOSList.JSupClientID " & _
                "                 left outer join TDepartment on TDepartment.JID=TGoodsIOSList.JSupClientID " & _
                "                 left outer join TEmployee on TEmployee.JID=TGoodsIOSList.JHandleID " & _
                "                 left outer join TDepartment as TSecondDept on TSecondDept.JID=TGoodsIOSList.JSecondDeptID " & _
                "                 left outer join TStock on TStock.JID=TGoodsIOSList.JStockID " & _
                "                 left outer join TStock as TSecondStock on TSecondStock.JID=TGoodsIOSList.JSecondStockID " & _
                "                 where TGoods.JMainProductsMark between 0 and 9      "
        PRunTransCmd(sTemp)
    End Sub
End Class
