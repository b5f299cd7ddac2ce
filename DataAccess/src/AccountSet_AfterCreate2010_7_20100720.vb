Option Strict Off
Option Explicit On

Imports System.IO
Partial Public Class AccountSet
    Private Sub PAfterCreate2010_7_20100720()
        Dim sSql As String
        Dim tmpDs As DataSet, tmpDsBarCode As DataSet
        Dim tmpDr As DataRow
        Dim bSupper As Boolean

        sSql = "ALTER VIEW VFixAssetDecrease " & _
                "AS   " & _
                "SELECT TFixAssetDecrease.JID, " & _
                "       TFixAssetDecrease.JDeptID, " & _
                "       TDepartment.JClassName  AS JDeptName, " & _
                "       TFixAssetDecrease.JFixAssetID, " & _
                "       TFixAsset.JAssetName AS JFixAssetName, " & _
                "       TFixAssetDecrease.JBillDate, " & _
                "       TFixAssetDecrease.JDecreaseID, " & _
                "       TFixAssetClass.JClassName AS JDecreaseName, " & _
                "       TFixAssetDecrease.JOldOpenAmt, " & _
                "       TFixAssetDecrease.JOldDepreciationAmt, " & _
                "       TFixAssetDecrease.JReceiveAmt, " & _
                "       TFixAssetDecrease.JExpensesAmt, " & _
                "       TFixAssetDecrease.JChangeReason, " & _
                "       TFixAssetDecrease.JInputrID, " & _
                "       TUser.JUserName, " & _
                "       TFixAssetDecrease.JUseID, " & _
                "       CASE  " & _
                "			WHEN TFixAssetDecrease.JUseID >= 0 THEN '正常' " & _
                "			WHEN TFixAssetDecrease.JUseID = -1 THEN '作废' " & _
                "       END AS JUse, " & _
                "       TFixAssetDecrease.JAccJID " & _
                "FROM   TFixAssetDecrease " & _
                "	LEFT OUTER JOIN TUser " & _
                "	     ON  TFixAssetDecrease.JInputrID = TUser.JID " & _
                "	LEFT OUTER JOIN TDepartment " & _
                "	     ON  TFixAssetDecrease.JDeptID = TDepartment.JID " & _
                "	LEFT OUTER JOIN TFixAssetClass " & _
                "	     ON  TFixAssetDecrease.JDecreaseID = TFixAssetClass.JID " & _
                "	LEFT OUTER JOIN TFixAsset " & _
                "	     ON  TFixAssetDecrease.JFixAssetID = TFixAsset.JID"
        PRunTransCmd(sSql)


        sSql = "if exists(select * from sysobjects where name = 'CFixAssetAccountAcc') drop proc CFixAssetAccountAcc"
        PRunTransCmd(sSql)

        sSql = "create PROC CFixAssetAccountAcc " & _
            "            @BeginYM INT, " & _
            "            @EndYM INT  " & _
            "AS   " & _
            "   " & _
            "SELECT JYear, " & _
            "       JMonth, " & _
            "       JDeptID, " & _
            "       JFixAssetID, " & _
            "       JFixAssetOpenAmt, " & _
            "       JFixAssetCurrentInAmt, " & _
            "       JFixAssetCurrentOutAmt, " & _
            "       JFixAssetEndAmt, " & _
            "       JDeprecOpenAmt, " & _
            "       JDeprecCurrentInAmt, " & _
            "       JDeprecCurrentOutAmt, " & _
            "       JDeprecEndAmt, " & _
            "       JMonthDeprecRate, " & _
            "       JMonthDeprecAmt " & _
            "FROM   TFixAssetAccHist " & _
            "WHERE  (JYear * 100 + JMonth)     >= @BeginYM " & _
            "       AND (JYear * 100 + JMonth) <= @EndYM " & _
            "UNION ALL " & _
               " " & _
            "SELECT JYear, " & _
            "       JMonth, " & _
            "       aa.JDeptID, " & _
            "       JFixAssetID, " & _
            "       JFixAssetOpenAmt       = SUM(JFixAssetOpenAmt), " & _
            "       JFixAssetCurrentInAmt  = SUM(JFixAssetCurrentInAmt), " & _
            "       JFixAssetCurrentOutAmt = SUM(JFixAssetCurrentOutAmt), " & _
            "       JFixAssetEndAmt        = SUM(JFixAssetEndAmt), " & _
            "       JDeprecOpenAmt         = SUM(JDeprecOpenAmt), " & _
            "       JDeprecCurrentInAmt    = SUM(JDeprecCurrentInAmt), " & _
            "       JDeprecCurrentOutAmt   = SUM(JDeprecCurrentOutAmt), " & _
            "       JDeprecEndAmt          = SUM(JDeprecEndAmt), " & _
            "       JMonthDeprecRate, " & _
            "       JMonthDeprecAmt " & _
            "FROM   ( " & _
              "           SELECT JYear, " & _
            "                  JMonth, " & _
            "                  JDeptID, " & _
            "                  JFixAssetID, " & _
            "                  JFixAssetOpenAmt, " & _
            "                  JFixAssetCurrentInAmt = 0.0, " & _
            "                  JFixAssetCurrentOutAmt = 0.0, " & _
            "                  JFixAssetEndAmt = 0.0, " & _
            "                  JDeprecOpenAmt, " & _
            "                  JDeprecCurrentInAmt = 0.0, " & _
            "                  JDeprecCurrentOutAmt = 0.0, " & _
            "                  JDeprecEndAmt = 0.0 " & _
            "           FROM   TFixAssetAcc " & _
            "           WHERE  (JYear * 100 + JMonth)     >= @BeginYM " & _
            "                  AND (JYear * 100 + JMonth) <= @EndYM " & _
            "           UNION ALL  " & _
            "           SELECT JYear                  = YEAR(JInAccDate), " & _
            "                  JMonth                 = MONTH(JInAccDate), " & _
            "                  JDeptID, " & _
            "                  JFixAssetID            = JID, " & _
            "                  JFixAssetOpenAmt       = 0.0, " & _
            "                  JFixAssetCurrentInAmt  = JOpenAmt, " & _
            "                  JFixAssetCurrentOutAmt = 0.0, " & _
            "                  JFixAssetEndAmt        = 0.0, " & _
            "                  JDeprecOpenAmt         = 0.0, " & _
            "                  JDeprecCurrentInAmt    = JDepreciationAmt, " & _
            "                  JDeprecCurrentOutAmt   = 0.0, " & _
            "                  JDeprecEndAmt          = 0.0 " & _
            "           FROM   TFixAsset " & _
            "           WHERE  JAddType       = 1 " & _
            "                  AND JIsCleanup = 0 " & _
            "                  AND (YEAR(JInAccDate) * 100 + MONTH(JInAccDate)) >= @BeginYM " & _
            "                  AND (YEAR(JInAccDate) * 100 + MONTH(JInAccDate)) <= @EndYM " & _
            "           UNION ALL " & _
            "           SELECT JYear                  = YEAR(JBillDate), " & _
            "                  JMonth                 = MONTH(JBillDate), " & _
            "                  JDeptID, " & _
            "                  JFixAssetID, " & _
            "                  JFixAssetOpenAmt       = 0.0, " & _
            "                  JFixAssetCurrentInAmt  = CASE JChangeType " & _
            "                                                WHEN 0 THEN JNewOpenAmt - JOldOpenAmt " & _
            "                                                ELSE 0.0 " & _
            "                                           END, " & _
            "                  JFixAssetCurrentOutAmt = 0.0, " & _
            "                  JFixAssetEndAmt        = 0.0, " & _
            "                  JDeprecOpenAmt         = 0.0, " & _
            "                  JDeprecCurrentInAmt    = CASE JChangeType " & _
            "                                                WHEN 3 THEN JNewDepreciationAmt - JOldDepreciationAmt " & _
            "                                                ELSE 0.0 " & _
            "                                           END, " & _
            "                  JDeprecCurrentOutAmt   = 0.0, " & _
            "                  JDeprecEndAmt          = 0.0 " & _
            "           FROM   TFixAssetChangeBill " & _
            "           WHERE  JChangeType                                    IN (0, 3) " & _
            "                  AND JUseID                                     >= 0 " & _
            "                  AND (YEAR(JBillDate) * 100 + MONTH(JBillDate)) >= @BeginYM " & _
            "                  AND (YEAR(JBillDate) * 100 + MONTH(JBillDate)) <= @EndYM " & _
            "           UNION ALL " & _
            "           SELECT JYear, " & _
            "                  JMonth, " & _
            "                  JDeptID, " & _
            "                  JFixAssetID, " & _
            "                  JFixAssetOpenAmt       = 0.0, " & _
            "                  JFixAssetCurrentInAmt  = 0.0, " & _
            "                  JFixAssetCurrentOutAmt = 0.0, " & _
            "                  JFixAssetEndAmt        = 0.0, " & _
            "                  JDeprecOpenAmt         = 0.0, " & _
            "                  JDeprecCurrentInAmt    = JDepreciationAmt, " & _
            "                  JDeprecCurrentOutAmt   = 0.0, " & _
            "                  JDeprecEndAmt          = 0.0 " & _
            "           FROM   ( " & _
            "                      SELECT JYear, " & _
            "                             JMonth, " & _
            "                             JDeptID, " & _
            "                             JFixAssetID, " & _
            "                             JDepreciationAmt = SUM(JDepreciationAmt) " & _
            "                      FROM   TDepreciation " & _
            "                      WHERE  (JYear * 100 + JMonth)     >= @BeginYM " & _
            "                             AND (JYear * 100 + JMonth) <= @EndYM " & _
            "                      GROUP BY " & _
            "                             JYear, " & _
            "                             JMonth, " & _
            "                             JDeptID, " & _
            "                             JFixAssetID " & _
            "                  ) AS a " & _
            "           UNION ALL " & _
            "           SELECT JYear                  = YEAR(JBillDate), " & _
            "                  JMonth                 = MONTH(JBillDate), " & _
            "                  JDeptID, " & _
            "                  JFixAssetID, " & _
            "                  JFixAssetOpenAmt       = 0, " & _
            "                  JFixAssetCurrentInAmt  = 0, " & _
            "                  JFixAssetCurrentOutAmt = JOldOpenAmt, " & _
            "                  JFixAssetEndAmt        = 0, " & _
            "                  JDeprecOpenAmt         = 0, " & _
            "                  JDeprecCurrentInAmt    = 0, " & _
            "                  JDeprecCurrentOutAmt   = JOldDepreciationAmt, " & _
            "                  JDeprecEndAmt          = 0 " & _
            "           FROM   TFixAssetDecrease " & _
            "           WHERE  (YEAR(JBillDate) * 100 + MONTH(JBillDate))     >= @BeginYM " & _
            "                  AND (YEAR(JBillDate) * 100 + MONTH(JBillDate)) <= @EndYM " & _
            "                  AND JUseID >= 0 " & _
            "       ) AS aa " & _
            "       LEFT OUTER JOIN TFixAsset  " & _
            "            ON  TFixAsset.JID = aa.JFixAssetID " & _
            "GROUP BY " & _
            "       JYear, " & _
            "       JMonth, " & _
            "       aa.JDeptID, " & _
            "       JFixAssetID, " & _
            "       JMonthDeprecRate, " & _
            "       JMonthDeprecAmt "
        PRunTransCmd(sSql)


        sSql = "if exists(select * from sysobjects where name = 'VFixAsset') drop view VFixAsset"
        PRunTransCmd(sSql)

        sSql = "CREATE VIEW VFixAsset " & _
            "AS   " & _
            "SELECT TFixAsset.JID, " & _
            "       TFixAsset.JCardCode, " & _
            "       TFixAsset.JAssetCode, " & _
            "       TFixAsset.JBarCode, " & _
            "       TFixAsset.JAssetName, " & _
            "       TFixAsset.JModel, " & _
            "       TFixAsset.JDeptID, " & _
            "       TDepartment.JClassName  AS JFixAssetDeptName, " & _
            "       TFixAsset.JFixClassID, " & _
            "       TFixAssetClass_2.JClassName AS JFixAssetClassName, " & _
            "       TFixAsset.JProductPlace, " & _
            "       TFixAsset.JFixAccID, " & _
            "       TAccount.JAccName AS JFixAccName, " & _
            "       TFixAsset.JDepreciationAccID, " & _
            "       TAccount_1.JAccName AS JDepreciationAccName, " & _
            "       TFixAsset.JliquidateAccID, " & _
            "       TAccount_2.JAccName AS JliquidateAccName, " & _
            "       TFixAsset.JManufacturer, " & _
            "       TFixAsset.JAddID, " & _
            "       TFixAssetClass_1.JClassName AS JAddName, " & _
            "       TFixAsset.JUseStateID, " & _
            "       TFixAssetClass.JClassName AS JUseStateName, " & _
            "       TFixAsset.JDepositary, " & _
            "       TFixAsset.JDepreciationMethod, " & _
            "       CASE TFixAsset.JDepreciationMethod " & _
            "            WHEN 0 THEN '不计提折旧' " & _
            "            WHEN 1 THEN '年限平均法' " & _
            "            WHEN 2 THEN '工作量法' " & _
            "            WHEN 3 THEN '双倍余额递减法' " & _
            "            WHEN 4 THEN '年数总和法' " & _
            "       END AS JDepreciationMethodName, " & _
            "       TFixAsset.JDepreciationType, " & _
            "       CASE TFixAsset.JDepreciationType " & _
            "            WHEN 0 THEN '按原值和预计使用期间计提折旧' " & _
            "            WHEN 1 THEN '按净值和剩余使用期间计提折旧' " & _
            "       END AS JDepreciationTypeName, " & _
            "       TFixAsset.JOpenAmt, " & _
            "       TFixAsset.JDepreciationAmt, " & _
            "       TFixAsset.JNetAmt, " & _
            "       TFixAsset.JSalvageRate, " & _
            "       TFixAsset.JSalvageValue, " & _
            "       TFixAsset.JUseableMonth, " & _
            "       TFixAsset.JUsedMonth, " & _
            "       TFixAsset.JWorkUnit, " & _
            "       TFixAsset.JMonthDeprecRate, " & _
            "       TFixAsset.JMonthDeprecAmt, " & _
            "       TFixAsset.JInAccDate, " & _
            "       TFixAsset.JAddType, " & _
            "       CASE TFixAsset.JAddType " & _
            "            WHEN 0 THEN '原始资产' " & _
            "            WHEN 1 THEN '本期增加' " & _
            "            WHEN 2 THEN '原始资产' " & _
            "       END          AS JAddTypeName, " & _
            "       JISCleanup =  CASE " & _
            "                  WHEN TFixAsset.JIsCleanup IS NULL THEN 0 " & _
            "                  ELSE TFixAsset.JIsCleanup " & _
            "             END, " & _
            "             Case ISNULL(TFixAsset.JIsCleanup, 0) WHEN 0 THEN '未清理' WHEN 1 THEN '已清理' END AS JIsCleanupName " & _
            "FROM   TFixAsset " & _
            "       LEFT OUTER JOIN TAccount  " & _
            "            ON  TFixAsset.JFixAccID = TAccount.JID " & _
            "       LEFT OUTER JOIN TAccount TAccount_1 " & _
            "            ON  TFixAsset.JDepreciationAccID = TAccount_1.JID " & _
            "       LEFT OUTER JOIN TAccount TAccount_2 " & _
            "            ON  TFixAsset.JliquidateAccID = TAccount_2.JID " & _
            "       LEFT OUTER JOIN TFixAssetClass TFixAssetClass_2 " & _
            "            ON  TFixAsset.JFixClassID = TFixAssetClass_2.JID " & _
            "       LEFT OUTER JOIN TFixAssetClass TFixAssetClass_1 " & _
            "            ON  TFixAsset.JAddID = TFixAssetClass_1.JID " & _
            "       LEFT OUTER JOIN TFixAssetClass  " & _
            "            ON  TFixAsset.JUseStateID = TFixAssetClass.JID " & _
            "       LEFT OUTER JOIN TDepartment " & _
            "            ON  TFixAsset.JDeptID = TDepartment.JID "
        PRunTransCmd(sSql)


        sSql = "UPDATE TBodyCol SET JFieldName = 'JAddTypeName' WHERE JFieldName = 'JAddType' AND JFunctionID = 30773 "
        PRunTransCmd(sSql)

        sSql = "if exists(select * from sysobjects where name = 'CSaleGoodsStock') drop proc CSaleGoodsStock"
        PRunTransCmd(sSql)


        sSql = "CREATE proc CSaleGoodsStock(@sBuildTable varchar(50)='TB12345', @sDeptID varchar(8000)='',@sStockID varchar(8000)='',     " & _
                             "                         @sGoodsID varchar(8000)='',@sCondtion varchar(8000)='',@iBeginDate varchar(20) ,@iEndDate varchar(20) )      " & _
                             "               as      " & _
                             "               declare @sLCondition varchar(8000)     " & _
                             "               declare @sSQl varchar(8000)     " & _
                             "               declare @iVer varchar(10)      " & _
                             "               select @iVer=jpara from tsystempara where jid=41018      " & _
                             "               if @iVer='60'      " & _
                             "               set @sLCondition='left outer join       " & _
                             "                                 (select JDeptID as JStockDeptID,JGoodsID as JTAuxGoodsStockGoodsID,JAuxAttID1,JAuxAttID2,JStockQty=isnull(sum(JStockQty),0.0) from #TAuxGoodsStock      " & _
                             "                                 group by JDeptID,JGoodsID,JAuxAttID1,JAuxAttID2 )      " & _
                             "                                 as TAuxGoodsStock on TAuxGoodsStock.JStockDeptID=TSaleGrid.JDeptID       " & _
                             "                                 and TAuxGoodsStock.JTAuxGoodsStockGoodsID=TSaleGrid.JGoodsID       " & _
                             "                                 and TAuxGoodsStock.JAuxAttID1=TSaleGrid.JAuxAttID1      " & _
                             "                                 and TAuxGoodsStock.JAuxAttID2=TSaleGrid.JAuxAttID2 '      " & _
                             "               else      " & _
                             "               set @sLCondition='left outer join       " & _
                             "                                 (select JDeptID as JStockDeptID,JGoodsID as JTGoodsStockGoodsID,JAuxAttID1=0,JAuxAttID2=0,JStockQty=isnull(sum(JStockQty),0.0) from #TGoodsStock      " & _
                             "                                 group by JDeptID,JGoodsID )      " & _
                             "                                 as TGoodsStock on TGoodsStock.JStockDeptID=TSaleGrid.JDeptID       " & _
                             "                                 and TGoodsStock.JTGoodsStockGoodsID=TSaleGrid.JGoodsID       " & _
                             "                                 and TGoodsStock.JAuxAttID1=TSaleGrid.JAuxAttID1      " & _
                             "                                 and TGoodsStock.JAuxAttID2=TSaleGrid.JAuxAttID2 '      " & _
                             "               if exists(select * from sysobjects where name=@sBuildTable)      " & _
                             "               exec('drop table  '+@sBuildTable)      " & _
                             "               exec(     " & _
                             "               'set nocount on      " & _
                             "               declare @iAux1402 int      " & _
                             "               declare @iVer varchar(10)      " & _
                             "               select @iVer=jpara from tsystempara where jid=41018      " & _
                             "               if @iVer=''60''      " & _
                             "               begin      " & _
                             "                   set @iAux1402=-1      " & _
                             "                   select top 0 JDeptID=0,JStockID=0,JClassID=0,JGoodsID=0,JAuxAttID1=0,JAuxAttID2=0,JStockQty=convert(dec(18,6),0),JNoUse=0 into #TAuxGoodsStock      " & _
                             "               	insert into #TAuxGoodsStock      " & _
                             "                   exec CCoreAuxGoodsStockCost @sDeptID='''+@sDeptID+''',@sStockID='''+@sStockID+''',@sGoodsID='''+@sGoodsID+''',@NeedCost=0       " & _
                             "               end      " & _
                             "               else      " & _
                             "               begin      " & _
                             "                   set @iAux1402=0      " & _
                             "               	select top 0 JDeptID=0,JStockID=0,JGoodsID=0,JStockQty=convert(dec(18,6),0)  into #TGoodsStock      " & _
                             "                	insert into #TGoodsStock      " & _
                             "               	exec CCoreGoodsStockCost  @sDeptID='''+@sDeptID+''',@sStockID='''+@sStockID+''',@sGoodsID='''+@sGoodsID+''',@NeedCost=0       " & _
                             "               end       " & _
                             "               select TSaleGrid.JDeptID,TSaleGrid.JGoodsID,TSaleGrid.JAuxAttID1,TSaleGrid.JAuxAttID2,      " & _
                             "               JGoodsCode,JGoodsName=case TSaleGrid.JAuxAttID1 when -1 then JGoodsName+''[销售调价单]'' else JGoodsName end,      " & _
                             "               JClassName=isnull(TBasicSort.JClassName,''''),JUnit,JModel,JSupClientID,JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''''),       " & _
                             "               JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''''),       " & _
                             "               JGridQty,JStockQty=isnull(JStockQty,0.0),JLastPrice=isnull(JLastPrice,0),JGridAmt into  '+ @sBuildTable +'      " & _
                             "               from      " & _
                             "               (      " & _
                             "                select  JDeptID,JStockID,JGoodsID,JGridQty=sum(JGridQty),JGridAmt=sum(JGridAmt),JAuxAttID1,JAuxAttID2      " & _
                             "                from      " & _
                             "                 (      " & _
                             "               	select JBillDate,JDeptID=tdepartment.JID,JStockID,JGoodsID,      " & _
                             "               	JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end,      " & _
                             "               	JGridAmt,JAuxAttID1,JAuxAttID2      " & _
                             "               	from tposgrid      " & _
                             "               	left outer join tposbill on tposbill.jid=tposgrid.jbillid      " & _
                             "               	left outer join tstock on tstock.jid=tposbill.jstockid      " & _
                             "               	left outer join tdepartment on tdepartment.jid=tstock.jdeptid      " & _
                             "               	union all      " & _
                             "               	select  JBillDate,JDeptID=tdepartment.JID,JStockID,JGoodsID,      " & _
                             "               	JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end,      " & _
                             "               	JGridAmt,JAuxAttID1,JAuxAttID2      " & _
                             "               	from tposgridhist      " & _
                             "               	left outer join tposbillhist on tposbillhist.jbillid=tposgridhist.jbillid      " & _
                             "               	left outer join tstock on tstock.jid=tposbillhist.jstockid      " & _
                             "               	left outer join tdepartment on tdepartment.jid=tstock.jdeptid      " & _
                             "               	union all      " & _
                             "               	select  JBillDate,JDeptID,JStockID,tstockiogrid.JGoodsID,      " & _
                             "               	JGridQty=case when JMultiUnitID>0 then isnull(JAuxQty,JGridQty)*JTransRate else isnull(JAuxQty,JGridQty) end,      " & _
                             "               	JGridAmt=case JGridQty when 0 then 0 else (JGridAmt/JGridQty)*isnull(JAuxQty,JGridQty) end ,      " & _
                             "               	JAuxAttID1=isnull(JAuxAttID1,0),JAuxAttID2=isnull(JAuxAttID2,0)      " & _
                             "               	from tstockiogrid      " & _
                             "               	left outer join tstockiobill on tstockiobill.jid=tstockiogrid.jbillid      " & _
                             "               	left outer join tstockiogridaux on tstockiogridaux.jbillid=tstockiogrid.jbillid       " & _
                             "               				and  tstockiogridaux.jgoodsid=tstockiogrid.jgoodsid      " & _
                             "               	where tstockiobill.juseid>=0 and (TStockIOBill.JBillType in (1202,1206,1208) or (TStockIOBill.JBillType in (1199,1201)            " & _
                             "                                and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))    " & _
                             "               	union all      " & _
                             "               	select  JBillDate,JDeptID,JStockID,JGoodsID,      " & _
                             "               	JGridQty=0,      " & _
                             "               	JGridAmt,JAuxAttID1=@iAux1402,JAuxAttID2=@iAux1402      " & _
                             "               	 from tadjgrid      " & _
                             "               	left outer join TAdjBill on TAdjBill.jid=tadjgrid.jbillid      " & _
                             "               	 where TAdjBill.JUseID>=0 and TAdjBill.JBillType=1402            " & _
                             "                ) as TB    where year(JBillDate)*10000+month(jbilldate)*100+day(jbilldate)  between '+ @iBeginDate +' and '+@iEndDate+ '     " & _
                             "                 group by JDeptID,JStockID, JGoodsID,JAuxAttID1,JAuxAttID2      " & _
                             "               ) as TSaleGrid      " & _
                             "               left outer join tgoods on tgoods.jid=TSaleGrid.jgoodsid       " & _
                             "               left outer join tbasicsort on tbasicsort.jid=tgoods.jclassid    " & _
                             "               left outer join (   " & _
                             "  			 select jid=max(tstockiobill.jid), JDeptBillID=JDeptID,JLastGoodsID=JGoodsID,JLastPrice=(select top 1 jgridprice*JDiscRate from tstockiogrid g2 inner join tstockiobill b2 on b2.jid=g2.jbillid where b2.JDeptID=tstockiobill.JDeptID and g2.JGoodsID=tstockiogrid.JGoodsID and b2.jbilltype in(1101,1102,1106) and b2.JUseID<>-1 order by b2.jid desc) from  tstockiobill    " & _
                             "  			 left outer join tstockiogrid   " & _
                             "  			 on jbillid=tstockiobill.jid   " & _
                             "  			 where jbilltype in(1101,1102,1106) and TStockIOBill.JUseID<>-1    " & _
                             "  			 group by JDeptID,JGoodsID) as TLastBill    " & _
                             "               on  TSaleGrid.JDeptID=TLastBill.JDeptBillID and  TSaleGrid.JGoodsID=TLastBill.JLastGoodsID    " & _
                             "               LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1 ON TGoodsAuxAtt1.JID = TSaleGrid.JAuxAttID1           " & _
                             "               LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = TSaleGrid.JAuxAttID2            " & _
                             "               '      " & _
                             "               +@sLCondition + @sCondtion    " & _
                             "  )   "
        PRunTransCmd(sSql)

        sSql = "alter  View VSaleAccCompare  " & _
                                "                 " & _
                                "	as select  " & _
                                "	TSaleAccCompare.JID,TSaleAccCompare.JBillType,TSaleAccCompare.JDeptID,  " & _
                                "	TSaleAccCompare.JSupClientID,TSaleAccCompare.JBillDate,TSaleAccCompare.JBillCode,  " & _
                                "	JMemo=TSaleAccCompare.JMemo,  " & _
                                "	JSummary='['+TBillInfo.JName+']'+case TSaleAccCompare.JHandleID when 0 then ''  " & _
                                "	   else '['+TEmployee.JEmpName+']' end+TSaleAccCompare.JMemo,  " & _
                                "	TSaleAccCompare.JGoodsID,JGoodsCode=case TSaleAccCompare.JGoodsID when 0 then '' else TGoods.JGoodsCode end,  " & _
                                "	JGoodsName=case TSaleAccCompare.JGoodsID when 0 then '' else TGoods.JGoodsName end,  " & _
                                "	JModel=case TSaleAccCompare.JGoodsID when 0 then '' else TGoods.JModel end,  " & _
                                "	JUnit=case TSaleAccCompare.JGoodsID when 0 then '' else TGoods.JUnit end,  " & _
                                "	TSaleAccCompare.JGoodsQty,TSaleAccCompare.JPreDescPrice,TSaleAccCompare.JGoodsPrice,  " & _
                                "	TSaleAccCompare.JGoodsAmt,TSaleAccCompare.JCollectAmt,JBalanceAmt=0.0 ,JUseID,JUseBillType  " & _
                                "	           from    " & _
                                "	(        " & _
                                "	select TStockIOBill.JID,TStockIOBill.JDeptID,TStockIOBill.JSupClientID,  " & _
                                "	  TStockIOBill.JHandleID,TStockIOBill.JMemo,TStockIOGrid.JGoodsID,TStockIOBill.JBillDate,  " & _
                                "	  TStockIOBill.JBillCode,TStockIOBill.JBillType,JGoodsQty=TStockIOGrid.JGridQty,   " & _
                                " 	  JGoodsPrice=TStockIOGrid.JGridPrice*TStockIOGrid.JDiscRate,   " & _
                                "    JPreDescPrice=TStockIOGrid.JGridPrice,   " & _
                                "    JGoodsAmt=TStockIOGrid.JGridAmt,JCollectAmt=0.0 ,JUseID=0,JUseBillType=0    " & _
                                "	  from TStockIOBill     		 " & _
                                "	  left outer join  TStockIOGrid on TStockIOBill.JID=TStockIOGrid.JBillID    " & _
                                "	  where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1201,1199)    " & _
                                "  union all     	 " & _
                                " select JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,JBillType,JGoodsQty=0.0,   " & _
                                "	  JGoodsPrice=0.0,JPreDescPrice=0.0,JGoodsAmt=JBillAmt,JCollectAmt=0.0  ,JUseID=0,JUseBillType=0     " & _
                                "	  from TAdjBill where TAdjBill.JUseID>=0 and TAdjBill.JBillType=1402 " & _
                                " union all    " & _
                                " 	select TPayCollectBill.JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,JBillType,JGoodsQty=0.0,     " & _
                                " 	 JGoodsPrice=0.0,JPreDescPrice=0.0,JGoodsAmt=0.0,JCollectAmt=JBillAmt,              " & _
                                " JUseID=0, JUseBillType =0  " & _
                                "  	  from TPayCollectBill     " & _
                                "	  where TPayCollectBill.JUseID>=0 and JBillType=1502    		 " & _
                                "  union all    " & _
                                "	select TPosBill.JID,JDeptID=TStock.JDeptID,   " & _
                                " 	 JSupClientID,JHandleID,JMemo,JGoodsID,JBillDate,   " & _
                                " 	 JBillCode,JBillType,JGoodsQty,   " & _
                                " 	 JGoodsPrice,JPreDescPrice=JGoodsPrice,JGoodsAmt,JCollectAmt=0.0 ,JUseID,JUseBillType  " & _
                                "  	 from   " & _
                                "  (select TPosBill.JID,JBillType=1207,JStockID,TPosBill.JSupClientID,TPosBill.JHandleID,JBillDate,   " & _
                                " 	 JBillCode=CONVERT(varchar(20),JSequenceID),     " & _
                                " 	 JMemo,TPosGrid.JGoodsID,JGoodsQty=TPosGrid.JGridQty,JGoodsPrice=TPosGrid.JPointSalePrice,   " & _
                                " 	 JGoodsAmt=TPosGrid.JGridAmt,JUseID=0,JUseBillType=0  " & _
                                "  	 from TPosBill      " & _
                                " 	left outer join TPosGrid on TPosGrid.JBillID=TPosBill.JID   " & _
                                " 	 where TPosBill.JSupClientID >0   " & _
                                " 	 union all      " & _
                                " 	select TPosBillHist.JBillID,JBillType=1207,JStockID,TPosBillHist.JSupClientID,TPosBillHist.JHandleID,JBillDate,   " & _
                                " 	 JBillCode=CONVERT(varchar(20),JSequenceID),     " & _
                                " 	 JMemo,TPosGridHist.JGoodsID,JGoodsQty=TPosGridHist.JGridQty,JGoodsPrice=TPosGridHist.JPointSalePrice,   " & _
                                " 	 JGoodsAmt=TPosGridHist.JGridAmt ,JUseID=0,JUseBillType=0  " & _
                                "  	 from TPosBillHist      " & _
                                " 	left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID   " & _
                                " 	 where TPosBillHist.JSupClientID >0   " & _
                                " 	) as TPosBill    	 " & _
                                " 	left outer join TStock on TStock.JID=TPosBill.JStockID " & _
                                " 	 " & _
                                " union all  " & _
                                " 	select torderbill.JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,torderbill.JBillType,     " & _
                                "                   JGoodsQty=0.0,JPreDescPrice=0.0,JGoodsPrice=0.0,JGoodsAmt=0.0,  " & _
                                " 	JCollectAmt=JPreCollectAmt  ,JUseID=0,JUseBillType=0  " & _
                                "  	from (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect where JBillType =1302 group by    " & _
                                "                   JBillID,JBillType) as TPreCollect   " & _
                                " 	left outer join torderbill    " & _
                                " 	on TOrderBill.JID =TPreCollect.JBillID and TOrderBill.JBillType =TPreCollect.JBillType             " & _
                                "              Where JUseID <>-1   " & _
                                " 	" & _
                                "  " & _
                                " union all   " & _
                                "  " & _
                                " 	select TStockIOBill.JID,JDeptID,TStockIOBill.JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,TStockIOBill.JBillType,     " & _
                                "                   JGoodsQty=0.0,JPreDescPrice=0.0,JGoodsPrice=0.0,JGoodsAmt=0.0,  " & _
                                " 	JCollectAmt=JPreCollectAmt ,JUseID=0,JUseBillType=0   " & _
                                "  	from (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect where JBillType =1201 group by    " & _
                                "                   JBillID,JBillType) as TPreCollect   " & _
                                " 	left outer join TStockIOBill    " & _
                                " 	on TStockIOBill.JID =TPreCollect.JBillID and TStockIOBill.JBillType =TPreCollect.JBillType             " & _
                                "              Where JUseID >=0  " & _
                                " 	union all   " & _
                                "  " & _
                                "                     select TStockIOBill.JID,JDeptID,TStockIOBill.JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,TStockIOBill.JBillType,   " & _
                                "                                  JGoodsQty=0.0,JGoodsPrice=0.0,JPreDescPrice=0.0,JGoodsAmt=0.0,   " & _
                                " 	JCollectAmt=JEscrowAmt  ,JUseID=0,JUseBillType=0   " & _
                                "  	from TStockIOBill       " & _
                                "                   Where JTransportID >0 and JUseID >=0 " & _
                                "  	 union all   " & _
                                "             select TStockIOBill.JID,JDeptID,TStockIOBill.JTransportID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,TStockIOBill.JBillType,   " & _
                                "                                  JGoodsQty=0.0,JGoodsPrice=0.0,JPreDescPrice=0.0,JGoodsAmt=JEscrowAmt,   " & _
                                " 	JCollectAmt=0.0 ,JUseID=0,JUseBillType=0   " & _
                                "  	from TStockIOBill       " & _
                                "                   Where JTransportID >0 and JUseID >=0  " & _
                                " 	 " & _
                                " 	) as TSaleAccCompare             " & _
                                " 	 left outer join TGoods on TSaleAccCompare.JGoodsID=TGoods.JID          " & _
                                "  " & _
                                "                             left outer join TBillInfo on TSaleAccCompare.JBillType=TBillInfo.JID         " & _
                                   "  " & _
                                "               left outer join TEmployee on TEmployee.JID=TSaleAccCompare.JHandleID  "
        PRunTransCmd(sSql)

        sSql = " alter View VPurchaseAccCompare   " & _
                " 	 " & _
                "	as select  " & _
                "	TPurchaseAccCompare.JID,TPurchaseAccCompare.JBillType,TPurchaseAccCompare.JDeptID,    " & _
                "	TPurchaseAccCompare.JSupClientID,TPurchaseAccCompare.JBillDate,TPurchaseAccCompare.JBillCode,   " & _
                "	TPurchaseAccCompare.JMemo,   " & _
                "	JSummary='['+TBillInfo.JName+']'+case TPurchaseAccCompare.JHandleID when 0 then ''    " & _
                "	   else '['+TEmployee.JEmpName+']' end+TPurchaseAccCompare.JMemo,   " & _
                "	TPurchaseAccCompare.JGoodsID,JGoodsCode=case TPurchaseAccCompare.JGoodsID when 0 then '' else TGoods.JGoodsCode end,   " & _
                "	JGoodsName=case TPurchaseAccCompare.JGoodsID when 0 then '' else TGoods.JGoodsName end,   " & _
                "	JModel=case TPurchaseAccCompare.JGoodsID when 0 then '' else TGoods.JModel end,   " & _
                "	JUnit=case TPurchaseAccCompare.JGoodsID when 0 then '' else TGoods.JUnit end,   " & _
                "	TPurchaseAccCompare.JGoodsQty,TPurchaseAccCompare.JGoodsPrice,   " & _
                "	TPurchaseAccCompare.JGoodsAmt,TPurchaseAccCompare.JPayAmt,JBalanceAmt=0.0,JUseID,JUseBillType   " & _
                "	   from    " & _
                "	  (select TStockIOBill.JID,TStockIOBill.JDeptID,TStockIOBill.JSupClientID,TStockIOBill.JHandleID,   " & _
                "	   TStockIOBill.JMemo,TStockIOGrid.JGoodsID,TStockIOBill.JBillDate,TStockIOBill.JBillCode,   " & _
                "	   TStockIOBill.JBillType,JGoodsQty=TStockIOGrid.JGridQty,JGoodsPrice=TStockIOGrid.JGridPrice   " & _
                "	   *TStockIOGrid.JDiscRate,JGoodsAmt=TStockIOGrid.JGridAmt,JPayAmt=0.0,JUseID=0,JUseBillType=0     " & _
                "	   from TStockIOBill       " & _
                "	   left outer join TStockIOGrid on TStockIOBill.JID=TStockIOGrid.JBillID      " & _
                "	   where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1101,1299)    " & _
                "	 union all     " & _
                "	 select TStockIOBill.JID,TStockIOBill.JDeptID,TStockIOBill.JTransportID,TStockIOBill.JHandleID,   " & _
                "	   TStockIOBill.JMemo,JGoodsID=0,TStockIOBill.JBillDate,TStockIOBill.JBillCode,   " & _
                "	   TStockIOBill.JBillType,JGoodsQty=0.0,JGoodsPrice=0.0,JGoodsAmt=JExpensesAmt,JPayAmt=0.0,JUseID=0,JUseBillType=0   " & _
                "	     from TStockIOBill       " & _
                "	   where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1101,1299)and JTransportID >0    " & _
                "	 union all     " & _
                "	   select JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,   " & _
                "	   JBillType,JGoodsQty=0.0,JGoodsPrice=0.0,JGoodsAmt=JBillAmt,JPayAmt=0.0 ,JUseID=0,JUseBillType=0    " & _
                "	    from TAdjBill where JUseID>=0 and JBillType=1404     " & _
                "	 union all     " & _
                "	   select TPayCollectBill.JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,JBillType,JGoodsQty=0.0,   " & _
                "	   JGoodsPrice=0.0,JGoodsAmt=0.0,JPayAmt=JBillAmt ,JUseID=0,JUseBillType=0  " & _
                "	  from TPayCollectBill     " & _
                "	 where TPayCollectBill.JUseID>=0 and JBillType=1501)   " & _
                "	as TPurchaseAccCompare       " & _
                "	  left outer join TGoods on TPurchaseAccCompare.JGoodsID=TGoods.JID    " & _
                "	              " & _
                "	left outer join TBillInfo on TPurchaseAccCompare.JBillType=TBillInfo.JID    " & _
                "	left outer join TEmployee on TEmployee.JID=TPurchaseAccCompare.JHandleID    "
        PRunTransCmd(sSql)

        sSql = " alter VIEW VServiceSaleDetail   " & _
            "	as  " & _
            "	select  TPosBill.JID,JGridID=TPosGrid.JID,JBillDate,  " & _
            "            JBillCode=convert(varchar(30),TPosBill.JSequenceID),   " & _
            "                    JSaleType=1,JSaleTypeName='服务项目',JDeptID=TStock.JDeptID,   " & _
            "	JDeptCode=isnull(TDepartment.JClassCode,''),   " & _
            "	JDeptName=isnull(TDepartment.JClassName,''),   " & _
            "                    TPosBill.JCustomID,JCustomCode=isnull(TMemberCard.JEmpCode,''),   " & _
            "	JCustomName=isnull(TMemberCard.JEmpName,''),   " & _
            "	TPosGrid.JGoodsID,JGoodsCode=isnull(TGoods.JGoodsCode,''),    " & _
            "	JGoodsName=isnull(TGoods.JGoodsName,''),   " & _
            "                    TGoods.JClassID2,JClassCode2=isnull(TBasicSort2.JClassCode,''),   " & _
            "	JClassName2=isnull(TBasicSort2.JClassName,''),   " & _
            "                    JClassID3,JClassCode3=isnull(TBasicSort3.JClassCode,''),   " & _
            "	JClassName3=isnull(TBasicSort3.JClassName,''),   " & _
            "                    JPerQty=1.0,   " & _
            "	TPosGrid.JGridQty, JGridPrice=TPosGrid.JPointSalePrice,   " & _
            "                    JDiscedPrice=case when TPosGrid.JGridQty=0 then 0.0 else TPosGrid.JGridAmt/TPosGrid.JGridQty end ,   " & _
            "                    JActualAmt=TPosGrid.JGridAmt,   " & _
            "	JGridAmt=TPosGrid.JPointSalePrice*TPosGrid.JGridQty,   " & _
            "                    JDiscAmt=TPosGrid.JPointSalePrice*TPosGrid.JGridQty-TPosGrid.JGridAmt,   " & _
            "                    JDiscRate=case when TPosGrid.JPointSalePrice*TPosGrid.JGridQty=0 then 0.0   " & _
            "                            else TPosGrid.JGridAmt/(TPosGrid.JPointSalePrice*TPosGrid.JGridQty) end ,   " & _
            "                    JCardID=JSaveCardID,JCardCode=JCreditCardNO,   " & _
            "                    JCardSubAmt=case when JSaveCardID >0 then JGridAmt else 0.0 end ,   " & _
            "	TPosGrid.JHandleID,   " & _
            "                    JHandleCode=isnull(TEmployee.JEmpCode,''), JHandleName=isnull(TEmployee.JEmpName,''),   " & _
            "                    JSex=case TEmployee.JSex when 0 then '男' when 1 then '女' else '不区分' end,   " & _
            "                    JAge=isnull(DateDIFF(year,TEmployee.JBirthDay,getdate()),0),   " & _
            "                    TEmployee.JPosition,TEmployee.JEducation,   " & _
            "                    TPosBill.JInputrID,   " & _
            "                    JInputrCode=isnull(TUser.JUserCode,''),JInputrName=isnull(TUser.JUserName,''),     " & _
            "                      JWeather,JHighestTemp,JLowestTemp   " & _
            "	from TPosBill   " & _
            "	left outer join TPosGrid on TPosGrid.JBillID=TPosBill.JID   " & _
            "	left outer join TPosPara on TPosPara.JMachineID=TPosBill.JMachineID AND TPosPara.JParaOrderID=1   " & _
            "	left outer join TStock on TStock.JID=TPosPara.JPara AND TPosPara.JParaOrderID=1        " & _
            "	left outer join TDepartment on TDepartment.JID=TStock.JDeptID        " & _
            "	left outer join TGoods on TGoods.JID=TPosGrid.JGoodsID   " & _
            "	left outer join TBasicSort as TBasicSort2 on TGoods.JClassID2=TBasicSort2.JID   " & _
            "                        and TBasicSort2.JFunctionID=30192   " & _
            "                    left outer join TBasicSort as TBasicSort3 on TGoods.JClassID3=TBasicSort3.JID   " & _
            "                        and TBasicSort3.JFunctionID=30194   " & _
            "                    left outer join  TMemberCard on TMemberCard.JID=TPosBill.JCustomID   " & _
            "                    left outer join TEmployee  on TEmployee.JID=TPosGrid.JHandleID   " & _
            "                    left outer join TUser on TUser.JID= TPosBill.JInputrID   " & _
            "                    where TPosBill.JSaleType=1   " & _
            "         " & _
            "           union all   " & _
            "                   select  JID=TPosBillHist.JBillID,JGridID=TPosGridHist.JID,JBillDate,   " & _
            "                    JBillCode=convert(varchar(30),TPosBillHist.JSequenceID),   " & _
            "                    JSaleType=1,JSaleTypeName='服务项目',JDeptID=TStock.JDeptID,   " & _
            "	JDeptCode=isnull(TDepartment.JClassCode,''),   " & _
            "	JDeptName=isnull(TDepartment.JClassName,''),   " & _
            "                    TPosBillHist.JCustomID,JCustomCode=isnull(TMemberCard.JEmpCode,''),   " & _
            "	JCustomName=isnull(TMemberCard.JEmpName,''),   " & _
            "	TPosGridHist.JGoodsID,JGoodsCode=isnull(TGoods.JGoodsCode,''),    " & _
            "	JGoodsName=isnull(TGoods.JGoodsName,''),   " & _
            "                    TGoods.JClassID2,JClassCode2=isnull(TBasicSort2.JClassCode,''),   " & _
            "	JClassName2=isnull(TBasicSort2.JClassName,''),   " & _
            "                    JClassID3,JClassCode3=isnull(TBasicSort3.JClassCode,''),   " & _
            "	JClassName3=isnull(TBasicSort3.JClassName,''),    " & _
            "                    JPerQty=1.0,   " & _
            "	TPosGridHist.JGridQty,JGridPrice=TPosGridHist.JPointSalePrice,   " & _
            "                    JDiscedPrice=case when TPosGridHist.JGridQty=0 then 0.0 else TPosGridHist.JGridAmt/TPosGridHist.JGridQty end ,    " & _
            "                    JActualAmt=TPosGridHist.JGridAmt,   " & _
            "	JGridAmt=TPosGridHist.JPointSalePrice*TPosGridHist.JGridQty,   " & _
            "                    JDiscAmt=TPosGridHist.JPointSalePrice*TPosGridHist.JGridQty-TPosGridHist.JGridAmt,   " & _
            "                    JDiscRate=case when TPosGridHist.JPointSalePrice*TPosGridHist.JGridQty=0 then 0.0   " & _
            "                            else TPosGridHist.JGridAmt/(TPosGridHist.JPointSalePrice*TPosGridHist.JGridQty) end ,   " & _
            "                    JCardID=JSaveCardID,JCardCode=JCreditCardNO,   " & _
            "                    JCardSubAmt=case when JSaveCardID >0 then JGridAmt else 0.0 end ,   " & _
            "	TPosGridHist.JHandleID,   " & _
            "                    JHandleCode=isnull(TEmployee.JEmpCode,''), JHandleName=isnull(TEmployee.JEmpName,''),   " & _
            "                    JSex=case TEmployee.JSex when 0 then '男' when 1 then '女' else '不区分' end,   " & _
            "                    JAge=isnull(DateDIFF(year,TEmployee.JBirthDay,getdate()),0),   " & _
            "                    TEmployee.JPosition,TEmployee.JEducation,   " & _
            "                    TPosBillHist.JInputrID,   " & _
            "                    JInputrCode=isnull(TUser.JUserCode,''),JInputrName=isnull(TUser.JUserName,''),   " & _
            "                    JWeather,JHighestTemp,JLowestTemp   " & _
            "	from TPosBillHist   " & _
            "	left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID     " & _
            "	left outer join TPosPara on TPosPara.JMachineID=TPosBillHist.JMachineID AND TPosPara.JParaOrderID=1   " & _
            "	left outer join TStock on TStock.JID=TPosPara.JPara AND TPosPara.JParaOrderID=1       " & _
            "	left outer join TDepartment on TDepartment.JID=TStock.JDeptID        " & _
            "	left outer join TGoods on TGoods.JID=TPosGridHist.JGoodsID   " & _
            "	left outer join TBasicSort as TBasicSort2 on TGoods.JClassID2=TBasicSort2.JID   " & _
            "                        and TBasicSort2.JFunctionID=30192   " & _
            "                    left outer join TBasicSort as TBasicSort3 on TGoods.JClassID3=TBasicSort3.JID   " & _
            "                        and TBasicSort3.JFunctionID=30194   " & _
            "                    left outer join  TMemberCard on TMemberCard.JID=TPosBillHist.JCustomID   " & _
            "                    left outer join TEmployee  on TEmployee.JID=TPosGridHist.JHandleID   " & _
            "                    left outer join TUser on TUser.JID= TPosBillHist.JInputrID   " & _
            "                    where TPosBillHist.JSaleType=1   "
        PRunTransCmd(sSql)

        bSupper = _
            PSelectDSWithTrans("sysobjects", _
                                " where name = 'CBankAccGather'").Tables(0).Rows.Count > 0
        If bSupper Then
            sSql = " Drop proc CBankAccGather"
            PRunTransCmd(sSql)

        End If

        sSql = "create proc CBankAccGather( @sMachineCode varchar(100)='1', " & _
                                "               @sDeptID varchar(200)='', " & _
                                "               @sBankID varchar(500)='', " & _
                                "               @sBankClassID varchar(500)='', " & _
                                "               @sBeginDate datetime, " & _
                                "               @sEndDate datetime)   " & _
                                " as    " & _
                                " declare @iCurYear int   " & _
                                " declare @iCurMonth int   " & _
                                " declare @sBeginTable varchar(50)    " & _
                                " declare @sFirstDay varchar(50)    " & _
                                " declare @sParameterCon varchar(500)    " & _
                                " declare @sBankCon varchar(500)    " & _
                                " declare @sFirstCon varchar(500)    " & _
                                " declare @sPeriodCon varchar(2000)   " & _
                                " declare @sIntoTable varchar(500)    " & _
                                " declare @sFirstsql varchar(5000)    " & _
                                " declare @sql varchar(8000)    " & _
                                " select @iCurYear=JPara from tsystempara where JID=41006   " & _
                                " select @iCurMonth=JPara from tsystempara where JID=41007   " & _
                                " if @sMachineCode<>''    " & _
                                " begin      " & _
                                "   set @sIntoTable='tmp' + @sMachineCode+ 'BankAccGather'   " & _
                                "       exec('if exists(select * from sysobjects where name =''' + @sIntoTable +''') " & _
                                "              drop table ' + @sIntoTable)   " & _
                               " end " & _
                                " set @sBankCon =''   " & _
                                " set @sPeriodCon=''   " & _
                                " set @sParameterCon=''   " & _
                                " if year(@sBeginDate)*100+month(@sBeginDate)>=@iCurYear*100+@iCurMonth     " & _
                                " set @sBeginTable='TBankAcc'   " & _
                                " else    " & _
                                " set @sBeginTable='TBankAccHist'   " & _
                                " if @sBankID<>'0' and len(@sBankID)<>0     " & _
                                " set @sParameterCon =' and JBankID in (' +@sBankID + ')'   " & _
                                " begin    " & _
                                "    if (year(@sBeginDate)*100+month(@sBeginDate))>(@iCurYear*100+@iCurMonth)   " & _
                                "       set @sFirstDay = convert(varchar(4),@iCurYear) +'-'+convert(varchar(4),@iCurMonth)+'-01'   " & _
                                "    else   " & _
                                "       set @sFirstDay = convert(varchar(4),year(@sBeginDate)) + '-' + convert(varchar(2),month(@sBeginDate)) +'-01'  " & _
                                "               " & _
                                "    set @sPeriodCon =@sParameterCon +' and JBillDate >=''' + convert(varchar(20),@sFirstDay,101)  " & _
                                "                       +''' and JBillDate <''' + convert(varchar(20),@sBeginDate,101)  +''''   " & _
                                "    if left(ltrim(@sPeriodCon),3)='and'   " & _
                                "     set @sPeriodCon=' Where ' +substring(@sPeriodCon,5,len(@sPeriodCon))   " & _
                                "    set @sFirstsql=' union all  " & _
                                "                      select JBankID,JOpenAmt=0.0,sum(JDebAmt) as JCurrentInAmt,sum(JCreAmt) as JCurrentOutAmt   " & _
                                "                      from VBankIOList '+ @sPeriodCon + ' Group by JBankID'  " & _
                                " end   " & _
                                " set @sFirstCon=''   " & _
                                " if year(@sBeginDate)*100+month(@sBeginDate)>=@iCurYear*100+@iCurMonth     " & _
                                " set @sFirstCon =@sParameterCon + ' and JYear=' + convert(varchar(4),@iCurYear) +' and JMonth =' + convert(varchar(2),@iCurMonth)   " & _
                                " else    " & _
                                " set @sFirstCon =@sParameterCon + ' and JYear=' + convert(varchar(4),year(@sBeginDate)) +' and JMonth =' + convert(varchar(2),month(@sBeginDate))   " & _
                                " if left(ltrim(@sFirstCon),3)='and'     " & _
                                " set @sFirstCon=' Where ' +substring(@sFirstCon,5,len(@sFirstCon))   " & _
                                " set @sql='      " & _
                                " select JBankID,JOpenAmt = convert(decimal(18,4),JOpenAmt+JCurrentInAmt-JCurrentOutAmt),   " & _
                                "           JCurrentInAmt=convert(decimal(18,4),0.0),JCurrentOutAmt=convert(decimal(18,4),0.0),   " & _
                                "           JEndAmt=convert(decimal(18,4),0.0)   " & _
                                "     into ' + @sIntoTable +'   " & _
                                "     from    " & _
                                "     (select JBankID,JOpenAmt,JCurrentInAmt=0.0,JCurrentOutAmt=0.0 from ' + @sBeginTable +   " & _
                                "       @sFirstCon+ @sFirstsql +'    " & _
                                "     ) as a ' " & _
                                " print(@sql)   " & _
                                " exec(@sql)   " & _
                                "   set @sFirstCon =@sParameterCon + ' and JBillDate >=''' + convert(varchar(20),@sBeginDate,101)   " & _
                                "       +''' and JBillDate <''' + convert(varchar(20),dateadd(day,1,@sEndDate),101) +''''   " & _
                                " if left(ltrim(@sFirstCon),3)='and'     " & _
                                " set @sFirstCon=' Where ' +substring(@sFirstCon,5,len(@sFirstCon))   " & _
                                " set @sql='      " & _
                                " insert into ' + @sIntoTable +' " & _
                                "     select JBankID,JOpenAmt=convert(decimal(18,4),0.0),JDebAmt,JCreAmt,JEndAmt=convert(decimal(18,4),0.0)    " & _
                                "      from VBankIOList '+ @sFirstCon   " & _
                                " print(@sql)   " & _
                                " exec(@sql)   " & _
                                " set @sPeriodCon='' " & _
                                " if @sBankClassID <>'0' and len(@sBankClassID) <>0     " & _
                                " set @sPeriodCon=' and JClassID in (' + @sBankClassID+ ')'   " & _
                                " if @sDeptID<>'0' and len(@sDeptID)<>0     " & _
                                " set @sPeriodCon =@sPeriodCon +' and TBank.JDeptID in (' +@sDeptID + ')'   " & _
                                "    " & _
                                "  IF left(@sPeriodCon,4)=' and'  " & _
                                "  set @sPeriodCon =' Where ' +RIGHT(@sPeriodCon,LEN (@sPeriodCon)-4)  " & _
                                " set @sql='      " & _
                                " select JBankID,JBankCode,JBankName,sum(JOpenAmt) as JOpenAmt,sum(JCurrentInAmt) as JCurrentInAmt, " & _
                                "             sum(JCurrentOutAmt) as JCurrentOutAmt, " & _
                                "             JEndAmt= sum(JOpenAmt)+sum(JCurrentInAmt)-sum(JCurrentOutAmt),JBankType     " & _
                                "     from ' + @sIntoTable +'   " & _
                                "       left outer join TBank on TBank.JID=' + @sIntoTable + '.JBankID        " & _
                                "       '+ @sPeriodCon +'      " & _
                                "       Group by JBankID,JBankCode,JBankName,JBankType order by JBankType ' " & _
                                " exec(@sql) " & _
                                 " print(@sql)" & _
                                " exec('if exists(select * from sysobjects where name =''' + @sIntoTable +''') " & _
                                "              drop table ' + @sIntoTable)   "
        PRunTransCmd(sSql)

        sSql = "insert into TBodyCol values(61303,41,'JGridQty','审核数量','审核数量',20,1,1,0,20)"
        PRunTransCmd(sSql)

        bSupper = _
            PSelectDSWithTrans("tbodycol", _
                                " where JFunctionID=1201 and JNameNumber=190 ").Tables(0).Rows.Count = 0
        If bSupper Then
            sSql = "insert into TBodyCol values(1201,190,'JDiscAmt','折让金额','折让金额',30,0,0,0,30) " & _
                    " insert into TBodyCol values(1199,180,'JDiscAmt','折让金额','折让金额',30,0,0,0,30) " & _
                    " insert into TBodyCol values(1206,180,'JDiscAmt','折让金额','折让金额',30,0,0,0,30) "
            PRunTransCmd(sSql)

        End If

        sSql = "alter VIEW VStockIOGrid  " & _
                                "  AS   " & _
                                "  SELECT JGridStockID, " & _
                                "  " & _
                                "         JStockName = CASE " & _
                                "  " & _
                                "                           WHEN JGridStockID = 0 THEN '' " & _
                                "  " & _
                                "                          ELSE TStock.JClassName " & _
                                "  " & _
                                "                     END, " & _
                                "  " & _
                                "         TGoods.JGoodsCode, " & _
                                "  " & _
                                "         TGoods.JGoodsName, " & _
                                "  " & _
                                "         TGoods.JModel, " & _
                                "  " & _
                                "         JBrandName = CASE TGoods.JBrandID " & _
                                "  " & _
                                "                          WHEN 0 THEN '' " & _
                                "  " & _
                                "                          ELSE TBrand.JClassName " & _
                                "  " & _
                                "                     END, " & _
                                "  " & _
                                "         JUnit = CASE " & _
                                "  " & _
                                "                      WHEN TStockIOGrid.JMultiUnitID = 0 THEN TGoods.JUnit " & _
                                "  " & _
                                "                     ELSE ISNULL(TMultiUnit.JUnit, '') " & _
                                "  " & _
                                "                End, " & _
                                "  " & _
                                "         JBarCode = CASE " & _
                                "  " & _
                                "                         WHEN TStockIOGrid.JMultiUnitID = 0 THEN TGoods.JBarCode " & _
                                "  " & _
                                "                        ELSE ISNULL(TMultiUnit.JBarCode, '') " & _
                                "  " & _
                                "                   END, " & _
                                "  " & _
                                "         TStockIOGrid.JID, " & _
                                "  " & _
                                "         TStockIOGrid.JBillID, " & _
                                "  " & _
                                "         TStockIOGrid.JOrderID, " & _
                                "  " & _
                                "         TStockIOGrid.JGoodsID, " & _
                                "  " & _
                                "         TStockIOGrid.JColorName, " & _
                                "  " & _
                                "         TStockIOGrid.JGridQty, " & _
                                "  " & _
                                "         TStockIOGrid.JGridPrice, " & _
                                "  " & _
                                "         TStockIOGrid.JFCurrencyPrice, " & _
                                "  " & _
                                "         TStockIOGrid.JExchangeRate, " & _
                                "  " & _
                                "         TStockIOGrid.JGridQty * TStockIOGrid.JGridPrice AS JPreDiscAmt, " & _
                                "  " & _
                                "         TStockIOGrid.JDiscRate, " & _
                                "  " & _
                                "         TStockIOGrid.JGridPrice * TStockIOGrid.JDiscRate AS JDiscedPrice, " & _
                                "  " & _
                                "         JTaxGridPrice = CASE TStockIOGrid.JGridQty * TStockIOGrid.JDiscRate " & _
                                "  " & _
                                "                              WHEN 0 THEN 0 " & _
                                "  " & _
                                "                              ELSE ROUND( " & _
                                "  " & _
                                "                                       TStockIOGrid.JGridAmt / TStockIOGrid.JDiscRate / TStockIOGrid.JGridQty, " & _
                                "  " & _
                                "                                       6 " & _
                                "  " & _
                                "                                   ) " & _
                                "  " & _
                                "                         END, " & _
                                "  " & _
                                "         TStockIOGrid.JGridAmt, " & _
                                "  " & _
                                "         TStockIOGrid.JFCurrencyAmt, " & _
                                "  " & _
                                "         TStockIOGrid.JOldPrice, " & _
                                "  " & _
                                "         TStockIOGrid.JCostPrice, " & _
                                "  " & _
                                "         TStockIOGrid.JGridPrice * 0 AS JInPrice, " & _
                                "  " & _
                                "         TStockIOGrid.JClrPrice, " & _
                                "  " & _
                                "         TGoods.JRefCostPrice, " & _
                                "  " & _
                                "         TStockIOGrid.JPointSalePrice, " & _
                                "  " & _
                                "         JPointSaleAmt = TStockIOGrid.JGridQty * ISNULL(TStockIOGrid.JPointSalePrice, 0.0), " & _
                                "  " & _
                                "         TStockIOGrid.JTaxRate, " & _
                                "  " & _
                                "         ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2) AS JNoTaxAmt, " & _
                                "  " & _
                                "         TStockIOGrid.JGridAmt - ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2) AS JTaxAmt, " & _
                                "  " & _
                                "         TStockIOGrid.JBatchCode, " & _
                                "  " & _
                                "         TStockIOGrid.JProductiveDaten, " & _
                                "  " & _
                                "         TStockIOGrid.JExpirationDaten, " & _
                                "  " & _
                                "         TGoods.JAuthorisationCode, " & _
                                "  " & _
                                "         TGoods.JQualityPeriod, " & _
                                "  " & _
                                "         TStockIOGrid.JUseID, " & _
                                "  " & _
                                "         TStockIOGrid.JUseBillType, " & _
                                "  " & _
                                "         TStockIOGrid.JMemo, " & _
                                "  " & _
                                "         TStockIOGrid.JSharedFeeAmt, " & _
                                "       JDiscAmt=JGridQty*JGridPrice-JGridAmt, " & _
                            " 	" & _
                                "         TStockIOGrid.JStockOutQty, " & _
                                "  " & _
                                "         TStockIOGrid.JIsPresent, " & _
                                "  " & _
                                "         TStockIOGrid.JMultiUnitID, " & _
                                "  " & _
                                "         TStockIOGrid.JMultiUnitText, " & _
                                "  " & _
                                "         TStockIOGrid.JTransRate, " & _
                                "  " & _
                                "         JIsPresentName = CASE TStockIOGrid.JIsPresent " & _
                                "  " & _
                                "                               WHEN 0 THEN '' " & _
                                "  " & _
                                "                               WHEN 1 THEN '' " & _
                                "  " & _
                                "                               WHEN 2 THEN '赠' " & _
                                "  " & _
                                "                          END, " & _
                                "  " & _
                                "         TStockIOGrid.JSetID " & _
                                "  " & _
                                "   FROM   TStockIOGrid " & _
                                "  " & _
                                "       LEFT OUTER JOIN TGoods " & _
                                "  " & _
                                "            ON  TStockIOGrid.JGoodsID = TGoods.JID " & _
                                "  " & _
                                "       LEFT OUTER JOIN TBrand " & _
                                "  " & _
                                "            ON  TGoods.JBrandID = TBrand.JID " & _
                                "  " & _
                                "       LEFT OUTER JOIN TMultiUnit " & _
                                "  " & _
                                "            ON  TMultiUnit.JID = TStockIOGrid.JMultiUnitID " & _
                                "  " & _
                                "       LEFT OUTER JOIN TStock " & _
                                "  " & _
                                "            ON  TStock.JID = JGridStockID"
        PRunTransCmd(sSql)

        sSql = _
          "create table TPosExcelPrint ( JID int primary key identity(1,1), JMachineID int , JTicketType int , JExcel image )"
        PRunTransCmd(sSql)

        Dim ostream As Stream = _
            System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("DataAccess.POSExcel.xls")

        Dim ReadPosExcel As New BinaryReader(ostream)
        Dim bytesPosExcel As Byte()
        bytesPosExcel = ReadPosExcel.ReadBytes(CInt(ostream.Length))
        ReadPosExcel.Close()

        tmpDs = PSelectDSWithTrans("TPosExcelPrint", "")
        tmpDr = tmpDs.Tables(0).NewRow
        tmpDr("JMachineID") = "-1000"
        tmpDr("JTicketType") = "-1000"
        tmpDr("JExcel") = bytesPosExcel
        tmpDs.Tables(0).Rows.Add(tmpDr)

        tmpDsBarCode = PSelectDSWithTrans("tpospara", "JMachineID", " group by JMachineID ")

        If Not tmpDsBarCode Is Nothing Then
            If tmpDsBarCode.Tables.Count > 0 Then
                For Each tmpDr In tmpDsBarCode.Tables(0).Rows

                    Dim tmpDr5 As DataRow = tmpDs.Tables(0).NewRow

                    tmpDr5("JMachineID") = tmpDr("JMachineID")
                    tmpDr5("JTicketType") = 1
                    tmpDr5("JExcel") = bytesPosExcel
                    tmpDs.Tables(0).Rows.Add(tmpDr5)


                    Dim tmpDr4 As DataRow = tmpDs.Tables(0).NewRow

                    tmpDr4("JMachineID") = tmpDr("JMachineID")
                    tmpDr4("JTicketType") = 2
                    tmpDr4("JExcel") = bytesPosExcel
                    tmpDs.Tables(0).Rows.Add(tmpDr4)
                Next
            End If
        End If
        PUpDateTableByTrans(tmpDs, "TPosExcelPrint", "*", "")

        sSql = "if exists(select * from sysobjects where name = 'CPosBillList2') drop proc CPosBillList2"
        PRunTransCmd(sSql)

        sSql = "Create PROC CPosBillList2 " & _
                    "    @sMachineCode VARCHAR(100) = 'a1', " & _
                    "    @Fields VARCHAR(1000) = ' * ', " & _
                    "    @GroupFields VARCHAR(1000) = '', " & _
                    "    @Con VARCHAR(1000) = '', " & _
                    "    @DateCon VARCHAR(1000) = '' " & _
                    "AS " & _
                    " SET NOCOUNT ON " & _
                    " DECLARE @sql         VARCHAR(5000) " & _
                    "DECLARE @sIntoTable  VARCHAR(100) " & _
                    "SET @sIntoTable = 'tmp' + @sMachineCode + 'PosBill' " & _
                    "EXEC (          'if exists(select * from sysobjects where name =''' + @sIntoTable +                          ''')               drop table ' + @sIntoTable      ) " & _
                    "SET @sql = 'select a.JID, JBillDate, JBillCode = JSequenceID, TStock.JDeptID,  "
        sSql = sSql & "                    JDeptCode=TDepartment.JClassCode, JDeptName=TDepartment.JClassName,  " & _
                "                JStockID,  " & _
                "                    JStockCode=TStock.JClassCode, JStockName=TStock.JClassName, " & _
                "                    JMachineID, g.JClassID, " & _
                "                    JClassCode = isnull(TBasicSort.JClassCode, ''''), " & _
                "                    JClassName = isnull(TBasicSort.JClassName, ''''), "
        sSql = sSql & "                    a.JGoodsID, g.JGoodsCode, g.JGoodsName, g.JModel, JMultiUnitID, " & _
                "                    JUnit = CASE JMultiUnitID WHEN 0 THEN g.JUnit " & _
                "                        ELSE TMultiUnit.JUnit END, " & _
                "                    JAuxAttID1 = isnull(JAuxAttID1, 0), " & _
                "                    JAuxAttCode1 = isnull(TGoodsAuxAtt1.JClassCode, ''''), " & _
                "                    JAuxAttName1 = isnull(TGoodsAuxAtt1.JClassName, ''''), "
        sSql = sSql & "                    JAuxAttID2 = isnull(JAuxAttID2, 0), " & _
                "                    JAuxAttCode2 = isnull(TGoodsAuxAtt2.JClassCode, ''''), " & _
                "                    JAuxAttName2 = isnull(TGoodsAuxAtt2.JClassName, ''''), " & _
                "                    a.JPointSalePrice, " & _
                " JGridQty,JProductCode, " & _
                "                    JGridPrice = CASE JGridQty WHEN 0 THEN 0.0 " & _
                "                        ELSE round(JGridAmt / JGridQty, 2) END, " & _
                "                    JGridAmt = CASE JGridQty WHEN 0 THEN 0.0 " & _
                "                        ELSE JGridAmt END, " & _
                "                    a.JInputrID, JUserCode, JUserName, " & _
                "                    a.JCustomID, "
        sSql = sSql & " JCustomCode= ISNULL(TMemberCard.JEmpCode, ''''), JCustomName= ISNULL(TMemberCard.JEmpName, ''''), a.JHandleID, " & _
                " JHandleCode=ISNULL(TEmployee.JEmpCode, ''''),  JHandleName=ISNULL(TEmployee.JEmpName, ''''), " & _
                "                    g.JSupplyType, JTeamCode, a.JMemo, JSaleType, " & _
                "                    a.JSupClientID, " & _
                " 					JSupClientCode = case a.JSupClientID when 0 then '''' else TSupClient.JSupClientCode end, " & _
                " 					JSupClientName = case a.JSupClientID when 0 then '''' else TSupClient.JSupClientName end, " & _
                " 					JGridType, "
        sSql = sSql & " JGridTypeName = CASE JGridType WHEN 3001 THEN ''收据'' " & _
                " WHEN 3002 THEN ''发票'' " & _
                " ELSE '''' END, " & _
                " JCRCID, JBillAmt, JWithdrawID, " & _
                " JSaleMethodName = CASE JWithdrawID WHEN 0 THEN ''销售'' WHEN 1 THEN ''退货'' ELSE '''' END, " & _
                " a.JPriceAttID, JPriceAttName = CASE a.JPriceAttID WHEN 0 THEN ''原价'' " & _
                " WHEN 1 THEN ''分类特价'' " & _
                " WHEN 2 THEN ''促销价'' " & _
                " WHEN 3 THEN ''会员价'' " & _
                " WHEN 4 THEN ''会员折扣'' " & _
                " WHEN 5 THEN ''买一送一(主)'' " & _
                " WHEN 6 THEN ''买一送一(送)'' " & _
                " WHEN 7 THEN ''电子秤商品'' " & _
                " WHEN 9 THEN ''改单价'' " & _
                " WHEN 10 THEN ''货品分类折扣'' " & _
                " WHEN 11 THEN ''开始赠送'' " & _
                " WHEN 12 THEN ''改单价'' " & _
                " WHEN 13 THEN ''100+1促销'' " & _
                " WHEN 14 THEN ''组合促销'' " & _
                            " END into " & " ' + @sIntoTable + ' " & _
                " from  " & _
                " (SELECT b.JID, JMachineID, JStockID, JInputrID, JSequenceID, JBillDate, JCustomID, JBillAmt, " & _
                "                    JHandleID = CASE WHEN g.JHandleID > 0 THEN g.JHandleID ELSE b.JHandleID END, " & _
                "                    JMemo, JGridType, JTeamCode, JCommissionRate, b.JSupClientID, " & _
                "                    JWithdrawID, JClientName, JClientAddress, JTakeMethod, JAccBillID, JSaleType, " & _
                "                    JWeather, JHighestTemp, JLowestTemp, JGoodsID, JGridQty, JGridAmt, JPointSalePrice, " & _
                "                    JAuxAttID1, JAuxAttID2, JMultiUnitID, JTaxRate, JCRCID, JProductCode, JSettlementID, " & _
                "                    JSaveCardID, JCreditCardNO, JPriceAttID, JTransRate " & _
                "                from TPosBill b " & _
                " left outer join TPosGrid g on  b.JID=g.JBillID "
        sSql = sSql & " ' + @DateCon + '  union all SELECT b.JBillID as JID, JMachineID, JStockID, JInputrID, JSequenceID, JBillDate, JCustomID, JBillAmt, " & _
                "                    JHandleID = CASE WHEN g.JHandleID > 0 THEN g.JHandleID ELSE b.JHandleID END, " & _
                "                    JMemo, JGridType, JTeamCode, JCommissionRate, b.JSupClientID, " & _
                "                    JWithdrawID, JClientName, JClientAddress, JTakeMethod, JAccBillID, JSaleType, " & _
                "                    JWeather, JHighestTemp, JLowestTemp, JGoodsID, JGridQty, JGridAmt, JPointSalePrice, " & _
                "                    JAuxAttID1, JAuxAttID2, JMultiUnitID, JTaxRate, JCRCID, JProductCode, JSettlementID, " & _
                "                    JSaveCardID, JCreditCardNO, JPriceAttID, JTransRate " & _
                "                from TPosBillHist b " & _
                " left outer join TPosGridHist g on  b.JBillID=g.JBillID "
        sSql = sSql & " ' + @DateCon + ' ) as a left outer join TStock on  a.JStockID =TStock.JID " & _
                " left outer join TDepartment on  TDepartment.JID =TStock.JDeptID " & _
                " left outer join TGoods g on  g.JID=a.JGoodsID left outer join TBasicSort on  TBasicSort.JID=g.JClassID " & _
                " left outer join TUser on  TUser.JID=a.JInputrID " & _
                " left outer join TMemberCard on  TMemberCard.JID=a.JCustomID " & _
                " left outer join TEmployee on  TEmployee.JID=a.JHandleID " & _
                " LEFT OUTER JOIN TMultiUnit ON  TMultiUnit.JID = a.JMultiUnitID " & _
                " LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1 ON  TGoodsAuxAtt1.JID = a.JAuxAttID1 " & _
                " LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2 ON  TGoodsAuxAtt2.JID = a.JAuxAttID2 " & _
                " LEFT OUTER JOIN TSupClient as TSupClient ON  TSupClient.JID = a.JSupClientID '  " & _
                " EXEC (@sql) " & _
                " SET @sql = 'Select ' + @Fields + ' from ' + @sIntoTable + ' ' + @Con + ' ' + @GroupFields "
        sSql = sSql & " SET @sql = @sql + ' if exists(select * from sysobjects where name =''' + @sIntoTable + ''') drop table ' + @sIntoTable " & _
                    " EXEC (@sql) "
        PRunTransCmd(sSql)


    End Sub


End Class
