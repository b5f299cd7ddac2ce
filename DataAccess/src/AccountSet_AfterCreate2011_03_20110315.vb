Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports SystemShare
Imports System.Data.OleDb

Partial Public Class AccountSet

#Region "总升级 PAfterCreate2011_02"

    Private Sub PAfterCreate2011_03_20110315()
        Dim CreateSql As String = ""
        Dim vs As DataSet
        '删除重建,视图:VMemberStat
        CreateSql = "alter VIEW VMemberStat  AS    SELECT c.JID,        c.JEmpCode,        c.JEmpName,        " & _
                    "JCustomSex = CASE c.JCustomSex                          WHEN 0 THEN '男'                          ELSE '女'                     END,        " & _
                    "c.JCardClassID,        n.JClassName,        b.JDeptID,        JDepName = TDepartment.JClassName,        " & _
                    "b.JCustomID,        b.JBillDate,        b.JConsumeAmt,        b.JPayType,        " & _
                    "JPayTypeName = CASE b.JPayType                          WHEN 0 THEN '卡内余额'                          WHEN 1 THEN '现金'                          WHEN 2 THEN '卡内积分'                     END,        " & _
                    "JIntegralAmt = b.JIntegral,        u.JUserName,        b.JMemo FROM   TMemberconsumebill b        " & _
                    "LEFT OUTER JOIN TMembercard c             ON  c.JID = b.JCustomID        " & _
                    "LEFT OUTER JOIN TUser u             ON  u.JID = b.JInputrID        " & _
                    "LEFT OUTER JOIN TMemberCardClass n             ON  n.JID = c.JCardClassID        " & _
                    "LEFT OUTER JOIN TDepartment             ON  TDepartment.JID = b.JDeptID  "

        PRunTransCmd(CreateSql)

        '插入模块 1413 采购费用分摊单 TStockIOBill
        CreateSql = "insert into TBillInfo values" & _
                    "(1413,'采购费用分摊单','FS',0,'TStockIOBill') "
        PRunTransCmd(CreateSql)
        '插入下年单据号

        PInsTBillNumberForNextYear(1413)


        CreateSql = "INSERT INTO TBodyLocation " & vbTab & _
                    "SELECT 1413, 15, 36, 8, 8, 1, 1, 0, 1, '本页小计', '合计', 0, 0, 1, 1, 0 "
        PRunTransCmd(CreateSql)
        '插入TUserFunc TUserGroupFunc 权限
        CreateSql = "insert into TUserFunc values (1,1413,35010) " & _
                    "insert into TUserFunc values (1,1413,35020) " & _
                    "insert into TUserFunc values (1,1413,35030) " & _
                    "insert into TUserFunc values (1,1413,35040) " & _
                    "insert into TUserFunc values (1,1413,35050) " & _
                    " insert into TUserFunc values (1,1413,35051) " & _
                    " insert into TUserFunc values (1,1413,35060) " & _
                    " insert into tusergroupfunc values (1,1413,35010) " & _
                    " insert into tusergroupfunc values (1,1413,35020) " & _
                    " insert into tusergroupfunc values (1,1413,35030) " & _
                    " insert into tusergroupfunc values (1,1413,35040) " & _
                    " insert into tusergroupfunc values (1,1413,35050)" & _
                    " insert into tusergroupfunc values (1,1413,35051)" & _
                    " insert into tusergroupfunc values (1,1413,35060) "

        PRunTransCmd(CreateSql)
        CreateSql = " INSERT TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)" & _
                    "   values (1413,10,'JGoodsCode','货品编码','货品编码',25,1,1,1,45)    " & _
                    "INSERT TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)" & _
                    "  values (1413,20,'JGoodsName','货品名称','货品名称',40,1,1,1,80)    " & _
                    "INSERT TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)" & _
                    "  values (1413,30,'JModel','规格','规格',30,1,1,4,70)     " & _
                    "INSERT TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)" & _
                    "  values (1413,40,'JUnit','单位','单位',15,1,1,4,25)    " & _
                    "INSERT TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)" & _
                    "  values (1413,50,'JStockName','仓库','仓库',30,1,1,1,60)   " & _
                    "INSERT TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)" & _
                    "  values(1413,60,'JGridPrice','单价','单价',20,1,1,7,50)  " & _
                    "INSERT TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)" & _
                    "  values(1413,70,'JGridQty','数量','数量',20,1,1,7,60)   " & _
                    "INSERT TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)" & _
                    "   values(1413,80,'JGridAmt','金额','金额',25,1,1,7,65)  " & _
                    "INSERT TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)" & _
                    "   values(1413,90,'JSharedFeeAmt','本次分摊金额','本次分摊金额',25,1,1,7,85)   " & _
                    "INSERT TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)" & _
                    "   values(1413,100,'JTotalSharedAmt','已分摊金额','已分摊金额',25,1,1,7,85)   " & _
                    "INSERT TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)" & _
                    "   values(1413,110,'JUseBillCode','引用单号','引用单号',25,1,1,1,110)    " & _
                    "INSERT TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)" & _
                    "   values(1413,120,'JMemo','备注','备注',20,1,1,1,120) "
        PRunTransCmd(CreateSql)

        CreateSql = "insert into TopBottom values(1413,0,'采购费用分摊单','采购费用分摊单',85,10,0,1,'')  " & _
                    " insert into TopBottom values(1413,1,'机构','机    构:',20,25,0,1,'')  " & _
                    " insert into TopBottom values(1413,2,'日期','日    期:',75,25,0,1,'')  " & _
                    " insert into TopBottom values(1413,3,'单据编号','单据编号:',200,25,0,1,'') " & _
                    "  insert into TopBottom values(1413,4,'供应商','供 应 商:',130,25,0,1,'') " & _
                    "  insert into TopBottom values(1413,6,'经办人','经 办 人:',130,31,0,1,'') " & _
                    "  insert into TopBottom values(1413,7,'制单人','制 单 人:',20,150,1,1,'') " & _
                    "  insert into TopBottom values(1413,8,'审核人','审 核 人:',75,150,1,1,'') " & _
                    "  insert into TopBottom values(1413,9,'备注','备    注:',20,140,1,1,'') " & _
                    "  insert into TopBottom values(1413,10,'页码','第n页，共m页',20,131,0,0,'') " & _
                    "  insert into TopBottom values(1413,11,'公司名称','公司名称:',20,135,0,0,'') " & _
                    "  insert into TopBottom values(1413,12,'电话','电话:',20,135,0,0,'') " & _
                    "  insert into TopBottom values(1413,13,'自定义1','自定义文本1',20,135,0,0,'') " & _
                    "  insert into TopBottom values(1413,14,'自定义2','自定义文本2',20,135,0,0,'') " & _
                    "  insert into TopBottom values(1413,15,'自定义3','自定义文本3',20,135,0,0,'') " & _
                    "  insert into TopBottom values(1413,16,'自定义4','自定义文本4',20,135,0,0,'') " & _
                    "  insert into TopBottom values(1413,17,'自定义5','自定义文本5',20,135,0,0,'') " & _
                    "  insert into TopBottom values(1413,18,'自定义6','自定义文本6',20,135,0,0,'') " & _
                    "  insert into TopBottom values(1413,19,'自定义7','自定义文本7',20,135,0,0,'') " & _
                    "  insert into TopBottom values(1413,20,'自定义8','自定义文本8',20,135,0,0,'') " & _
                    "  insert into TopBottom values(1413,21,'自定义9','自定义文本9',20,135,0,0,'') " & _
                    "  insert into TopBottom values(1413,22,'自定义10','自定义文本10',20,135,0,0,'') " & _
                    "  insert into TopBottom values(1413,23,'地址','地    址：',20,135,0,0,'') " & _
                    "  insert into TopBottom values(1413,24,'打印时间','打印时间：',20,135,0,0,'JPrintTime') "
        PRunTransCmd(CreateSql)

        '增加底部备注
        CreateSql = "insert into TBottomMemo " & _
                        "select 1413 ,JNameNumber,JText,JxLocation,JyLocation,Jwidth,JIsMove,JIsPrint " & _
                        " from TBottomMemo where JFunctionID=1404 "
        PRunTransCmd(CreateSql)

        '修改视图 VStockIOGrid
        CreateSql = "alter VIEW VStockIOGrid                     AS  SELECT     dbo.TStockIOGrid.JGridStockID, CASE WHEN JGridStockID = 0 THEN '' ELSE TStock.JClassName END AS JStockName, dbo.TGoods.JGoodsCode,                        " & _
                    "dbo.TGoods.JGoodsName, dbo.TGoods.JModel, dbo.TGoods.JPlace,                        " & _
                    "CASE TGoods.JBrandID WHEN 0 THEN '' ELSE TBrand.JClassName END AS JBrandName,                        " & _
                    "CASE WHEN TStockIOGrid.JMultiUnitID = 0 THEN TGoods.JUnit ELSE ISNULL(TMultiUnit.JUnit, '') END AS JUnit,                        " & _
                    "CASE WHEN TStockIOGrid.JMultiUnitID = 0 THEN TGoods.JBarCode ELSE ISNULL(TMultiUnit.JBarCode, '') END AS JBarCode, dbo.TStockIOGrid.JID,                        " & _
                    "dbo.TStockIOGrid.JBillID, dbo.TStockIOGrid.JOrderID, dbo.TStockIOGrid.JGoodsID, dbo.TStockIOGrid.JColorName, dbo.TStockIOGrid.JGridQty,                        " & _
                    "dbo.TStockIOGrid.JGridPrice, dbo.TStockIOGrid.JFCurrencyPrice, dbo.TStockIOGrid.JExchangeRate,                        " & _
                    "dbo.TStockIOGrid.JGridQty * dbo.TStockIOGrid.JGridPrice AS JPreDiscAmt, dbo.TStockIOGrid.JDiscRate,                        " & _
                    "dbo.TStockIOGrid.JGridPrice * dbo.TStockIOGrid.JDiscRate AS JDiscedPrice,                        " & _
                    "CASE TStockIOGrid.JGridQty * TStockIOGrid.JDiscRate WHEN 0 THEN 0 ELSE ROUND(TStockIOGrid.JGridAmt / TStockIOGrid.JDiscRate / TStockIOGrid.JGridQty,                        " & _
                    "6) END AS JTaxGridPrice, dbo.TStockIOGrid.JGridAmt, dbo.TStockIOGrid.JFCurrencyAmt, dbo.TStockIOGrid.JOldPrice, dbo.TStockIOGrid.JCostPrice,                        " & _
                    "dbo.TStockIOGrid.JGridPrice * 0 AS JInPrice, dbo.TStockIOGrid.JClrPrice, dbo.TGoods.JRefCostPrice, dbo.TStockIOGrid.JPointSalePrice,                        " & _
                    "dbo.TStockIOGrid.JGridQty * ISNULL(dbo.TStockIOGrid.JPointSalePrice, 0.0) AS JPointSaleAmt, dbo.TStockIOGrid.JTaxRate,                        " & _
                    "ROUND(dbo.TStockIOGrid.JGridAmt / (1 + dbo.TStockIOGrid.JTaxRate), 2) AS JNoTaxAmt,                        " & _
                    "dbo.TStockIOGrid.JGridAmt - ROUND(dbo.TStockIOGrid.JGridAmt / (1 + dbo.TStockIOGrid.JTaxRate), 2) AS JTaxAmt, dbo.TStockIOGrid.JBatchCode,                        " & _
                    "dbo.TStockIOGrid.JProductiveDaten, dbo.TStockIOGrid.JExpirationDaten, dbo.TGoods.JAuthorisationCode, dbo.TGoods.JQualityPeriod,                        " & _
                    "dbo.TStockIOGrid.JUseID, dbo.TStockIOGrid.JUseBillType, dbo.TStockIOGrid.JMemo, dbo.TStockIOGrid.JSharedFeeAmt,                        " & _
                    "dbo.TStockIOGrid.JGridQty * dbo.TStockIOGrid.JGridPrice - dbo.TStockIOGrid.JGridAmt AS JDiscAmt, dbo.TStockIOGrid.JStockOutQty,                        " & _
                    "dbo.TStockIOGrid.JIsPresent, dbo.TStockIOGrid.JMultiUnitID, dbo.TStockIOGrid.JMultiUnitText, dbo.TStockIOGrid.JTransRate,                        " & _
                    "CASE TStockIOGrid.JIsPresent WHEN 0 THEN '' WHEN 1 THEN '' WHEN 2 THEN '赠' END AS JIsPresentName, dbo.TStockIOGrid.JSetID,                        " & _
                    "CASE WHEN tGRID.JSharedAmt IS NULL THEN 0 ELSE tGRID.JSharedAmt END AS JTotalSharedAmt,                        " & _
                    "CASE WHEN TStockIOGrid.JUseID = 0 THEN '' ELSE TGRID.JBillCode END AS JUseBillCode FROM         dbo.TStockIOGrid LEFT OUTER JOIN                       " & _
                    "dbo.TGoods ON dbo.TStockIOGrid.JGoodsID = dbo.TGoods.JID LEFT OUTER JOIN                       " & _
                    "dbo.TBrand ON dbo.TGoods.JBrandID = dbo.TBrand.JID LEFT OUTER JOIN                       " & _
                    "dbo.TMultiUnit ON dbo.TMultiUnit.JID = dbo.TStockIOGrid.JMultiUnitID LEFT OUTER JOIN                       " & _
                    "dbo.TStock ON dbo.TStock.JID = dbo.TStockIOGrid.JGridStockID LEFT OUTER JOIN                           " & _
                    "(SELECT     dbo.TStockIOGrid.JUseID, dbo.TStockIOGrid.JUseBillType, dbo.TStockIOBill.JBillCode, SUM(dbo.TStockIOGrid.JSharedFeeAmt)                                                     " & _
                    "AS JSharedAmt                             FROM          dbo.TStockIOGrid LEFT OUTER JOIN                                                    " & _
                    "dbo.TStockIOBill ON dbo.TStockIOGrid.JBillID = dbo.TStockIOBill.JID                             " & _
                    "WHERE      (dbo.TStockIOBill.JBillType = 1413) AND (dbo.TStockIOBill.JUseID <> - 1) AND (dbo.TStockIOBill.JPurchSaleMethod <> 4002) AND                                                     " & _
                    "(dbo.TStockIOGrid.JUseID > 0)                             " & _
                    "GROUP BY dbo.TStockIOGrid.JUseID, dbo.TStockIOGrid.JUseBillType, dbo.TStockIOBill.JBillCode) AS tGRID ON                        " & _
                    "dbo.TStockIOGrid.JUseID = tGRID.JUseID AND dbo.TStockIOGrid.JUseBillType = tGRID.JUseBillType "
        PRunTransCmd(CreateSql)

        '修改视图 VPSClrBalance
        CreateSql = "alter View VPSClrBalance                             as select                            TStockIOBill.JID,                          " & _
                    "TStockIOBill.JInputrID,                         TStockIOBill.JChkrID,                         TStockIOBill.JHandleID,                         " & _
                    "TStockIOBill.JBillType, TStockIOBill.JBillDate,                           TStockIOBill.JBillCode,  TStockIOBill.JSupClientID,                           " & _
                    "JSupClientName=isnull(TSupClient.JSupClientName,''),                           TStockIOBill.JBillAmt,                            " & _
                    "JClrAmt=isnull(TPayCollectClred.JClrAmt,0.0),                           JClrBalance=TStockIOBill.JBillAmt-isnull(TPayCollectClred.JClrAmt,0.0),                            " & _
                    "TStockIOBill.JDeptID,JDeptName=isnull(TDepartment.JClassName,''),                           " & _
                    "TStockIOBill.JSecondDeptID, JSecondDeptName=isnull(TSecondDept.JClassName,''),                           " & _
                    "TStockIOBill.JUseID,TStockIOBill.JMemo                  from                                 " & vbTab & _
                    "(select JID,JInputrID,JChkrID,JHandleID,JBillType,JBillDate,JBillCode,                           " & vbTab & _
                    "JSupClientID=case when JBillType in (1106,1206) then JSecondDeptID else JSupClientID end,                                " & vbTab & _
                    "JDeptID,JSecondDeptID,JUseID,JBillAmt=JBillAmt-JEscrowAmt ,JMemo                             " & vbTab & _
                    "  from TStockIOBill                               " & vbTab & _
                    " where JBillType in (1201,1101,1299,1199,1106,1206,1109,1209,1413) and JUseID>=0                            " & vbTab & _
                    "union all                                " & vbTab & _
                    "select JID,JInputrID,JChkrID,JHandleID,JBillType,JBillDate,JBillCode,JSupClientID=JTransportID, JDeptID,JSecondDeptID,JUseID,                              " & vbTab & _
                    " JBillAmt=JEscrowAmt ,JMemo                               " & vbTab & _
                    "from TStockIOBill                               " & vbTab & _
                    "where JBillType in (1201,1299,1199,1106,1206,1109,1209)                            " & vbTab & _
                    "and JUseID>=0 and JTransportID>0                           union all                                " & vbTab & _
                    "select JID,JInputrID,JChkrID,JHandleID,JBillType,JBillDate,JBillCode,JSupClientID=JTransportID, JDeptID,JSecondDeptID,JUseID,                              " & vbTab & _
                    " JBillAmt=JExpensesAmt   ,JMemo                            " & vbTab & _
                    "from TStockIOBill                               " & vbTab & _
                    "where JBillType=1101                           " & vbTab & _
                    "and JUseID>=0 and JTransportID>0                          " & vbTab & _
                    "union all                     " & vbTab & _
                    "select JID,JInputrID,JChkrID,JHandleID=0,JBillType,JBillDate,JBillCode,JSupClientID,JDeptID,JSecondDeptID=0,JUseID,                              " & vbTab & _
                    " JBillAmt=JTotalSettleAmt-JTotalSubAmt   ,JMemo                             " & vbTab & _
                    "from TSettleBill                               " & vbTab & _
                    "where  JUseID>=0                            union all                    " & vbTab & _
                    "select JID,JInputrID,JChkrID,JHandleID=0,JBillType,JBillDate,JBillCode,JSupClientID,JDeptID,JSecondDeptID=0,JUseID,                              " & vbTab & _
                    " JBillAmt     ,JMemo                           " & vbTab & _
                    "from TAdjBill                               " & vbTab & _
                    "where  JBilltype in (1404,1402) and JUseID>=0                       " & vbTab & _
                    "union all                           " & vbTab & _
                    "select TPosBill.JID,JInputrID,JChkrID,TPosBill.JHandleID,TPosBill.JBillType,TPosBill.JBillDate,TPosBill.JBillCode,                          " & vbTab & _
                    " TPosBill.JSupClientID,JDeptID=TStock.JDeptID,TPosBill.JSecondDeptID,JUseID=0,                           " & vbTab & _
                    "TPosBill.JBillAmt  ,JMemo                         " & vbTab & _
                    " from                            " & vbTab & _
                    "        (select JID,JMachineID,JStockID,JInputrID,JChkrID=0,JHandleID,JBillType=1207,JBillDate,JBillCode=CONVERT(varchar(20),JSequenceID),                           " & vbTab & _
                    "        JSupClientID,JDeptID=0,JSecondDeptID=0,JUseID=0,JBillAmt=JCollectAmt from TPosBill             " & vbTab & vbTab & vbTab & _
                    " left outer join (select JBillID,JCollectAmt from tposcollectgrid             " & vbTab & vbTab & vbTab & _
                    "where JSettlementID IN(select JID from TPosSettlement where JMarkID=2)) as tposcollectgrid            " & vbTab & vbTab & vbTab & _
                    "on JBillID=TPosBill.JID where JSupClientID >0                    " & vbTab & _
                    "        union all                            " & vbTab & _
                    "        select JID=TPosBillHist.JBillID,JMachineID,JStockID,JInputrID,JChkrID=0,JHandleID,JBillType=1207,JBillDate,JBillCode=CONVERT(varchar(20),JSequenceID),                           " & vbTab & _
                    "        JSupClientID,JDeptID=0,JSecondDeptID=0,JUseID=0,JBillAmt=JCollectAmt from TPosBillHist                         " & _
                    "left outer join (select JBillID,JCollectAmt from tposcollectgridhist             " & vbTab & vbTab & vbTab & _
                    "where JSettlementID IN(select JID from TPosSettlement where JMarkID=2)) as tposcollectgridhist            " & vbTab & vbTab & vbTab & _
                    "on tposcollectgridhist.JBillID=TPosBillHist.JBillID where JSupClientID >0                        ) as TPosBill                          " & vbTab & _
                    "left outer join TSupClient as TSupClient on TSupClient.JID=TPosBill.JSupClientID                          " & vbTab & _
                    "left outer join TStock as TStock on TStock.JID=TPosBill.JStockID                  )                           " & vbTab & _
                    "as TStockIOBill                             left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID                             " & _
                    "left outer join TDepartment as TSecondDept on TSecondDept.JID=TStockIOBill.JSecondDeptID                             " & _
                    "left outer join TSupClient on TSupClient.JID=TStockIOBill.JSupClientID                             left outer join                                       " & _
                    "(select a.JUseBillType,a.JUseID,a.JSupClientID,                                      sum(a.JClrAmt) as JClrAmt                       " & vbTab & _
                    "from" & vbTab & "(select TPayCollectGrid.JUseBillType,TPayCollectGrid.JUseID,TPayCollectBill.JSupClientID,                                      " & _
                    "JClrAmt=sum(TPayCollectGrid.JCurClrAmt+TPayCollectGrid.JCurDiscAmt+TPayCollectGrid.JCurExpensesAmt)                                         " & _
                    "from TPayCollectGrid                                         left outer join TPayCollectBill on TPayCollectBill.JID=TPayCollectGrid.JBillID                                        " & _
                    "where TPayCollectGrid.JUseBillType in (1201,1101,1299,1199,1106,1206,1109,1209,1207,1513,1514,1515,1402,1404)                                   " & _
                    "and TPayCollectGrid.JUseID>0                                         " & _
                    "group by TPayCollectGrid.JUseBillType,TPayCollectGrid.JUseID,TPayCollectBill.JSupClientID                       " & vbTab & _
                    "union all                       " & vbTab & vbTab & _
                    "(select JUseBillType=TStockIOBill.JBillType,JUseID=TStockIOBill.JID,TStockIOBill.JSupClientID,                       " & vbTab & vbTab & _
                    "       JCurClrAmt=sum(JPreCollectAmt)                       " & vbTab & vbTab & _
                    "from   TPreCollect                       " & vbTab & vbTab & _
                    "left outer join TOrderBill on TOrderBill.JID =TPreCollect.JBillID and TOrderBill.JBillType =TPreCollect.JBillType                        " & vbTab & vbTab & _
                    "left outer join TStockIOBill on TOrderBill.JID =TStockIOBill.JUseID and TOrderBill.JBillType =TStockIOBill.JUseBillType                        " & vbTab & vbTab & _
                    "where TPreCollect.jbillType=1302 and TStockIOBill.JUseID >=0 and JBillID in (Select JUseID from TStockIOBill where JBillType =1201 and JUseID >0 and JUseBillType=1302)                       " & vbTab & vbTab & _
                    "group by TStockIOBill.JBillType,TStockIOBill.JID,TStockIOBill.JSupClientID)                               union all                       " & vbTab & vbTab & _
                    "select JUseBillType=TStockIOBill.JBillType,JUseID=TStockIOBill.JID,TStockIOBill.JSupClientID,                       " & vbTab & vbTab & _
                    "       JCurClrAmt=sum(JPreCollectAmt)                       " & vbTab & vbTab & _
                    "from   TPreCollect                       " & vbTab & vbTab & _
                    "left outer join TStockIOBill on TStockIOBill.JID =TPreCollect.JBillID and TStockIOBill.JBillType =TPreCollect.JBillType                        " & vbTab & vbTab & _
                    "where TPreCollect.jbillType=1201 and TStockIOBill.JUseID >=0                       " & vbTab & vbTab & _
                    "group by TStockIOBill.JBillType,TStockIOBill.JID,TStockIOBill.JSupClientID) as a                       " & vbTab & _
                    "group by a.JUseBillType,a.JUseID,a.JSupClientID                       " & vbTab & _
                    ") as TPayCollectClred                                  on TPayCollectClred.JUseBillType=TStockIOBill.JBillType                                   " & _
                    "and TPayCollectClred.JUseID=TStockIOBill.JID                                     and TPayCollectClred.JSupClientID=TStockIOBill.JSupClientID  "
        PRunTransCmd(CreateSql)

        '修改存储过程 CPayCollectAccGather
        CreateSql = "alter proc CPayCollectAccGather(@sMachineCode varchar(100)='1',                                                                    " & _
                    "@sDeptID varchar(200)='',                                                                    @sSupClientID varchar(500)='',                                                                    " & _
                    "@sReportID varchar(30)='',                                                                    @sBeginDate datetime,                                                                    " & _
                    "@sEndDate datetime,                                                                    @sFields varchar(1000)=' * ',                                                                    " & _
                    "@sSelectCon varchar(1000)='')                        as                         declare @iCurYear int                        declare @iCurMonth int                        " & _
                    "declare @iMinYear int                        declare @iMinMonth int                        declare @sDate varchar(12)                        " & _
                    "declare @sBeginTable varchar(50)                         declare @sFirstDay varchar(50)                         declare @dNextMonth datetime                        " & _
                    "declare @sParameterCon varchar(1000)                         declare @sParameterCon2 varchar(1000)                         declare @sFirstCon varchar(500)                         " & _
                    "declare @sPeriodCon varchar(500)                        declare @sSupClientOrDept varchar(30)                        declare @sBillType varchar(100)                        " & _
                    "declare @sIntoTable varchar(500)                         declare @sFirstsql varchar(5000)                         declare @sql varchar(8000)                         " & _
                    "if @sMachineCode<>''                         begin                           set @sIntoTable='tmp' + @sMachineCode+ 'PayColGather'                              " & _
                    "exec('if exists(select * from sysobjects where name =''' + @sIntoTable +''')                                   drop table ' + @sIntoTable)                        end                        " & _
                    "select @iCurYear=JPara from tsystempara where JID=41006                        select @iCurMonth=JPara from tsystempara where JID=41007                        " & _
                    "select @iMinYear=min(JYear) from TPayCollectAccHist                        select @iMinMonth=right(min(JYear*100+JMonth),2) from TPayCollectAccHist                        " & _
                    "if year(@sBeginDate)*100+month(@sBeginDate)>=@iCurYear*100+@iCurMonth                           set @sBeginTable='TPayCollectAcc'                        " & _
                    "else                          set @sBeginTable='TPayCollectAccHist'                        if @sReportID in (61507,61609,61601)                         begin                          " & _
                    "set @sSupClientOrDept='JSupClientID'                          set @sBillType =' and JBillType in (1101,1299,1109,1404,1501,1413)'                          end                         " & _
                    "else if @sReportID in (61517,61509,61602)                         begin                          set @sSupClientOrDept='JSupClientID'                          " & _
                    "set @sBillType =' and JBillType in (1201,1199,1209,1207,1402,1502,1302)'                          end                         " & _
                    "else if @sReportID in (61518,61519)                         begin                          set @sSupClientOrDept='JSecondDeptID'                          " & _
                    "set @sBillType =' and JBillType in (1206,1508)'                          end                         else if @sReportID in (61520,61521)                         begin                          " & _
                    "set @sSupClientOrDept='JSecondDeptID'                          set @sBillType =' and JBillType in (1106,1507)'                          end                         " & _
                    "else if @sReportID in (61406)                         begin                          set @sSupClientOrDept='JSupClientID'                          set @sBillType =''                          end                         " & _
                    "else if @sReportID =''                         begin                          set @sSupClientOrDept=''                          set @sBillType =''                          end                        " & _
                    "set @sParameterCon =''                        if @sSupClientID<>'0' and len(@sSupClientID) <>''                          " & _
                    "set @sParameterCon =' and '+@sSupClientOrDept+' in (' +@sSupClientID + ')'                        if @sDeptID<>'0' and len(@sDeptID)<>''                         " & _
                    "set @sParameterCon =@sParameterCon+ ' and JDeptID in (' +@sDeptID + ')'                        set @sParameterCon2=@sParameterCon                        " & _
                    "if @sSupClientOrDept='JSecondDeptID'                         set @sParameterCon2=replace(@sParameterCon2,'JSecondDeptID','JDeptAsSupClientID')                        " & _
                    "if (year(@sBeginDate)*100+month(@sBeginDate))>=(@iCurYear*100+@iCurMonth)                           " & _
                    "set @sFirstCon =@sParameterCon2 + ' and JYear=' + convert(varchar(4),@iCurYear) +' and JMonth =' + convert(varchar(2),@iCurMonth)                        " & _
                    "else if (year(@sBeginDate)*100+month(@sBeginDate))=(@iMinYear*100+@iMinMonth)                          " & _
                    "set @sFirstCon =@sParameterCon2 + ' and JYear=' + convert(varchar(4),@iMinYear) +' and JMonth =' + convert(varchar(2),@iMinMonth)                        " & _
                    "else                          set @sFirstCon =@sParameterCon2 + ' and JYear=' + convert(varchar(4),year(@sBeginDate)) +' and JMonth =' + convert(varchar(2),month(@sBeginDate))                        " & _
                    "if left(ltrim(@sFirstCon),3)='and'                          set @sFirstCon=' Where ' +substring(@sFirstCon,5,len(@sFirstCon))                        " & _
                    "set @sql='                             select JDeptID,JSupClientID,JDeptAsSupClientID as JSecondDeptID,JPeriodOpenAmt=JOpenAmt,JPeriodOutAmt=convert(decimal(18,4),0.0),JOpenAmt=convert(decimal(18,4),0.0),                                    " & _
                    "JCurrentInAmt=convert(decimal(18,4),0.0),JCurrentOutAmt=convert(decimal(18,4),0.0),JEndAmt=convert(decimal(18,4),0.0),                                    " & _
                    "JPeriodEndAmt=convert(decimal(18,4),0.0)                              into  ' + @sIntoTable +'                             from '                               " & _
                    "+ @sBeginTable + @sFirstCon                        exec(@sql)                         if (year(@sBeginDate)*100+month(@sBeginDate))<(@iMinYear*100+@iMinMonth)                         begin                          " & _
                    "set @sDate=convert(varchar(4),@iMinYear) +'-'+convert(varchar(4),@iMinMonth)+'-01'                          " & _
                    "set @sBeginDate = convert(datetime,convert(varchar(12),@sDate,101))                         end                        begin                        " & _
                    "if (year(@sBeginDate)*100+month(@sBeginDate))>(@iCurYear*100+@iCurMonth)                         " & _
                    "set @sFirstDay = convert(varchar(4),@iCurYear) +'-'+convert(varchar(4),@iCurMonth)+'-01'                        else                         " & _
                    "set @sFirstDay = convert(varchar(4),year(@sBeginDate)) + '-' + convert(varchar(2),month(@sBeginDate)) +'-01'                        " & _
                    "set @sPeriodCon =@sParameterCon +' and JBillDate >=''' + convert(varchar(20),@sFirstDay,101)                                     " & _
                    "+''' and JBillDate <''' + convert(varchar(20),@sBeginDate,101)  +'''' +@sBillType                        " & _
                    "if left(@sPeriodCon,4)=' and'                         set @sPeriodCon=' Where ' +substring(@sPeriodCon,5,len(@sPeriodCon))                        " & _
                    "set @sFirstsql=' union all                                    select JDeptID,JSupClientID,JSecondDeptID,JOpenAmt=0.0,JPeriodOutAmt=0.0,sum(JCurrentInAmt) as JCurrentInAmt,                                          " & _
                    "sum(JCurrentOutAmt) as JCurrentOutAmt                                    from VAccPayRecList '+ @sPeriodCon + ' Group by JDeptID,JSupClientID,JSecondDeptID'                        end                        " & _
                    "if year(@sBeginDate)*100+month(@sBeginDate)>=@iCurYear*100+@iCurMonth                         " & _
                    "set @sFirstCon =@sParameterCon2+' and JYear=' + convert(varchar(4),@iCurYear) +' and JMonth =' + convert(varchar(2),@iCurMonth)                         else                         " & _
                    "set @sFirstCon =@sParameterCon2+' and JYear=' + convert(varchar(4),year(@sBeginDate)) +' and JMonth =' + convert(varchar(2),month(@sBeginDate))                        " & _
                    "if left(ltrim(@sFirstCon),3)='and'                          set @sFirstCon=' Where ' +substring(@sFirstCon,5,len(@sFirstCon))                        " & _
                    "set @sql='                           insert into  ' + @sIntoTable +'                            " & _
                    "select JDeptID,JSupClientID,JSecondDeptID,JPeriodOpenAmt=convert(decimal(18,4),0.0),JPeriodOutAmt=convert(decimal(18,4),0.0),                                  " & _
                    "JOpenAmt = convert(decimal(18,4),JOpenAmt+JCurrentInAmt-JCurrentOutAmt),                                  " & _
                    "JCurrentInAmt=convert(decimal(18,4),0.0),JCurrentOutAmt=convert(decimal(18,4),0.0),                                  " & _
                    "JEndAmt=convert(decimal(18,4),0.0),JPeriodEndAmt=convert(decimal(18,4),0.0)                           from                             " & _
                    "(select JDeptID,JSupClientID,JDeptAsSupClientID as JSecondDeptID,                                    " & _
                    "JOpenAmt=convert(decimal(18,4),JOpenAmt),JPeriodOutAmt=convert(decimal(18,4),0.0),JCurrentInAmt=convert(decimal(18,4),0.0),JCurrentOutAmt=convert(decimal(18,4),0.0)                             " & _
                    "from ' + @sBeginTable +                              @sFirstCon+ @sFirstsql +') as a '                        exec(@sql)                        print(@sql)                       " & _
                    "set @sFirstCon =@sParameterCon + ' and JBillDate >=''' + convert(varchar(20),@sBeginDate,101)                              " & _
                    "+''' and JBillDate <''' + convert(varchar(20),dateadd(day,1,@sEndDate),101) +'''' +@sBillType                        " & _
                    "if left(ltrim(@sFirstCon),3)='and'                          set @sFirstCon=' Where ' +substring(@sFirstCon,5,len(@sFirstCon))                        " & _
                    "set @sql='                           insert into ' + @sIntoTable +'                            " & _
                    "select JDeptID,JSupClientID,JSecondDeptID,JPeriodOpenAmt=convert(decimal(18,4),0.0),JPeriodOutAmt=convert(decimal(18,4),0.0), JOpenAmt=convert(decimal(18,4),0.0),                                  " & _
                    "JCurrentInAmt,JCurrentOutAmt,JEndAmt=convert(decimal(18,4),0.0),JPeriodEndAmt=convert(decimal(18,4),0.0)                           " & _
                    "from VAccPayRecList  '+ @sFirstCon                                            exec(@sql)                       " & _
                    "declare @sLastPeriodDate varchar(20)                      " & _
                    "set @sLastPeriodDate=convert(varchar(4),year(@sBeginDate))+'-'+convert(varchar(2),Month(@sBeginDate)) +'-01'                     " & _
                    "set @sFirstCon =@sParameterCon + ' and JBillDate >=''' + convert(varchar(20),@sLastPeriodDate,101)                              " & _
                    "+''' and JBillDate <''' + CONVERT(varchar(20),dateadd(day,1,@sEndDate),101) +'''' +@sBillType                        " & _
                    "if left(ltrim(@sFirstCon),3)='and'                     set @sFirstCon=' Where ' +substring(@sFirstCon,5,len(@sFirstCon))                   " & _
                    "set @sql='                             insert into ' +@sIntoTable + '                              " & _
                    "select JDeptID,JSupClientID,JSecondDeptID,JPeriodOpenAmt=convert(decimal(18,4),0.0),JPeriodOutAmt=convert(decimal(18,4),0.0),JOpenAmt=convert(decimal(18,4),0.0),                                  " & _
                    "JCurrentInAmt=convert(decimal(18,4),0.0),JCurrentOutAmt=convert(decimal(18,4),0.0),JEndAmt=convert(decimal(18,4),0.0),                                  " & _
                    "JPeriodEndAmt=sum(JCurrentInAmt-JCurrentOutAmt)                                 from VAccPayRecList '+ @sFirstCon +                                " & _
                    "' group by  JDeptID,JSupClientID,JSecondDeptID'                        exec(@sql)                     " & _
                    "set @sLastPeriodDate=convert(varchar(4),year(@sBeginDate))+'-'+convert(varchar(2),Month(@sBeginDate)) +'-01'                     " & _
                    "set @sFirstCon =@sParameterCon + ' and JBillDate >=''' + convert(varchar(20),@sLastPeriodDate,101)                              " & _
                    "+''' and JBillDate <''' + convert(varchar(20),dateadd(day,1,@sEndDate),101) +'''' +@sBillType                        " & _
                    "if left(ltrim(@sFirstCon),3)='and'                          set @sFirstCon=' Where ' +substring(@sFirstCon,5,len(@sFirstCon))                   " & _
                    "set @sql='                             insert into ' +@sIntoTable + '                              " & _
                    "select JDeptID,JSupClientID,JSecondDeptID,JPeriodOpenAmt=convert(decimal(18,4),0.0),JPeriodOutAmt=sum(JCurrentOutAmt) ,JOpenAmt=convert(decimal(18,4),0.0),                                  " & _
                    "JCurrentInAmt=convert(decimal(18,4),0.0),JCurrentOutAmt=convert(decimal(18,4),0.0),JEndAmt=convert(decimal(18,4),0.0),                                  " & _
                    "JPeriodEndAmt=convert(decimal(18,4),0.0)                               from VAccPayRecList '+ @sFirstCon +                                " & _
                    "' group by  JDeptID,JSupClientID,JSecondDeptID'                         exec(@sql)                  " & _
                    "set @sql='                           select '+@sFields+'                           from                              " & _
                    "(select a.JDeptID,                                 JDeptCode=isnull(TDepartment.JClassCode,''''),                                 " & _
                    "JDeptName=isnull(TDepartment.JClassName,''''),                                 JClassID=isnull(TSupClient.JClassID,0),                                 " & _
                    "JClassCode=isnull(TBasicSort.JClassCode,''''),                                 JClassName=isnull(TBasicSort.JClassName,''''),                                 " & _
                    "JSecondDeptID,                                 JSecondDeptCode=isnull(TSecondDept.JClassCode,''''),                                 " & _
                    "JSecondDeptName=isnull(TSecondDept.JClassName,''''),                                 JSupClientID,                                 " & _
                    "JFunctionID=isnull(TSupClient.JFunctionID,0),                                 JSupClientCode=isnull(TSupClient.JSupClientCode,''''),                                 " & _
                    "JSupClientName=isnull(TSupClient.JSupClientName,''''),                                 JPropertiesID=isnull(JPropertiesID,0),                                 " & _
                    "JPeriodOpenAmt,                                 JOpenAmt,                                 JCurrentInAmt,                                 JCurrentOutAmt,                                 " & _
                    "JEndAmt,                                 JPeriodEndAmt                              from                                 (                                 " & _
                    "select JDeptID,JSupClientID,JSecondDeptID,JPeriodOpenAmt=case when sum(JPeriodOpenAmt-JPeriodOutAmt)<0 then 0 else sum(JPeriodOpenAmt-JPeriodOutAmt) end ,sum(JOpenAmt) as JOpenAmt,                                        " & _
                    "sum(JCurrentInAmt) as JCurrentInAmt,                                        sum(JCurrentOutAmt) as JCurrentOutAmt,JEndAmt=sum(JOpenAmt+JCurrentInAmt-JCurrentOutAmt),                                         " & _
                    "JPeriodEndAmt=case when sum(JPeriodOpenAmt-JPeriodOutAmt)<0 then isnull(sum( JOpenAmt+JCurrentInAmt-JCurrentOutAmt),0.0)                                                   " & _
                    "else isnull(sum(JOpenAmt+JCurrentInAmt-JCurrentOutAmt-JPeriodOpenAmt+JPeriodOutAmt ),0.0) end                                from                                  " & _
                    "' + @sIntoTable +'                                  group by JDeptID,JSupClientID,JSecondDeptID                                ) as a                              " & _
                    "left outer join TDepartment on TDepartment.JID=a.JDeptID                               left outer join TSupClient on TSupClient.JID=a.JSupClientID                               " & _
                    "left outer join TDepartment as TSecondDept on TSecondDept.JID=a.JSecondDeptID                               " & _
                    "left outer join TBasicSort on TBasicSort.JID=TSupClient.JClassID                                  )as b                            ' + @sSelectCon                   " & _
                    "exec(@sql)                    exec('if exists(select * from sysobjects where name =''' + @sIntoTable +''')                                   drop table ' + @sIntoTable)  "
        PRunTransCmd(CreateSql)

        '修改视图 VAccPayRecList
        CreateSql = "alter  View VAccPayRecList                                    as select                                    TAccRecList.JID,                                   " & _
                    "TAccRecList.JBillType,                                      TAccRecList.JSecondDeptID,TAccRecList.JBillDate,TAccRecList.JBillCode,JCustomBillCode,                            " & _
                    "TAccRecList.JDeptID,                              JDeptCode=TDepartMent.JClassCode,                                JDeptName=TDepartMent.JClassName,                              " & _
                    "TAccRecList.JSupClientID,                               JSupClientCode=isnull(TSupClient2.JSupClientCode,''),                             " & _
                    "JSupClientName=isnull(TSupClient2.JSupClientName,''),                                   JMemo=TAccRecList.JMemo, JMemo2,                                 " & _
                    "JSummary='['+isnull(TBillInfo.JName,'零售单据')+']'+isnull('['+TSupClient.JSupClientName+']','')                                    " & _
                    "+isnull('['+TEmployee.JEmpName+']','')+TAccRecList.JMemo,                                    TAccRecList.JCurrentInAmt,TAccRecList.JCurrentOutAmt,JBalanceAmt=0.0                              " & _
                    "from                                       (select JID,JDeptID,JSupClientID=case when TStockIOBill.JBillType in (1106,1206) then 0 else JSupClientID end,                  " & _
                    "JSecondDeptID=case when TStockIOBill.JBillType in (1106,1206) then JSecondDeptID else 0 end,JBillDate,JBillCode,JCustomBillCode,TStockIOBill.JBillType,                                        " & _
                    "JHandleID,JClientID=JTransportID,JMemo,JMemo2=JClientAddr,                                      " & _
                    "JCurrentInAmt=case TStockIOBill.JBillType when 1106 then -JBillAmt else JBillAmt end,                                        " & _
                    "JCurrentOutAmt=case TStockIOBill.JBillType when 1106 then -JEscrowAmt                                                                             " & _
                    "when 1201 then isnull(TPreCollect.JPreCollectAmt,0)+ JEscrowAmt                                                                     else JEscrowAmt end                                         " & _
                    "from TStockIOBill                                          left outer join                              " & _
                    "(select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect group by JBillID,JBillType)                               as TPreCollect                           " & _
                    "on TStockIOBill.JID =TPreCollect.JBillID and TStockIOBill.JBillType =TPreCollect.JBillType                                  " & _
                    "where JUseID>=0 and TStockIOBill.JBillType in (1101,1299,1106,1109,1201,1199,1206,1209,1413)                 union all                                        " & _
                    "select JID,JDeptID,JSupClientID=JTransportID,JSecondDeptID,JBillDate,JBillCode,JCustomBillCode,                                        " & _
                    "JBillType,JHandleID,JClientID=JSupClientID,JMemo,JMemo2=JClientAddr,                                           " & _
                    "JCurrentInAmt=case  when JBillType in (1101,1299) then JExpensesAmt                                              " & _
                    "when JBillType in (1201,1199,1206) then JEscrowAmt                                              when JBillType in (1106) then -JEscrowAmt end,                         " & _
                    "JCurrentOutAmt=0.0                                       from TStockIOBill                                         " & _
                    "where JUseID>=0 and JBillType in (1101,1299,1106,1201,1199,1206) and JTransportID>0                                  union all                                        " & _
                    "select JID,JDeptID,JSupClientID,JSecondDeptID=0,JBillDate,JBillCode,JCustomBillCode,JBillType,JHandleID,                                        " & _
                    "JClientID=0,JMemo,JMemo2='',JCurrentInAmt=JBillAmt,JCurrentOutAmt=0.0                                         from TAdjBill                                         " & _
                    "where JUseID>=0 and JBillType in (1404,1402)                                   union all                                        " & _
                    "select JID=0,TStock.JDeptID,TPosBill.JSupClientID,JSecondDeptID=0,TPosBill.JBillDate,                                        " & _
                    "JBillCode=cast(TPosBill.JSequenceID as varchar(20)),JCustomBillCode='',JBillType=1207,TPosBill.JHandleID,                                        " & _
                    "JClientID=0,TPosBill.JMemo,JMemo2='',JCurrentInAmt=isnull(JCollectAmt,0),JCurrentOutAmt=0.0                                         from TPosBill                      " & _
                    "left outer join (select JBillID,JCollectAmt from tposcollectgrid            " & vbTab & vbTab & _
                    "         where JSettlementID IN(select JID from TPosSettlement where JMarkID=2)) as tposcollectgrid           " & vbTab & vbTab & vbTab & _
                    "     on tposcollectgrid.JBillID=TPosBill.JID                               left outer join TStock on TStock.JID=TPosBill.JStockID                          " & _
                    "where TPosBill.JSupClientID>0                                  union all                                        " & _
                    "select JID=0,TStock.JDeptID,TPosBillHist.JSupClientID,JSecondDeptID=0,TPosBillHist.JBillDate,                                        " & _
                    "JBillCode=cast(TPosBillHist.JSequenceID as varchar(20)),JCustomBillCode='',JBillType=1207,TPosBillHist.JHandleID,                                        " & _
                    "JClientID=0,TPosBillHist.JMemo,JMemo2='',JCurrentInAmt=isnull(JCollectAmt,0),JCurrentOutAmt=0.0                                          from TPosBillHist                    " & _
                    "left outer join (select JBillID,JCollectAmt from tposcollectgridhist            " & vbTab & _
                    "         where JSettlementID IN(select JID from TPosSettlement where JMarkID=2)) as tposcollectgridhist           " & vbTab & vbTab & _
                    "     on tposcollectgridhist.JBillID=TPosBillHist.JBillID                                  left outer join TStock on TStock.JID=TPosBillHist.JStockID                                         " & _
                    "where TPosBillHist.JSupClientID>0                     union all                                        " & _
                    "select JID,JDeptID,JSupClientID=case when JBillType in (1507,1508) then 0 else JSupClientID end,                                        " & _
                    "JSecondDeptID=case when JBillType in (1507,1508) then JSupClientID else 0 end,                          " & _
                    "JBillDate,JBillCode,JCustomBillCode='',JBillType,JHandleID,JClientID=0,JMemo,JMemo2='',                       JCurrentInAmt=0.0,                                        " & _
                    "JCurrentOutAmt=case when JBillType =1507 then -JBillAmt                                              else JBillAmt end                                        " & _
                    "from TPayCollectBill                                         where JUseID>=0 and JBillType in (1501,1502,1507,1508)                            union all                                        " & _
                    "select torderbill.JID,JDeptID,JSupClientID,JSecondDeptID =0,JBillDate,JBillCode,JCustomBillCode='',torderbill.JBillType,                                        " & _
                    "JHandleID,JClientID=0,JMemo,JMemo2='',                               JCurrentInAmt=0.0,                                        JCurrentOutAmt=JPreCollectAmt                           " & _
                    "from (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect where JBillType =1302                                  " & _
                    "group by JBillID,JBillType) as TPreCollect                           left outer join torderbill                            " & _
                    "on TOrderBill.JID =TPreCollect.JBillID and TOrderBill.JBillType =TPreCollect.JBillType                                 where JUseID <>-1                           ) as TAccRecList                                  " & _
                    "left outer join TBillInfo on TAccRecList.JBillType=TBillInfo.JID                                  left outer join TEmployee on TEmployee.JID=TAccRecList.JHandleID                                  " & _
                    "left outer join TSupClient on TSupClient.JID=TAccRecList.JClientID                          " & _
                    "left outer join TSupClient as TSupClient2 on TSupClient2.JID=TAccRecList.JSupClientID                        " & _
                    "left outer join TDepartMent on TDepartMent.JID=TAccRecList.JDeptID  "
        PRunTransCmd(CreateSql)

        '修改视图 VBillSettleStatus
        CreateSql = "alter VIEW VBillSettleStatus           as select TStockIOBill.JBillDate,TStockIOBill.JBillType,TStockIOBill.JDeptID,           " & _
                    "TStockIOBill.JSupClientID,TSupClient.JFunctionID,JPurchSaleAmt=TStockIOBill.JBillAmt,           JClredAmt=isnull(TPayCollectGrid.JClredAmt,0),           " & _
                    "JBalanceAmt=TStockIOBill.JBillAmt-isnull(TPayCollectGrid.JClredAmt,0)           from                " & _
                    "(select JID,JBillDate,JBillType,JDeptID,JSupClientID,JBillAmt=JBillAmt-JEscrowAmt               from TStockIOBill               " & _
                    "where JBillType in (1101,1199,1201,1299,1109,1209,1413) and JUseID>=0               and year(JBillDate)*100+month(JBillDate)               " & _
                    "<=(select JPara from TSystemPara where JID=41006)*100               +(select JPara from TSystemPara where JID=41007)                          union all                " & _
                    "select JID,JBillDate,JBillType,JDeptID,JSupClientID=JTransportID,JBillAmt=JEscrowAmt               from TStockIOBill               " & _
                    "where JBillType in (1101,1199,1201,1299,1109,1209) and JUseID>=0 and JTransportID>0               and year(JBillDate)*100+month(JBillDate)               " & _
                    "<=(select JPara from TSystemPara where JID=41006)*100               +(select JPara from TSystemPara where JID=41007))                        as TStockIOBill           " & _
                    "left outer join                (select TPayCollectGrid.JUseID,TPayCollectBill.JSupClientID,               " & _
                    "JClredAmt=sum(TPayCollectGrid.JCurClrAmt+TPayCollectGrid.JCurDiscAmt+TPayCollectGrid.JCurExpensesAmt)                from TPayCollectGrid                " & _
                    "left outer join TPayCollectBill on TPayCollectBill.JID=TPayCollectGrid.JBillID               where TPayCollectGrid.JUseID>0               " & _
                    "group by TPayCollectGrid.JUseID,TPayCollectBill.JSupClientID)           as TPayCollectGrid            " & _
                    "on TPayCollectGrid.JUseID=TStockIOBill.JID and TPayCollectGrid.JSupClientID=TStockIOBill.JSupClientID           " & _
                    "left outer join TSupClient on TStockIOBill.JSupClientID=TSupClient.JID           union all           " & _
                    "select JBillDate=cast(JYear as varchar(4))+'-'+cast(JMonth as varchar(2))+'-01',           " & _
                    "JBillType=case JFunctionID when 30700 then 1201 when 30800 then 1101 end,           " & _
                    "JDeptID,JSupClientID,JFunctionID,JPurchSaleAmt=0.0,JClredAmt=0.0,JBalanceAmt=JOpenAmt           from VPayCollectGather           " & _
                    "where JYear*100+JMonth=(select min(JYear*100+JMonth) from VPayCollectGather) "
        PRunTransCmd(CreateSql)

        '修改视图 VCurPayCollectAcc
        CreateSql = "alter  VIEW VCurPayCollectAcc                           as select                           " & _
                    "JDeptID,JSupClientID,JYear,JMonth,JOpenAmt=sum(JOpenAmt),                          " & _
                    "JCurrentInAmt=sum(JCurrentInAmt), JCurrentOutAmt=sum(JCurrentOutAmt),                          " & _
                    "JEndAmt=sum(JOpenAmt)+sum(JCurrentInAmt)-sum(JCurrentOutAmt),JDeptAsSupClientID                   from                               " & _
                    "(select JDeptID,JSupClientID,JYear,JMonth,JOpenAmt,                          JCurrentInAmt=0.0,JCurrentOutAmt=0.0,JDeptAsSupClientID                                " & _
                    "from TPayCollectAcc                             union all                                " & _
                    "select JDeptID,JSupClientID=case when TStockIOBill.JBillType in (1106,1206) then 0 else JSupClientID end,                               " & _
                    "JYear=year(JBillDate),JMonth=month(JBillDate),JOpenAmt=0.0,                              " & _
                    "JCurrentInAmt=case TStockIOBill.JBillType when 1106 then -JBillAmt else JBillAmt end,                               " & _
                    "JCurrentOutAmt=case TStockIOBill.JBillType when 1106 then -JEscrowAmt when 1201 then isnull(TPreCollect.JPreCollectAmt,0)+JEscrowAmt else JEscrowAmt end,                               " & _
                    "JDeptAsSupClientID=case when TStockIOBill.JBillType in (1106,1206) then JSecondDeptID else 0 end                               from TStockIOBill                           " & _
                    "left outer join (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect group by JBillID,JBillType) as TPreCollect                " & vbTab & vbTab & _
                    "on TStockIOBill.JID =TPreCollect.JBillID and TStockIOBill.JBillType =TPreCollect.JBillType                   " & _
                    "where year(JBillDate)=(select JPara from TSystemPara where JID=41006)                             " & _
                    "and month(JBillDate)=(select JPara from TSystemPara where JID=41007)                               " & _
                    "and JUseID>=0 and TStockIOBill.JBillType in (1101,1299,1106,1109,1201,1199,1206,1209,1413)                         union all                              " & _
                    "select JDeptID,JSupClientID=JTransportID,JYear=year(JBillDate),JMonth=month(JBillDate),                          JOpenAmt=0.0,                               " & _
                    "JCurrentInAmt=case when JBillType in (1101,1299,1106,1109) then -JEscrowAmt else JEscrowAmt end,                               " & _
                    "JCurrentOutAmt=0.0,JDeptAsSupClientID=0                               from TStockIOBill                                " & _
                    "where year(JBillDate)=(select JPara from TSystemPara where JID=41006)                              " & _
                    "and month(JBillDate)=(select JPara from TSystemPara where JID=41007)                               " & _
                    "and JUseID>=0 and JBillType in (1101,1299,1106,1109,1201,1199,1206,1209) and JTransportID>0                             union all                               " & _
                    "select JDeptID,JSupClientID,JYear=year(JBillDate),JMonth=month(JBillDate),JOpenAmt=0.0,                               " & _
                    "JCurrentInAmt=JBillAmt,JCurrentOutAmt=0.0,JDeptAsSupClientID=0                                from TAdjBill                               " & _
                    "where year(JBillDate)=(select JPara from TSystemPara where JID=41006)                               " & _
                    "and month(JBillDate)=(select JPara from TSystemPara where JID=41007)                               " & _
                    "and JUseID>=0 and JBillType in (1404,1402)                             union all                               " & _
                    "select JDeptID,JSupClientID=case when JBillType in (1507,1508) then 0 else JSupClientID end,                               " & _
                    "JYear=year(JBillDate),JMonth=month(JBillDate),JOpenAmt=0.0,JCurrentInAmt=0.0,                               " & _
                    "JCurrentOutAmt=case JBillType when 1507 then -JBillAmt else JBillAmt end,                               " & _
                    "JDeptAsSupClientID=case when JBillType in (1507,1508) then JSupClientID else 0 end                               from TPayCollectBill                                " & _
                    "where year(JBillDate)=(select JPara from TSystemPara where JID=41006)                              " & _
                    "and month(JBillDate)=(select JPara from TSystemPara where JID=41007)                               " & _
                    "and JUseID>=0 and JBillType in (1501,1502,1507,1508)                             union all                               " & _
                    "select TStock.JDeptID,TPosBill.JSupClientID,JYear=year(TPosBill.JBillDate),                               " & _
                    "JMonth=month(TPosBill.JBillDate),JOpenAmt=0.0,JCurrentInAmt=TPosBill.JBillAmt,                               " & _
                    "JCurrentOutAmt=0.0,JDeptAsSupClientID=0                                from TPosBill                                " & _
                    "left outer join TStock on TStock.JID=TPosBill.JStockID                            " & _
                    "where year(TPosBill.JBillDate)=(select JPara from TSystemPara where JID=41006)                               " & _
                    "and month(TPosBill.JBillDate)=(select JPara from TSystemPara where JID=41007)                               " & _
                    "and TPosBill.JSupClientID>0                             union all                               " & _
                    "select TStock.JDeptID,TPosBillHist.JSupClientID,JYear=year(TPosBillHist.JBillDate),                               " & _
                    "JMonth=month(TPosBillHist.JBillDate),JOpenAmt=0.0,JCurrentInAmt=TPosBillHist.JBillAmt,                               " & _
                    "JCurrentOutAmt=0.0,JDeptAsSupClientID=0                                from TPosBillHist                                " & _
                    "left outer join TStock on TStock.JID=TPosBillHist.JStockID                                " & _
                    "where year(TPosBillHist.JBillDate)=(select JPara from TSystemPara where JID=41006)                               " & _
                    "and month(TPosBillHist.JBillDate)=(select JPara from TSystemPara where JID=41007)                               " & _
                    "and TPosBillHist.JSupClientID>0                         union all                         select JDeptID,JSupClientID,                      " & vbTab & _
                    "        JYear,JMonth,JOpenAmt=0.0,JCurrentInAmt=0.0,                       " & vbTab & _
                    "        JCurrentOutAmt,                       " & vbTab & _
                    "        JDeptAsSupClientID=0                  " & vbTab & _
                    "        from  (select JDeptID,JSupClientID,JBillID,                      " & vbTab & _
                    "        JYear=year(JBillDate),JMonth=month(JBillDate),JOpenAmt=0.0,JCurrentInAmt=0.0,                       " & vbTab & _
                    "        JCurrentOutAmt=sum(JPreCollectAmt),                       " & vbTab & _
                    "        JDeptAsSupClientID=0                     " & vbTab & _
                    "          from TPreCollect                 " & vbTab & _
                    "        left outer join TOrderBill on TOrderBill.JID =TPreCollect.JBillID and TOrderBill.JBillType =TPreCollect.JBillType                  " & vbTab & _
                    "        where year(JBillDate)=(select JPara from TSystemPara where JID=41006)                      " & vbTab & _
                    "        and month(JBillDate)=(select JPara from TSystemPara where JID=41007)                       " & vbTab & _
                    "        and JUseID <>-1 and TOrderBill.JBillType in (1302)                 " & vbTab & _
                    "        group by JDeptID,JSupClientID,JBillID,JBillDate ) as a                 ) as VCurrentPayCollectAcc                   " & _
                    "group by JYear,JMonth,JDeptID,JSupClientID,JDeptAsSupClientID  "
        PRunTransCmd(CreateSql)

        '修改视图 VPurchaseAccCompare
        CreateSql = "alter View VPurchaseAccCompare      " & vbTab & vbTab & _
                    "        as select TPurchaseAccCompare.JID,TPurchaseAccCompare.JBillType,TPurchaseAccCompare.JDeptID,       " & vbTab & vbTab & _
                    "        TPurchaseAccCompare.JSupClientID,TPurchaseAccCompare.JBillDate,TPurchaseAccCompare.JBillCode,      " & vbTab & vbTab & _
                    "        TPurchaseAccCompare.JMemo,      " & vbTab & vbTab & _
                    "        JSummary='['+TBillInfo.JName+']'+case TPurchaseAccCompare.JHandleID when 0 then ''       " & vbTab & vbTab & _
                    "        else '['+TEmployee.JEmpName+']' end+TPurchaseAccCompare.JMemo,      " & vbTab & vbTab & _
                    "        TPurchaseAccCompare.JGoodsID,JGoodsCode=case TPurchaseAccCompare.JGoodsID when 0 then '' else TGoods.JGoodsCode end,      " & vbTab & vbTab & _
                    "        JGoodsName=case TPurchaseAccCompare.JGoodsID when 0 then '' else TGoods.JGoodsName end,      " & vbTab & vbTab & _
                    "        JModel=case TPurchaseAccCompare.JGoodsID when 0 then '' else TGoods.JModel end,      " & vbTab & vbTab & _
                    "        JUnit=case TPurchaseAccCompare.JGoodsID when 0 then '' else TGoods.JUnit end,      " & vbTab & vbTab & _
                    "        TPurchaseAccCompare.JGoodsQty,TPurchaseAccCompare.JGoodsPrice,      " & vbTab & vbTab & _
                    "        TPurchaseAccCompare.JGoodsAmt,TPurchaseAccCompare.JPayAmt,JBalanceAmt=0.0,JUseID,JUseBillType      " & vbTab & vbTab & _
                    "        from      " & vbTab & vbTab & _
                    "            ( " & vbTab & vbTab & _
                    "            select TStockIOBill.JID,TStockIOBill.JDeptID,TStockIOBill.JSupClientID,TStockIOBill.JHandleID,      " & vbTab & vbTab & _
                    "            TStockIOBill.JMemo,TStockIOGrid.JGoodsID,TStockIOBill.JBillDate,TStockIOBill.JBillCode,      " & vbTab & vbTab & _
                    "            TStockIOBill.JBillType,JGoodsQty=CASE WHEN TStockIOBill.JBillType=1413 THEN 0 ELSE  TStockIOGrid.JGridQty END , " & vbTab & vbTab & _
                    "            JGoodsPrice=CASE WHEN TStockIOBill.JBillType=1413 THEN 0 else TStockIOGrid.JGridPrice *TStockIOGrid.JDiscRate end, " & vbTab & vbTab & _
                    "            JGoodsAmt=CASE WHEN TStockIOBill.JBillType=1413 THEN TStockIOGrid.JSharedFeeAmt else TStockIOGrid.JGridAmt END ,JPayAmt=0.0,JUseID=0,JUseBillType=0 from TStockIOBill      " & vbTab & vbTab & _
                    "            left outer join TStockIOGrid on TStockIOBill.JID=TStockIOGrid.JBillID      " & vbTab & vbTab & _
                    "            where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1101,1299,1413)   " & vbTab & vbTab & _
                    "          union all    " & vbTab & vbTab & _
                    "            select TStockIOBill.JID,TStockIOBill.JDeptID,TStockIOBill.JTransportID,TStockIOBill.JHandleID,      " & vbTab & vbTab & _
                    "            TStockIOBill.JMemo,JGoodsID=0,TStockIOBill.JBillDate,TStockIOBill.JBillCode,      " & vbTab & vbTab & _
                    "            TStockIOBill.JBillType,JGoodsQty=0.0,JGoodsPrice=0.0,JGoodsAmt=JExpensesAmt,JPayAmt=0.0,JUseID=0,JUseBillType=0        " & vbTab & vbTab & _
                    "            from TStockIOBill      " & vbTab & vbTab & _
                    "            where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1101,1299)and JTransportID >0      " & vbTab & vbTab & _
                    "          union all      " & vbTab & vbTab & _
                    "            select JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,      " & vbTab & vbTab & _
                    "            JBillType,JGoodsQty=0.0,JGoodsPrice=0.0,JGoodsAmt=JBillAmt,JPayAmt=0.0 ,JUseID=0,JUseBillType=0       " & vbTab & vbTab & _
                    "            from TAdjBill where JUseID>=0 and JBillType=1404      " & vbTab & vbTab & _
                    "          union all      " & vbTab & vbTab & _
                    "            select TPayCollectBill.JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,JBillType,JGoodsQty=0.0,      " & vbTab & vbTab & _
                    "            JGoodsPrice=0.0,JGoodsAmt=0.0,JPayAmt=JBillAmt ,JUseID=0,JUseBillType=0     " & vbTab & vbTab & _
                    "            from TPayCollectBill    " & vbTab & vbTab & _
                    "            where TPayCollectBill.JUseID>=0 and JBillType=1501)      " & vbTab & vbTab & _
                    "        as TPurchaseAccCompare      " & vbTab & vbTab & _
                    "            left outer join TGoods on TPurchaseAccCompare.JGoodsID=TGoods.JID                  " & vbTab & vbTab & _
                    "            left outer join TBillInfo on TPurchaseAccCompare.JBillType=TBillInfo.JID      " & vbTab & vbTab & _
                    "            left outer join TEmployee on TEmployee.JID=TPurchaseAccCompare.JHandleID  "
        PRunTransCmd(CreateSql)

        '修改视图 VGoodsIOSList
        CreateSql = "ALTER VIEW VGoodsIOSList     AS      SELECT TGoodsIOSList.JID,            TGoodsIOSList.JBillDate,            TGoodsIOSList.JBillCode,            " & _
                    "TGoodsIOSList.JBillType,            TStock.JDeptID,            TGoodsIOSList.JStockID,            TGoods.JClassID,            TGoodsIOSList.JGoodsID,            " & _
                    "TGoods.JGoodsCode,            TGoods.JGoodsName,            JColorName = ISNULL(TGoods.JGoodsAttribute, ''),            TGoods.JModel,            TGoods.JUnit,            " & _
                    "TGoodsIOSList.JCurrentInQty,            TGoodsIOSList.JCurrentInPrice,            TGoodsIOSList.JCurrentInAmt,            TGoodsIOSList.JCurrentOutQty,            " & _
                    "TGoodsIOSList.JCurrentOutPrice,            TGoodsIOSList.JCurrentOutAmt,            TGoodsIOSList.JUseID,            TGoodsIOSList.JChkrID,            " & _
                    "TGoodsIOSList.JSupClientID,            JMemo = TGoodsIOSList.JMemo,            TGoodsIOSList.JOperType,            TGoods.JNoUse,            " & _
                    "JSummary = '[' + CASE TGoodsIOSList.JBillType                                  WHEN 1207 THEN '零售单据'                                  WHEN 1107 THEN '转仓单'                                  " & _
                    "WHEN 1116 THEN '变价调拨单'                                  WHEN 1111 THEN '拆卸单'                                  WHEN 1211 THEN '组装单'                                  " & _
                    "ELSE TBillInfo.JName                             END + ']'            + CASE                    " & _
                    "WHEN TGoodsIOSList.JBillType IN (1101, 1102, 1299, 1108, 1201, 1202,1199, 1208,1413) THEN CASE TGoodsIOSList.JSupClientID         WHEN 0 THEN ''         ELSE '[' +         TSupClient.JSupClientName       + ']'     END                   " & _
                    "WHEN TGoodsIOSList.JBillType IN (1106, 1206) THEN CASE TGoodsIOSList.JSupClientID                                                                          WHEN 0 THEN ''                                                                          " & _
                    "ELSE '[' + TDepartment.JClassName + ']'                                                                     END                   " & _
                    "WHEN TGoodsIOSList.JBillType = 1103 THEN CASE TGoodsIOSList.JSecondDeptID                                                                 WHEN 0 THEN ''                                                                 " & _
                    "ELSE '[从' + TSecondDept.JClassName + '调入]'                                                            END                   " & _
                    "WHEN TGoodsIOSList.JBillType = 1203 THEN CASE TGoodsIOSList.JSecondDeptID                                                                 WHEN 0 THEN ''                                                                 " & _
                    "ELSE '[调出到' + TSecondDept.JClassName + ']'                                                            END                   " & _
                    "WHEN TGoodsIOSList.JBillType IN (1107, 1116) THEN '[从' + TSecondStock.JClassName + '转入' + TStock.JClassName                        + ']'                   " & _
                    "WHEN TGoodsIOSList.JBillType = 1205 THEN '[从' + TStock.JClassName + '转入' + TSecondStock.JClassName +                         ']'                   " & _
                    "ELSE ''              END + CASE TGoodsIOSList.JHandleID                         WHEN 0 THEN ''                         ELSE '[' + TEmployee.JEmpName + ']'                    END            " & _
                    "+ TGoodsIOSList.JMemo     FROM   (                SELECT TStockIOBill.JID,                       TStockIOBill.JBillDate,                       TStockIOBill.JBillCode,                       " & _
                    "TStockIOBill.JBillType,                       TStockIOBill.JDeptID,                       JStockID = CASE                                        " & _
                    "WHEN JBillType = 1401 THEN JGridStockID                                       ELSE TStockIOBill.JStockID                                  END,                       " & _
                    "TStockIOBill.JSecondDeptID,                       JSecondStockID = TStockIOBill.JMoveInStockID,                       TStockIOGrid.JGoodsID,                       " & _
                    "JCurrentInQty = CASE                                             WHEN TStockIOBill.JBillType IN (1102, 1104,1108, 1101, 1299, 1106) THEN                                                  " & _
                    "TStockIOGrid.JGridQty                                            ELSE 0.0                                       END,                       " & _
                    "JCurrentInPrice = CASE                                               WHEN TStockIOBill.JBillType IN (1102, 1104,1108, 1101, 1299, 1106) THEN                                                    " & _
                    "TStockIOGrid.JGridPrice / (1 + TStockIOGrid.JTaxRate) * TStockIOGrid.JDiscRate                                                    +                                                   " & _
                    "CASE TStockIOGrid.JGridQty                                                        WHEN 0 THEN 0.0                                                        " & _
                    "ELSE TStockIOGrid.JSharedFeeAmt / TStockIOGrid.JGridQty                                                   END                                              " & _
                    "ELSE 0.0                                         END,                       JCurrentInAmt = CASE                                             " & _
                    "WHEN TStockIOBill.JBillType IN (1102, 1104, 1108, 1101, 1299, 1106, 1401) THEN                                             " & vbTab & _
                    " ROUND(TStockIOGrid.JGridAmt / (1 +TStockIOGrid.JTaxRate), 2) + TStockIOGrid.JSharedFeeAmt                                          " & _
                    "WHEN TStockIOBill.JBillType=1413 THEN                                          " & vbTab & " " & vbTab & _
                    "  TStockIOGrid.JSharedFeeAmt                                          ELSE 0.0                                       END,                       " & _
                    "JCurrentOutQty = CASE                                              WHEN TStockIOBill.JBillType IN (1202, 1203,1204, 1205, 1208, 1199, 1201, 1206, 1216) THEN                                                   " & _
                    "TStockIOGrid.JGridQty                                             ELSE 0.0                                        END,                       " & _
                    "JCurrentOutPrice = CASE                                                WHEN TStockIOBill.JBillType IN (1202, 1203, 1204, 1205, 1208, 1199, 1201, 1206, 1216) THEN                                                     " & _
                    "TStockIOGrid.JGridPrice / (1 + TStockIOGrid.JTaxRate) * TStockIOGrid.JDiscRate                                               ELSE 0.0                                          END,                       " & _
                    "JCurrentOutAmt = CASE                                              WHEN TStockIOBill.JBillType IN (1202, 1203, 1204, 1205, 1208, 1199, 1201, 1206, 1216) THEN                                                   " & _
                    "ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2)                                             ELSE 0.0                                        END,                       " & _
                    "JUseID = TStockIOBill.JUseID,                       TStockIOBill.JChkrID,                       JSupClientID = CASE                                            " & _
                    "WHEN TStockIOBill.JBillType IN (1106, 1206)THEN TStockIOBill.JSecondDeptID                                           ELSE TStockIOBill.JSupClientID                                      END,                       " & _
                    "TStockIOBill.JHandleID,                       TStockIOBill.JMemo,                       TStockIOBill.JOperType                FROM   TStockIOBill                       " & _
                    "LEFT OUTER JOIN (                                SELECT JID,                                       JGridStockID,                                       JBillID,                                       " & _
                    "JGoodsID,                                       JGridQty = CASE                                                        WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate                                                       " & _
                    "ELSE JGridQty                                                  END,                                       JGridAmt,                                       " & _
                    "JGridPrice = CASE                                                          WHEN JMultiUnitID > 0                                AND JTransRate > 0 THEN JGridPrice / JTransRate ELSE JGridPrice END,                                " & _
                    "JOldPrice,                                JCostPrice,                                JTaxRate,                                JDiscRate,                                JUseID,                                " & _
                    "JUseBillType,                                JMemo,                                JClrPrice,                                JOrderID,                                JBatchCode,                                " & _
                    "JProductiveDaten,                                JExpirationDaten,                                JSharedFeeAmt,                                JStockOutQty,                                " & _
                    "JIsPresent,                                JSetID,                                JExchangeRate,                                JFCurrencyPrice,                                JFCurrencyAmt,                                " & _
                    "JPointSalePrice,                                JMultiUnitID,                                JMultiUnitText,                                JTransRate FROM TStockIOGrid                            " & _
                    ") AS TStockIOGrid                            ON  TStockIOGrid.JBillID = TStockIOBill.JID                WHERE  TStockIOBill.JUseID >= 0                       AND (                               " & _
                    "TStockIOBill.JBillType IN (1102, 1104, 1106, 1401, 1108, 1202, 1203, 1204, 1205, 1206, 1208,                                                          1216,1413)                               " & _
                    "OR (                                      TStockIOBill.JBillType IN (1101, 1299, 1199, 1201)                                      " & _
                    "AND TStockIOBill.JDeptID IN (SELECT JDeptID                                                                   FROM   TDeptPara                                                                   " & _
                    "WHERE  JParaID = 7007                                                                          AND JPara = 0)                                  )                           )                       " & _
                    "AND TStockIOBill.JPurchSaleMethod NOT IN (4002, 5002)                UNION ALL                SELECT TStockIOBill.JID,                       TStockIOBill.JBillDate,                       " & _
                    "TStockIOBill.JBillCode,                       JBillType = CASE TStockIOBill.JBillType                                        WHEN 1205 THEN 1107                                        " & _
                    "WHEN 1216 THEN 1116                                        ELSE TStockIOBill.JBillType                                   END,                       " & _
                    "JDeptID = CASE TStockIOBill.JBillType                                      WHEN 1103 THEN TStockIOBill.JDeptID                                      " & _
                    "ELSE TStockIOBill.JSecondDeptID                                 END,                       JStockID = CASE TStockIOBill.JBillType                                       " & _
                    "WHEN 1103 THEN TStockIOBill.JStockID                                       ELSE TStockIOBill.JMoveInStockID                                  END,                       " & _
                    "JSecondDeptID = CASE TStockIOBill.JBillType                                            WHEN 1103 THEN TStockIOBill.JSecondDeptID                                            " & _
                    "ELSE TStockIOBill.JDeptID                                       END,                       JSecondStockID = CASE TStockIOBill.JBillType                                             " & _
                    "WHEN 1103 THEN TStockIOBill.JMoveInStockID                                             ELSE TStockIOBill.JStockID                                        END,                       " & _
                    "TStockIOGrid.JGoodsID,                       JCurrentInQty = TStockIOGrid.JGridQty,                       JCurrentInPrice = CASE TStockIOBill.JBillType                                              " & _
                    "WHEN 1216 THEN TStockIOGrid.JGridPrice                                              ELSE ISNULL(VSaleCostPrice.JCostPrice, 0)                                         END,                       " & _
                    "JCurrentInAmt = CASE TStockIOBill.JBillType                                            WHEN 1216 THEN TStockIOGrid.JGridAmt                                            " & _
                    "ELSE ROUND(                                                     TStockIOGrid.JGridQty * ISNULL(VSaleCostPrice.JCostPrice, 0),                                                     " & _
                    "2                                                 )                                       END,                       JCurrentOutQty = 0.0,                       " & _
                    "JCurrentOutPrice = 0.0,                       JCurrentOutAmt = 0.0,                       JUseID = TStockIOBill.JUseID,                       TStockIOBill.JChkrID,                       " & _
                    "TStockIOBill.JSupClientID,                       TStockIOBill.JHandleID,                       TStockIOBill.JMemo,                       TStockIOBill.JOperType                " & _
                    "FROM   TStockIOBill                       LEFT OUTER JOIN (                                SELECT JID,                                       JBillID,                                       " & _
                    "JGoodsID,                                       JGridQty = CASE                                                        WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate                                                       " & _
                    "ELSE JGridQty                                                  END,                                       JGridAmt,                                       " & _
                    "JGridPrice = CASE                                                          WHEN JMultiUnitID > 0 AND JTransRate > 0 THEN JGridPrice / JTransRate                                                         " & _
                    "ELSE JGridPrice                                                    END,                                JOldPrice,                                JCostPrice,                                " & _
                    "JTaxRate,                                JDiscRate,                                JUseID,                                JUseBillType,                                JMemo,                                " & _
                    "JClrPrice,                                JOrderID,                                JBatchCode,                                JProductiveDaten,                                JExpirationDaten,                                " & _
                    "JSharedFeeAmt,                                JStockOutQty,                                JIsPresent,                                JSetID,                                JExchangeRate,                                " & _
                    "JFCurrencyPrice,                                JFCurrencyAmt,                                JPointSalePrice,                                JMultiUnitID,                                " & _
                    "JMultiUnitText,                                JTransRate FROM TStockIOGrid                            ) AS TStockIOGrid                            " & _
                    "ON  TStockIOGrid.JBillID = TStockIOBill.JID                       LEFT OUTER JOIN VSaleCostPrice                            ON  VSaleCostPrice.JYear = YEAR(TStockIOBill.JBillDate)                            " & _
                    "AND VSaleCostPrice.JMonth = MONTH(TStockIOBill.JBillDate)                            AND VSaleCostPrice.JDeptID = CASE TStockIOBill.JBillType                                                              " & _
                    "WHEN 1103 THEN TStockIOBill.JSecondDeptID                                                              ELSE TStockIOBill.JDeptID                                                         END                            " & _
                    "AND VSaleCostPrice.JGoodsID = TStockIOGrid.JGoodsID                WHERE  TStockIOBill.JUseID >= 0                       AND JBillType IN (1103, 1205, 1216)                UNION ALL                " & _
                    "SELECT TConstructionBill.JID,                       TConstructionBill.JBillDate,                       TConstructionBill.JBillCode,                       TConstructionBill.JBillType,                       " & _
                    "TConstructionBill.JDeptID,                       TConstructionBill.JStockID,                       JSecondDeptID = 0,                       JSecondStockID = 0,                       " & _
                    "TConstructionBill.JGoodsID,                       JCurrentInQty = CASE TConstructionBill.JBillType                                            WHEN 1110 THEN TConstructionBill.JStrucQty                                            " & _
                    "ELSE 0.0                                       END,                       JCurrentInPrice = CASE TConstructionBill.JBillType                                              " & _
                    "WHEN 1110 THEN CASE                                                WHEN TConstructionBill.JStrucQty <> 0 THEN TConstructionBill.JBillAmt / TConstructionBill.JStrucQty                                                                  " & _
                    "ELSE 0.0                                                             END                                              ELSE 0.0                                         END,                       " & _
                    "JCurrentInAmt = CASE TConstructionBill.JBillType                                            WHEN 1110 THEN TConstructionBill.JBillAmt                                            " & _
                    "ELSE 0.0                                       END,                       JCurrentOutQty = CASE TConstructionBill.JBillType                                             " & _
                    "WHEN 1210 THEN TConstructionBill.JStrucQty                                             ELSE 0.0                                        END,                       " & _
                    "JCurrentOutPrice = CASE TConstructionBill.JBillType                                               WHEN 1210 THEN CASE                                            " & _
                    "WHEN TConstructionBill.JStrucQty <> 0 THEN TConstructionBill.JBillAmt / TConstructionBill.JStrucQty                                                                   " & _
                    "ELSE 0.0                                                              END                                               ELSE 0.0                                          END,                       " & _
                    "JCurrentOutAmt = CASE TConstructionBill.JBillType                                             WHEN 1210 THEN TConstructionBill.JBillAmt                                             " & _
                    "ELSE 0.0                                        END,                       TConstructionBill.JUseID,                       TConstructionBill.JChkrID,                       " & _
                    "JSupClientID = 0,                       TConstructionBill.JHandleID,                       TConstructionBill.JMemo,                       JOperType = 0                " & _
                    "FROM   TConstructionBill                WHERE  TConstructionBill.JUseID >= 0                       AND TConstructionBill.JBillType IN (1110, 1210)                UNION ALL                " & _
                    "SELECT TConstructionBill.JID,                       TConstructionBill.JBillDate,                       TConstructionBill.JBillCode,                       " & _
                    "JBillType = CASE TConstructionBill.JBillType                                        WHEN 1110 THEN 1211                                        WHEN 1210 THEN 1111                                        " & _
                    "ELSE 0                                   END,                       TStock.JDeptID,                       TConstructionGrid.JStockID,                       " & _
                    "JSecondDeptID = 0,                       JSecondStockID = 0,                       TConstructionGrid.JGoodsID,                       " & _
                    "JCurrentInQty = CASE TConstructionBill.JBillType                                            WHEN 1210 THEN TConstructionGrid.JGridQty                                            " & _
                    "ELSE 0.0                                       END,                       JCurrentInPrice = CASE TConstructionBill.JBillType                                              " & _
                    "WHEN 1210 THEN TConstructionGrid.JGridPrice                                              ELSE 0.0                                         END,                       " & _
                    "JCurrentInAmt = CASE TConstructionBill.JBillType                                            WHEN 1210 THEN TConstructionGrid.JGridAmt                                            " & _
                    "ELSE 0.0                                       END,                       JCurrentOutQty = CASE TConstructionBill.JBillType                                             " & _
                    "WHEN 1110 THEN TConstructionGrid.JGridQty                                             ELSE 0.0                                        END,                       " & _
                    "JCurrentOutPrice = CASE TConstructionBill.JBillType                                               WHEN 1110 THEN TConstructionGrid.JGridPrice                                               " & _
                    "ELSE 0.0                                          END,                       JCurrentOutAmt = CASE TConstructionBill.JBillType                                             " & _
                    "WHEN 1110 THEN TConstructionGrid.JGridAmt                                             ELSE 0.0                                        END,                       " & _
                    "TConstructionBill.JUseID,                       TConstructionBill.JChkrID,                       JSupClientID = 0,                       TConstructionBill.JHandleID,                       " & _
                    "TConstructionGrid.JMemo,                       JOperType = 0                FROM   TConstructionGrid                       LEFT OUTER JOIN TConstructionBill                            " & _
                    "ON  TConstructionGrid.JBillID = TConstructionBill.JID                       LEFT OUTER JOIN TStock                            ON  TStock.JID = TConstructionGrid.JStockID                " & _
                    "WHERE  TConstructionBill.JUseID >= 0                       AND TConstructionBill.JBillType IN (1110, 1210)                UNION ALL                " & _
                    "SELECT JID = 0,                       JBillDate = CONVERT(CHAR(20), JBillDate, 120),                       JBillCode = '',                       JBillType = 1207,                       " & _
                    "JDeptID,                       JStockID,                       JSecondDeptID = 0,                       JSecondStockID = 0,                       JGoodsID,                       " & _
                    "JCurrentInQty = 0.0,                       JCurrentInPrice = 0.0,                       JCurrentInAmt = 0.0,                       JCurrentOutQty = SUM(JGridQty),                       " & _
                    "JCurrentOutPrice = CASE SUM(JGridQty)                                               WHEN 0 THEN 0                                               " & _
                    "ELSE SUM(JGridAmt) / SUM(JGridQty)                                          END,                       JCurrentOutAmt = SUM(JGridAmt),                       " & _
                    "JUseID = 0,                       JChkrID = 0,                       JSupClientID = 0,                       JHandleID = 0,                       JMemo = '',                       " & _
                    "JOperType = 0                FROM   VPosBillList                GROUP BY                       CONVERT(CHAR(20), JBillDate, 120),                       JDeptID,                       " & _
                    "JStockID,                       JGoodsID                UNION ALL                SELECT TAdjBill.JID,                       TAdjBill.JBillDate,                       TAdjBill.JBillCode,                       " & _
                    "TAdjBill.JBillType,                       TAdjBill.JDeptID,                       TAdjBill.JStockID,                       JSecondDeptID = 0,                       JSecondStockID = 0,                       " & _
                    "TAdjGrid.JGoodsID,                       JCurrentInQty = 0.0,                       JCurrentInPrice = 0.0,                       JCurrentInAmt = TAdjGrid.JGridAmt,                       " & _
                    "JCurrentOutQty = 0.0,                       JCurrentOutPrice = 0.0,                       JCurrentOutAmt = 0.0,                       JUseID = TAdjBill.JUseID,                       " & _
                    "TAdjBill.JChkrID,                       TAdjBill.JSupClientID,                       TAdjBill.JHandleID,                       TAdjBill.JMemo,                       JOperType = 0                " & _
                    "FROM   TAdjBill                       LEFT OUTER JOIN (                                SELECT JID,                                       JBillID,                                       " & _
                    "JGoodsID,                                       JSaleQty,                                       JGridQty = CASE                                                        " & _
                    "WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate                                                       ELSE JGridQty                                                  END,                                       " & _
                    "JGridAmt,                                       JGridPrice = CASE                                                          WHEN JMultiUnitID > 0                                " & _
                    "AND JTransRate > 0 THEN JGridPrice / JTransRate ELSE JGridPrice END,                                JOldPrice,                                JUseID,                                " & _
                    "JOrderID,                                JMultiUnitID,                                JMultiUnitText,                                JTransRate                                FROM TAdjGrid                            " & _
                    ") AS TAdjGrid                            ON  TAdjGrid.JBillID = TAdjBill.JID                WHERE  TAdjBill.JUseID >= 0                       AND TAdjBill.JBillType = 1404                       " & _
                    "AND TAdjBill.JInventType = 1            ) AS TGoodsIOSList            LEFT OUTER JOIN TGoods                 ON  TGoods.JID = TGoodsIOSList.JGoodsID            " & _
                    "LEFT OUTER JOIN TBillInfo                 ON  TGoodsIOSList.JBillType = TBillInfo.JID            LEFT OUTER JOIN TSupClient                 ON  TSupClient.JID = TGoodsIOSList.JSupClientID            " & _
                    "LEFT OUTER JOIN TDepartment                 ON  TDepartment.JID = TGoodsIOSList.JSupClientID            LEFT OUTER JOIN TEmployee                 ON  TEmployee.JID = TGoodsIOSList.JHandleID            " & _
                    "LEFT OUTER JOIN TDepartment AS TSecondDept                 ON  TSecondDept.JID = TGoodsIOSList.JSecondDeptID            LEFT OUTER JOIN TStock                 ON  TStock.JID = TGoodsIOSList.JStockID            " & _
                    "LEFT OUTER JOIN TStock AS TSecondStock                 ON  TSecondStock.JID = TGoodsIOSList.JSecondStockID            " & _
                    "LEFT OUTER JOIN (SELECT * FROM TGoodsAuxAtt WHERE JFunctionID = 30020) TGoodsAuxAtt                 ON  TGoodsAuxAtt.JID = TGoods.JColorID     " & _
                    "WHERE  TGoods.JMainProductsMark BETWEEN 0 AND 9  "
        PRunTransCmd(CreateSql)

        '修改视图 VCurCostPrice
        CreateSql = "alter VIEW VCurCostPrice             " & vbTab & vbTab & _
                    "as             SELECT a.*,d.jdeptid FROM            (           " & vbTab & _
                    "select VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID, VSeleRecord.JGoodsID,                 " & vbTab & _
                    "JCostPrice=case sum(VSeleRecord.JCostQty) when 0 then 0.0                 " & vbTab & _
                    "else round(sum(VSeleRecord.JCostAmt)/sum(VSeleRecord.JCostQty),6) end                 " & vbTab & _
                    "from                 " & vbTab & vbTab & _
                    "(select JYear,JMonth,JDeptID,JGoodsID,JOpenQty as JCostQty,JOpenAmt as JCostAmt                 " & vbTab & vbTab & _
                    "from TStockAcc WHERE JOpenQty <>0 and JOpenAmt<>0                 " & vbTab & vbTab & _
                    "union all                 " & vbTab & vbTab & _
                    "select JYear=year(b.JBillDate),JMonth=month(b.JBillDate),                 " & vbTab & vbTab & _
                    "JDeptID =case b.JBillType when 1216 then JSecondDeptID else b.JDeptID end,               " & vbTab & _
                    "    g.JGoodsID, JCostQty=case                  " & vbTab & vbTab & _
                    "when b.JBillType in (1401,1413) then 0 else case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end end,                 " & vbTab & vbTab & _
                    "JCostAmt=case when b.JBillType in (1413) then g.JSharedFeeAmt else round(g.JGridAmt/(1+g.JTaxRate),2)+g.JSharedFeeAmt END                 " & vbTab & vbTab & _
                    "from TStockIOBill b                " & vbTab & vbTab & _
                    "left outer join TStockIOGrid g on g.JBillID=b.JID                  " & vbTab & vbTab & _
                    "where b.JUseID>=0 and b.JPurchSaleMethod not in (4002,5002)              " & vbTab & vbTab & _
                    "and (b.JBillType in (1102,1104,1106,1401,1108,1216,1413)                  " & vbTab & vbTab & _
                    "or (b.JBillType in (1101,1299) and b.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))                 " & vbTab & vbTab & _
                    "and year(b.JBillDate)*100+month(b.JBillDate)                 " & vbTab & vbTab & _
                    "=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007)              " & vbTab & vbTab & _
                    "union all                 " & vbTab & _
                    "    select JYear=year(b.JBillDate),                " & vbTab & vbTab & _
                    "JMonth=month(b.JBillDate), b.JDeptID,b.JGoodsID,                 " & vbTab & vbTab & _
                    "JCostQty=b.JStrucQty,JCostAmt=b.JBillAmt                 " & vbTab & vbTab & _
                    "from TConstructionBill b             " & vbTab & _
                    "    where b.JUseID>=0 and b.JBillType in (1110)                  " & vbTab & vbTab & _
                    "and year(b.JBillDate)*100+month(b.JBillDate)                 " & vbTab & vbTab & _
                    "=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007)            " & vbTab & _
                    "    union all                 " & vbTab & vbTab & _
                    "select JYear=year(b.JBillDate),JMonth=month(b.JBillDate),                 " & vbTab & vbTab & _
                    "TStock.JDeptID,g.JGoodsID, JCostQty=g.JGridQty,                " & vbTab & vbTab & _
                    "JCostAmt=g.JGridAmt                 " & vbTab & vbTab & _
                    "from TConstructionGrid g                " & vbTab & vbTab & _
                    "left outer join TConstructionBill b on b.JID=g.JBillID                 " & vbTab & vbTab & _
                    "left outer join TStock on TStock.JID=g.JStockID where b.JUseID>=0                 " & vbTab & vbTab & _
                    "and b.JBillType in (1210)                  " & vbTab & vbTab & _
                    "and year(b.JBillDate)*100+month(b.JBillDate)                 " & vbTab & vbTab & _
                    "=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007)               " & vbTab & vbTab & _
                    "union all                 " & vbTab & vbTab & _
                    "select JYear=year(b.JBillDate),JMonth=month(b.JBillDate),                 " & vbTab & vbTab & _
                    "b.JDeptID,g.JGoodsID,JCostQty=0.0,JCostAmt=g.JGridAmt                 " & vbTab & vbTab & _
                    "from TAdjBill b                 " & vbTab & vbTab & _
                    "left outer join TAdjGrid g on g.JBillID=b.JID                 " & vbTab & _
                    "    where b.JUseID>=0                 " & vbTab & vbTab & _
                    "and b.JBillType = 1404 and b.JInventType=1 and year(b.JBillDate)*100+month(b.JBillDate)                 " & vbTab & vbTab & _
                    "=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007)             " & vbTab & _
                    ")                 " & vbTab & _
                    "as VSeleRecord                 " & vbTab & _
                    "left outer join VDeptRelation on VDeptRelation.JDeptID=VSeleRecord.JDeptID                 " & vbTab & _
                    "group by VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID, VSeleRecord.JGoodsID            ) A           " & _
                    "LEFT OUTER JOIN VDeptRelation d ON d.JIndieDeptID=a.JindieDeptID  "
        PRunTransCmd(CreateSql)

        '创建视图 VGoodsIOSForCarryMonth
        CreateSql = "if exists(select * from sysobjects where name = 'VGoodsIOSForCarryMonth') drop view VGoodsIOSForCarryMonth"
        PRunTransCmd(CreateSql)

        CreateSql = "create VIEW VGoodsIOSForCarryMonth                   " & vbTab & vbTab & _
                    "  as select s.JID,s.JBillDate,s.JBillType,                      " & vbTab & vbTab & _
                    "  s.JDeptID,s.JStockID,s.JGoodsID,                      " & vbTab & vbTab & _
                    "  s.JCurrentInQty,s.JCurrentInPrice,s.JCurrentInAmt,                      " & vbTab & vbTab & _
                    "  s.JCurrentOutQty,s.JCurrentOutPrice,s.JCurrentOutAmt                      " & vbTab & vbTab & _
                    "  from                      " & vbTab & vbTab & _
                    "      (select b.JID,b.JBillDate,                      " & vbTab & vbTab & _
                    "      b.JBillType,         " & vbTab & vbTab & _
                    "      JDeptID =CASE WHEN b.JBillType=1401 THEN s.JDeptID ELSE b.JDeptID end,                         " & _
                    "JStockID =CASE WHEN b.JBillType=1401 THEN g.JGridStockID ELSE b.Jstockid end,                         " & vbTab & vbTab & _
                    "      b.JSecondDeptID,JSecondStockID=b.JMoveInStockID,g.JGoodsID,                      " & vbTab & vbTab & _
                    "      JCurrentInQty=case when b.JBillType in (1102,1104,1108,1101,1299,1106)                       " & vbTab & vbTab & _
                    "         then case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end  else 0.0 end,                      " & vbTab & vbTab & _
                    "      JCurrentInPrice=case when b.JBillType in (1102,1104,1108,1101,1299,1106)                       " & vbTab & vbTab & _
                    "         then (case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end)/(1+g.JTaxRate)*g.JDiscRate +                   " & vbTab & vbTab & _
                    "         case case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end when 0 then 0.0                   " & vbTab & vbTab & _
                    "         else g.JSharedFeeAmt/(case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end) end else 0.0 end,                      " & vbTab & vbTab & _
                    "      JCurrentInAmt=case when b.JBillType in (1102,1104,1108,1101,1299,1106,1401)                       " & vbTab & vbTab & " " & vbTab & vbTab & _
                    " then round(g.JGridAmt/(1+g.JTaxRate),2)+ g.JSharedFeeAmt              " & vbTab & vbTab & " " & vbTab & vbTab & _
                    " WHEN  b.JBillType=1413 THEN  g.JSharedFeeAmt  else 0.0  end,                      " & vbTab & vbTab & _
                    "      JCurrentOutQty=case when b.JBillType in (1202,1203,1204,1205,1208,1199,1201,1206,1216)                       " & vbTab & vbTab & " " & vbTab & vbTab & _
                    " then case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end else 0.0 end,                      " & vbTab & vbTab & _
                    "      JCurrentOutPrice=case when b.JBillType in (1202,1203,1204,1205,1208,1199,1201,                      " & vbTab & vbTab & " " & vbTab & vbTab & _
                    " 1206,1216) then (case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end)/(1+g.JTaxRate)*g.JDiscRate else 0.0 end,                      " & vbTab & vbTab & _
                    "      JCurrentOutAmt=case when b.JBillType in (1202,1203,1204,1205,1208,1199,                      " & vbTab & vbTab & " " & vbTab & vbTab & _
                    " 1201,1206,1216) then round(g.JGridAmt/(1+g.JTaxRate),2) else 0.0 end                     " & vbTab & vbTab & _
                    "      from TStockIOBill b                     " & vbTab & vbTab & _
                    "      left outer join TStockIOGrid g on g.JBillID=b.JID                 " & vbTab & vbTab & _
                    "      left outer join TStock s on g.JGridStockID=s.JID                 " & vbTab & vbTab & _
                    "      where b.JUseID>=0 and b.JPurchSaleMethod not in (4002,5002)              " & vbTab & vbTab & _
                    "      and (b.JBillType in (1102,1104,1106,1401,1108,1202,1203,1204,1205,1206,1208,1216,1413)              " & vbTab & vbTab & _
                    "      or (b.JBillType in (1101,1299,1199,1201) and b.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))                      " & vbTab & vbTab & _
                    "    union all                      " & vbTab & vbTab & _
                    "       select b.JID,b.JBillDate,                      " & vbTab & vbTab & _
                    "      JBillType=case b.JBillType when 1205 then 1107 when 1216 then 1116 else b.JBillType end,                      " & vbTab & vbTab & _
                    "      JDeptID=case b.JBillType when 1103 then b.JDeptID                       " & vbTab & vbTab & _
                    "      else b.JSecondDeptID end,                      " & vbTab & vbTab & _
                    "      JStockID=case  b.JBillType when 1103 then b.JStockID                       " & vbTab & vbTab & _
                    "      else b.JMoveInStockID end,                      " & vbTab & vbTab & _
                    "      JSecondDeptID=case b.JBillType when 1103 then b.JSecondDeptID                       " & vbTab & vbTab & _
                    "      else b.JDeptID end,                      " & vbTab & vbTab & _
                    "      JSecondStockID=case b.JBillType when 1103 then b.JMoveInStockID                       " & vbTab & vbTab & _
                    "      else b.JStockID end,                      " & vbTab & vbTab & _
                    "      g.JGoodsID,JCurrentInQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end,                      " & vbTab & vbTab & _
                    "      JCurrentInPrice=case  b.JBillType when 1216 then case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end else 0 end,                      " & vbTab & vbTab & _
                    "      JCurrentInAmt=case  b.JBillType when 1216 then g.JGridAmt else 0.0 end,                " & vbTab & vbTab & _
                    "      JCurrentOutQty=0.0,                      " & vbTab & vbTab & _
                    "      JCurrentOutPrice=0.0,JCurrentOutAmt=0.0                      " & vbTab & vbTab & _
                    "      from TStockIOBill b                     " & vbTab & vbTab & _
                    "      left outer join TStockIOGrid g on g.JBillID=b.JID               " & vbTab & vbTab & _
                    "      where b.JUseID>=0 and JBillType in (1103,1205,1216)                    " & vbTab & vbTab & _
                    "    union all                      " & vbTab & vbTab & _
                    "        select b.JID,b.JBillDate,                      " & vbTab & vbTab & _
                    "      b.JBillType,b.JDeptID,b.JStockID,                      " & vbTab & vbTab & _
                    "      JSecondDeptID=0,JSecondStockID=0,b.JGoodsID,                      " & vbTab & vbTab & _
                    "      JCurrentInQty=case b.JBillType when 1110 then b.JStrucQty else 0.0 end,                      " & vbTab & vbTab & _
                    "      JCurrentInPrice=case b.JBillType when 1110 then case when b.JStrucQty<>0                       " & vbTab & vbTab & _
                    "      then b.JBillAmt/b.JStrucQty else 0.0 end else 0.0 end,                      " & vbTab & vbTab & _
                    "      JCurrentInAmt=case b.JBillType when 1110 then b.JBillAmt else 0.0 end,                      " & vbTab & vbTab & _
                    "      JCurrentOutQty=case b.JBillType when 1210 then b.JStrucQty else 0.0 end,                      " & vbTab & vbTab & _
                    "      JCurrentOutPrice=case b.JBillType when 1210 then case when b.JStrucQty<>0                       " & vbTab & vbTab & _
                    "      then b.JBillAmt/b.JStrucQty else 0.0 end else 0.0 end,                      " & vbTab & vbTab & _
                    "      JCurrentOutAmt=case b.JBillType when 1210 then b.JBillAmt else 0.0 end             " & vbTab & vbTab & _
                    "      from TConstructionBill b                     " & vbTab & vbTab & _
                    "      where b.JUseID>=0 and b.JBillType in (1110,1210)                       " & vbTab & vbTab & _
                    "    union all                      " & vbTab & vbTab & _
                    "       select b.JID,b.JBillDate,                  " & vbTab & vbTab & _
                    "      JBillType=case b.JBillType when 1110 then 1211 when 1210 then 1111 else 0 end,                      " & vbTab & vbTab & _
                    "      TStock.JDeptID,g.JStockID,JSecondDeptID=0,JSecondStockID=0,g.JGoodsID,                      " & vbTab & vbTab & _
                    "      JCurrentInQty=case b.JBillType when 1210 then g.JGridQty else 0.0 end,                      " & vbTab & vbTab & _
                    "      JCurrentInPrice=case b.JBillType when 1210 then g.JGridPrice else 0.0 end,                      " & vbTab & vbTab & _
                    "      JCurrentInAmt=case b.JBillType when 1210 then g.JGridAmt else 0.0 end,                      " & vbTab & vbTab & _
                    "      JCurrentOutQty=case b.JBillType when 1110 then g.JGridQty else 0.0 end,                      " & vbTab & vbTab & _
                    "      JCurrentOutPrice=case b.JBillType when 1110 then g.JGridPrice else 0.0 end,                      " & vbTab & vbTab & _
                    "      JCurrentOutAmt=case b.JBillType when 1110 then g.JGridAmt else 0.0 end             " & vbTab & vbTab & _
                    "      from TConstructionGrid g                     " & vbTab & vbTab & _
                    "      left outer join TConstructionBill b on g.JBillID=b.JID                      " & vbTab & vbTab & _
                    "      left outer join TStock on TStock.JID=g.JStockID                      " & vbTab & vbTab & _
                    "      where b.JUseID>=0 and b.JBillType in (1110,1210)                         " & vbTab & vbTab & _
                    "    union all                      " & vbTab & vbTab & _
                    "      SELECT JID=0, JBillDate = CONVERT(char(20), JBillDate, 120),                " & vbTab & vbTab & _
                    "        JBillType=1207, TStock.JDeptID,b.JStockID,JSecondDeptID=0,             " & vbTab & vbTab & _
                    "        JSecondStockID=0,JGoodsID,JCurrentInQty=0.0,                      " & vbTab & vbTab & _
                    "        JCurrentInPrice=0.0,JCurrentInAmt=0.0,             " & vbTab & vbTab & _
                    "        JCurrentOutQty=CASE JMultiUnitID WHEN 0 THEN JGridQty ELSE JGridQty * JTransRate  end,             " & vbTab & vbTab & _
                    "        JCurrentOutPrice=0.0,              " & vbTab & vbTab & _
                    "        JCurrentOutAmt=0.0             " & vbTab & vbTab & " " & vbTab & _
                    " FROM TPosBill b LEFT OUTER JOIN               " & vbTab & vbTab & _
                    "        TPosGrid g ON g.JBillID = b.JID LEFT OUTER JOIN               " & vbTab & vbTab & _
                    "        TStock ON TStock.JID = b.JStockID                 " & vbTab & vbTab & _
                    "    UNION ALL               " & vbTab & vbTab & " " & vbTab & _
                    "SELECT JID = 0, JBillDate = CONVERT(char(20), JBillDate, 120),                " & vbTab & vbTab & " " & vbTab & vbTab & _
                    "JBillType=1207,TStock.JDeptID,b.JStockID,JSecondDeptID=0,             " & vbTab & vbTab & _
                    "        JSecondStockID=0,JGoodsID,JCurrentInQty=0.0,                      " & vbTab & vbTab & _
                    "        JCurrentInPrice=0.0,JCurrentInAmt=0.0,             " & vbTab & vbTab & _
                    "        JCurrentOutQty=CASE JMultiUnitID WHEN 0 THEN JGridQty ELSE JGridQty * JTransRate  end,             " & vbTab & vbTab & _
                    "        JCurrentOutPrice=0.0,              " & vbTab & vbTab & _
                    "        JCurrentOutAmt=0.0              " & vbTab & vbTab & " " & vbTab & _
                    "FROM TPosBillHist b              " & vbTab & vbTab & " " & vbTab & _
                    "LEFT OUTER JOIN  TPosGridHist g ON g.JBillID = b.JBillID LEFT OUTER JOIN               " & vbTab & vbTab & " " & vbTab & _
                    "TStock ON TStock.JID = b.JStockID                   " & vbTab & vbTab & _
                    "    union all                      " & vbTab & vbTab & _
                    "      select b.JID,b.JBillDate,b.JBillType,b.JDeptID,                      " & vbTab & vbTab & _
                    "      b.JStockID,JSecondDeptID=0,JSecondStockID=0,g.JGoodsID,JCurrentInQty=0.0,                      " & vbTab & vbTab & _
                    "      JCurrentInPrice=0.0,JCurrentInAmt=g.JGridAmt,JCurrentOutQty=0.0,JCurrentOutPrice=0.0,                      " & vbTab & vbTab & _
                    "      JCurrentOutAmt=0.0                    " & vbTab & vbTab & _
                    "      from TAdjBill b                      " & vbTab & vbTab & _
                    "      left outer join TAdjGrid g on g.JBillID=b.JID                      " & vbTab & vbTab & _
                    "      where b.JUseID>=0 and b.JBillType = 1404 and b.JInventType=1             " & vbTab & vbTab & _
                    " )                      " & vbTab & vbTab & _
                    " as  s                     " & vbTab & vbTab & _
                    " left outer join TGoods on TGoods.JID=s.JGoodsID               " & vbTab & vbTab & _
                    " where TGoods.JMainProductsMark between 0 and 9  "
        PRunTransCmd(CreateSql)

        '修改存储过程 CCostPriceForAvg
        CreateSql = "alter  proc CCostPriceForAvg (@sMachineCode varchar(100)='',@sDeptID varchar(8000)='',                                 " & _
                    "@sGoodsID varchar(8000)='',@sFields varchar(8000)='',                                 @sBeginYM int=0,@sEndYM int=0)           as       SET NOCOUNT ON        " & _
                    "declare @sSeleCon varchar(8000)      declare @sSeleCon2 varchar(8000)      declare @sSql varchar(8000)      declare @sBuildTable varchar(100)      " & _
                    "set @sSeleCon=''      set @sSeleCon2=''      if @sDeptID<>'' and @sDeptID<>'0'          begin    declare @sSql1 nvarchar(4000)  " & _
                    "declare @sTmpDeptID varchar(8000)  set @sTmpDeptID=''  set @sSql1='  set @sTmp=''''    " & _
                    "select @sTmp=@sTmp +convert(varchar(100), JID)+'','' from  tdepartment where JIndieDeptID in    (  select JIndieDeptID from tdepartment where jid in ('+ @sDeptID+'))'  " & _
                    "exec sp_executesql @sSql1,N'@sTmp varchar(4000) output',@sTmpDeptID output  if len(@sTmpDeptID)>0    begin    " & _
                    "set @sTmpDeptID=substring(@sTmpDeptID,1,len(@sTmpDeptID)-1)                 set @sDeptID=@sTmpDeptID    end               " & _
                    "set @sSeleCon=' and JDeptID in ('+@sDeptID+')'          end     if @sGoodsID<>'' and @sGoodsID<>'0'       " & _
                    "set @sSeleCon=@sSeleCon+' and JGoodsID in (' +@sGoodsID +')'      if @sSeleCon<>''       " & _
                    "set @sSeleCon2 =' Where ' + right(@sSeleCon,len(@sSeleCon)-4)      if @sMachineCode<>''       begin         " & _
                    "set @sBuildTable='tmp' + @sMachineCode+ 'CostPrice'            exec('if exists(select * from sysobjects where name =''' + @sBuildTable +''')                 " & _
                    "drop table ' + @sBuildTable)      end      exec('select JYear=0,JMonth=0,JIndieDeptID=0,JDeptID=0,JGoodsID=0,JCostPrice=convert(decimal(18,6),0.0 )      " & _
                    "into '+ @sBuildTable +'       from tstockacchist where jid=-1')      if @sFields=''      set @sFields='JYear=isnull(TmpIndieDeptCost.JYear,@iYear),                 " & _
                    "JMonth=isnull(TmpIndieDeptCost.JMonth,@iMonth),                 TmpDeptGoods.JIndieDeptID,TmpDeptGoods.JDeptID,TmpDeptGoods.JGoodsID,                 " & _
                    "JCostPrice=case when TmpIndieDeptCost.JCostPrice is null                  then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice)                 " & _
                    "when TmpIndieDeptCost.JCostPrice=0 then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice)                  else TmpIndieDeptCost.JCostPrice end'      " & _
                    "declare @iCurYear int      declare @iCurMonth int      select @iCuryear=jpara from tsystempara where jid=41006      " & _
                    "select @iCurmonth=jpara from tsystempara where jid=41007      " & _
                    "if ((@iCuryear*100+@iCurmonth)>=@sBeginYM and (@iCuryear*100+@iCurmonth)<=@sEndYM) or @sEndYM='0'      begin        set @sSql= '       " & vbTab & _
                    "declare @iYear int      " & vbTab & _
                    "declare @iMonth int      " & vbTab & _
                    "select @iyear=jpara from tsystempara where jid=41006      " & vbTab & _
                    "select @imonth=jpara from tsystempara where jid=41007               insert into ' + @sBuildTable+ '       " & vbTab & _
                    " select         " & vbTab & _
                    "       '+@sFields+'         " & vbTab & _
                    " from          " & vbTab & _
                    "  (select VDeptRelation.JIndieDeptID,VDeptRelation.JDeptID,        " & vbTab & _
                    "  JGoodsID=TGoods.JID,TGoods.JRefCostPrice         " & vbTab & _
                    "  from TGoods,VDeptRelation '+replace(@sSeleCon2,'JGoodsID','JID')+ ' )         " & vbTab & _
                    "  as TmpDeptGoods                   left outer join                       " & _
                    "(select VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID,                       " & _
                    "JCostPrice=case sum(VSeleRecord.JCostQty) when 0 then 0.0                       " & _
                    "else round(sum(VSeleRecord.JCostAmt)/sum(VSeleRecord.JCostQty),6) end                 " & vbTab & _
                    "from                 " & vbTab & _
                    "   (select JYear,JMonth,JDeptID,JGoodsID,JOpenQty as JCostQty,JOpenAmt as JCostAmt                 " & vbTab & vbTab & _
                    "from TStockAcc where JYear*100+JMonth =@iyear *100+@imonth '+@sSeleCon  +'                           union all                 " & vbTab & vbTab & _
                    "select JYear=year(b.JBillDate),JMonth=month(b.JBillDate),                 " & vbTab & vbTab & _
                    "JDeptID =case b.JBillType when 1216 then JSecondDeptID else b.JDeptID end,                               " & _
                    "g.JGoodsID, JCostQty=case when b.JBillType in (1401,1413) then 0 else case JMultiUnitID when 0 then JGridQty else  JGridQty*JTransRate end end,                 " & vbTab & vbTab & _
                    "JCostAmt=case when b.JBillType in (1413) then g.JSharedFeeAmt else round(g.JGridAmt/(1+g.JTaxRate),2)+g.JSharedFeeAmt END                 " & vbTab & vbTab & _
                    "from TStockIOBill b                " & vbTab & vbTab & _
                    "left outer join TStockIOGrid g on g.JBillID=b.JID                   " & vbTab & vbTab & _
                    "where b.JUseID>=0 and (b.JBillType in (1102,1104,1106,1401,1108,1216,1413)or (b.JBillType in (1101,1299)                 " & vbTab & vbTab & _
                    "and b.JDeptID in  (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))                " & vbTab & vbTab & _
                    "and year(b.JBillDate)*100+month(b.JBillDate)=(@iyear *100+@imonth)                  " & vbTab & vbTab & _
                    "and b.JPurchSaleMethod not in (4002,5002) ' +@sSeleCon + '                           union all                                 " & _
                    "select JYear=year(b.JBillDate),                " & vbTab & vbTab & _
                    "JMonth=month(b.JBillDate), b.JDeptID,b.JGoodsID,                 " & vbTab & vbTab & _
                    "JCostQty=b.JStrucQty,JCostAmt=b.JBillAmt                 " & vbTab & vbTab & _
                    "from TConstructionBill b                              where b.JUseID>=0 and b.JBillType in (1110)                  " & vbTab & vbTab & _
                    "and year(b.JBillDate)*100+month(b.JBillDate)                 " & vbTab & vbTab & _
                    "=@iyear *100+@imonth ' +@sSeleCon  +'              " & vbTab & _
                    "    union all                 " & vbTab & vbTab & _
                    "select JYear=year(b.JBillDate),JMonth=month(b.JBillDate),                 " & vbTab & vbTab & _
                    "TStock.JDeptID,g.JGoodsID, JCostQty=g.JGridQty,                " & vbTab & vbTab & _
                    "JCostAmt=g.JGridAmt                 " & vbTab & vbTab & _
                    "from TConstructionGrid g                " & vbTab & vbTab & _
                    "left outer join TConstructionBill b on b.JID=g.JBillID                 " & vbTab & vbTab & _
                    "left outer join TStock on TStock.JID=g.JStockID where b.JUseID>=0                 " & vbTab & vbTab & _
                    "and b.JBillType in (1210)                  " & vbTab & vbTab & _
                    "and year(b.JBillDate)*100+month(b.JBillDate)                 " & vbTab & vbTab & _
                    "=@iyear *100+@imonth  ' +replace(replace(@sSeleCon,'JDeptID','TStock.JDeptID'),'JGoodsID','g.JGoodsID')  +'              " & vbTab & _
                    "    union all                 " & vbTab & vbTab & _
                    "select JYear=year(b.JBillDate),JMonth=month(b.JBillDate),                 " & vbTab & vbTab & _
                    "b.JDeptID,g.JGoodsID,JCostQty=0.0,JCostAmt=g.JGridAmt                 " & vbTab & vbTab & _
                    "from TAdjBill b                " & vbTab & vbTab & _
                    "left outer join TAdjGrid g on g.JBillID=b.JID                                 where b.JUseID>=0                 " & vbTab & vbTab & _
                    "and b.JBillType = 1404 and b.JInventType=1 and year(b.JBillDate)*100+month(b.JBillDate)                 " & vbTab & vbTab & _
                    "=@iyear *100+@imonth '+ @sSeleCon  +'                      )                 " & vbTab & _
                    "as VSeleRecord                 " & vbTab & _
                    "left outer join VDeptRelation on VDeptRelation.JDeptID=VSeleRecord.JDeptID                 " & vbTab & _
                    "group by VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID)                 " & vbTab & _
                    "as TmpIndieDeptCost         " & vbTab & _
                    "        on TmpIndieDeptCost.JIndieDeptID=TmpDeptGoods.JIndieDeptID         " & vbTab & _
                    "        and TmpIndieDeptCost.JGoodsID=TmpDeptGoods.JGoodsID         " & vbTab & _
                    "        left outer join          " & vbTab & _
                    "        " & vbTab & "(select JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID,        " & vbTab & _
                    "        " & vbTab & "JStockPrice=round(avg(JStockPrice),6)  from TStockAcc         " & vbTab & _
                    "        " & vbTab & "left outer join VDeptRelation on VDeptRelation.JDeptID=TStockAcc.JDeptID         " & vbTab & _
                    "        " & vbTab & "group by JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID)         " & vbTab & _
                    "        as TStockAcc          " & vbTab & _
                    "        on TStockAcc.JYear=TmpIndieDeptCost.JYear and TStockAcc.JMonth=TmpIndieDeptCost.JMonth         " & vbTab & _
                    "        and TStockAcc.JIndieDeptID=TmpDeptGoods.JIndieDeptID and TStockAcc.JGoodsID=TmpDeptGoods.JGoodsID '     exec(@sSql)    end       " & _
                    "if @sBeginYM<>0 and @sEndYM <>0 and @sBeginYM<(@iCuryear*100+@iCurmonth)      begin        if len(@sSeleCon2)=0         begin             " & _
                    "set @sSeleCon2=' where (JYear *100+JMonth) >= '+ convert(varchar(6),@sBeginYM) +' and (JYear *100+JMonth) <='+ convert(varchar(6),@sEndYM)         end           " & _
                    "else         begin             set @sSeleCon2=replace(@sSeleCon2,'JDeptID','TStockAccHist.JDeptID') +              " & _
                    "' and (JYear *100+JMonth) >= '+ convert(varchar(6),@sBeginYM) +' and (JYear *100+JMonth) <='+ convert(varchar(6),@sEndYM)         end                 " & _
                    "set @sSql=' insert into ' +@sBuildTable +'                  " & _
                    "select distinct TStockAccHist.JYear,TStockAccHist.JMonth,VDeptRelation.JIndieDeptID,TStockAccHist.JDeptID,TStockAccHist.JGoodsID,                    " & _
                    "JCostPrice=TStockAccHist.JStockPrice                  from TStockAccHist                  " & _
                    "left outer join VDeptRelation on VDeptRelation.JDeptID=TStockAccHist.JDeptID                  '+ @sSeleCon2           exec (@sSql)      end    "
        PRunTransCmd(CreateSql)

        '修改颜色属性
        CreateSql = "ALTER VIEW VGoods AS SELECT TGoods.JID,        TGoods.JGoodsCode,        TGoods.JGoodsName,        TGoods.JPyCode,        TGoods.JModel,        " & _
                    "TGoods.JUnit,        TGoods.JSupClientID,        JSupClientName = CASE TGoods.JSupClientID                              WHEN 0 THEN ''                              " & _
                    "ELSE CASE                                         WHEN TGoods.JSupplyType = 0 THEN TSupClient.JSupClientName                                        " & _
                    "WHEN TGoods.JSupplyType = 1 THEN TDepartment.JClassName                                   END                         END,        TGoods.JClassID,        " & _
                    "JClassName = CASE TGoods.JClassID                          WHEN 0 THEN ''                          ELSE TBasicsort.JClassName                     END,        " & _
                    "JPriceAttID = ISNULL(TBasicsort.JPriceAttID, 0),        TGoods.JBarCode,        JColorName = ISNULL(TGoods.JGoodsAttribute, ''),        TGoods.JPointSalePrice,        " & _
                    "TGoods.JSale3Price,        TGoods.JSale4Price,        TGoods.JSale5Price,        TGoods.JSale6Price,        TGoods.JSale7Price,        TGoods.JWholeSalePrice,        " & _
                    "TGoods.JRefCostPrice,        TGoods.JMinInPrice,        TGoods.JClrPrice,        TGoods.JMaxInPrice,        TGoods.JMainProductsMark,        TGoods.JNoUse,        " & _
                    "TGoods.JSupplyType,        TGoods.JPurchPeriod,        TGoods.JAuxClassID1,        JAuxClassName1 = ISNULL(TAuxClass1.JClassName, ''),        TGoods.JAuxClassID2,        " & _
                    "JAuxClassName2 = ISNULL(TAuxClass2.JClassName, ''),        TGoods.JPlace,        TGoods.JMemo,        TGoods.JBrandID,        JBrandName = ISNULL(TBrand.JClassName, ''),        " & _
                    "TGoods.JSeasonID,        JSeasonName = ISNULL(TClothingSeason.JClassName, ''),        JSexID = TGoods.JSex,        " & _
                    "JSex = CASE TGoods.JSex                    WHEN 0 THEN '男'                    WHEN 1 THEN '女'                    ELSE '不区分'               END,        " & _
                    "JUseState = CASE TGoods.JNoUse                         WHEN 0 THEN ''                         ELSE '停用'                    END,        " & _
                    "TGoods.JQualityPeriod,        TGoods.JAuthorisationCode,        TGoods.JUseAuxID,        TGoods.JTaxRate,        TGoods.JDrawingNumber,        TGoods.JWeigh,        " & _
                    "JWeighName = CASE TGoods.JWeigh                          WHEN 0 THEN '否'                          WHEN 1 THEN '是'                          ELSE ''                     END,        " & _
                    "TGoods.JChangePrice,        JChangePriceName = CASE TGoods.JChangePrice                                WHEN 0 THEN '否'                                WHEN 1 THEN '是'                                " & _
                    "ELSE ''                           END,        TGoods.JRetailDiscRate,        TGoods.JTotalUseQty,        TGoods.JGoodsAttribute,        " & _
                    "JMultiunitID = CASE                             WHEN TMultiunit.JGoodsID > 0 THEN TMultiunit.JID                            ELSE 0                       END,        " & _
                    "JMultiunitText = CASE                               WHEN TMultiunit.JGoodsID > 0 THEN TMultiunit.JUnit                              ELSE TGoods.JUnit                         END,        " & _
                    "JDefaultTransRate = CASE                                  WHEN TMultiunit.JDefaultUnit = 1 THEN TMultiunit.JTransRate                                 ELSE 1                            END,        " & _
                    "TGoods.JPosIntegral,        TGoods.JShareUse,        TGoods.JEditDeptID,        " & _
                    "JUseArea = CASE TGoods.JShareUse                        WHEN 0 THEN '共用货品'                        ELSE '指定机构'                   END,        " & _
                    "JEditDeptName = CASE TGoods.JEditDeptID                             WHEN 0 THEN ''                             ELSE a.JClassName                        END FROM   TGoods        " & _
                    "LEFT OUTER JOIN TBasicsort             ON  TGoods.JClassID = TBasicsort.JID        LEFT OUTER JOIN TSupClient             ON  TGoods.JSupClientID = TSupClient.JID        " & _
                    "LEFT OUTER JOIN TDepartment             ON  TGoods.JSupClientID = TDepartment.JID        LEFT OUTER JOIN TBrand             ON  TGoods.JBrandID = TBrand.JID        " & _
                    "LEFT OUTER JOIN TClothingSeason             ON  TGoods.JSeasonID = TClothingSeason.JID        LEFT OUTER JOIN TAuxClass AS TAuxClass1             ON  TGoods.JAuxClassID1 = TAuxClass1.JID        " & _
                    "LEFT OUTER JOIN (                 SELECT JID,                        JClassName                 FROM   TGoodsAuxAtt                 WHERE  JFunctionID = 30020             ) AS TGoodsAuxAtt             " & _
                    "ON  TGoods.JColorID = TGoodsAuxAtt.JID        LEFT OUTER JOIN TAuxClass AS TAuxClass2             ON  TGoods.JAuxClassID2 = TAuxClass2.JID        " & _
                    "LEFT OUTER JOIN TMultiunit             ON  TGoods.JID = TMultiunit.JGoodsID             AND JDefaultUnit = 1        " & _
                    "LEFT OUTER JOIN TDepartment a             ON  a.JID = TGoods.JEditDeptID "
        PRunTransCmd(CreateSql)

        CreateSql = "INSERT INTO TUserFunc VALUES (1,30800,35052)" & _
                    "INSERT INTO TUserGroupFunc VALUES (1,30800,35052)"
        PRunTransCmd(CreateSql)

        '在 VPurchaseStatus 中加入 TPurchaseStatus.JBillColorName
        CreateSql = " ALTER VIEW VPurchaseStatus as   SELECT TPurchaseStatus.JID,            TPurchaseStatus.JBillDate,            TPurchaseStatus.JBillCode,            " & _
                    "TPurchaseStatus.JBillType,            TPurchaseStatus.JGridType,            TPurchaseStatus.JRedkey,            TPurchaseStatus.JDeptID,            TGoods.JBarCode,            " & _
                    "ISNULL(TGoods.JPointSalePrice, 0) AS JPointSalePrice,            ISNULL(TGoodsPrice.JPointSalePrice, 0) AS JDeptPrice,            " & _
                    "JDeptCode = CASE TPurchaseStatus.JDeptID                             WHEN 0 THEN ''                             ELSE TDepartment.JClassCode                        END,            " & _
                    "JDeptName = CASE TPurchaseStatus.JDeptID                             WHEN 0 THEN ''                             ELSE TDepartment.JClassName                        END,            " & _
                    "TPurchaseStatus.JSecondDeptID,            JSecondDeptCode = CASE TPurchaseStatus.JSecondDeptID                                   WHEN 0 THEN ''                                   " & _
                    "ELSE TSecondDepartment.JClassCode                              END,            JSecondDeptName = CASE TPurchaseStatus.JSecondDeptID                                   " & _
                    "WHEN 0 THEN ''                                   ELSE TSecondDepartment.JClassName                              END,            " & _
                    "JHandleID = ISNULL(TPurchaseStatus.JHandleID, 0),            JHandleCode = CASE ISNULL(TPurchaseStatus.JHandleID, 0)                               " & _
                    "WHEN 0 THEN ''                               ELSE TEmployee.JEmpCode                          END,            " & _
                    "JHandleName = CASE ISNULL(TPurchaseStatus.JHandleID, 0)                               WHEN 0 THEN ''                               ELSE TEmployee.JEmpName                          END,            " & _
                    "JAreaID = ISNULL(TSupClient.JAreaID, 0),            JAreaCode = CASE ISNULL(TSupClient.JAreaID, 0)                             WHEN 0 THEN ''                             " & _
                    "ELSE TBasicSort.JClassCode                        END,            JAreaName = CASE ISNULL(TSupClient.JAreaID, 0)                             WHEN 0 THEN ''                             " & _
                    "ELSE TBasicSort.JClassName                        END,            JSupClientClassID = ISNULL(TSupClient.JClassID, 0),            " & _
                    "JSupClientID = ISNULL(TPurchaseStatus.JSupClientID, 0),            JSupClientCode = CASE ISNULL(TPurchaseStatus.JSupClientID, 0)                                  " & _
                    "WHEN 0 THEN ''                                  ELSE TSupClient.JSupClientCode                             END,            " & _
                    "JSupClientName = CASE ISNULL(TPurchaseStatus.JSupClientID, 0)                                  WHEN 0 THEN ''                                  " & _
                    "ELSE TSupClient.JSupClientName                             END,            JClassID = ISNULL(TGoods.JClassID, 0),            " & _
                    "JGoodsID = ISNULL(TPurchaseStatus.JGoodsID, 0),            JGoodsCode = CASE ISNULL(TPurchaseStatus.JGoodsID, 0)                              WHEN 0 THEN ''                              " & _
                    "ELSE TGoods.JGoodsCode                         END,            JGoodsName = CASE ISNULL(TPurchaseStatus.JGoodsID, 0)                              WHEN 0 THEN ''                              " & _
                    "ELSE TGoods.JGoodsName                         END,            JColorID = ISNULL(TGoods.JColorID, 0),            JColorName =  TGoods.JGoodsAttribute ,           " & _
                    "JBillColorName,            JModel = CASE ISNULL(TPurchaseStatus.JGoodsID, 0)                          WHEN 0 THEN ''                          ELSE TGoods.JModel                     END,            " & _
                    "JUnit = CASE ISNULL(TPurchaseStatus.JGoodsID, 0)                         WHEN 0 THEN ''                         ELSE TGoods.JUnit                    END,            " & _
                    "JSupplierID = ISNULL(TGoods.JSupClientID, 0),            JSupplierCode = CASE ISNULL(TGoods.JSupClientID, 0)                                 WHEN 0 THEN ''                                 " & _
                    "ELSE TSupClient2.JSupClientCode                            END,            JSupplierName = CASE ISNULL(TGoods.JSupClientID, 0)                                 " & _
                    "WHEN 0 THEN ''                                 ELSE TSupClient2.JSupClientName                            END,            " & _
                    "JBrandID = CASE ISNULL(TPurchaseStatus.JGoodsID, 0)                            WHEN 0 THEN ''                            ELSE TGoods.JBrandID                       END,            " & _
                    "JPurchaseQty = ISNULL(TPurchaseStatus.JGridQty, 0),            JPurchasePrice = CASE JGridQty                                  WHEN 0.0 THEN 0.0                                  " & _
                    "ELSE JPurchaseAmt / JGridQty                             END,            TPurchaseStatus.JMultiQty,            JMultiPrice = CASE JMultiQty                               " & _
                    "WHEN 0 THEN 0                               ELSE JPurchaseAmt / JMultiQty                          END,            JPurchaseAmt = ISNULL(TPurchaseStatus.JPurchaseAmt, 0),            " & _
                    "JTaxAmt = ISNULL(TPurchaseStatus.JPurchaseTax, 0),            JGridAmt = ISNULL(TPurchaseStatus.JGridAmt, 0),            JPurchaseTax,            TPurchaseStatus.JMemo,            " & _
                    "JStockID,            JPurchSaleMethod,            JPurchSaleMethodName     FROM   (                SELECT TStockIOBill.JID,                       TStockIOBill.JBillDate,                       " & _
                    "TStockIOBill.JBillCode,                       TStockIOBill.JBillType,                       JGridType,                       TStockIOBill.JRedkey,                       " & _
                    "TStockIOBill.JDeptID,                       TStockIOBill.JSecondDeptID,                       TStockIOBill.JHandleID,                       TStockIOBill.JSupClientID,                       " & _
                    "TStockIOGrid.JGoodsID,                     TStockIOGrid.JMultiUnitID,                     JBillColorName=JColorName,                       " & _
                    "JGridQty = CASE                                        WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate                                       ELSE JGridQty                                  END,                       " & _
                    "JMultiQty = JGridQty,                       TStockIOGrid.JMultiUnitText,                       JGridAmt = TStockIOGrid.JGridAmt + TStockIOGrid.JSharedFeeAmt,                       " & _
                    "JPurchaseAmt = ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2) + TStockIOGrid.JSharedFeeAmt,                       " & _
                    "JPurchaseTax = TStockIOGrid.JGridAmt - ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2),                       TStockIOGrid.JMemo,                       " & _
                    "TStockIOBill.JStockID,                       TStockIOBill.JPurchSaleMethod,                       JPurchSaleMethodName = ISNULL(TPurchSaleMethod.JClassName, '')                " & _
                    "FROM   TStockIOBill                       LEFT OUTER JOIN TPurchSaleMethod                            ON  TPurchSaleMethod.JID = TStockIOBill.JPurchSaleMethod                       " & _
                    "LEFT OUTER JOIN TStockIOGrid                            ON  TStockIOGrid.JBillID = TStockIOBill.JID                WHERE  TStockIOBill.JUseID >= 0                       " & _
                    "AND TStockIOBill.JBillType IN (1101, 1299, 1106, 1109)                UNION ALL                SELECT TAdjBill.JID,                       TAdjBill.JBillDate,                       " & _
                    "TAdjBill.JBillCode,                       TAdjBill.JBillType,                       JGridType = 0,                       JRedkey = 0,                       TAdjBill.JDeptID,                       " & _
                    "JSecondDeptID = 0,                       TAdjBill.JHandleID,                       TAdjBill.JSupClientID,                        TAdjGrid.JGoodsID,                       " & _
                    "JMultiUnitID=0,                     JBillColorName='',                       JGridQty = 0.0,                       JMultiQty = 0.0,                       TAdjGrid.JMultiUnitText,                       " & _
                    "JGridAmt,                       JGridAmt AS JPurchaseAmt,                       JPurchaseTax = 0.0,                       JMemo = '',                       TAdjBill.JStockID,                       " & _
                    "JPurchSaleMethod = 0,                       JPurchSaleMethodName = '采购调价单'                FROM   TAdjBill                       LEFT OUTER JOIN TAdjGrid                            " & _
                    "ON  TAdjGrid.JBillID = TAdjBill.JID                WHERE  TAdjBill.JUseID >= 0                       AND TAdjBill.JBillType = 1404            ) AS TPurchaseStatus            " & _
                    "LEFT OUTER JOIN TDepartment                 ON  TPurchaseStatus.JDeptID = TDepartment.JID            LEFT OUTER JOIN TDepartment AS TSecondDepartment                 " & _
                    "ON  TPurchaseStatus.JSecondDeptID = TSecondDepartment.JID            LEFT OUTER JOIN TGoods                 ON  TPurchaseStatus.JGoodsID = TGoods.JID            " & _
                    "LEFT OUTER JOIN (SELECT * FROM TGoodsAuxAtt WHERE JFunctionID = 30020) as TGoodsAuxAtt                 ON TGoodsAuxAtt.JID = TGoods.JColorID            " & _
                    "LEFT OUTER JOIN TSupClient                 ON  TPurchaseStatus.JSupClientID = TSupClient.JID            LEFT OUTER JOIN TSupClient AS TSupClient2                 " & _
                    "ON  TGoods.JSupClientID = TSupClient2.JID            LEFT OUTER JOIN TEmployee                 ON  TPurchaseStatus.JHandleID = TEmployee.JID            " & _
                    "LEFT OUTER JOIN TBasicSort                 ON  TSupClient.JAreaID = TBasicSort.JID            LEFT OUTER JOIN TGoodsPrice                 ON  (                         " & _
                    "TPurchaseStatus.JGoodsID = TGoodsPrice.JGoodsID                         AND TPurchaseStatus.JDeptID = TGoodsPrice.JDeptID                       " & _
                    "AND     TPurchaseStatus.JMultiUnitID=TGoodsPrice.JMultiUnitID               )  "
        PRunTransCmd(CreateSql)

        '修改存储过程 CCoreAuxGoodsStockCost
        CreateSql = "alter  proc CCoreAuxGoodsStockCost        (@sMachineCode varchar(100)='1',@sDeptID varchar(200)='',@sStockID varchar(200)='',        " & _
                    "@sGoodsID varchar(500)='',@sBuildTable varchar(50)='',@NeedCost int=1)                as         set nocount on        declare @sBuildTableStr varchar(50)          " & _
                    "declare @sCostPriceTable varchar(50)         declare @sSeleCon varchar(8000)          declare @sSQL varchar(8000)          if @sBuildTable<>''        begin          " & _
                    "set @sSQL='if exists(select * from sysobjects where name =''' + @sBuildTable +''')                   drop table ' + @sBuildTable          exec (@sSQL)        end        " & _
                    "if @sBuildTable<>''          set @sBuildTableStr=' into ' +@sBuildTable        else          set @sBuildTableStr=''        set  @sSeleCon =''        " & _
                    "if @sDeptID<>'' and @sDeptID<>'0'        set  @sSeleCon =' and JDeptID in (' +@sDeptID +')'        if @sStockID<>'' and @sStockID<>'0'        " & _
                    "set  @sSeleCon =@sSeleCon + ' and JStockID in (' +@sStockID +')'        if @sGoodsID<>'' and @sGoodsID<>'0'        begin         " & _
                    "set  @sSeleCon =@sSeleCon + ' and JGoodsID in (' +@sGoodsID +')'        end        if @sSeleCon<>''         begin           " & _
                    "set @sSeleCon=' Where ' +right(@sSeleCon,len(@sSeleCon)-4)         end        if @NeedCost=1         begin            " & _
                    "set @sCostPriceTable='tmp' + @sMachineCode+ 'CostPrice'              exec CCostPriceForAvg @sMachineCode,@sDeptID,@sGoodsID         end        " & _
                    "set @sSQL ='declare @iyear int         " & vbTab & _
                    "declare @imonth int         " & vbTab & _
                    "        " & vbTab & _
                    "select @iyear=jpara from tsystempara where jid=41006        " & vbTab & _
                    "select @imonth=jpara from tsystempara where jid=41007        " & vbTab & _
                    "select TAuxGoodsStock.JDeptID,TAuxGoodsStock.JStockID,TGoods.JClassID,TAuxGoodsStock.JGoodsID,          " & vbTab & _
                    "        TAuxGoodsStock.JAuxAttID1,TAuxGoodsStock.JAuxAttID2,JStockQty=sum(TAuxGoodsStock.JStockQty),TGoods.JNoUse                 into #aa          " & vbTab & _
                    "from (        " & vbTab & _
                    "    select b.JDeptID,b.JStockID,b.JGoodsID,          " & vbTab & _
                    "    JAuxAttID1=isnull(g.JAuxAttID1,0),JAuxAttID2=isnull(g.JAuxAttID2,0),          " & vbTab & _
                    "    JStockQty=case isnull(g.JGoodsID,0) when 0 then b.JOpenQty           " & vbTab & _
                    "    else g.JOpenQty end         " & vbTab & _
                    "    from TStockAcc b         " & vbTab & _
                    "    left outer join TStockAuxAcc g          " & vbTab & _
                    "    on g.JStockID=b.JStockID and g.JGoodsID=b.JGoodsID          " & vbTab & _
                    "    and g.JStockID=b.JStockID          " & vbTab & _
                    "  union all          " & vbTab & _
                    "    select b.JDeptID,b.JStockID,g.JGoodsID,          " & vbTab & _
                    "    JAuxAttID1=isnull(x.JAuxAttID1,0),JAuxAttID2=isnull(x.JAuxAttID2,0),          " & vbTab & _
                    "    JStockQty= case when b.JBillType in (1101,1102,1103,1104,1299,1106,1108)          " & vbTab & _
                    "                    then         " & vbTab & _
                    "                         case isnull(x.JGoodsID,0)         " & vbTab & _
                    "                         when 0 then g.JGridQty else isnull(x.JAuxQty,0) end         " & vbTab & _
                    "                    else         " & vbTab & _
                    "                         case isnull(x.JGoodsID,0)         " & vbTab & _
                    "                         when 0 then -g.JGridQty else -isnull(x.JAuxQty,0) end         " & vbTab & _
                    "               end          " & vbTab & _
                    "    from TStockIOBill  b         " & vbTab & _
                    "    left outer join TStockIOGrid g on g.JBillID=b.JID          " & vbTab & _
                    "    left outer join TStockIOGridAux x on x.JBillID=b.JID and x.JGoodsID=g.JGoodsID          " & vbTab & _
                    "    and  x.JGridOrderID=g.JOrderID           where b.JUseID>=0 and (b.JBillType in (1102,1103,1104,1106,1108,1202,1203,1204,1205,1206,1216,1208)           " & vbTab & _
                    "                            or (b.JBillType in (1101,1199,1201,1299) and b.JDeptID           " & vbTab & _
                    "                            in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))          " & vbTab & _
                    "    and year(b.JBillDate)*100+month(b.JBillDate) in (@iyear*100+@imonth)  AND b.JPurchSaleMethod NOT IN (4002, 5002)         " & vbTab & _
                    "  union all          " & vbTab & _
                    "    select JDeptID=b.JSecondDeptID,JStockID=b.JMoveInStockID,          " & vbTab & _
                    "    g.JGoodsID,JAuxAttID1=isnull(x.JAuxAttID1,0),          " & vbTab & _
                    "    JAuxAttID2=isnull(x.JAuxAttID2,0),          " & vbTab & _
                    "    JStockQty= case isnull(x.JGoodsID,0)         " & vbTab & _
                    "                    when 0 then g.JGridQty else isnull(x.JAuxQty,0)          " & vbTab & _
                    "               end        " & vbTab & _
                    "    from TStockIOBill b           " & vbTab & _
                    "    left outer join TStockIOGrid g on g.JBillID=b.JID          " & vbTab & _
                    "    left outer join TStockIOGridAux x on x.JBillID=b.JID and x.JGoodsID=g.JGoodsID          and  x.JGridOrderID=g.JOrderID           " & vbTab & _
                    "    where b.JBillType in(1205,1216) and b.JUseID>=0          " & vbTab & _
                    "    and year(b.JBillDate)*100+month(b.JBillDate) in (@iyear*100+@imonth)         " & vbTab & _
                    "  union all          " & vbTab & _
                    "    select TStock.JDeptID,b.JStockID,g.JGoodsID,          " & vbTab & _
                    "    JAuxAttID1=isnull(g.JAuxAttID1,0),JAuxAttID2=isnull(g.JAuxAttID2,0),          " & vbTab & _
                    "    JStockQty= -sum(g.JGridQty)        " & vbTab & _
                    "    from TPosBill b         " & vbTab & _
                    "    left outer join TPosGrid g on g.JBillID=b.JID          " & vbTab & _
                    "    left outer join TStock on b.JStockID=TStock.JID          " & vbTab & _
                    "    where year(b.JBillDate)*100+month(b.JBillDate) in (@iyear*100+@imonth)         " & vbTab & _
                    "    group by TStock.JDeptID,b.JStockID,g.JGoodsID,isnull(g.JAuxAttID1,0),isnull(g.JAuxAttID2,0)        " & vbTab & _
                    "  union all          " & vbTab & _
                    "    select TStock.JDeptID,b.JStockID,g.JGoodsID,          " & vbTab & _
                    "    JAuxAttID1=isnull(g.JAuxAttID1,0),JAuxAttID2=isnull(g.JAuxAttID2,0),          " & vbTab & _
                    "    JStockQty= -sum(g.JGridQty)        " & vbTab & _
                    "    from TPosBillHist b          " & vbTab & _
                    "    left outer join TPosGridHist g on g.JBillID=b.JBillID          " & vbTab & _
                    "    left outer join TStock on b.JStockID=TStock.JID          " & vbTab & _
                    "    where year(b.JBillDate)*100+month(b.JBillDate) in (@iyear*100+@imonth)        " & vbTab & _
                    "    group by TStock.JDeptID,b.JStockID,g.JGoodsID,          " & vbTab & _
                    "    isnull(g.JAuxAttID1,0),isnull(g.JAuxAttID2,0)        " & vbTab & _
                    ")          " & vbTab & _
                    "as TAuxGoodsStock                 left outer join TGoods on TGoods.JID=TAuxGoodsStock.JGoodsID   '+@sSeleCon +'        " & vbTab & _
                    "group by TAuxGoodsStock.JDeptID,TAuxGoodsStock.JStockID,TGoods.JClassID,          " & vbTab & _
                    "    TAuxGoodsStock.JGoodsID,TAuxGoodsStock.JAuxAttID1,TAuxGoodsStock.JAuxAttID2,TGoods.JNoUse '        if @NeedCost=1          begin              " & _
                    "set @sSQL=@sSQL+' select #aa.*,isnull(jcostprice,0) as jcostprice,jcostamt=isnull(#aa.jstockqty*jcostprice,0) '+ @sBuildTableStr +'                   from #aa                   " & _
                    "left outer join '+@sCostPriceTable+' on #aa.jdeptid ='+ @sCostPriceTable+'.jdeptid and #aa.jgoodsid ='+@sCostPriceTable+'.jgoodsid '          end        " & _
                    "else          set @sSQL=@sSQL+' select * '+ @sBuildTableStr +' from #aa'        exec (@sSQL)   print @sSQL "
        PRunTransCmd(CreateSql)

        'TBodyCol中插入数据
        CreateSql = "   if not exists (select * from TBodyCol where JFieldName='JGoodsAttribute' and JFunctionID=61805) " & _
                    "     INSERT TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)  " & _
                    "values(61805,280,'JGoodsAttribute','物料属性','物料属性',25,1,0,0,40) "
        PRunTransCmd(CreateSql)
        CreateSql = " UPDATE tbodycol SET JSystemName = '颜色' where jfunctionID=61805 AND JFieldName='JColorName' "
        PRunTransCmd(CreateSql)
        CreateSql = "  INSERT TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)  " & _
                    "values(61103,110,'JGoodsAttribute','物料属性','物料属性',25,1,0,0,40) "
        PRunTransCmd(CreateSql)
        CreateSql = "  UPDATE tbodycol SET JSystemName = '颜色' where jfunctionID=61103 AND JFieldName='JColorName' "
        PRunTransCmd(CreateSql)
        CreateSql = " INSERT TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)  " & _
                    "values(61104,180,'JGoodsAttribute','物料属性','物料属性',25,1,0,0,40) "
        PRunTransCmd(CreateSql)
        CreateSql = "  UPDATE tbodycol SET JSystemName = '颜色' where jfunctionID=61104 AND JFieldName='JColorName' "
        PRunTransCmd(CreateSql)
        CreateSql = " INSERT TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)  " & _
                    "values(61204,110,'JGoodsAttribute','物料属性','物料属性',25,1,0,0,40) "
        PRunTransCmd(CreateSql)
        CreateSql = "  UPDATE tbodycol SET JSystemName = '颜色' where jfunctionID=61204 AND JFieldName='JColorName' "
        PRunTransCmd(CreateSql)
        CreateSql = " INSERT TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)  " & _
                    "values(61208,170,'JGoodsAttribute','物料属性','物料属性',25,1,0,0,40) "
        PRunTransCmd(CreateSql)
        CreateSql = "  UPDATE tbodycol SET JSystemName = '颜色' where jfunctionID=61208 AND JFieldName='JColorName' "
        PRunTransCmd(CreateSql)

        '修改 CStockDistributFor4578 存储过程
        CreateSql = "ALTER PROC CStockDistributFor4578   " & vbTab & vbTab & _
                    "      @sMachineCode VARCHAR(100) = '1',   " & vbTab & vbTab & _
                    "      @sDeptID VARCHAR(200) = '',   " & vbTab & vbTab & _
                    "      @sStockID VARCHAR(200) = '',   " & vbTab & vbTab & _
                    "      @sGoodsID VARCHAR(500) = '',   " & vbTab & vbTab & _
                    "      @sFields VARCHAR(1000) = '',   " & vbTab & vbTab & _
                    "      @sGroupByFields VARCHAR(1000) = '',   " & vbTab & vbTab & _
                    "      @SeleCondition VARCHAR(1000) = '',   " & vbTab & vbTab & _
                    "      @bSelect INT = 0,   " & vbTab & vbTab & _
                    "      @sGoodsPrice VARCHAR(200) = '',   " & vbTab & vbTab & _
                    "      @iNeedCostPrice INT = 1   " & vbTab & vbTab & _
                    "  AS   " & vbTab & vbTab & _
                    "  SET NOCOUNT ON   " & vbTab & vbTab & _
                    "  DECLARE @sSQL         VARCHAR(3000)   " & vbTab & vbTab & _
                    "  DECLARE @sBuildTable  VARCHAR(200)   " & vbTab & vbTab & _
                    "  DECLARE @sFromTable   VARCHAR(200)   " & vbTab & vbTab & _
                    "  SET @sBuildTable = 'tmp' + @sMachineCode + 'DistributFor4578'   " & vbTab & vbTab & _
                    "  SET @sFromTable = 'tmp' + @sMachineCode + 'CoreGoodsStock'   " & vbTab & vbTab & _
                    "  SET @sSQL = 'if exists(select * from sysobjects where name =''' + @sBuildTable + ''')   " & vbTab & vbTab & _
                    "  drop table ' + @sBuildTable   " & vbTab & vbTab & _
                    "  EXEC (@sSQL)   " & vbTab & vbTab & _
                    "  EXEC CCoreGoodsStockCost @sMachineCode,   " & vbTab & vbTab & _
                    "       @sDeptID,   " & vbTab & vbTab & _
                    "       @sStockID,   " & vbTab & vbTab & _
                    "       @sGoodsID,   " & vbTab & vbTab & _
                    "       @sFromTable,   " & vbTab & vbTab & _
                    "       @iNeedCostPrice   " & vbTab & vbTab & _
                    "  DECLARE @sPriceAmt VARCHAR(500)   " & vbTab & vbTab & _
                    "  SET @sPriceAmt = ''   " & vbTab & vbTab & _
                    "  IF @iNeedCostPrice = 1   " & vbTab & vbTab & _
                    "  BEGIN   " & vbTab & vbTab & _
                    "      SET @sPriceAmt = 'JStockPrice=case sum(' + @sFromTable + '.jstockqty) when 0 then 0 else round(sum(' + @sFromTable +    " & vbTab & vbTab & _
                    "          '.jcostamt)/sum(' + @sFromTable + '.jstockqty),6) end,   " & vbTab & vbTab & _
                    "  JStockAmt=sum(' + @sFromTable + '.jcostamt),'   " & vbTab & vbTab & _
                    "  END   " & vbTab & vbTab & _
                    "  SET @sSQL = 'select ' + @sFromTable + '.JDeptID,' + @sFromTable + '.JStockID,JStockName=TStock.JClassName,g.JClassID,   " & vbTab & vbTab & _
                    "  ' + @sFromTable +    " & vbTab & vbTab & _
                    "      '.JGoodsID,g.JGoodsCode,g.JBarCode,g.JGoodsName,JColorName = ISNULL(g.JGoodsAttribute,''''),g.JModel,g.JGoodsAttribute,   " & vbTab & vbTab & _
                    "  g.JUnit,JSupplierID=g.JSupClientID,g.JSupplyType,g.JSeasonID,   " & vbTab & vbTab & _
                    "  g.JBrandID,g.JSex,g.JPlace,g.JAuxClassID1,g.JAuxClassID2,g.JUseAuxID,   " & vbTab & vbTab & _
                    "  g.JNoUse,   " & vbTab & vbTab & _
                    "  JStockQty=sum(' + @sFromTable + '.jstockqty), ' + @sPriceAmt +   " & vbTab & vbTab & _
                    "      'g.JPointSalePrice,JPointSaleAmt=round(sum(' + @sFromTable + '.JStockQty*g.JPointSalePrice),2) ' + @sGoodsPrice +   " & vbTab & vbTab & _
                    "      ' into ' + @sBuildTable +   " & vbTab & vbTab & _
                    "      ' from ' + @sFromTable +   " & vbTab & vbTab & _
                    "      ' left outer join TGoods g on g.JID=' + @sFromTable + '.JGoodsID   " & vbTab & vbTab & _
                    "        left outer join (select * from TGoodsAuxAtt where JFunctionID = 30020) TGoodsAuxAtt on g.JColorID = TGoodsAuxAtt.JID   " & vbTab & vbTab & _
                    "  left outer join TStock on TStock.JID=' + @sFromTable + '.JStockID   " & vbTab & vbTab & _
                    "  where ' + @sFromTable + '.JStockID <> 0 and g.JMainProductsMark not between 10 and 19   " & vbTab & vbTab & _
                    "  group by ' + @sFromTable + '.JDeptID,' + @sFromTable + '.JStockID,TStock.JClassName,   " & vbTab & vbTab & _
                    "  ' + @sFromTable +    " & vbTab & vbTab & _
                    "      '.JGoodsID,g.JGoodsCode,g.JBarCode,g.JGoodsName,TGoodsAuxAtt.JClassName,   " & vbTab & vbTab & _
                    "  g.JModel,g.JGoodsAttribute,g.JUnit,g.JSupClientID,g.JSupplyType,g.JSeasonID,ISNULL(g.JGoodsAttribute,''''),   " & vbTab & vbTab & _
                    "  g.JBrandID,g.JSex,g.JPlace,g.JAuxClassID1,g.JAuxClassID2,g.JUseAuxID,   " & vbTab & vbTab & _
                    "  g.JNoUse,g.JClassID,g.JPointSalePrice' + @sGoodsPrice   " & vbTab & vbTab & _
                    "  EXEC (@sSQL)   " & vbTab & vbTab & _
                    "  IF @bSelect = 1   " & vbTab & vbTab & _
                    "      EXEC (   " & vbTab & vbTab & _
                    "               'select ' + @sFields + ' from ' + @sBuildTable + @SeleCondition + @sGroupByFields   " & vbTab & vbTab & _
                    "           )  "
        PRunTransCmd(CreateSql)

        '修改 CStockDistribut2
        CreateSql = "ALTER PROCEDURE CStockDistribut2(   " & vbTab & vbTab & _
                    " @sMachineCode VARCHAR(100) = '1',   " & vbTab & vbTab & _
                    " @iGroupID INT = 2,   " & vbTab & vbTab & _
                    " @sCon VARCHAR(4000) = '',   " & vbTab & vbTab & _
                    " @sCon2 VARCHAR(4000) = '',   " & vbTab & vbTab & _
                    " @sDeptID VARCHAR(4000) = '',   " & vbTab & vbTab & _
                    " @sStockID VARCHAR(4000) = '',   " & vbTab & vbTab & _
                    " @sGoodsID VARCHAR(4000) = '',   " & vbTab & vbTab & _
                    " @sPrice VARCHAR(200) = '',   " & vbTab & vbTab & _
                    " @iNeedCost INT = 1   " & vbTab & vbTab & _
                    ")   " & vbTab & vbTab & _
                    "AS   " & vbTab & vbTab & vbTab & _
                    "DECLARE @sTmpTable1 VARCHAR(100)   " & vbTab & vbTab & vbTab & _
                    "DECLARE @sTmpTable2 VARCHAR(100)   " & vbTab & vbTab & vbTab & _
                    "DECLARE @sTmpTable3 VARCHAR(100)   " & vbTab & vbTab & vbTab & _
                    "DECLARE @sTmpTable4 VARCHAR(100)   " & vbTab & vbTab & vbTab & _
                    "DECLARE @AddSql VARCHAR(8000 )   " & vbTab & vbTab & vbTab & _
                    "DECLARE @sGroupFields VARCHAR(30)   " & vbTab & vbTab & vbTab & _
                    "DECLARE @sSumPriceAmt VARCHAR(600)   " & vbTab & vbTab & vbTab & _
                    "DECLARE @iSetValued INT   " & vbTab & vbTab & vbTab & _
                    "DECLARE @sGroupAmt VARCHAR(600)   " & vbTab & vbTab & vbTab & _
                    "SET @sTmpTable1 = 'Tmp1' + @sMachineCode   " & vbTab & vbTab & vbTab & _
                    "SET @sTmpTable2 = 'Tmp2' + @sMachineCode   " & vbTab & vbTab & vbTab & _
                    "SET @sTmpTable3 = 'Tmp3' + @sMachineCode   " & vbTab & vbTab & vbTab & _
                    "SET @sTmpTable4 = 'tmp' + @sMachineCode + 'DistributFor4578'   " & vbTab & vbTab & vbTab & _
                    "SET @AddSql = ''   " & vbTab & vbTab & vbTab & _
                    "SET @sSumPriceAmt = ''   " & vbTab & vbTab & vbTab & _
                    "SET @iSetValued = 0   " & vbTab & vbTab & vbTab & _
                    "SET @sGroupAmt = ''   " & vbTab & vbTab & vbTab & _
                    "SET NOCOUNT ON   " & vbTab & vbTab & vbTab & _
                    "IF LEN(@sPrice) > 0   " & vbTab & vbTab & vbTab & _
                    "BEGIN   " & vbTab & vbTab & vbTab & _
                    " SET @sPrice = ',' + @sPrice   " & vbTab & vbTab & vbTab & _
                    "END   " & vbTab & vbTab & vbTab & _
                    "IF EXISTS(   " & vbTab & vbTab & vbTab & _
                    " SELECT *   " & vbTab & vbTab & vbTab & _
                    " FROM sysobjects   " & vbTab & vbTab & vbTab & _
                    " WHERE NAME = @sTmpTable3   " & vbTab & vbTab & vbTab & _
                    " )   " & vbTab & vbTab & vbTab & _
                    " EXEC ('Drop Table ' + @sTmpTable3)   " & vbTab & vbTab & vbTab & _
                    "EXEC CStockDistributFor4578 @sMachineCode,   " & vbTab & vbTab & vbTab & _
                    " @sDeptID,   " & vbTab & vbTab & vbTab & _
                    " @sStockID,   " & vbTab & vbTab & vbTab & _
                    " @sGoodsID,   " & vbTab & vbTab & vbTab & _
                    " @sGoodsPrice = @sPrice,   " & vbTab & vbTab & vbTab & _
                    " @iNeedCostPrice = @iNeedCost   " & vbTab & vbTab & vbTab & _
                    "EXEC (   " & vbTab & vbTab & vbTab & _
                    " 'select * into ' + @sTmpTable3 +   " & vbTab & vbTab & vbTab & _
                    " ' from   " & vbTab & vbTab & " " & vbTab & _
                    "(select TmpVStockDistribut.*,TAuxMultiUnit.JMultiUnit   " & vbTab & vbTab & " " & vbTab & _
                    "from ' + @sTmpTable4 +   " & vbTab & vbTab & vbTab & _
                    " ' as TmpVStockDistribut   " & vbTab & vbTab & " " & vbTab & _
                    "left outer join TAuxMultiUnit on TAuxMultiUnit.JGoodsID=TmpVStockDistribut.JGoodsID   " & vbTab & vbTab & " " & vbTab & _
                    ") as a '   " & vbTab & vbTab & vbTab & _
                    " )   " & vbTab & vbTab & vbTab & _
                    "IF EXISTS(   " & vbTab & vbTab & vbTab & _
                    " SELECT *   " & vbTab & vbTab & vbTab & _
                    " FROM sysobjects   " & vbTab & vbTab & vbTab & _
                    " WHERE NAME = @sTmpTable1   " & vbTab & vbTab & vbTab & _
                    " )   " & vbTab & vbTab & vbTab & _
                    " EXEC ('Drop Table ' + @sTmpTable1)   " & vbTab & vbTab & vbTab & _
                    "EXEC (   " & vbTab & vbTab & vbTab & _
                    " 'select * into ' + @sTmpTable1 + ' from ' + @sTmpTable3 + @sCon   " & vbTab & vbTab & vbTab & _
                    " )   " & vbTab & vbTab & vbTab & _
                    "IF @iGroupID = 1   " & vbTab & vbTab & vbTab & _
                    "BEGIN   " & vbTab & vbTab & vbTab & _
                    " SET @sTmpTable2 = 'TDepartment'   " & vbTab & vbTab & vbTab & _
                    " SET @sGroupFields = 'JDeptID ='   " & vbTab & vbTab & vbTab & _
                    "END   " & vbTab & vbTab & vbTab & _
                    "ELSE   " & vbTab & vbTab & vbTab & _
                    "IF @iGroupID = 2   " & vbTab & vbTab & vbTab & _
                    " OR @iGroupID = 3   " & vbTab & vbTab & vbTab & _
                    "BEGIN   " & vbTab & vbTab & vbTab & _
                    " SET @sTmpTable2 = 'TStock'   " & vbTab & vbTab & vbTab & _
                    " SET @sGroupFields = 'JStockID ='   " & vbTab & vbTab & vbTab & _
                    "END   " & vbTab & vbTab & vbTab & _
                    "DECLARE @JID VARCHAR(100)   " & vbTab & vbTab & vbTab & _
                    "EXEC (   " & vbTab & vbTab & vbTab & _
                    " 'Declare TStock_Cursor Cursor for   " & vbTab & vbTab & " " & vbTab & _
                    "select JID from ' + @sTmpTable2 + @sCon2   " & vbTab & vbTab & vbTab & _
                    " )   " & vbTab & vbTab & vbTab & _
                    "OPEN TStock_Cursor   " & vbTab & vbTab & vbTab & _
                    "FETCH NEXT FROM TStock_Cursor INTO @JID   " & vbTab & vbTab & vbTab & _
                    "WHILE @@Fetch_STATUS = 0   " & vbTab & vbTab & vbTab & _
                    "BEGIN   " & vbTab & vbTab & vbTab & _
                    " DECLARE @sAmt VARCHAR(8000 )   " & vbTab & vbTab & vbTab & _
                    " SET @sAmt = ''   " & vbTab & vbTab & vbTab & _
                    " IF @iNeedCost = 1   " & vbTab & vbTab & vbTab & _
                    " SET @sAmt = ',JStockAmt' + @JID + '=sum(case when ' + @sGroupFields + @JID + ' then JStockAmt else 0 end)'   " & vbTab & vbTab & vbTab & _
                    " SET @AddSql = @AddSql + ',JStockQty' + @JID + '=sum(case when ' + @sGroupFields + @JID +   " & vbTab & vbTab & vbTab & _
                    " ' then JStockQty else 0 end)   " & vbTab & vbTab & " " & vbTab & _
                    ",JAuxStockText' + @JID + '=''''' + @sAmt   " & vbTab & vbTab & vbTab & _
                    " IF LEN(@sPrice) > 0   " & vbTab & vbTab & vbTab & _
                    " BEGIN   " & vbTab & vbTab & vbTab & _
                    " DECLARE @sTmpPrice VARCHAR(8000 )   " & vbTab & vbTab & vbTab & _
                    " SET @sTmpPrice = SUBSTRING(@sPrice, 2, LEN(@sPrice))   " & vbTab & vbTab & vbTab & _
                    " DECLARE @iCharIndex INT   " & vbTab & vbTab & vbTab & _
                    " SET @iCharIndex = 0   " & vbTab & vbTab & vbTab & _
                    " SELECT @iCharIndex = PATINDEX('%,%', @sTmpPrice)   " & vbTab & vbTab & vbTab & _
                    " IF @iCharIndex = 0   " & vbTab & vbTab & vbTab & _
                    " BEGIN   " & vbTab & vbTab & vbTab & _
                    " SET @AddSql = @AddSql + ',JStock' + SUBSTRING(@sTmpPrice, 2, LEN(@sTmpPrice)) + 'Amt' + @JID +   " & vbTab & vbTab & vbTab & _
                    " '=sum(case when ' + @sGroupFields + @JID + ' then JStockQty else 0 end)*' + @sTmpPrice   " & vbTab & vbTab & vbTab & _
                    " IF @iSetValued = 0   " & vbTab & vbTab & vbTab & _
                    " BEGIN   " & vbTab & vbTab & vbTab & _
                    " SET @sSumPriceAmt = @sSumPriceAmt + ',' + @sTmpPrice + ',JStock' + SUBSTRING(@sTmpPrice, 2, LEN(@sTmpPrice))   " & vbTab & vbTab & vbTab & _
                    " + 'Amt =sum(JStockQty)*' + @sTmpPrice   " & vbTab & vbTab & vbTab & _
                    " SET @sGroupAmt = @sGroupAmt + ',JStock' + SUBSTRING(@sTmpPrice, 2, LEN(@sTmpPrice)) +   " & vbTab & vbTab & vbTab & _
                    " 'Amt =sum(JStockQty)*' + @sTmpPrice   " & vbTab & vbTab & vbTab & _
                    " END   " & vbTab & vbTab & vbTab & _
                    " END   " & vbTab & vbTab & vbTab & _
                    " WHILE (@iCharIndex > 0)   " & vbTab & vbTab & vbTab & _
                    " BEGIN   " & vbTab & vbTab & vbTab & _
                    " DECLARE @sFiled VARCHAR(8000 )   " & vbTab & vbTab & vbTab & _
                    " SET @sFiled = ''   " & vbTab & vbTab & vbTab & _
                    " SELECT @iCharIndex = PATINDEX('%,%', @sTmpPrice)   " & vbTab & vbTab & vbTab & _
                    " IF @iCharIndex = 0   " & vbTab & vbTab & vbTab & _
                    " BEGIN   " & vbTab & vbTab & vbTab & _
                    " SET @AddSql = @AddSql + ',JStock' + SUBSTRING(@sTmpPrice, 2, LEN(@sTmpPrice)) + 'Amt' + @JID +   " & vbTab & vbTab & vbTab & _
                    " '=sum(case when ' + @sGroupFields + @JID + ' then JStockQty else 0 end)*' + @sTmpPrice   " & vbTab & vbTab & vbTab & _
                    " IF @iSetValued = 0   " & vbTab & vbTab & vbTab & _
                    " BEGIN   " & vbTab & vbTab & vbTab & _
                    " SET @sSumPriceAmt = @sSumPriceAmt + ',' + @sTmpPrice + ',JStock' + SUBSTRING(@sTmpPrice, 2, LEN(@sTmpPrice))   " & vbTab & vbTab & vbTab & _
                    " + 'Amt =sum(JStockQty)*' + @sTmpPrice   " & vbTab & vbTab & vbTab & _
                    " SET @sGroupAmt = @sGroupAmt + ',JStock' + SUBSTRING(@sTmpPrice, 2, LEN(@sTmpPrice)) +   " & vbTab & vbTab & vbTab & _
                    " 'Amt =sum(JStockQty)*' + @sTmpPrice   " & vbTab & vbTab & vbTab & _
                    " END   " & vbTab & vbTab & vbTab & _
                    " END   " & vbTab & vbTab & vbTab & _
                    " ELSE   " & vbTab & vbTab & vbTab & _
                    " BEGIN   " & vbTab & vbTab & vbTab & _
                    " SELECT @sFiled = SUBSTRING(@sTmpPrice, 1, @iCharIndex -1)   " & vbTab & vbTab & vbTab & _
                    " SELECT @sTmpPrice = SUBSTRING(@sTmpPrice, @iCharIndex + 1, LEN(@sTmpPrice))   " & vbTab & vbTab & vbTab & _
                    " SET @AddSql = @AddSql + ',JStock' + SUBSTRING(@sFiled, 2, LEN(@sFiled)) + 'Amt' + @JID +   " & vbTab & vbTab & vbTab & _
                    " '=sum(case when ' + @sGroupFields + @JID + ' then JStockQty else 0 end)*' + @sFiled   " & vbTab & vbTab & vbTab & _
                    " IF @iSetValued = 0   " & vbTab & vbTab & vbTab & _
                    " BEGIN   " & vbTab & vbTab & vbTab & _
                    " SET @sSumPriceAmt = @sSumPriceAmt + ',' + @sFiled + ',JStock' + SUBSTRING(@sFiled, 2, LEN(@sFiled))   " & vbTab & vbTab & vbTab & _
                    " + 'Amt =sum(JStockQty)*' + @sFiled   " & vbTab & vbTab & vbTab & _
                    " SET @sGroupAmt = @sGroupAmt + ',JStock' + SUBSTRING(@sFiled, 2, LEN(@sFiled)) +   " & vbTab & vbTab & vbTab & _
                    " 'Amt =sum(JStockQty)*' + @sFiled   " & vbTab & vbTab & vbTab & _
                    " END   " & vbTab & vbTab & vbTab & _
                    " END   " & vbTab & vbTab & vbTab & _
                    " END   " & vbTab & vbTab & vbTab & _
                    " SET @iSetValued = 1   " & vbTab & vbTab & vbTab & _
                    " END   " & vbTab & vbTab & vbTab & _
                    " FETCH NEXT FROM TStock_Cursor INTO @JID   " & vbTab & vbTab & vbTab & _
                    "END   " & vbTab & vbTab & vbTab & _
                    "CLOSE TStock_Cursor   " & vbTab & vbTab & vbTab & _
                    "DEALLOCATE TStock_Cursor   " & vbTab & vbTab & vbTab & _
                    "DECLARE @sAmtFile VARCHAR(8000 )   " & vbTab & vbTab & vbTab & _
                    "SET @sAmtFile = ''   " & vbTab & vbTab & vbTab & _
                    "IF @iNeedCost = 1   " & vbTab & vbTab & vbTab & _
                    " SET @sAmtFile =   " & vbTab & vbTab & vbTab & _
                    " 'JPrice=case sum(JStockQty) when 0 then 0 else sum(JStockAmt)/sum(JStockQty) end,JAmt=sum(JStockAmt), '   " & vbTab & vbTab & vbTab & _
                    "DECLARE @iVer VARCHAR(20)   " & vbTab & vbTab & vbTab & _
                    "SELECT @iVer = jpara FROM tsystempara WHERE jid = 41018   " & vbTab & vbTab & vbTab & _
                    "IF @iVer = '40'   " & vbTab & vbTab & vbTab & _
                    "BEGIN   " & vbTab & vbTab & _
                    "    " & vbTab & "IF @iGroupID = 1   " & vbTab & vbTab & _
                    "    " & vbTab & " OR @iGroupID = 2   " & vbTab & vbTab & _
                    "    " & vbTab & vbTab & vbTab & _
                    "    " & vbTab & " " & vbTab & vbTab & _
                    "    " & vbTab & " EXEC (   " & vbTab & vbTab & _
                    "    " & vbTab & " 'select JGoodsID,JGoodsCode,JBarCode,JGoodsName,JColorName = ISNULL(JColorName, ''''),JModel,JUnit,JGoodsAttribute,JMultiUnit,   " & vbTab & vbTab & _
                    "     " & vbTab & "JAuxClassID1,JAuxClassID2,JUseAuxID,JQty=sum(JStockQty),JAuxStockText='''', ' + @sAmtFile +   " & vbTab & vbTab & _
                    "    " & vbTab & " 'JPointSalePrice=case sum(JStockQty) when 0 then 0 else sum(JPointSaleAmt)/sum(JStockQty) end,   " & vbTab & vbTab & _
                    "     " & vbTab & "JPointSaleAmt=sum(JPointSaleAmt)' + @sSumPriceAmt + @AddSql + '   " & vbTab & vbTab & _
                    "     " & vbTab & "from ' + @sTmpTable1 + ' group by JGoodsCode,JBarCode,JGoodsID,JGoodsName,JColorName, " & vbTab & vbTab & _
                    "     " & vbTab & "JModel,JUnit,JGoodsAttribute,JMultiUnit,JAuxClassID1,JAuxClassID2,JUseAuxID ' + @sPrice + '   " & vbTab & vbTab & _
                    "     " & vbTab & " drop table ' + @sTmpTable1 + ' drop table ' + @sTmpTable3   " & vbTab & vbTab & _
                    "    " & vbTab & " )   " & vbTab & vbTab & _
                    "    " & vbTab & "ELSE   " & vbTab & vbTab & _
                    "    " & vbTab & " EXEC (   " & vbTab & vbTab & _
                    "    " & vbTab & " 'select JClassID=isnull(TBasicSort.JID,-1000),JClassCode=isnull(JClassCode,''无分类''),TGoods.JGoodsAttribute,JClassName=isnull(JClassName,''无分类''),   " & vbTab & vbTab & _
                    "    " & vbTab & " TGoods.JGoodsCode, JColorName = ISNULL(JColorName, ''''),JQty=sum(JStockQty), JPointSaleAmt=sum(JPointSaleAmt)' + @sGroupAmt + '   " & vbTab & vbTab & _
                    "     " & vbTab & "from ' + @sTmpTable1 + ' left outer join (select JID,JGoodsCode,JClassID,JGoodsAttribute from TGoods) TGoods on TGoods.JID= ' + @sTmpTable1   " & vbTab & vbTab & _
                    "    " & vbTab & " + '.JGoodsID left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID group by   " & vbTab & vbTab & _
                    "     " & vbTab & "JClassCode,JClassName,TBasicSort.JID,JGoodsID,TGoods.JGoodsCode,JColorName' + @sPrice + ',TGoods.JGoodsAttribute " & vbTab & vbTab & _
                    "     " & vbTab & " drop table ' + @sTmpTable1 + ' drop table ' + @sTmpTable3   " & vbTab & vbTab & _
                    "    " & vbTab & " )   " & vbTab & vbTab & vbTab & _
                    "END   " & vbTab & vbTab & vbTab & _
                    "ELSE   " & vbTab & vbTab & _
                    "    BEGIN   " & vbTab & vbTab & _
                    "    " & vbTab & "IF @iGroupID = 1   " & vbTab & vbTab & _
                    "    " & vbTab & " OR @iGroupID = 2   " & vbTab & vbTab & _
                    "    " & vbTab & " EXEC (   " & vbTab & vbTab & _
                    "    " & vbTab & " 'select JGoodsID,JGoodsCode,JBarCode,JGoodsName,JModel,JGoodsAttribute,JUnit,JMultiUnit, " & vbTab & vbTab & _
                    "     " & vbTab & "JAuxClassID1,JAuxClassID2,JUseAuxID,JQty=sum(JStockQty),JAuxStockText='''', ' + @sAmtFile +   " & vbTab & vbTab & _
                    "    " & vbTab & " 'JPointSalePrice=case sum(JStockQty) when 0 then 0 else sum(JPointSaleAmt)/sum(JStockQty) end,   " & vbTab & vbTab & _
                    "     " & vbTab & "JPointSaleAmt=sum(JPointSaleAmt)' + @sSumPriceAmt + @AddSql + '" & vbTab & "from ' + @sTmpTable1 +   " & vbTab & vbTab & _
                    "    " & vbTab & " ' group by JGoodsCode,JBarCode,JGoodsID,JGoodsName, " & vbTab & vbTab & _
                    "     " & vbTab & "JModel,JGoodsAttribute,JUnit,JMultiUnit,JAuxClassID1,JAuxClassID2,JUseAuxID ' + @sPrice + '   " & vbTab & vbTab & _
                    "     " & vbTab & "  drop table ' + @sTmpTable3   " & vbTab & vbTab & _
                    "    " & vbTab & " )   " & vbTab & vbTab & _
                    "    " & vbTab & " " & vbTab & vbTab & _
                    "    " & vbTab & " " & vbTab & vbTab & _
                    "    " & vbTab & "ELSE   " & vbTab & vbTab & _
                    "    " & vbTab & vbTab & vbTab & vbTab & _
                    "    " & vbTab & vbTab & " " & vbTab & vbTab & _
                    "    " & vbTab & " EXEC (   " & vbTab & vbTab & _
                    "    " & vbTab & " 'select JClassID=isnull(TBasicSort.JID,-1000),JClassCode=isnull(JClassCode,''无分类''),JClassName=isnull(JClassName,''无分类''),TGoods.JGoodsAttribute,TGoods.JGoodsCode,   " & vbTab & vbTab & _
                    "     " & vbTab & "JQty=sum(JStockQty), JPointSaleAmt=sum(JPointSaleAmt)' + @sGroupAmt + '   " & vbTab & vbTab & _
                    "     " & vbTab & "from ' + @sTmpTable1 + ' left outer join (select JID,JGoodsCode,JClassID,JGoodsAttribute from TGoods) TGoods on TGoods.JID= ' + @sTmpTable1   " & vbTab & vbTab & _
                    "    " & vbTab & " + '.JGoodsID left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID group by   " & vbTab & vbTab & _
                    "     " & vbTab & "JClassCode,JClassName,TBasicSort.JID,JGoodsID,TGoods.JGoodsCode' + @sPrice + '  ,TGoods.JGoodsAttribute " & vbTab & vbTab & _
                    "     " & vbTab & " drop table ' + @sTmpTable1 + ' drop table ' + @sTmpTable3   " & vbTab & vbTab & _
                    "    " & vbTab & " )  " & vbTab & vbTab & vbTab & _
                    "END  "
        PRunTransCmd(CreateSql)

        CreateSql = " ALTER VIEW VPurchaseStatus as             SELECT TPurchaseStatus.JID,                      TPurchaseStatus.JBillDate,                      " & _
                    "TPurchaseStatus.JBillCode,                      TPurchaseStatus.JBillType,                      TPurchaseStatus.JGridType,                      " & _
                    "TPurchaseStatus.JRedkey,                      TPurchaseStatus.JDeptID,                      TGoods.JBarCode,                    TGoods.JGoodsAttribute,                    " & _
                    "ISNULL(TGoods.JPointSalePrice, 0) AS JPointSalePrice,                      ISNULL(TGoodsPrice.JPointSalePrice, 0) AS JDeptPrice,                      " & _
                    "JDeptCode = CASE TPurchaseStatus.JDeptID                                       WHEN 0 THEN ''                                       ELSE TDepartment.JClassCode                                  END,                      " & _
                    "JDeptName = CASE TPurchaseStatus.JDeptID                                       WHEN 0 THEN ''                                       ELSE TDepartment.JClassName                                  END,                      " & _
                    "TPurchaseStatus.JSecondDeptID,                      JSecondDeptCode = CASE TPurchaseStatus.JSecondDeptID                                             WHEN 0 THEN ''                                             " & _
                    "ELSE TSecondDepartment.JClassCode                                        END,                      JSecondDeptName = CASE TPurchaseStatus.JSecondDeptID                                             " & _
                    "WHEN 0 THEN ''                                             ELSE TSecondDepartment.JClassName                                        END,                      " & _
                    "JHandleID = ISNULL(TPurchaseStatus.JHandleID, 0),                      JHandleCode = CASE ISNULL(TPurchaseStatus.JHandleID, 0)                                         " & _
                    "WHEN 0 THEN ''                                         ELSE TEmployee.JEmpCode                                    END,                      " & _
                    "JHandleName = CASE ISNULL(TPurchaseStatus.JHandleID, 0)                                         WHEN 0 THEN ''                                         " & _
                    "ELSE TEmployee.JEmpName                                    END,                      JAreaID = ISNULL(TSupClient.JAreaID, 0),                      " & _
                    "JAreaCode = CASE ISNULL(TSupClient.JAreaID, 0)                                       WHEN 0 THEN ''                                       ELSE TBasicSort.JClassCode                                  END,                      " & _
                    "JAreaName = CASE ISNULL(TSupClient.JAreaID, 0)                                       WHEN 0 THEN ''                                       ELSE TBasicSort.JClassName                                  END,                      " & _
                    "JSupClientClassID = ISNULL(TSupClient.JClassID, 0),                      JSupClientID = ISNULL(TPurchaseStatus.JSupClientID, 0),                      " & _
                    "JSupClientCode = CASE ISNULL(TPurchaseStatus.JSupClientID, 0)                                            WHEN 0 THEN ''                                            " & _
                    "ELSE TSupClient.JSupClientCode                                       END,                      JSupClientName = CASE ISNULL(TPurchaseStatus.JSupClientID, 0)                                            " & _
                    "WHEN 0 THEN ''                                            ELSE TSupClient.JSupClientName                                       END,                      " & _
                    "JClassID = ISNULL(TGoods.JClassID, 0),                      JGoodsID = ISNULL(TPurchaseStatus.JGoodsID, 0),                      " & _
                    "JGoodsCode = CASE ISNULL(TPurchaseStatus.JGoodsID, 0)                                        WHEN 0 THEN ''                                        ELSE TGoods.JGoodsCode                                   END,                      " & _
                    "JGoodsName = CASE ISNULL(TPurchaseStatus.JGoodsID, 0)                                        WHEN 0 THEN ''                                        ELSE TGoods.JGoodsName                                   END,                      " & _
                    "JColorID = ISNULL(TGoods.JColorID, 0),                      JColorName =  TGoods.JGoodsAttribute ,                     JBillColorName,                      " & _
                    "JModel = CASE ISNULL(TPurchaseStatus.JGoodsID, 0)                                    WHEN 0 THEN ''                                    ELSE TGoods.JModel                               END,                      " & _
                    "JUnit = CASE ISNULL(TPurchaseStatus.JGoodsID, 0)                                   WHEN 0 THEN ''                                   ELSE TGoods.JUnit                              END,                      " & _
                    "JSupplierID = ISNULL(TGoods.JSupClientID, 0),                      JSupplierCode = CASE ISNULL(TGoods.JSupClientID, 0)                                           WHEN 0 THEN ''                                           " & _
                    "ELSE TSupClient2.JSupClientCode                                      END,                      JSupplierName = CASE ISNULL(TGoods.JSupClientID, 0)                                           " & _
                    "WHEN 0 THEN ''                                           ELSE TSupClient2.JSupClientName                                      END,                      " & _
                    "JBrandID = CASE ISNULL(TPurchaseStatus.JGoodsID, 0)                                      WHEN 0 THEN ''                                      ELSE TGoods.JBrandID                                 END,                      " & _
                    "JPurchaseQty = ISNULL(TPurchaseStatus.JGridQty, 0),                      JPurchasePrice = CASE JGridQty                                            WHEN 0.0 THEN 0.0                                            " & _
                    "ELSE JPurchaseAmt / JGridQty                                       END,                      TPurchaseStatus.JMultiQty,                      " & _
                    "JMultiPrice = CASE JMultiQty                                         WHEN 0 THEN 0                                         ELSE JPurchaseAmt / JMultiQty                                    END,                      " & _
                    "JPurchaseAmt = ISNULL(TPurchaseStatus.JPurchaseAmt, 0),                      JTaxAmt = ISNULL(TPurchaseStatus.JPurchaseTax, 0),                      " & _
                    "JGridAmt = ISNULL(TPurchaseStatus.JGridAmt, 0),                      JPurchaseTax,                      TPurchaseStatus.JMemo,                      JStockID,                      " & _
                    "JPurchSaleMethod,                      JPurchSaleMethodName               FROM   (                          SELECT TStockIOBill.JID,                                 " & _
                    "TStockIOBill.JBillDate,                                 TStockIOBill.JBillCode,                                 TStockIOBill.JBillType,                                 JGridType,                                 " & _
                    "TStockIOBill.JRedkey,                                 TStockIOBill.JDeptID,                                 TStockIOBill.JSecondDeptID,                                 TStockIOBill.JHandleID,                                 " & _
                    "TStockIOBill.JSupClientID,                                 TStockIOGrid.JGoodsID,                               TStockIOGrid.JMultiUnitID,                               " & _
                    "JBillColorName=JColorName,                                 JGridQty = CASE                                                  WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate                                                 " & _
                    "ELSE JGridQty                                            END,                                 JMultiQty = JGridQty,                                 TStockIOGrid.JMultiUnitText,                                 " & _
                    "JGridAmt = TStockIOGrid.JGridAmt + TStockIOGrid.JSharedFeeAmt,                                 " & _
                    "JPurchaseAmt = ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2) + TStockIOGrid.JSharedFeeAmt,                                 " & _
                    "JPurchaseTax = TStockIOGrid.JGridAmt - ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2),                                 TStockIOGrid.JMemo,                                 " & _
                    "TStockIOBill.JStockID,                                 TStockIOBill.JPurchSaleMethod,                                 JPurchSaleMethodName = ISNULL(TPurchSaleMethod.JClassName, '')                          " & _
                    "FROM   TStockIOBill                                 LEFT OUTER JOIN TPurchSaleMethod                                      ON  TPurchSaleMethod.JID = TStockIOBill.JPurchSaleMethod                                 " & _
                    "LEFT OUTER JOIN TStockIOGrid                                      ON  TStockIOGrid.JBillID = TStockIOBill.JID                          WHERE  TStockIOBill.JUseID >= 0                                 " & _
                    "AND TStockIOBill.JBillType IN (1101, 1299, 1106, 1109)                          UNION ALL                          SELECT TAdjBill.JID,                                 " & _
                    "TAdjBill.JBillDate,                                 TAdjBill.JBillCode,                                 TAdjBill.JBillType,                                 JGridType = 0,                                 " & _
                    "JRedkey = 0,                                 TAdjBill.JDeptID,                                 JSecondDeptID = 0,                                 TAdjBill.JHandleID,                                 " & _
                    "TAdjBill.JSupClientID,                                  TAdjGrid.JGoodsID,                                 JMultiUnitID=0,                               JBillColorName='',                                 " & _
                    "JGridQty = 0.0,                                 JMultiQty = 0.0,                                 TAdjGrid.JMultiUnitText,                                 JGridAmt,                                 " & _
                    "JGridAmt AS JPurchaseAmt,                                 JPurchaseTax = 0.0,                                 JMemo = '',                                 TAdjBill.JStockID,                                 " & _
                    "JPurchSaleMethod = 0,                                 JPurchSaleMethodName = '采购调价单'                          FROM   TAdjBill                                 " & _
                    "LEFT OUTER JOIN TAdjGrid                                      ON  TAdjGrid.JBillID = TAdjBill.JID                          WHERE  TAdjBill.JUseID >= 0                                 " & _
                    "AND TAdjBill.JBillType = 1404                      ) AS TPurchaseStatus                      LEFT OUTER JOIN TDepartment                           " & _
                    "ON  TPurchaseStatus.JDeptID = TDepartment.JID                      LEFT OUTER JOIN TDepartment AS TSecondDepartment                           " & _
                    "ON  TPurchaseStatus.JSecondDeptID = TSecondDepartment.JID                      LEFT OUTER JOIN TGoods                           ON  TPurchaseStatus.JGoodsID = TGoods.JID                      " & _
                    "LEFT OUTER JOIN (SELECT * FROM TGoodsAuxAtt WHERE JFunctionID = 30020) as TGoodsAuxAtt                           ON TGoodsAuxAtt.JID = TGoods.JColorID                      " & _
                    "LEFT OUTER JOIN TSupClient                           ON  TPurchaseStatus.JSupClientID = TSupClient.JID                      LEFT OUTER JOIN TSupClient AS TSupClient2                           " & _
                    "ON  TGoods.JSupClientID = TSupClient2.JID                      LEFT OUTER JOIN TEmployee                           ON  TPurchaseStatus.JHandleID = TEmployee.JID                      " & _
                    "LEFT OUTER JOIN TBasicSort                           ON  TSupClient.JAreaID = TBasicSort.JID                      LEFT OUTER JOIN TGoodsPrice                           ON  (                                   " & _
                    "TPurchaseStatus.JGoodsID = TGoodsPrice.JGoodsID                                   AND TPurchaseStatus.JDeptID = TGoodsPrice.JDeptID                                 " & _
                    "AND     TPurchaseStatus.JMultiUnitID=TGoodsPrice.JMultiUnitID                         )  "
        PRunTransCmd(CreateSql)

        '修改视图 VSaleStatus 加上颜色
        CreateSql = "ALTER VIEW VSaleStatus       AS        SELECT TmpSaleStatus.JID,           TmpSaleStatus.JGridID,           TmpSaleStatus.JBillDate,           TmpSaleStatus.JBillCode,           " & _
                    "JCustomBillCode,           TmpSaleStatus.JBillType,           TmpSaleStatus.JRedkey,           TmpSaleStatus.JDeptID,           TmpSaleStatus.JStockID,           " & _
                    "JBatchCode = ISNULL(TmpSaleStatus.JBatchCode, ''),           JStockCode = ISNULL(TStock.JClassCode, ''),           JStockName = ISNULL(TStock.JClassName, ''),           " & _
                    "JDeptCode = ISNULL(TDepartment.JClassCode, ''),           JDeptName = ISNULL(TDepartment.JClassName, ''),           TmpSaleStatus.JSecondDeptID,           " & _
                    "JSecondDeptCode = ISNULL(TSecondDepartment.JClassCode, ''),           JSecondDeptName = ISNULL(TSecondDepartment.JClassName, ''),           " & _
                    "JSecondDeptType = ISNULL(TSecondDepartment.JDeptType, 0),           TmpSaleStatus.JHandleID,           JHandleCode = ISNULL(TEmployee.JEmpCode, ''),           " & _
                    "JHandleName = ISNULL(TEmployee.JEmpName, ''),           JAreaID = ISNULL(TSupClient.JAreaID, 0),           JAreaCode = ISNULL(TBasicSort.JClassCode, ''),           " & _
                    "JAreaName = ISNULL(TBasicSort.JClassName, ''),           JSupClientClassID = ISNULL(TSupClient.JClassID, 0),           TmpSaleStatus.JSupClientID,           " & _
                    "JSupClientCode = ISNULL(TSupClient.JSupClientCode, ''),           JSupClientName = ISNULL(TSupClient.JSupClientName, ''),           JAddress = ISNULL(TSupClient.JAddress, ''),           " & _
                    "JTele = ISNULL(TSupClient.JTele, ''),           TmpSaleStatus.JPurchSaleMethod,           TmpSaleStatus.JGridType,           TmpSaleStatus.JMemo, TmpSaleStatus.JOrderID,            " & _
                    "TGoods.JClassID,           JClassCode = ISNULL(TGoodsClass.JClassCode, ''),           JClassName = ISNULL(TGoodsClass.JClassName, ''),           TmpSaleStatus.JGoodsID,           " & _
                    "TGoods.JGoodsCode,           TGoods.JGoodsName,           JColorID = TGoods.JColorID,           JColorName = ISNULL(TGoods.JGoodsAttribute, ''),           " & _
                    "JBillColorName =CASE WHEN JBillColorName = '' THEN ISNULL(TGoodsAuxAtt.JClassName, '')  ELSE JBillColorName end ,           TGoods.JModel,           TGoods.JUnit,         " & _
                    "TGoods.JGoodsAttribute,         TGoods.JSeasonID,           TGoods.JBrandID,           JBrandCode = ISNULL(TBrand.JClassCode, ''),           JBrandName = ISNULL(TBrand.JClassName, ''),           " & _
                    "TGoods.JSex,           TGoods.JPlace,           JSaleQty = TmpSaleStatus.JGridQty,           JPreDescPrice = TmpSaleStatus.JGridPrice,           " & _
                    "JSalePrice = CASE JGridQty                             WHEN 0.0 THEN 0.0                             ELSE JSaleAmt / JGridQty                        END,           " & _
                    "TmpSaleStatus.JMultiQty,           JMultiPrice = CASE JMultiQty                              WHEN 0 THEN 0                              ELSE JSaleAmt / JMultiQty                         END,           " & _
                    "TmpSaleStatus.JSaleAmt,           TmpSaleStatus.JSaleTax,           TmpSaleStatus.JGridAmt,           TmpSaleStatus.JPreDiscAmt,           " & _
                    "JClrAmt = ROUND(TmpSaleStatus.JClrPrice * TmpSaleStatus.JGridQty, 2),           TmpSaleStatus.JCostPrice,           JSupplierID = TGoods.JSupClientID,           " & _
                    "TGoods.JSupplyType,           JSupplierCode = CASE TGoods.JSupplyType                                WHEN 0 THEN ISNULL(TSupplier.JSupClientCode, '')                                " & _
                    "ELSE ISNULL(TInSupplier.JClassCode, '')                           END,           JSupplierName = CASE TGoods.JSupplyType                                " & _
                    "WHEN 0 THEN ISNULL(TSupplier.JSupClientName, '')                                ELSE ISNULL(TInSupplier.JClassName, '')                           END,           " & _
                    "TmpSaleStatus.JByRefBillID,           TmpSaleStatus.JByRefBillDate,           JByRefGridID = CASE                                " & _
                    "WHEN TmpSaleStatus.JByRefBillID > 0 THEN ISNULL(                                        (                                            SELECT TOP 1 JID                                            " & _
                    "FROM   TStockIOGrid AS TMoveOutGrid                                            WHERE  TMoveOutGrid.JBillID = TmpSaleStatus.JByRefBillID                                                   " & _
                    "AND TmpSaleStatus.JGoodsID = TMoveOutGrid.JGoodsID                                        ),                                        0                                    )                               " & _
                    "ELSE 0                          END,           TmpSaleStatus.JInOutMethodID,           JPurchSaleMethodName       FROM   (               SELECT TStockIOBill.JID,                      " & _
                    "JGridID = TStockIOGrid.JID,                      TStockIOBill.JBillDate,                      TStockIOBill.JBillCode,                      TStockIOBill.JBillType,                      " & _
                    "TStockIOBill.JRedkey,                      TStockIOBill.JDeptID,                      TStockIOBill.JSecondDeptID,                      TStockIOBill.JStockID,                      " & _
                    "TStockIOBill.JHandleID,                      TStockIOBill.JSupClientID,                      TStockIOBill.JPurchSaleMethod,                      JGridType,                      " & _
                    "JMemo = TStockIOBill.JMemo + ' ' + isnull(TStockIOGrid.JMemo,''),                      TStockIOGrid.JGoodsID,                      TStockIOGrid.JBatchCode,                      " & _
                    "JGridQty = CASE                                       WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate                                      ELSE JGridQty                                 END,                      " & _
                    "JMultiQty = JGridQty,                      JGridPrice,                      JSaleAmt = ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate),2),                      " & _
                    "JSaleTax = TStockIOGrid.JGridAmt -ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2),                      TStockIOGrid.JGridAmt,                      " & _
                    "TStockIOGrid.JGridQty * TStockIOGrid.JGridPrice AS JPreDiscAmt,                      TStockIOGrid.JClrPrice,                      TStockIOGrid.JCostPrice,                      " & _
                    "JByRefBillID = CASE                                           WHEN TStockIOBill.JBillType IN (1201) THEN ISNULL(                                                   (                                                       " & _
                    "SELECT TOP 1 JID                                                       FROM   TStockIOBill AS TMoveOutBill                                                     " & _
                    "WHERE  TMoveOutBill.JUseID = TStockIOBill.JID                                                              AND TMoveOutBill.JBillType = 1202                                                   " & _
                    "),                                                   0                                               )                                          " & _
                    "WHEN TStockIOBill.JBillType IN (1199) THEN TStockIOBill.JUseID                                          ELSE 0                                     END,                      " & _
                    "JByRefBillDate = CASE                                             WHEN TStockIOBill.JBillType IN (1201) THEN ISNULL(                                                     (                                                         " & _
                    "SELECT TOP 1 JBillDate                                                         FROM   TStockIOBill AS TMoveOutBill                                                         " & _
                    "WHERE  TMoveOutBill.JUseID = TStockIOBill.JID                                                                AND TMoveOutBill.JBillType = 1202                                                     " & _
                    "),                                                     TStockIOBill.JBillDate                                                 )                                            " & _
                    "WHEN TStockIOBill.JBillType IN (1199) THEN ISNULL(                                                     (                                                         " & _
                    "SELECT TOP 1 TMoveOutBill.JBillDate                                                         FROM   TStockIOBill AS TMoveOutBill                                                         " & _
                    "WHERE  TStockIOBill.JUseID = TMoveOutBill.JID                                                                AND TMoveOutBill.JBillType = 1202                                                     " & _
                    "),                                                     TStockIOBill.JBillDate                                                 )                                            " & _
                    "ELSE TStockIOBill.JBillDate                                       END,                      JInOutMethodID = CASE                                             " & _
                    "WHEN TStockIOBill.JBillType IN (1201, 1199) THEN ISNULL(                                                     (                                                         SELECT JPara                                                         " & _
                    "FROM   TDeptPara                                                         WHERE  TDeptPara.JParaID = 7007                                                                " & _
                    "AND TDeptPara.JDeptID = TStockIOBill.JDeptID                                                     ),                                                     0                                                 )                                            " & _
                    "ELSE 0                                       END,                      JCustomBillCode,JBillColorName=JColorName,JOrderID,                     " & _
                    "JPurchSaleMethodName = ISNULL(TPurchSaleMethod.JClassName, '')               FROM   TStockIOBill                      LEFT OUTER JOIN TPurchSaleMethod                           " & _
                    "ON  TPurchSaleMethod.JID = TStockIOBill.JPurchSaleMethod                      LEFT OUTER JOIN TStockIOGrid                           ON  TStockIOGrid.JBillID = TStockIOBill.JID               " & _
                    "WHERE  TStockIOBill.JUseID >= 0                      AND TStockIOBill.JBillType IN (1201, 1199, 1206, 1209)               UNION ALL               SELECT b.JID,                      " & _
                    "JGridID = g.JID,                      b.JBillDate,                      b.JBillCode,                      b.JBillType,                      JRedkey = 0,                      b.JDeptID,                      " & _
                    "JSecondDeptID = 0,                      JStockID = 0,                      b.JHandleID,                      b.JSupClientID,                      JPurchSaleMethod = 0,                      " & _
                    "JGridType = 0,                      b.JMemo,                      g.JGoodsID,                      JBatchCode = '',                      JSaleQty = g.JGridQty -g.JGridQty,                      " & _
                    "JMultiQty = 0.0,                      JGridPrice,                      JSaleAmt = g.JGridAmt,                      JSaleTax = 0.0,                      JGridAmt = g.JGridAmt,                      " & _
                    "g.JGridQty * g.JGridPrice AS JPreDiscAmt,                      JClrPrice = 0.0,                      JCostPrice = 0.0,                      JByRefBillID = 0,                      " & _
                    "JByRefBillDate = b.JBillDate,                      JInOutMethodID = 0,                      JCustomBillCode,JBillColorName='',JOrderID,                      " & _
                    "JPurchSaleMethodName = '销售调价单'               FROM   TAdjBill b                      LEFT OUTER JOIN TAdjGrid g                           ON  g.JBillID = b.JID               " & _
                    "WHERE  b.JUseID >= 0                      AND b.JBillType = 1402           ) AS TmpSaleStatus           LEFT OUTER JOIN TDepartment                ON  TDepartment.JID = TmpSaleStatus.JDeptID           " & _
                    "LEFT OUTER JOIN TDepartment AS TSecondDepartment                ON  TSecondDepartment.JID = TmpSaleStatus.JSecondDeptID           LEFT OUTER JOIN TGoods                " & _
                    "ON  TGoods.JID = TmpSaleStatus.JGoodsID           LEFT OUTER JOIN (SELECT * FROM TGoodsAuxAtt WHERE JFunctionID = 30020) TGoodsAuxAtt                ON  TGoodsAuxAtt.JID = TGoods.JColorID           " & _
                    "LEFT OUTER JOIN TBrand                ON  TGoods.JBrandID = TBrand.JID           LEFT OUTER JOIN TSupClient AS TSupplier                ON  TSupplier.JID = TGoods.JSupClientID           " & _
                    "LEFT OUTER JOIN TDepartment AS TInSupplier                ON  TInSupplier.JID = TGoods.JSupClientID           LEFT OUTER JOIN TSupClient                ON  TSupClient.JID = TmpSaleStatus.JSupClientID           " & _
                    "LEFT OUTER JOIN TEmployee                ON  TEmployee.JID = TmpSaleStatus.JHandleID           LEFT OUTER JOIN TBasicSort                ON  TBasicSort.JID = ISNULL(TSupClient.JAreaID, 0)           " & _
                    "LEFT OUTER JOIN TBasicSort AS TGoodsClass                ON  TGoodsClass.JID = TGoods.JClassID           LEFT OUTER JOIN TStock AS TStock                ON  TStock.JID = TmpSaleStatus.JStockID  "
        PRunTransCmd(CreateSql)

        '修改 CSaleStatus
        CreateSql = "ALTER PROCEDURE CSaleStatus(              @sMachineCode  VARCHAR(100) = '1',              @iGroupID      INT = 1,              @sFields       VARCHAR(8000),              " & _
                    "@sCon          VARCHAR(8000) = ' where JStockID=1',              @sOrderCon     VARCHAR(8000) = '',              @iNeedCost     INT = 1,              " & _
                    "@iCostMethod   INT = 0,              @sDeptID       VARCHAR(8000) = '',              @sGoodsID      VARCHAR(8000) = '',              @sBeginYM      INT,              " & _
                    "@sEndYM        INT          )          AS          " & vbTab & _
                    "SET NOCOUNT ON          " & vbTab & _
                    "IF @iCostMethod = 0          " & vbTab & _
                    "    IF @iNeedCost = 0          " & vbTab & _
                    "    BEGIN          " & vbTab & _
                    "        SELECT * INTO #SaleStatus          " & vbTab & _
                    "        FROM   (          " & vbTab & _
                    "                   SELECT VSaleStatus.*,          " & vbTab & _
                    "                          TAuxMultiUnit.JMultiUnit          " & vbTab & _
                    "                   FROM   VSaleStatus          " & vbTab & _
                    "                          LEFT OUTER JOIN TAuxMultiUnit          " & vbTab & _
                    "                               ON  TAuxMultiUnit.JGoodsID = VSaleStatus.JGoodsID          " & vbTab & _
                    "               ) AS a          " & vbTab & _
                    "                  " & vbTab & _
                    "        EXEC (          " & vbTab & _
                    "                 'select ' + @sFields + ' from #SaleStatus ' + @sCon + @sOrderCon          " & vbTab & _
                    "             )          " & vbTab & _
                    "    END          " & vbTab & _
                    "    ELSE          " & vbTab & _
                    "    BEGIN          " & vbTab & _
                    "        DECLARE @sAuxField  VARCHAR(8000)          " & vbTab & _
                    "        DECLARE @sAuxTable  VARCHAR(8000)          " & vbTab & _
                    "        SET @sAuxField = ''          " & vbTab & _
                    "        SET @sAuxTable = ''          " & vbTab & _
                    "        DECLARE @sql              VARCHAR(8000)          " & vbTab & _
                    "        DECLARE @sCostPriceTable  VARCHAR(100)          " & vbTab & _
                    "        SET @sCostPriceTable = 'tmp' + @sMachineCode + 'CostPrice'          " & vbTab & _
                    "        EXEC CCostPriceForAvg @sMachineCode = @sMachineCode,          " & vbTab & _
                    "             @sDeptID = @sDeptID,          " & vbTab & _
                    "             @sGoodsID = @sGoodsID,          " & vbTab & _
                    "             @sBeginYM = @sBeginYM,          " & vbTab & _
                    "             @sEndYM = @sEndYM          " & vbTab & _
                    "        IF @iGroupID = 6          " & vbTab & _
                    "        BEGIN          " & vbTab & _
                    "            SET @sAuxField =           " & vbTab & _
                    "                'JAuxQty=isnull(JAuxQty,JSaleQty),          JAuxSaleAmt=(case s.JSaleQty when 0 then 0 else s.JSaleAmt/s.JSaleQty end)* isnull(JAuxQty,JSaleQty) ,          " & _
                    "JAuxGridAmt=isnull(JAuxQty,JSaleQty)*s.JSalePrice,          JAuxTaxAmt=(case s.JSaleQty when 0 then 0 else s.JSaleTax/s.JSaleQty end)*isnull(JAuxQty,JSaleQty),          " & _
                    "JAuxCostAmt=round(case s.JPurchSaleMethod when 5002 then s.JCostPrice          else isnull(' + @sCostPriceTable +           " & vbTab & _
                    "                '.JCostPrice,0.0) end * isnull(JAuxQty,JSaleQty),2),          " & _
                    "JAuxGPAmt=(case s.JSaleQty when 0 then 0 else s.JSaleAmt/s.JSaleQty end)* isnull(JAuxQty,JSaleQty)          -round(case s.JPurchSaleMethod when 5002          " & _
                    "then s.JCostPrice else isnull(' + @sCostPriceTable +           " & vbTab & _
                    "                '.JCostPrice,0.0)          end * isnull(JAuxQty,JSaleQty),2),          JAuxAttID1=isnull(JAuxAttID1,0),          " & _
                    "JAuxAttID2=isnull(JAuxAttID2,0),JClassName1=isnull(JClassName1,''''),JClassName2=isnull(JClassName2,''''),          " & _
                    "JClassCode1=isnull(JClassCode1,''''),JClassCode2=isnull(JClassCode2,''''), '          " & vbTab & _
                    "                      " & vbTab & _
                    "            SET @sAuxTable =           " & vbTab & _
                    "                ' left outer join vstockiogridaux on vstockiogridaux.jbillid=s.jid          " & _
                    "and vstockiogridaux.jgoodsid=s.jgoodsid and vstockiogridaux.JGridOrderID=s.JOrderID '          " & vbTab & _
                    "        END          " & vbTab & _
                    "        SET @sql = 'select ' + @sFields +           " & vbTab & _
                    "            ' from          ( select s.JID,s.JBillDate,s.JBillCode,          s.JBillType, s.JRedkey,s.JDeptID,          s.JStockID, s.JStockCode, s.JStockName,          " & _
                    "s.JDeptCode, s.JDeptName, s.JSecondDeptID,          s.JSecondDeptCode,s.JSecondDeptName,          s.JHandleID,s.JHandleCode,s.JHandleName,          " & _
                    "s.JAreaID, s.JAreaCode,s.JAreaName,          s.JSupClientClassID,s.JSupClientID,          s.JSupClientCode,s.JSupClientName,          s.JSecondDeptType, s.JMemo,          " & _
                    "s.JClassID,s.JClassCode,s.JClassName,          s.JGoodsID,s.JGoodsCode,s.JGoodsName,          s.JColorID,s.JColorName,s.JPurchSaleMethod,          " & _
                    "s.JModel, s.JUnit,s.JGoodsAttribute,s.JSeasonID,          s.JBrandID,s.JBrandCode,s.JBrandName,s.JSex, s.JPlace, ' + @sAuxField +           " & vbTab & _
                    "            '          s.JSaleQty,JSaleQuantityPercent=0.0,          s.JSaleAmt,          s.JSaleTax,          JSaleAmountPercent=0.0,          s.JGridAmt,          " & _
                    "s.JClrAmt,          JCostPrice=case s.JPurchSaleMethod when 5002 then s.JCostPrice          else isnull(' + @sCostPriceTable +           " & vbTab & _
                    "            '.JCostPrice,0.0) end,          JCostAmt=round(case s.JPurchSaleMethod when 5002 then s.JCostPrice          else isnull(' + @sCostPriceTable +           " & vbTab & _
                    "            '.JCostPrice,0.0) end * s.JSaleQty,2),          JGPAmt=s.JSaleAmt-round(case s.JPurchSaleMethod when 5002          " & _
                    "then s.JCostPrice else isnull(' + @sCostPriceTable +           " & vbTab & _
                    "            '.JCostPrice,0.0)          end * s.JSaleQty,2),          JGPPercent=0.0,JSingleGPPercent=0.0,s.JSupplierID,s.JSupplyType,          " & _
                    "s.JSupplierCode,s.JSupplierName,s.JGridType,JMultiUnit          from VSaleStatus s          left outer join TAuxMultiUnit on TAuxMultiUnit.JGoodsID=s.JGoodsID          " & _
                    "left outer join ' + @sCostPriceTable + ' on year(s.JBillDate) =' + @sCostPriceTable + '.JYear and          " & _
                    "month(s.JBillDate) =' + @sCostPriceTable + '.JMonth and s.jdeptid =' + @sCostPriceTable + '.jdeptid and s.jgoodsid =' +          " & vbTab & _
                    "            @sCostPriceTable + '.jgoodsid          ' + @sAuxTable + '          ) as a '          " & vbTab & _
                    "            + @sCon + @sOrderCon          " & vbTab & _
                    "                  " & vbTab & _
                    "        exec (@sql)          " & vbTab & _
                    "    END          " & vbTab & _
                    "ELSE          " & vbTab & _
                    "BEGIN          " & vbTab & _
                    "    SELECT * INTO #VSaleStatus          " & vbTab & _
                    "    FROM   (          " & vbTab & _
                    "               SELECT VSaleStatus.*,          " & vbTab & _
                    "                      TAuxMultiUnit.JMultiUnit          " & vbTab & _
                    "               FROM   VSaleStatus          " & vbTab & _
                    "                      LEFT OUTER JOIN TAuxMultiUnit          " & vbTab & _
                    "                           ON  TAuxMultiUnit.JGoodsID = VSaleStatus.JGoodsID          " & vbTab & _
                    "           ) AS a          " & vbTab & _
                    "              " & vbTab & _
                    "    EXEC (          " & vbTab & _
                    "             'select ' + @sFields + ' from #VSaleStatus ' + @sCon + @sOrderCon          " & vbTab & _
                    "         )          " & vbTab & _
                    "END  "
        PRunTransCmd(CreateSql)

        '修改存储过程 CDiscAtelicQty
        CreateSql = "Create Proc CDiscAtelicQty(@iGoodsID as varchar(20),@iGridID as varchar(20)) as SET NOCOUNT ON DECLARE @sSql varchar(8000) " & _
                    "set @sSql='select x.JID,x.JBillID,x.JGoodsID,x.JAuxAttID1,x.JAuxAttID2,JAuxQty=case when JAuxQty-isnull(JQty,0)>0 then JAUxQty-isnull(JQty,0) else 0 end," & _
                    "JAuxChkrQty, JClassCode1,JClassName1,JClassCode2,JClassName2,JAttOrderID,JGridOrderID from VOrderGridAux x " & _
                    "left outer join TOrderGrid  on TOrderGrid.JBIllID=x.JBillID and TOrderGrid.JGoodsID=x.JGoodsID and TOrderGrid.JOrderID=x.JGridOrderID " & _
                    "left outer join ( select g.JUseID,g.JUseBillType,JGoodsID=isnull(x.JGoodsID,g.JGoodsID),JAuxAttID1=isnull(JAUxAttID1,0),JAuxAttID2=isnull(JAuxAttID2,0), " & _
                    "JQty=sum(isnull(JAuxQty,JGridQty))  from TStockIOGrid g  left outer join TStockIOGridAux x  on g.JBillID=x.JBillID and g.JGoodsID=x.JGoodsID and JOrderID=JGridOrderID  " & _
                    "left outer join TStockIOBill on TStockIOBill.JID=g.JBIllID where g.juseid>0 and TStockIOBill.JBIllType=1201  and isnull(x.JGoodsID,g.JGoodsID) = '+ @iGoodsID +'  " & _
                    "group by g.JUseID,g.JUseBillType,isnull(x.JGoodsID,g.JGoodsID),isnull(JAUxAttID1,0),isnull(JAuxAttID2,0) ) g on TOrderGrid.JID=g.JUseID and x.JGoodsID=g.JGoodsID and x.JAuxAttID1=g.JAuxAttID1  " & _
                    "and x.JAuxAttID2=g.JAuxAttID2 where x.JGoodsID= '+ @iGoodsID +' and x.JBIllID ='+ @iGridID exec(@sSql) "
        PRunTransCmd(CreateSql)

        CreateSql = "alter VIEW VInStockSaleStatus             as       select OB.JID,JBillID=OB.JID,OB.JGridID,      OB.JBillType,OB.JRedKey,OB.JBillDate,             " & _
                    "OB.JBillCode,OB.JDeptID,JDeptName=TDepartment.JClassName,      OB.JStockID,             JStockName=TStock.JClassName,      " & _
                    "OB.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''),               JSupClientName=isnull(TSupClient.JSupClientName,''),      " & _
                    "OB.JHandleID,JHandleName=isnull(TEmployee.JEmpName,''),OB.JChkrID," & vbTab & "      OB.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode,             " & _
                    "TGoods.JGoodsName,TGoods.JModel,          JUnit=case OB.JMultiUnitID when 0 then TGoods.JUnit else  TMultiUnit.JUnit  end,          " & _
                    "OB.JMultiUnitID,      OB.JMultiUnitText,      OB.JTransRate,      OB.JDiscRate,            OB.JGridQty,             OB.JGridPrice,OB.JTaxRate,      " & _
                    "JCarryOutQty=isnull(S_B.JGridQty,0),             JBalanceQty= OB.JGridQty-isnull(S_B.JGridQty,0),           " & _
                    "JCarryOutID=case when OB.JGridQty>=0 then case when OB.JGridQty>isnull(S_B.JGridQty,0) THEN 0 ELSE 1 END                        " & _
                    "else case when OB.JGridQty < isnull(S_B.JGridQty,0) THEN 0 ELSE 1 end end,       " & _
                    "JCarryOutStatus=case when OB.JGridQty>=0 then case when OB.JGridQty>isnull(S_B.JGridQty,0) THEN 0 ELSE 1 END                        " & _
                    "else case when OB.JGridQty < isnull(S_B.JGridQty,0) THEN 0 ELSE 1 end end,       " & _
                    "JCarryOutStatusTxt=case when OB.JGridQty>=0 then case when OB.JGridQty>isnull(S_B.JGridQty,0) THEN '未完成' ELSE '完成' END                        " & _
                    "else case when OB.JGridQty < isnull(S_B.JGridQty,0) THEN '未完成' ELSE '完成' end       END,      " & _
                    "JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 END             from             (               " & _
                    "select b.JID,g.JID as JGridID,b.JBillType,b.JRedKey,b.JBillDate,                 b.JBillCode,b.JDeptID,b.JStockID,b.JChkrID,b.JSupClientID,b.JHandleID,                 " & _
                    "g.JGoodsID,g.JGridQty,                 g.JMultiUnitID,g.JMultiUnitText,g.JTransRate,g.JDiscRate,              g.JGridPrice,g.JTaxRate                 " & _
                    "from TStockIOBill b                 left outer join TStockIOGrid g on g.JBillID=b.JID                  " & _
                    "where b.JBillType=1201 and JPurchSaleMethod =5002            and b.JUseID>=0            )             as OB             left outer join                  " & _
                    "(select b.JBillType,g.JUseBillType,          JUseID=case when g.JUseID>0 then g.JUseID else abs(g.JUseID/10) end,          g.JGoodsID,g.JMultiUnitID,                 " & _
                    "JGridQty=sum(g.JGridQty)                 from TStockIOBill b                  left outer join TStockIOGrid g on g.JBillID=b.JID          " & _
                    "where b.JBillType =1202 and g.JUseBillType=1201 and g.JUseID>0                 group by b.JBillType,g.JUseID,g.JUseBillType,g.JGoodsID,g.JMultiUnitID                )             " & _
                    "as S_B           on S_B.JUseID=OB.JGridID          and  S_B.JUseBillType=OB.JBillType and S_B.JGoodsID=OB.JGoodsID           AND S_B.JMultiUnitID=OB.JMultiUnitID             " & _
                    "left outer join TStock on TStock.JID=OB.JStockID             left outer join TDepartment on TDepartment.JID=OB.JDeptID             " & _
                    "left outer join TGoods on TGoods.JID=OB.JGoodsID            LEFT outer join TMultiUnit on TMultiUnit.JID=OB.JMultiUnitID        " & _
                    "left outer join TSupClient on TSupClient.JID=OB.JSupClientID        left outer join TEmployee on TEmployee.JID=OB.JHandleID       "

        PRunTransCmd(CreateSql)

        CreateSql = "alter VIEW VAuxInStockSaleStatus         as       select S_O.JID,JBillID=S_O.JID,S_O.JGridID,S_O.JBillType,S_O.JBillDate,      " & _
                    "S_O.JBillCode,S_O.JDeptID,JDeptCode=isnull(TDepartment.JClassCode,''),        JDeptName=isnull(TDepartment.JClassName,''),      S_O.JStockID,      " & _
                    "JStockName=TStock.JClassName,      S_O.JHandleID,      S_O.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''),        " & _
                    "JSupClientName=isnull(TSupClient.JSupClientName,''),JUseBillType=isnull(S_B.JBillType,0),      TGoods.JClassID,      S_O.JGoodsID,      " & _
                    "TGoods.JGoodsCode,TGoods.JGoodsName,        TGoods.JModel,TGoods.JUnit,      S_O.JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''),         " & _
                    "JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),      S_O.JAuxAttID2,JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''),         " & _
                    "JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''),      S_O.JAuxQty,      JCarryOutQty=isnull(S_B.JAuxQty,0),         " & _
                    "JBalanceQty= S_O.JAuxQty-isnull(S_B.JAuxQty,0) ,         " & _
                    "JCarryOutID=case when S_O.JAuxQty>=0 then case when S_O.JAuxQty>isnull(S_B.JAuxQty,0) THEN 0 ELSE 1 END                     " & _
                    "else case when S_O.JAuxQty < isnull(S_B.JAuxQty,0) THEN 0 ELSE 1 end end,       " & _
                    "JCarryOutStatus=case when S_O.JAuxQty>=0 then case when S_O.JAuxQty>isnull(S_B.JAuxQty,0) THEN 0 ELSE 1 END                     " & _
                    "else case when S_O.JAuxQty < isnull(S_B.JAuxQty,0) THEN 0 ELSE 1 end end,       " & _
                    "JCarryOutStatusTxt=case when S_O.JAuxQty>=0 then case when S_O.JAuxQty>isnull(S_B.JAuxQty,0) THEN '未完成' ELSE '完成' END                     " & _
                    "else case when S_O.JAuxQty < isnull(S_B.JAuxQty,0) THEN '未完成' ELSE '完成' end end,       S_O.JChkrID,      " & _
                    "JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 end               from       " & _
                    "(select b.JID,JGridID=g.JID,b.JBillType,b.JBillDate,       b.JBillCode,b.JDeptID,b.JSupClientID,b.JChkrID,JStockID,JHandleID,       " & _
                    "b.JUseID,x.JGoodsID,          x.JAuxAttID1,x.JAuxAttID2,x.JAuxQty          from TStockIOGridAux x        " & _
                    "left outer join TStockIOBill b on x.JBillID=b.JID        left outer join TStockIOGrid g on g.JBillID=b.JID         " & _
                    "AND g.JGoodsID=x.jgoodsid AND g.JOrderID =x.JGridOrderID           WHERE b.JBillType=1201 and JPurchSaleMethod =5002  and b.JUseID>=0        )         " & _
                    "as S_O         left outer join           (select g.JID,b.JBillType,g.JUseID,g.JUseBillType,x.JGoodsID,          " & _
                    "x.JAuxAttID1,x.JAuxAttID2,JAuxQty=sum(x.JAuxQty)          from TStockIOGridAux x          " & _
                    "left outer join TStockIOBill b on x.JBillID=b.JID        left outer join TStockIOGrid g on g.JBillID=b.JID         " & _
                    "AND g.JGoodsID=x.jgoodsid AND g.JOrderID =x.JGridOrderID            where b.JBillType =1202 and b.JUseBillType=1201 and b.JUseID<>-1       " & _
                    "group by g.JID,b.JBillType,g.JUseID,g.JUseBillType,x.JGoodsID,          x.JAuxAttID1,x.JAuxAttID2           )         as S_B         " & _
                    "on S_B.JUseID=S_O.JGridID and S_B.JUseBillType=S_O.JBillType AND S_B.JGoodsID=S_O.JGoodsID         " & _
                    "and S_B.JAuxAttID1=S_O.JAuxAttID1 and S_B.JAuxAttID2=S_O.JAuxAttID2        " & _
                    "left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=S_O.JAuxAttID1         " & _
                    "left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=S_O.JAuxAttID2        " & _
                    "left outer join TDepartment on TDepartment.JID=S_O.JDeptID        left outer join TSupClient on TSupClient.JID=S_O.JSupClientID        " & _
                    "left outer join TGoods on TGoods.JID=S_O.JGoodsID        left outer join TStock on TStock.JID=S_O.JStockID      "
        PRunTransCmd(CreateSql)

        '修改 VGoodsForPos
        CreateSql = "ALTER VIEW VGoodsForPos AS    SELECT TGoods.JID,        TGoods.JGoodsCode,        TGoods.JGoodsName,        TGoods.JModel,        TGoods.JUnit,        " & _
                    "TGoods.JMainProductsMark,        TGoods.JPlace,        JBrandName = CASE TGoods.JBrandID                          WHEN 0 THEN ''                          " & _
                    "ELSE TBrand.JClassName                     END,        TGoods.JClassID,        JPriceAttID = ISNULL(TBasicsort.JPriceAttID, 0),        TGoods.JBarCode,        " & _
                    "TGoods.JGoodsAttribute,        TGoods.JPYCode,        TGoods.JPointSalePrice,        TGoods.JSale3Price,        TGoods.JSale4Price,        TGoods.JSale5Price,        " & _
                    "TGoods.JSale6Price,        TGoods.JSale7Price,        TGoods.JWholesaleprice,        TGoods.JRefCostPrice,        TGoods.JNoUse,        TGoods.JAuxClassID1,        " & _
                    "TGoods.JAuxClassID2,        TGoods.JUseAuxID,        TGoods.JTaxRate,        TGoods.JWeigh,        TGoods.JChangePrice,        TGoods.JRetailDiscRate,        " & _
                    "TGoods.JShareUse FROM   TGoods        LEFT OUTER JOIN TBasicsort             ON  TGoods.JClassID = TBasicsort.JID        " & _
                    "LEFT OUTER JOIN TBrand             ON  TGoods.JBrandID = TBrand.JID  "
        PRunTransCmd(CreateSql)

        '修改 CPosInfoForVer6
        CreateSql = "ALTER PROC CPosInfoForVer6                     ( @sMachineCode VARCHAR(100) = '1',                     @sDateCon VARCHAR(300) ,                   " & _
                    "@UserID VARCHAR(100)  )                   AS                     set nocount on                       " & vbTab & _
                    "DECLARE @sBuildTable VARCHAR(200)                      " & vbTab & _
                    "DECLARE @sSql VARCHAR (8000)                     " & vbTab & _
                    "SET @sBuildTable = 'tmp1' + @sMachineCode + 'PosInfoForVer6'                      " & vbTab & _
                    "exec('                     " & vbTab & _
                    "SELECT * INTO '+ @sBuildTable +'                     " & vbTab & _
                    "FROM   (                     " & vbTab & _
                    "           SELECT TPosGrid.JGoodsID,                     " & vbTab & _
                    "                  TGoods.JGoodsCode,                     " & vbTab & _
                    "                  TGoods.JGoodsName,                     " & vbTab & _
                    "                   SUM( TPosGrid.JGridQty) AS JGridQty,                  " & vbTab & _
                    "                  TGoods.JModel,                                       TGoods.JUnit,                                       " & _
                    "JAuxAttName1=TGoodsAuxAtt.JClassName,                                       JAuxAttName2=SizeAux.JClassName,                 " & vbTab & _
                    "                  TPosGrid.JAuxAttID1,                     " & vbTab & _
                    "                  TPosGrid.JAuxAttID2,                     " & vbTab & _
                    "                  TStock.JDeptID                     " & vbTab & _
                    "           FROM   TPosGrid                     " & vbTab & _
                    "                  LEFT OUTER JOIN TPosBill                     " & vbTab & _
                    "                       ON  TPosGrid.JBillID = TPosBill.JID                     " & vbTab & _
                    "                  LEFT OUTER JOIN TGoods                     " & vbTab & _
                    "                       ON  TPosGrid.JGoodsID = TGoods.JID                     " & vbTab & _
                    "                  LEFT OUTER JOIN TGoodsAuxAtt  " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
                    "   ON  TPosGrid.JAuxAttID1=TGoodsAuxAtt.JID " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
                    "  LEFT OUTER JOIN TGoodsAuxAtt SizeAux " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
                    "   ON TPosGrid.JAuxAttID2 =SizeAux.JID                 " & vbTab & _
                    "                  LEFT OUTER JOIN TStock                     " & vbTab & _
                    "                       ON  TPosBill.JStockID = TStock.JID                     " & vbTab & _
                    "           WHERE  TPosGrid. JBillID IN (SELECT jid                     " & vbTab & _
                    "                                        FROM   TPosBill                     " & vbTab & _
                    "                                        WHERE  JStockID IN (SELECT jid  FROM   TStock                     " & vbTab & _
                    "                                                                WHERE   JDeptID IN (SELECT   jdeptid  FROM  VUserDeptFunc   WHERE  JUserID = '+ @UserID +')) '+ @sDateCon+')                     " & _
                    "GROUP BY TPosGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TPosGrid.JAuxAttID1,TPosGrid.JAuxAttID2,TStock.JDeptID , TGoods.JModel ,TGoods.JUnit,TGoodsAuxAtt.JClassName,SizeAux.JClassName                 " & vbTab & _
                    "           UNION ALL                     " & vbTab & _
                    "           SELECT TPosGridhist.JGoodsID,                     " & vbTab & _
                    "                  TGoods.JGoodsCode,                     " & vbTab & _
                    "                  TGoods.JGoodsName,                     " & vbTab & _
                    "                   SUM( TPosGridhist.JGridQty) AS JGridQty,                   " & vbTab & _
                    "                  TGoods.JModel,                                       TGoods.JUnit,                                       " & _
                    "JAuxAttName1=TGoodsAuxAtt.JClassName,                                       JAuxAttName2=SizeAux.JClassName,                      " & vbTab & _
                    "                  TPosGridhist.JAuxAttID1,                     " & vbTab & _
                    "                  TPosGridhist.JAuxAttID2,                     " & vbTab & _
                    "                  TStock.JDeptID                     " & vbTab & _
                    "           FROM   TPosGridhist                     " & vbTab & _
                    "                  LEFT OUTER JOIN TPosBillhist                     " & vbTab & _
                    "                       ON  TPosGridhist.JBillID = TPosBillhist.JBillID                     " & vbTab & _
                    "                  LEFT OUTER JOIN TGoods                     " & vbTab & _
                    "                       ON  TPosGridhist.JGoodsID = TGoods.JID                     " & vbTab & _
                    "                   LEFT OUTER JOIN TGoodsAuxAtt  " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
                    "   ON  TPosGridhist.JAuxAttID1=TGoodsAuxAtt.JID " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
                    "  LEFT OUTER JOIN TGoodsAuxAtt SizeAux " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
                    "   ON TPosGridHist.JAuxAttID2 =SizeAux.JID                 " & vbTab & _
                    "                  LEFT OUTER JOIN TStock                     " & vbTab & _
                    "                       ON  TPosBillhist.JStockID = TStock.JID                     " & vbTab & _
                    "           WHERE  TPosGridhist. JBillID IN (SELECT jbillid                     " & vbTab & _
                    "                                            FROM   TPosBillhist                     " & vbTab & _
                    "                                            WHERE  JStockID IN (SELECT jid  FROM   TStock                     " & vbTab & _
                    "                                                                WHERE   JDeptID IN (SELECT   jdeptid  FROM  VUserDeptFunc   WHERE  JUserID = '+ @UserID +')) '+ @sDateCon+')                     " & _
                    "GROUP BY TPosGridhist.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TPosGridhist.JAuxAttID1,TPosGridhist.JAuxAttID2,TStock.JDeptID , TGoods.JModel ,TGoods.JUnit,TGoodsAuxAtt.JClassName,SizeAux.JClassName) AS a')                     " & _
                    "SET @sSql='Select JGoodsID,JGoodsCode,JGoodsName,JGridQty,JModel,JUnit,JAuxAttName1,JAuxAttName2,JAuxAttID1,JAuxAttID2,JDeptID from '+ @sBuildTable +'  DROP TABLE '+ @sBuildTable +''                         " & _
                    "EXEC (@sSql) "
        PRunTransCmd(CreateSql)

        vs = PSelectDSWithTransByCmd("select top 1 jid from TSaveCard")
        Dim iHasSaveCard As Integer
        If vs Is Nothing OrElse vs.Tables(0).Rows.Count <= 0 Then iHasSaveCard = 0 Else iHasSaveCard = 1
        If iHasSaveCard <> 0 Then
            CreateSql = " Update TSystemPara set JPara =1 where JID =41053"
            PRunTransCmd(CreateSql)
        Else
            CreateSql = " delete TPosSettlement where JMarkID=1"
            PRunTransCmd(CreateSql)
        End If
    End Sub

#End Region

End Class
