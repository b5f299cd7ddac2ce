Imports System.Data.SqlClient
Partial Public Class AccountSet


    Private Sub PAfterCreate2010_4_20100503()
        Dim sCmd As String = ""

        '61817单据商品销售汇总统计表（按款）  
        sCmd = "INSERT INTO TUserFunc(JUSERID,JFunctionID,JOperationID) VALUES(1,30602,35010)"
        PRunTransCmd(sCmd)
        sCmd = "INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES(1,30602,35010)"
        PRunTransCmd(sCmd)
        sCmd = "ALTER VIEW VPosBill " & _
    " " & _
    " AS " & _
    " " & _
    " SELECT TPosBillGather.JID, " & _
    "        TPosBillGather.JBillDate, " & _
    "        TPosBillGather.JSequenceID, " & _
    "        TDepartment.JID AS JDeptID, " & _
    "        TDepartment.JClassCode AS JDeptCode, " & _
    "        TDepartment.JClassName AS JDeptName, " & _
    "        TPosBillGather.JStockID, " & _
    "        TStock.JClassCode AS JStockCode, " & _
    "        TStock.JClassName AS JStockName, " & _
    "        TPosBillGather.JMachineID, " & _
    "        TPosBillGather.JInputrID, " & _
    "        TUser.JUserCode, " & _
    "        TUser.JUserName, " & _
    "        TPosBillGather.JCustomID, " & _
    "        ISNULL(TMemberCard.JEmpCode, '') AS JCustomCode, " & _
    "        ISNULL(TMemberCard.JEmpName, '') AS JCustomName, " & _
    "        ISNULL(TPosBillGather.JHandleID, 0) AS JHandleID, " & _
    "        ISNULL(TEmployee.JEmpCode, '') AS JHandleCode, " & _
    "        ISNULL(TEmployee.JEmpName, '') AS JHandleName, " & _
    "        TPosBillGather.JTeamCode, " & _
    "        TPosBillGather.JMemo, " & _
    "        TPosBillGather.JBillAmt, " & _
    "        ROUND( " & _
    "            TPosBillGather.JBillAmt * TPosBillGather.JCommissionRate, " & _
    "            2 " & _
    "        ) AS JCommissionAmt, " & _
    "        TPosBillGather.JSupclientID, " & _
    "        TPosBillGather.JSaleType, " & _
    "        CASE TPosBillGather.JSaleType  " & _
    "             WHEN 0 THEN '售货' " & _
    "             WHEN 1 THEN '售卡' " & _
    "             WHEN 2 THEN '充值' " & _
    "             ELSE '' " & _
    "        END AS JSaleName, " & _
    "        TPosBillGather.JBillAmt - ROUND( " & _
    "            TPosBillGather.JBillAmt * TPosBillGather.JCommissionRate, " & _
    "            2 " & _
    "        ) AS JActualAmt, " & _
    "        TPosBillGather.JGridType, " & _
    "        TPosBillGather.JWithdrawID " & _
    " " & _
    " FROM   (  " & _
    "                      SELECT JID,JBillDate,JSequenceID,JStockID,JMachineID, JInputrID, JCustomID, " & _
    "                          JHandleID,JTeamCode, JCommissionRate,JMemo,sum(JBillAmt) as JBillAmt, " & _
    "  " & _
    "                   JGridType,JWithdrawID, JSupclientID,  JSaleType = 0 from( " & _
    " 		    SELECT b.JID, " & _
    " 		           JBillDate, " & _
    " 		           CONVERT(VARCHAR(20), JSequenceID) AS JSequenceID, " & _
    " 		           JStockID, " & _
    " 		           JMachineID, " & _
    " 		           JInputrID, " & _
    " 		           JCustomID, " & _
    " 		           CASE  " & _
    " 		                WHEN g.JHandleID > 0 THEN g.JHandleID " & _
    " 		                ELSE b.JHandleID " & _
    " 		           END AS JHandleID, " & _
    " 		           JTeamCode, " & _
    " 		           JCommissionRate, " & _
    " 		           JMemo, " & _
    "				JBillAmt =g.JGridAmt, " & _
    " 		           JGridType, " & _
    " 		           JWithdrawID, " & _
    " 		           b.JSupclientID, " & _
    " 		           JSaleType = 0 " & _
    " 		    FROM   TPosBill b " & _
    " 		           LEFT OUTER JOIN tposgrid g " & _
    " 		                ON  b.JID = g.JBillID " & _
    "				 UNION ALL " & _
    " 		    SELECT JID = b.JBillID, " & _
    " 		           JBillDate, " & _
    " 		           CONVERT(VARCHAR(20), JSequenceID) AS JSequenceID, " & _
    " 		           JStockID, " & _
    " 		           JMachineID, " & _
    " 		           JInputrID, " & _
    " 		           JCustomID, " & _
    " 		           CASE  " & _
    " 		                WHEN g.JHandleID > 0 THEN g.JHandleID " & _
    " 		                ELSE b.JHandleID " & _
    " 		           END AS JHandleID, " & _
    " 		           JTeamCode, " & _
    " 		           JCommissionRate, " & _
    " 		           JMemo, " & _
    " 		           JBillAmt =g.JGridAmt, " & _
    " 		           JGridType, " & _
    " 		           JWithdrawID, " & _
    " 		           b.JSupclientID, " & _
    " 		           JSaleType = 0 " & _
    " 		    FROM   TPosBillHist b " & _
    " 		           LEFT OUTER JOIN tposgridhist g " & _
    " 		                ON  b.JBillID = g.JBillID " & _
    "                       ) as TPosBilllist " & _
    " "  & _
    "                             group by JID,JBillDate,JSequenceID,JStockID,JMachineID, JInputrID, JCustomID, " & _
    "                           JHandleID,JTeamCode, JCommissionRate,JMemo, JGridType,JWithdrawID, JSupclientID " & _
    " " & _
    "                       UNION ALL " & _
    " 		    SELECT TSaveCardSaleBill.JID, " & _
    " 		           JBillDate, " & _
    " 		           JSequenceID = JBillCode, " & _
    " 		           TStock.JID AS JStockID, " & _
    " 		           JMachineID = 0, " & _
    " 		           JInputrID, " & _
    " 		           JCustomID = 0, " & _
    " 		           JHandleID, " & _
    " 		           JTeamCode = '', " & _
    " 		           1 -(JDiscRate / 100) AS JCommissionRate, " & _
    " 		           JMemo, " & _
    " 		           JBillAmt, " & _
    " 		           JGridType = 0, " & _
    " 		           JWithdrawID = 0, " & _
    " 		           JSupclientID = 0, " & _
    " 		           JSaleType = 1 " & _
    " 		    FROM   TSaveCardSaleBill " & _
    " 		           LEFT OUTER JOIN (select JDeptID,max(JID) as JID from TStock group by JDeptID) as tstock " & _
    " 		                ON  TStock.JDeptID = TSaveCardSaleBill.JDeptID  " & _
    " " & _
    " 		    UNION ALL   " & _
    "  " & _
    " 		    SELECT TSaveBill.JID, " & _
    " 		           JBIllDate, " & _
    " 		           JSequenceID = JBillCode, " & _
    " 		           TStock.JID AS JStockID, " & _
    " 		           JMachineID = 0, " & _
    " 		           JInputrID, " & _
    " 		           JCustomID = 0, " & _
    " 		           JHandleID, " & _
    " 		           JTeamCode = '', " & _
    " 		           (1 -JDiscRate) AS JCommissionRate, " & _
    " 		           Jmemo, " & _
    " 		           JBillAmt, " & _
    " 		           JGridType = 0, " & _
    " 		           JWithdrawID = 0, " & _
    " 		           JSupclientID = 0, " & _
    " 		           JSaleType = 2 " & _
    " 		    FROM   TSaveBill " & _
    " 		           LEFT OUTER JOIN (select JDeptID,max(JID) as JID from TStock group by JDeptID) as tstock " & _
    " 		                ON  TStock.JDeptID = TSaveBill.JDeptID " & _
    " 		) TPosBillGather " & _
    " 		LEFT OUTER JOIN TStock " & _
    " 		     ON  TPosBillGather.JStockID = TStock.JID " & _
    " 		LEFT OUTER JOIN TDepartment " & _
    " 		     ON  TStock.JDeptID = TDepartment.JID " & _
    " 		LEFT OUTER JOIN TUser " & _
    " 		     ON  TPosBillGather.JInputrID = TUser.JID " & _
    " 		LEFT OUTER JOIN TMemberCard " & _
    " 		     ON  TPosBillGather.JCustomID = TMemberCard.JID " & _
    " 		LEFT OUTER JOIN TEmployee " & _
    " 		     ON  TEmployee.JID = TPosBillGather.JHandleID " & _
    " "
        PRunTransCmd(sCmd)

        '61817单据商品销售汇总统计表（按款）  
        sCmd = "ALTER PROC CCountColorSizeFor61817( " & _
    " @iGroupID INT = 1, " & _
    " @sCon VARCHAR(1000) = ' where JDeptID=1' " & _
    ") " & _
    " AS " & _
    "  " & _
    " DECLARE @AddFields  VARCHAR(5000) " & _
    " DECLARE @sql        VARCHAR(5000) " & _
    " SET @AddFields = '' " & _
    " SET NOCOUNT ON " & _
    " SELECT * INTO #Tmp61817 " & _
    " FROM   ( " & _
    "            SELECT Tmp61817Status.JID, " & _
    "                   Tmp61817Status.JBillDate, " & _
    "                   Tmp61817Status.JBillCode, " & _
    "                   Tmp61817Status.JBillType, " & _
    "                   Tmp61817Status.JDeptID, " & _
    "                   Tmp61817Status.JStockID, " & _
    "                   Tmp61817Status.JSecondDeptID, " & _
    "                   Tmp61817Status.JMoveInStockID, " & _
    "                   TGoods.JClassID, " & _
    "                   Tmp61817Status.JGoodsID, " & _
    "                   TGoods.JGoodsCode, " & _
    "                   TGoods.JGoodsName, " & _
    "                   TGoods.JModel, " & _
    "                   TGoods.JUnit, " & _
    "                   Tmp61817Status.JAuxAttID1, " & _
    "                   JAuxAttCode1 = ISNULL(TGoodsAuxAtt1.JClassCode, ''), " & _
    "                   JAuxAttName1 = ISNULL(TGoodsAuxAtt1.JClassName, ''), " & _
    "                   Tmp61817Status.JAuxAttID2, " & _
    "                   JAuxAttCode2 = ISNULL(TGoodsAuxAtt2.JClassCode, ''), " & _
    "                   JAuxAttName2 = ISNULL(TGoodsAuxAtt2.JClassName, ''), " & _
    "                   TGoods.JSeasonID, " & _
    "                   JSeasonName = ISNULL(TClothingSeason.JClassName, ''), " & _
    "                   TGoods.JBrandID, " & _
    "                   JBrandCode = ISNULL(TBrand.JClassCode, ''), " & _
    "                   JBrandName = ISNULL(TBrand.JClassName, ''), " & _
    "                   TGoods.JSex, " & _
    "                   JGridQty = CASE  " & _
    "                                   WHEN Tmp61817Status.JAuxQty = 0 THEN Tmp61817Status.JGridQty " & _
    "                                   ELSE Tmp61817Status.JAuxQty " & _
    "                              END, " & _
    "                   JGridAmt = ROUND( " & _
    "                       CASE  " & _
    "                            WHEN Tmp61817Status.JAuxQty = 0 THEN Tmp61817Status.JGridQty * ISNULL(VSaleCostPrice.JCostPrice, 0) " & _
    "                            ELSE Tmp61817Status.JAuxQty * ISNULL(VSaleCostPrice.JCostPrice, 0) " & _
    "                       END, " & _
    "                       2 " & _
    "                   ), " & _
    "                   Tmp61817Status.JHandleID, " & _
    "                   JHandleName = ISNULL(TEmployee.JEmpName, ''), " & _
    "                   Tmp61817Status.JMemo " & _
    "            FROM   ( " & _
    "                       SELECT b.JID, " & _
    "                              JGridID = g.JID, " & _
    "                              b.JBillDate, " & _
    "                              b.JBillCode, " & _
    "                              b.JBillType, " & _
    "                              b.JDeptID, " & _
    "                              b.JSecondDeptID, " & _
    "                              b.JStockID, " & _
    "                              b.JMoveInStockID, " & _
    "                              b.JHandleID, " & _
    "                              b.JSupClientID, " & _
    "                              g.JGoodsID, " & _
    "                              JAuxAttID1 = ISNULL(x.JAuxAttID1, 0), " & _
    "                              JAuxAttID2 = ISNULL(x.JAuxAttID2, 0), " & _
    "                              g.JGridQty, " & _
    "                              JAuxQty = ISNULL(x.JAuxQty, 0), " & _
    "                              g.JGridPrice, " & _
    "                              g.JGridAmt, " & _
    "                              JMemo = b.JMemo + SPACE(1) + g.JMemo " & _
    "                       FROM   TStockIOBill b " & _
    "                              LEFT OUTER JOIN TStockIOGrid g " & _
    "                                   ON  b.JID = g.JBillID " & _
    "                              LEFT OUTER JOIN TStockIOGridAux x " & _
    "                                   ON  x.JBillID = g.JBillID " & _
    "                                   AND x.JGoodsID = g.JGoodsID " & _
    "                       WHERE  b.JUseID >= 0 " & _
    "                              AND b.JBillType IN (1205) " & _
    "                   ) AS Tmp61817Status " & _
    "                   LEFT OUTER JOIN TGoods " & _
    "                        ON  TGoods.JID = Tmp61817Status.JGoodsID " & _
    "                   LEFT OUTER JOIN TBrand " & _
    "                        ON  TGoods.JBrandID = TBrand.JID " & _
    "                   LEFT OUTER JOIN TEmployee " & _
    "                        ON  TEmployee.JID = Tmp61817Status.JHandleID " & _
    "                   LEFT OUTER JOIN TClothingSeason " & _
    "                        ON  TClothingSeason.JID = TGoods.JSeasonID " & _
    "                   LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1 " & _
    "                        ON  TGoodsAuxAtt1.JID = Tmp61817Status.JAuxAttID1 " & _
    "                   LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2 " & _
    "                        ON  TGoodsAuxAtt2.JID = Tmp61817Status.JAuxAttID2 " & _
    "                   LEFT OUTER JOIN VSaleCostPrice " & _
    "                        ON  VSaleCostPrice.JYear = YEAR(Tmp61817Status.JBillDate) " & _
    "                        AND VSaleCostPrice.JMonth = MONTH(Tmp61817Status.JBillDate) " & _
    "                        AND VSaleCostPrice.JDeptID = Tmp61817Status.JDeptID " & _
    "                        AND VSaleCostPrice.JGoodsID = Tmp61817Status.JGoodsID " & _
    "        ) AS a " & _
    " DECLARE @JID VARCHAR(60) " & _
    " SET @sql =  " & _
    "     'declare TSize_Cursor Cursor " & _
    " for " & _
    " select JAuxAttID2 from #Tmp61817 " & _
    " left outer join TGoodsAuxAtt " & _
    " on TGoodsAuxAtt.JID=#Tmp61817.JAuxAttID2 '  + @sCon + ' and JAuxAttID2>0 group by JAuxAttID2,JAttOrderID " & _
    " order by TGoodsAuxAtt.JAttOrderID ' " & _
    " EXEC (@sql) " & _
    " OPEN TSize_Cursor " & _
    " FETCH NEXT FROM TSize_Cursor " & _
    " INTO @JID " & _
    " WHILE @@fetch_status = 0 " & _
    " BEGIN " & _
    "     SET @AddFields = @AddFields + ',JGridQty_' + @JID +  " & _
    "         '=sum(case when JAuxAttID2=' + @JID + ' then JGridQty else 0 end)' " & _
    "     FETCH NEXT FROM TSize_Cursor INTO @JID " & _
    " END " & _
    " CLOSE TSize_Cursor " & _
    " DEALLOCATE TSize_Cursor " & _
    " IF @iGroupID = 1 " & _
    " BEGIN " & _
    "     SET @sql =  " & _
    "         'select JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1, " & _
    " sum(JGridQty) as JGridQty,sum(JGridAmt) as JGridAmt' " & _
    "    +  @AddFields + ' from #Tmp61817 ' + @sCon + ' " & _
    " group by JGoodsID,JGoodsCode, " & _
    " JGoodsName,JModel,JUnit,JAuxAttName1' " & _
    "     EXEC (@sql) " & _
    " END " & _
    " IF @iGroupID = 2 " & _
    " BEGIN " & _
    "     SET @sql =  " & _
    "         'select JSeasonName,JGoodsID,JGoodsCode, " & _
    " JGoodsName,JModel,JUnit,JAuxAttName1,sum(JGridQty) as JGridQty,sum(JGridAmt) as JGridAmt' " & _
    "    +  @AddFields + ' from #Tmp61817 ' + @sCon + ' " & _
    " group by JSeasonName ,JGoodsID,JGoodsCode, " & _
    " JGoodsName,JModel,JUnit,JAuxAttName1' " & _
    "     EXEC (@sql) " & _
    " END "
        PRunTransCmd(sCmd)

        sCmd = " update tsystempara " & _
   " set JParatext=JParaTextold,jpara=JParaold " & _
   " from tsystempara " & _
   "   left outer join (select JIDold=41049,JParaTextold=JParaText,JParaold=JPara from tSystemPara where jid=41031) t on JIDold=jid " & _
   " where jid=41049 " & _
   " update tsystempara " & _
   " set JParatext=JParaTextold,jpara=JParaold " & _
   " from tsystempara " & _
   "   left outer join (select JIDold=41050,JParaTextold=JParaText,JParaold=JPara from tSystemPara     where jid=41032) t " & _
   "  on JIDold=jid " & _
   " where jid=41050"
        PRunTransCmd(sCmd)


        sCmd = " " & _
 "  alter proc CSaleDayReport(@iBillDate int,@iDeptID int,@iStockID int,@sGoodsClass varchar(8000),@iGoodsID int) " & _
 "           as " & _
 "           set nocount on " & _
 "   declare @iBeginPreBillDate int  " & _
 "   declare @iEndPreBillDate int  " & _
 "   set @iBeginPreBillDate=0  " & _
 "   set @iEndPreBillDate =0  " & _
 "   if day(convert(varchar(10),@iBillDate))<>1  " & _
 "   begin  " & _
 "   set @iBeginPreBillDate= Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1  " & _
 "   set @iEndPreBillDate=year(dateadd(day,-1,convert(varchar(10),@iBillDate)))*10000 + month(dateadd(day,-1,convert(varchar(10),@iBillDate)))*100 +day(dateadd(day,-1,convert(varchar(10),@iBillDate)))     " & _
 "   end  " & _
 " " & _
 "           create table #tmpTStock(JID int)  " & _
 "           if (@iStockID=0)  " & _
 "               begin  " & _
 "                  insert into #tmpTStock select JID from tstock where JDeptID=@iDeptID  " & _
 "               end  " & _
 "             else  " & _
 "               begin  " & _
 "                insert into #tmpTStock select JID from tstock where JID=@iStockID  " & _
 "               end  " & _
 " " & _
 "           select JGoodsID,JOpenQty=sum(JOpenQty) into #tmpCurStockQty from tstockacc where 1=0 group by JGoodsID  " & _
 "           create table #tmpTGoods(JID int)  " & _
 "           create table #tmpTBasicSort(JID int)  " & _
 "           if (@sGoodsClass='0')  " & _
 "               begin  " & _
 "                 insert into #tmpTBasicSort select JID  " & _
 "             from  " & _
 "             (  " & _
 "             select 0 as JID  " & _
 "             union all  " & _
 "             select JID from TBasicSort  " & _
 "                where jfunctionid=30600  " & _
 "             ) as cc  " & _
 "               end  " & _
 "             else  " & _
 "               begin  " & _
 "              exec(' insert into #tmpTBasicSort select JID from TBasicSort  ' + @sGoodsClass )    " & _
 "               end  " & _
 " " & _
 "           if (@iGoodsID=0)  " & _
 "               begin  " & _
 "                  insert into #tmpTGoods select JID from TGoods where  JClassID in (select JID from #tmpTBasicSort )  " & _
 "               end  " & _
 "             else  " & _
 "               begin  " & _
 "                insert into #tmpTGoods select JID from TGoods where JID=@iGoodsID and JClassID in (select JID from #tmpTBasicSort )  " & _
 "               end  " & _
 "           declare @iCurYear int  " & _
 "           declare @iCurMonth int  " & _
 "           select @iCurYear=JPara from tsystempara where JID=41006  " & _
 "           select @iCurMonth=JPara from tsystempara where JID=41007  " & _
 "           if (year(convert(varchar(10),@iBillDate))=@iCurYear and month(convert(varchar(10),@iBillDate))=@iCurMonth)    " & _
 "              begin  " & _
 "               insert into #tmpCurStockQty select JGoodsID,JOpenQty=sum(JOpenQty) from tstockacc where JDeptID=@iDeptID and JStockID in (select JID from #tmpTStock)  " & _
 "               group by JGoodsID  " & _
 "              end  " & _
 "             else  " & _
 "              begin  " & _
 "               insert into #tmpCurStockQty select JGoodsID,JOpenQty=sum(JOpenQty)   " & _
 "                from tstockacchist  " & _
 "                where JDeptID=@iDeptID and JStockID in (select JID from #tmpTStock)  " & _
 "                       and JYear=year(convert(varchar(10),@iBillDate)) and JMonth=month(convert(varchar(10),@iBillDate))  " & _
 "               group by JGoodsID  " & _
 "              end  " & _
 " " & _
 "           select JGoodsID,JHappenQty=Sum(JOpenQty) into #TCurStockQty  " & _
 "           from   " & _
 "           (  " & _
 "           select JGoodsID, JOpenQty=sum(JCurrentInQty)-sum(JCurrentOutQty) from VGoodsIOSList   " & _
 "           where JDeptID=@iDeptID and JStockID in (select JID from #tmpTStock)   " & _
 "              and   Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)   " & _
 "                   between  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+1   " & _
 "                   and  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate))  " & _
 "           group by JGoodsID  " & _
 "           union all  " & _
 "           select JGoodsID, JOpenQty from #tmpCurStockQty  " & _
 "           ) as aa group by JGoodsID  " & _
 " " & _
 "           select JGoodsID,JHappenQty=Sum(JOpenQty) into #TPreStockQty  " & _
 "           from   " & _
 "           (  " & _
 "           select JGoodsID, JOpenQty=-(sum(JCurrentInQty)-sum(JCurrentOutQty)) from VGoodsIOSList   " & _
 "           where JDeptID=@iDeptID and JStockID in (select JID from #tmpTStock)   " & _
 "              and   Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)   " & _
 "                   between  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate))    " & _
 "                   and  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate))  " & _
 "           group by JGoodsID  " & _
 "           union all  " & _
 "           select JGoodsID,JHappenQty from #TCurStockQty  " & _
 "           ) as bb  group by JGoodsID  " & _
 " " & _
 "           select tgoods.JID,tbasicsort.JID as JClassID,tbasicsort.JClassName as JGoodsClass,JGoodsCode,JGoodsName,  " & _
 "           JPreStockQty=isnull(l.JHappenQty,0),  " & _
 "           JInCostQty=isnull(a.JGridQty,0),JInCostAmt=isnull(a.JGridAmt,0),JChangeAmt=isnull(a.JSharedfeeAmt,0),  " & _
 "           JChangePrice=isnull(a.JChangePrice,0),JSaleQty=isnull(b.JGridQty,0),  " & _
 "           JSaleAmt=isnull(b.JGridAmt,0),JSalePrice=isnull(b.JGridPrice,0), JDayQty=isnull(c.JGridQty,0),JMonthQty =isnull(d.JGridQty,0),  " & _
 "           JPandLQty=isnull(e.JGridQty,0),JPandLTotalQty=isnull(f.JGridQty,0),  " & _
 "           JCurStockQty=isnull(k.JHappenQty,0),  " & _
 "           JPandLAmt=isnull(m.JGridAmt,0)-isnull(a.JGridAmt,0)-isnull(a.JSharedfeeAmt,0),  " & _
 "           JPrePandLAmt=isnull(h.JGridAmt,0)-isnull(g.JGridAmt,0)-isnull(g.JSharedfeeAmt,0),  " & _
 "           JMonthPandLAmt=isnull(j.JGridAmt,0)-isnull(i.JGridAmt,0)-isnull(i.JSharedfeeAmt,0)  " & _
 "           from tgoods  " & _
 "           left outer join tbasicsort on tbasicsort.JID=tgoods.JClassID  " & _
 "           left outer join   " & _
 "           (  " & _
 "           select JGoodsID,JGridQty=isnull(sum(JGridQty),0),JGridAmt=isnull(sum(JGridAmt),0),JSharedfeeAmt=isnull(sum(JSharedfeeAmt),0),  " & _
 "           JChangePrice=case isnull(sum(JGridQty),0) when 0 then 0 else (isnull(sum(JGridAmt),0)+isnull(sum(JSharedfeeAmt),0))/isnull(sum(JGridQty),0) end  " & _
 "           from tstockiogrid   " & _
 "           where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType in (1101,1299)   " & _
 "                        and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate and JDeptID=@iDeptID   " & _
 "                        and JStockID in (select JID from #tmpTStock) )  " & _
 "           group by JGoodsID  " & _
 "           ) as a on a.JGoodsID=tgoods.JID  " & _
 "           left outer join   " & _
 "           (  " & _
 "           select JGoodsID,JGridQty=isnull(sum(JGridQty),0),JGridAmt=isnull(sum(JGridAmt),0),  " & _
 "           JGridPrice=case isnull(sum(JGridQty),0) when 0 then 0 else isnull(sum(JGridAmt),0)/isnull(sum(JGridQty),0) end  " & _
 "           from tstockiogrid   " & _
 "           where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType in (1201,1199)  " & _
 "                        and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate  and JDeptID=@iDeptID    " & _
 "                        and JStockID in (select JID from #tmpTStock))              " & _
 "           group by JGoodsID  " & _
 "           ) as b on b.JGoodsID=tgoods.JID  " & _
 "           left outer join   " & _
 "           (  " & _
 "           select JGoodsID,JGridQty=isnull(sum(JGridQty),0)  " & _
 "           from tstockiogrid   " & _
 "           where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1202   " & _
 "                        and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate  and JDeptID=@iDeptID    " & _
 "                        and JStockID in (select JID from #tmpTStock))  " & _
 "           group by JGoodsID  " & _
 "           ) as c on c.JGoodsID=tgoods.JID  " & _
 "           left outer join  " & _
 "           (  " & _
 "           select JGoodsID,JGridQty=isnull(sum(JGridQty),0)  " & _
 "           from tstockiogrid   " & _
 "           where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1202   " & _
 "                        and Year(JBillDate)*10000 +Month(JBillDate)*100 +Day(JBillDate)" & _
 " between Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1  " & _
 " and @iBillDate   " & _
 "                        and JDeptID=@iDeptID     " & _
 "                        and JStockID in (select JID from #tmpTStock))  " & _
 "           group by JGoodsID  " & _
 "           ) as d on d.JGoodsID=tgoods.JID  " & _
 "           left outer join   " & _
 "           (  " & _
 "           select JGoodsID,JGridQty=isnull(sum(case JBillType when 1104 then JGridQty else -JGridQty end),0)  " & _
 "           from tstockiogrid   " & _
 "           left outer join tstockiobill on tstockiobill.JID=tstockiogrid.JBillID  " & _
 "           where tstockiobill.JUseID>=0 and JBillType in(1104,1204)   " & _
 "                                          and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate  and JDeptID=@iDeptID    " & _
 "                                          and JStockID in (select JID from #tmpTStock)  " & _
 "           group by JGoodsID  " & _
 "           ) as e on e.JGoodsID=tgoods.JID  " & _
 "           left outer join   " & _
 "           (  " & _
 "           select JGoodsID,JGridQty=isnull(sum(case JBillType when 1104 then JGridQty else -JGridQty end),0)  " & _
 "           from tstockiogrid   " & _
 "           left outer join tstockiobill on tstockiobill.JID=tstockiogrid.JBillID  " & _
 "           where tstockiobill.JUseID>=0 and JBillType in(1104,1204)   " & _
 "                                          and  Year(JBillDate)*10000 +Month(JBillDate)*100 +Day(JBillDate)" & _
 " between Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1  " & _
 " and @iBillDate    " & _
 "                                          and JDeptID=@iDeptID   " & _
 "                                          and JStockID in (select JID from #tmpTStock)  " & _
 "           group by JGoodsID  " & _
 "           ) as f on f.JGoodsID=tgoods.JID  " & _
 "           left outer join  " & _
 "           (  " & _
 "           select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0),JSharedfeeAmt=isnull(sum(JSharedfeeAmt),0)  " & _
 "           from tstockiogrid   " & _
 "           where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType in (1101,1299)   " & _
 "                        and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate) between @iBeginPreBillDate and @iEndPreBillDate   " & _
 "                        and JDeptID=@iDeptID    " & _
 "            and JStockID in (select JID from #tmpTStock))  " & _
 "           group by JGoodsID  " & _
 "           ) as g on g.JGoodsID=tgoods.JID  " & _
 "           left outer join  " & _
 "           (  " & _
 "           select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0)  " & _
 "           from tstockiogrid   " & _
 "           where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1201    " & _
 "                        and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate) between @iBeginPreBillDate and @iEndPreBillDate   " & _
 "                        and JDeptID=@iDeptID    " & _
 "            and JStockID in (select JID from #tmpTStock))" & _
 "           group by JGoodsID  " & _
 "           ) as h on h.JGoodsID=tgoods.JID  " & _
 "           left outer join  " & _
 "           (  " & _
 "           select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0),JSharedfeeAmt=isnull(sum(JSharedfeeAmt),0)  " & _
 "           from tstockiogrid   " & _
 "           where JBillID in     " & _
 "           (select JID from tstockiobill where JUseID>=0 and JBillType in (1101,1299)   " & _
 "                        and Year(JBillDate)*10000 +Month(JBillDate)*100 +Day(JBillDate)" & _
 " between Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1  " & _
 " and @iBillDate   " & _
 "                        and JDeptID=@iDeptID   " & _
 "                        and JStockID in (select JID from #tmpTStock) )  " & _
 "           group by JGoodsID  " & _
 "           ) as i on i.JGoodsID=tgoods.JID  " & _
 "           left outer join  " & _
 "           (  " & _
 "           select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0)  " & _
 "           from tstockiogrid   " & _
 "           where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1201     " & _
 "                        and  Year(JBillDate)*10000 +Month(JBillDate)*100 +Day(JBillDate)" & _
 " between Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1  " & _
 " and @iBillDate    " & _
 "                        and JDeptID=@iDeptID     " & _
 "                        and JStockID in (select JID from #tmpTStock))  " & _
 "           group by JGoodsID  " & _
 "           ) as j on j.JGoodsID=tgoods.JID  " & _
 "           left outer join   " & _
 "           (  " & _
 "           select JGoodsID,JGridQty=isnull(sum(JGridQty),0),JGridAmt=isnull(sum(JGridAmt),0),  " & _
 "           JGridPrice=case isnull(sum(JGridQty),0) when 0 then 0 else isnull(sum(JGridAmt),0)/isnull(sum(JGridQty),0) end  " & _
 "           from tstockiogrid   " & _
 "           where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1201   " & _
 "                        and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate  and JDeptID=@iDeptID    " & _
 "                        and JStockID in (select JID from #tmpTStock))              " & _
 "           group by JGoodsID  " & _
 "           ) as m on m.JGoodsID=tgoods.JID  " & _
 "           left outer join   " & _
 "           #TCurStockQty as k on k.JGoodsID=tgoods.JID  " & _
 "           left outer join   " & _
 "           #TPreStockQty as l on l.JGoodsID=tgoods.JID  " & _
 "           where tgoods.JID in ( select JID from #tmpTGoods) " & _
 " 	and (isnull(a.JGridQty,0) <>0 " & _
 " 	or isnull(b.JGridQty,0)<>0 " & _
 " 	or isnull(k.JHappenQty,0)<>0 " & _
 " 	or isnull(m.JGridAmt,0)-isnull(a.JGridAmt,0)-isnull(a.JSharedfeeAmt,0)<>0 " & _
 " 	or isnull(h.JGridAmt,0)-isnull(g.JGridAmt,0)-isnull(g.JSharedfeeAmt,0)<>0 " & _
 " 	or isnull(j.JGridAmt,0)-isnull(i.JGridAmt,0)-isnull(i.JSharedfeeAmt,0)<>0 " & _
 " 	) " & _
 "           order by tgoods.JClassID,tgoods.JGoodsCode " & _
 " "
        PRunTransCmd(sCmd)
        sCmd = " alter View VGoodsForPos " & _
       "  As select   " & _
       "           TGoods.JID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,  " & _
       "           TGoods.JMainProductsMark, TGoods.JPlace,  " & _
       "           JBrandName = case TGoods.JBrandID when 0 then '' else TBrand.JClassName end , " & _
       "           " & _
       "           TGoods.JClassID, " & _
       "           JPriceAttID=isnull(TBasicsort.JPriceAttID,0), " & _
       "           TGoods.JBarCode,TGoods.JPYCode,TGoods.JPointSalePrice,TGoods.JSale3Price,TGoods.JSale4Price,TGoods.JSale5Price,  " & _
       "           TGoods.JSale6Price, " & _
       "           TGoods.JWholesaleprice,TGoods.JRefCostPrice,TGoods.JNoUse,   " & _
       "         TGoods.JAuxClassID1,TGoods.JAuxClassID2,TGoods.JUseAuxID,TGoods.JTaxRate, " & _
       "         TGoods.JChangePrice,TGoods.JRetailDiscRate,    TGoods.JShareUse " & _
       "   From TGoods   " & _
       "     LEFT OUTER JOIN TBasicsort on TGoods.JClassID = TBasicsort.JID " & _
       "   LEFT OUTER JOIN TBrand ON TGoods.JBrandID = TBrand.JID " & _
       " "
        PRunTransCmd(sCmd)
        sCmd = "CREATE TABLE TNetOrderGrid(" & _
          " JID int IDENTITY(1,1),  " & _
           " JBillDate smalldatetime,JFunctionID int default 0, JCustomID int default 0,JGoodsID int default 0,JGridQty decimal(18,6) default 0,JGridPrice decimal(18,6) default 0,JDisRate decimal(18,6) default 0," & _
           "JGridAmt decimal(18,4) default 0,JMemo varchar(200) default '',JPosID				int default 0," & _
           "	JConsigneeName 		varchar(60) default ''," & _
           "	JConsigneeAddress 	varchar(60) default ''," & _
           "	JCustomBillCode		varchar(20)	default ''," & _
           "	JDeliveryDaten		smalldatetime	default''," & _
           "	JIsBill				int	default 0,  " & _
           " JChkrID				int	default 0	PRIMARY KEY(JID))"
        PRunTransCmd(sCmd)
        sCmd = "ALTER TABLE TmemberCard ADD JConsigneeName varchar(60) DEFAULT '' " & _
           "ALTER TABLE TmemberCard ADD JConsigneeAddress varchar(60) DEFAULT '' " & _
"ALTER TABLE TmemberCard ADD JConsigneeTele varchar(60) DEFAULT '' " & _
"ALTER TABLE TUser ADD JConsigneeName varchar(60) DEFAULT '' " & _
"ALTER TABLE TUser ADD JConsigneeAddress varchar(60) DEFAULT '' " & _
"ALTER TABLE TUser ADD JConsigneePost varchar(60) DEFAULT '' " & _
"ALTER TABLE TUser ADD JConsigneeTele varchar(60) DEFAULT '' " & _
"ALTER TABLE TUser ADD JConsigneePhone varchar(60) DEFAULT '' " & _
"ALTER TABLE TPosBill ADD JNetOrderCode varchar(60) DEFAULT '' "
        PRunTransCmd(sCmd)
        sCmd = "update TmemberCard set JConsigneeName='' " & _
           "update TmemberCard set JConsigneeAddress='' " & _
           "update TmemberCard set JConsigneeTele='' " & _
           "update TUser set JConsigneeName='' " & _
           "update TUser set JConsigneeAddress='' " & _
           "update TUser set JConsigneePost='' " & _
           "update TUser set JConsigneeTele='' " & _
           "update TUser set JConsigneePhone='' " & _
           "update TPosBill set JNetOrderCode='' "
        PRunTransCmd(sCmd)

        sCmd = "CREATE VIEW VNetOrderGrid" & _
" as" & _
" SELECT     0 AS JChked, TMemberCard.JEmpName, TGoods.JGoodsCode, TGoods.JGoodsName, TGoods.JID AS JGoodsID," & _
" TGoods.JBarCode, TGoods.JModel, TGoods.JUnit, TGoods.JPointSalePrice, TNetOrderGrid.JGridAmt, TNetOrderGrid.JGridQty," & _
" TGoods.JPlace, TNetOrderGrid.JCustomBillCode, TGoods.JRetailDiscRate, TMemberCard.JID AS JCardID," & _
" TNetOrderGrid.JBillDate, TNetOrderGrid.JGridPrice, TMemberCard.JEmpCode" & _
" FROM         TNetOrderGrid LEFT OUTER JOIN" & _
"               TGoods ON TGoods.JID = TNetOrderGrid.JGoodsID LEFT OUTER JOIN" & _
"               TMemberCard ON TMemberCard.JID = TNetOrderGrid.JCustomID" & _
" WHERE     (TNetOrderGrid.JPosID = 1) AND (TNetOrderGrid.JIsBill = 0) AND (TNetOrderGrid.JChkrID <> 0) "
        PRunTransCmd(sCmd)
    End Sub

End Class
