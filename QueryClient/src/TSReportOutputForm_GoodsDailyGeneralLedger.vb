Imports ClientShare
Imports System.Data.SqlClient
Partial Public Class TSReportOutputForm
    Inherits UIBrowseForm
#Region "数据获取输出"
    Private Function PGetGoodsDailyGeneralLedger(ByVal sMyFirstDate As String, ByVal sMyLastDate As String, ByVal iMyDeptID As Integer, ByVal iMyStockID As Integer, ByVal iMyClassID As Integer, ByVal iMyGoodsID As Integer) As DataSet
        Dim rowTemp, rowParentTemp As DataRow
        Dim FirstYear As Integer = CDate(sMyFirstDate).Year
        Dim FirstMonth As Integer = CDate(sMyFirstDate).Month
        Dim FirstDay As Integer = CDate(sMyFirstDate).Day
        Dim LastYear As Integer = CDate(sMyLastDate).Year
        Dim LastMonth As Integer = CDate(sMyLastDate).Month
        Dim LastDay As Integer = CDate(sMyLastDate).Day
        Dim dsTmp, dsResult As DataSet
        Dim sTemp, sWhere As String
        Dim mdAmount As Decimal

        '取得此年份月份中的最小的非初始期间（单据一旦做过不准改期间）
        sWhere = "where JYear*100+JMonth between " & (FirstYear * 100 + FirstMonth).ToString & " and " & (LastYear * 100 + LastMonth).ToString
        sTemp = "select isnull(min(JYear*100+JMonth),0) from TStockAccHist " & sWhere
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        If (dsTmp.Tables(0).Rows(0).Item(0) = 0) And (FirstYear * 100 + FirstMonth <> iCurrentYear * 100 + iCurrentMonth) Then
            FirstYear = LastYear
            FirstMonth = LastMonth
            FirstDay = 1
        End If

        '开始清空临时帐表
        Dim sTableName, sSelectCondition As String
        If FirstYear * 100 + FirstMonth = iCurrentYear * 100 + iCurrentMonth Then
            sTableName = "TStockAcc"
        Else
            sTableName = "TStockAccHist"
        End If

        '先删除可能重复的临时表
        sTempTableName = "Tmp" & Global.ClientDataManage.BasicClientData.iDALPara(2)
        sSelectCondition = sVSelectCondition
        sTemp = " if exists(select * from sysobjects where name='" & sTempTableName & "') drop table " & sTempTableName
        objClientData.PRunSelectCmdNoReturn(sTemp)

        sWhere = " where JYear = " & FirstYear.ToString & " and JMonth = " & FirstMonth.ToString & sSelectCondition

        '根据系统不同生成基于金额的临时表
        If SystemShare.SystemPara.iVerID = 40 Then
            sTemp = "select JBillType=0,JOperType=0,JBillDate=" & sTableName & ".JYear*10000+" & sTableName & ".JMonth*100, " & sTableName & ".JDeptID," & sTableName & ".JStockID, TGoods.JClassID," & sTableName & ".JGoodsID, TGoods.JGoodsCode,TGoods.JGoodsName,JColorName = ISNULL(TGoods.JGoodsAttribute, ''),TGoods.JModel,TGoods.JUnit, " & sTableName & ".JOpenQty," & sTableName & ".JOpenAmt,JCurrentInQty=cast(0 as decimal(18,4)),JCurrentInAmt=cast(0 as decimal(18,4)), JCurrentOutQty=cast(0 as decimal(18,4)),JCurrentOutAmt=cast(0 as decimal(18,4)),JStockQty=" & sTableName & ".JOpenQty,JStockAmt=cast(0 as decimal(18,4)) into " & sTempTableName & " from " & sTableName & " left outer join TGoods on TGoods.JID=" & sTableName & ".JGoodsID LEFT OUTER JOIN TGoodsAuxAtt ON TGoodsAuxAtt.JID = TGoods.JColorID" & sWhere & " and TGoods.JNoUse=0 "
        Else
            sTemp = "select JBillType=0,JOperType=0,JBillDate=" & sTableName & ".JYear*10000+" & sTableName & ".JMonth*100, " & sTableName & ".JDeptID," & sTableName & ".JStockID,TGoods.JClassID," & sTableName & ".JGoodsID, TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit, " & sTableName & ".JOpenQty," & sTableName & ".JOpenAmt,JCurrentInQty=cast(0 as decimal(18,4)),JCurrentInAmt=cast(0 as decimal(18,4)), JCurrentOutQty=cast(0 as decimal(18,4)),JCurrentOutAmt=cast(0 as decimal(18,4)),JStockQty=" & sTableName & ".JOpenQty,JStockAmt=cast(0 as decimal(18,4)) into " & sTempTableName & " from " & sTableName & " left outer join TGoods on TGoods.JID=" & sTableName & ".JGoodsID  " & sWhere & " and TGoods.JNoUse=0 "
        End If
        objClientData.PRunSelectCmdNoReturn(sTemp)

        '生成期初数据
        If FirstDay <> 1 Then
            sTemp = " where year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate) >=" & (FirstYear * 10000 + FirstMonth * 100 + 1).ToString & " and year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate) <" & (FirstYear * 10000 + FirstMonth * 100 + FirstDay).ToString & sSelectCondition
            If SystemShare.SystemPara.iVerID = 40 Then
                sTemp = "insert " & sTempTableName & " select VGoodsIOSList.JBillType,VGoodsIOSList.JOperType, JBillDate=year(VGoodsIOSList.JBillDate)*10000+month(VGoodsIOSList.JBillDate)*100+day(VGoodsIOSList.JBillDate), VGoodsIOSList.JDeptID,VGoodsIOSList.JStockID,VGoodsIOSList.JClassID,VGoodsIOSList.JGoodsID, VGoodsIOSList.JGoodsCode,VGoodsIOSList.JGoodsName,VGoodsIOSList.JColorName,VGoodsIOSList.JModel,VGoodsIOSList.JUnit, JOpenQty=VGoodsIOSList.JCurrentInQty-VGoodsIOSList.JCurrentOutQty, JOpenAmt=VGoodsIOSList.JCurrentInAmt-round(VGoodsIOSList.JCurrentOutQty*isnull(VSaleCostPrice.JCostPrice,0),2), JCurrentInQty=0.0,JCurrentInAmt=0.0,JCurrentOutQty=0.0,JCurrentOutAmt=0.0, JStockQty=VGoodsIOSList.JCurrentInQty-VGoodsIOSList.JCurrentOutQty,JStockAmt=0.0 " & _
                    "from VGoodsIOSList left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(VGoodsIOSList.JBillDate) " & _
                    " and VSaleCostPrice.JMonth=month(VGoodsIOSList.JBillDate) and VSaleCostPrice.JDeptID=VGoodsIOSList.JDeptID " & _
                    "and VSaleCostPrice.JGoodsID=VGoodsIOSList.JGoodsID " & _
                    sTemp.Replace("JDeptID", "VGoodsIOSList.JDeptID").Replace("JGoodsID", "VGoodsIOSList.JGoodsID") & " and JNouse=0"
            Else
                sTemp = "insert " & sTempTableName & " select VGoodsIOSList.JBillType,VGoodsIOSList.JOperType, JBillDate=year(VGoodsIOSList.JBillDate)*10000+month(VGoodsIOSList.JBillDate)*100+day(VGoodsIOSList.JBillDate), VGoodsIOSList.JDeptID,VGoodsIOSList.JStockID,VGoodsIOSList.JClassID,VGoodsIOSList.JGoodsID, VGoodsIOSList.JGoodsCode,VGoodsIOSList.JGoodsName,VGoodsIOSList.JModel,VGoodsIOSList.JUnit, JOpenQty=VGoodsIOSList.JCurrentInQty-VGoodsIOSList.JCurrentOutQty, JOpenAmt=VGoodsIOSList.JCurrentInAmt-round(VGoodsIOSList.JCurrentOutQty*isnull(VSaleCostPrice.JCostPrice,0),2), JCurrentInQty=0.0,JCurrentInAmt=0.0,JCurrentOutQty=0.0,JCurrentOutAmt=0.0, JStockQty=VGoodsIOSList.JCurrentInQty-VGoodsIOSList.JCurrentOutQty,JStockAmt=0.0 " & _
                    "from VGoodsIOSList left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(VGoodsIOSList.JBillDate) " & _
                    " and VSaleCostPrice.JMonth=month(VGoodsIOSList.JBillDate) and VSaleCostPrice.JDeptID=VGoodsIOSList.JDeptID " & _
                    "and VSaleCostPrice.JGoodsID=VGoodsIOSList.JGoodsID " & _
                    sTemp.Replace("JDeptID", "VGoodsIOSList.JDeptID").Replace("JGoodsID", "VGoodsIOSList.JGoodsID") & " and JNouse=0"
            End If
            objClientData.PRunSelectCmdNoReturn(sTemp)
            If iTradeVer = 1 And SystemShare.SystemPara.iVerID <> 110 Then
                sTemp = " where year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate) >=" & (FirstYear * 10000 + FirstMonth * 100 + 1).ToString & " and year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate) <" & (FirstYear * 10000 + FirstMonth * 100 + FirstDay).ToString & sSelectCondition
                sTemp = "insert " & sTempTableName & " select JBillType,JOperType,JBillDate=year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate), VServiceGoodsList.JDeptID,JStockID,JClassID,VServiceGoodsList.JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit, JOpenQty=JCurrentInQty-JCurrentOutQty, JOpemAmt=JCurrentInAmt-round(JCurrentOutQty*isnull(VSaleCostPrice.JCostPrice,0),2), JCurrentInQty=0.0,JCurrentInAmt=0.0,JCurrentOutQty=0.0,JCurrentOutAmt=0.0, JStockQty=JCurrentInQty-JCurrentOutQty,JStockAmt=0.0 " & _
                    "from VServiceGoodsList left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(VServiceGoodsList.JBillDate)  " & _
                    "and VSaleCostPrice.JMonth=month(VServiceGoodsList.JBillDate) and VSaleCostPrice.JDeptID=VServiceGoodsList.JDeptID " & _
                    "and VSaleCostPrice.JGoodsID=VServiceGoodsList.JGoodsID  " & _
                    sTemp.Replace("JDeptID", "VServiceGoodsList.JDeptID").Replace("JGoodsID", "VServiceGoodsList.JGoodsID")
                objClientData.PRunSelectCmdNoReturn(sTemp)
            End If
        End If

        '生成本期间数据
        sTemp = " where year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate) >=" & (FirstYear * 10000 + FirstMonth * 100 + FirstDay).ToString & " and year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate) <=" & (LastYear * 10000 + LastMonth * 100 + LastDay).ToString & sSelectCondition
        If SystemShare.SystemPara.iVerID = 40 Then
            sTemp = "insert " & sTempTableName & " select VGoodsIOSList.JBillType,VGoodsIOSList.JOperType, JBillDate=year(VGoodsIOSList.JBillDate)*10000+month(VGoodsIOSList.JBillDate)*100+day(VGoodsIOSList.JBillDate), VGoodsIOSList.JDeptID,VGoodsIOSList.JStockID,VGoodsIOSList.JClassID,VGoodsIOSList.JGoodsID, VGoodsIOSList.JGoodsCode,VGoodsIOSList.JGoodsName,VGoodsIOSList.JColorName,VGoodsIOSList.JModel,VGoodsIOSList.JUnit, JOpenQty=0.0,JOpenAmt=0.0, VGoodsIOSList.JCurrentInQty,VGoodsIOSList.JCurrentInAmt,VGoodsIOSList.JCurrentOutQty, JCurrentOutAmt=0.0, JStockQty=JCurrentInQty-JCurrentOutQty,JStockAmt=0.0 " & _
                "from VGoodsIOSList " & _
                 sTemp.Replace("JDeptID", "VGoodsIOSList.JDeptID").Replace("JGoodsID", "VGoodsIOSList.JGoodsID") & " and JNoUse=0 "
        Else
            sTemp = "insert " & sTempTableName & " select VGoodsIOSList.JBillType,VGoodsIOSList.JOperType, JBillDate=year(VGoodsIOSList.JBillDate)*10000+month(VGoodsIOSList.JBillDate)*100+day(VGoodsIOSList.JBillDate), VGoodsIOSList.JDeptID,VGoodsIOSList.JStockID,VGoodsIOSList.JClassID,VGoodsIOSList.JGoodsID, VGoodsIOSList.JGoodsCode,VGoodsIOSList.JGoodsName,VGoodsIOSList.JModel,VGoodsIOSList.JUnit, JOpenQty=0.0,JOpenAmt=0.0, VGoodsIOSList.JCurrentInQty,VGoodsIOSList.JCurrentInAmt,VGoodsIOSList.JCurrentOutQty, JCurrentOutAmt=0.0, JStockQty=JCurrentInQty-JCurrentOutQty,JStockAmt=0.0 " & _
                "from VGoodsIOSList " & _
                 sTemp.Replace("JDeptID", "VGoodsIOSList.JDeptID").Replace("JGoodsID", "VGoodsIOSList.JGoodsID") & " and JNoUse=0 "
        End If
        objClientData.PRunSelectCmdNoReturn(sTemp)

        If iTradeVer = 1 And SystemShare.SystemPara.iVerID <> 110 Then
            sTemp = " where year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate) >=" & (FirstYear * 10000 + FirstMonth * 100 + FirstDay).ToString & " and year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate) <=" & (LastYear * 10000 + LastMonth * 100 + LastDay).ToString & sSelectCondition
            sTemp = "insert " & sTempTableName & " select JBillType,JOperType,JBillDate=year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate),VServiceGoodsList.JDeptID,JStockID,JClassID,VServiceGoodsList.JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JOpenQty=0.0,JOpemAmt=0.0,JCurrentInQty,JCurrentInAmt,JCurrentOutQty, JCurrentOutAmt=0.0, JStockQty=JCurrentInQty-JCurrentOutQty,JStockAmt=0.0 " & _
                "from VServiceGoodsList left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(VServiceGoodsList.JBillDate)  " & _
                "and VSaleCostPrice.JMonth=month(VServiceGoodsList.JBillDate) and VSaleCostPrice.JDeptID=VServiceGoodsList.JDeptID " & _
                "and VSaleCostPrice.JGoodsID=VServiceGoodsList.JGoodsID  " & _
                sTemp.Replace("JDeptID", "VServiceGoodsList.JDeptID").Replace("JGoodsID", "VServiceGoodsList.JGoodsID")
            objClientData.PRunSelectCmdNoReturn(sTemp)
        End If

        '求库存数据，先求库存成本算法，再求库存金额、均价
        sTemp = "update " & sTempTableName & " set JStockAmt=round(isnull((select JCostPrice from VSaleCostPrice where JYear=" & (LastYear).ToString & " and JMonth=" & (LastMonth).ToString & " and JDeptID=" & sTempTableName & ".JDeptID and JGoodsID=" & sTempTableName & ".JGoodsID),0.0)*JStockQty,2)"
        objClientData.PRunSelectCmdNoReturn(sTemp)
        '汇总期初，期初均价，期初金额数据
        If SystemShare.SystemPara.iVerID = 40 Then
            '按牌号，颜色分组
            sTemp = "select JGoodsCode,JGoodsID,JGoodsName,JColorName,JModel,JUnit,JOpenQty=sum(JOpenQty),JOpenPrice=case sum(JOpenQty) when 0 then 0.0 else sum(JOpenAmt)/sum(JOpenQty) end,JOpenAmt=sum(JOpenAmt) " & _
                    "from " & sTempTableName & " " & _
                    "group by JGoodsCode,JGoodsID,JGoodsName,JColorName,JModel,JUnit order by JGoodsCode,JModel"
        Else
            sTemp = "select JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit,JOpenQty=sum(JOpenQty),JOpenPrice=case sum(JOpenQty) when 0 then 0.0 else sum(JOpenAmt)/sum(JOpenQty) end,JOpenAmt=sum(JOpenAmt) " & _
                    "from " & sTempTableName & " " & _
                    "group by JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit order by JGoodsCode,JModel"
        End If
        dsResult = objClientData.PRunSelectCmd(sTemp)
        dsResult.Tables(0).PrimaryKey = New DataColumn() {dsResult.Tables(0).Columns("JGoodsID")}

        '变量增加订货申请数倒入
        sTemp = " where year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate) >=" & (FirstYear * 10000 + FirstMonth * 100 + FirstDay).ToString & " and year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate) <=" & (LastYear * 10000 + LastMonth * 100 + LastDay).ToString & sSelectCondition
        sTemp = " select JGoodsID,JApplyQty=sum(JGridQty) from VOrderInList " & sTemp & " group by JGoodsID"
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
        dsResult.Merge(dsTmp)
        '汇总采购入库，采购退货，其他入库
        sTemp = " where JBillType in (1101,1299,1106) or (JBillType = 1102 and JOperType=1)"
        sTemp = "select JGoodsID,JCurInQty_Purch= sum(JCurrentInQty) from " & sTempTableName & sTemp & " group by JGoodsID"
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
        dsResult.Merge(dsTmp)
        '汇总移入
        sTemp = " where JBillType in (1107,1103,1116)"
        sTemp = "select JGoodsID,JCurInQty_MoveIn=sum(JCurrentInQty) from " & sTempTableName & sTemp & " group by JGoodsID"
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
        dsResult.Merge(dsTmp)
        '汇总盘盈
        sTemp = " where JBillType in (1104)"
        sTemp = "select JGoodsID,JCurInQty_Overage=sum(JCurrentInQty) from " & sTempTableName & sTemp & " group by JGoodsID"
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
        dsResult.Merge(dsTmp)
        '汇总租赁归还
        sTemp = " where JBillType in (1108)"
        sTemp = "select JGoodsID,JCurInQty_ConsIn=sum(JCurrentInQty) from " & sTempTableName & sTemp & " group by JGoodsID"
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
        dsResult.Merge(dsTmp)
        '汇总组装入库
        sTemp = " where JBillType in (1110)"
        sTemp = "select JGoodsID,JCurInQty_Combination=sum(JCurrentInQty) from " & sTempTableName & sTemp & " group by JGoodsID"
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
        dsResult.Merge(dsTmp)
        '汇总拆卸入库
        sTemp = " where JBillType in (1111)"
        sTemp = "select JGoodsID,JCurInQty_Dismantle=sum(JCurrentInQty) from " & sTempTableName & sTemp & " group by JGoodsID"
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
        dsResult.Merge(dsTmp)
        '汇总按入库类型
        sTemp = " where JInOutType=1 and JID<>1 order by JClassCode"
        sTemp = "select JID from TInOutType " & sTemp
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        For Each rowParentTemp In dsTmp.Tables(0).Rows
            sTemp = " where JBillType in (1102) and JOperType = " & rowParentTemp.Item("JID").ToString
            sTemp = "select JGoodsID,JCurInQty_" & rowParentTemp.Item("JID").ToString & " = sum(JCurrentInQty) from " & sTempTableName & sTemp & " group by JGoodsID"
            dsTmp = objClientData.PRunSelectCmd(sTemp)
            dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
            dsResult.Merge(dsTmp)
        Next
        '汇总合计
        sTemp = " where JBillType in (1101,1299,1106,1107,1103,1104,1108,1110,1111,1401,1404,1102,1116,1413)"
        sTemp = "select JGoodsID,JCurrentInQty=sum(JCurrentInQty),JCurrentInPrice=case sum(JCurrentInQty) when 0 then 0.0 else sum(JCurrentInAmt)/sum(JCurrentInQty) end,JCurrentInAmt=sum(JCurrentInAmt) from " & sTempTableName & sTemp & " group by JGoodsID"
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
        dsResult.Merge(dsTmp)

        '汇总出库数量
        '汇总销售出库，销售退回，其他出库
        sTemp = " where JBillType in (1201,1199,1206) or (JBillType = 1202 and JOperType=4)"
        sTemp = "select JGoodsID,JCurOutQty_Sale=sum(JCurrentOutQty) from " & sTempTableName & sTemp & " group by JGoodsID"
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
        dsResult.Merge(dsTmp)
        '汇总移出
        sTemp = " where JBillType in (1205,1203,1216)"
        sTemp = "select JGoodsID,JCurOutQty_MoveOut=sum(JCurrentOutQty) from " & sTempTableName & sTemp & " group by JGoodsID"
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
        dsResult.Merge(dsTmp)
        '汇总盘亏
        sTemp = " where JBillType in (1204)"
        sTemp = "select JGoodsID,JCurOutQty_Shortage=sum(JCurrentOutQty) from " & sTempTableName & sTemp & " group by JGoodsID"
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
        dsResult.Merge(dsTmp)
        '汇总租赁出库
        sTemp = " where JBillType in (1208)"
        sTemp = "select JGoodsID,JCurOutQty_LoanOut=sum(JCurrentOutQty) from " & sTempTableName & sTemp & " group by JGoodsID"
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
        dsResult.Merge(dsTmp)
        '汇总组装出库
        sTemp = " where JBillType in (1211)"
        sTemp = "select JGoodsID,JCurOutQty_Combination=sum(JCurrentOutQty) from " & sTempTableName & sTemp & " group by JGoodsID"
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
        dsResult.Merge(dsTmp)
        '汇总拆卸出库
        sTemp = " where JBillType in (1210)"
        sTemp = "select JGoodsID,JCurOutQty_Dismantle=sum(JCurrentOutQty) from " & sTempTableName & sTemp & " group by JGoodsID"
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
        dsResult.Merge(dsTmp)
        '汇总零售出库
        sTemp = " where JBillType in (1207)"
        sTemp = "select JGoodsID,JCurOutQty_PointSale=sum(JCurrentOutQty) from " & sTempTableName & sTemp & " group by JGoodsID"
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
        dsResult.Merge(dsTmp)
        '汇总按出库类型：
        sTemp = " where JInOutType=2 and JID<>4 order by JClassCode"
        sTemp = "select JID from TInOutType " & sTemp
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        For Each rowParentTemp In dsTmp.Tables(0).Rows
            sTemp = " where JBillType in (1202) and JOperType = " & rowParentTemp.Item("JID").ToString
            sTemp = "select JGoodsID,JCurOutQty_" & rowParentTemp.Item("JID").ToString & " = sum(JCurrentOutQty) from " & sTempTableName & sTemp & " group by JGoodsID"
            dsTmp = objClientData.PRunSelectCmd(sTemp)
            dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
            dsResult.Merge(dsTmp)
        Next
        '汇总合计
        sTemp = " where JBillType in (1201,1199,1206,1205,1203,1204,1208,1211,1210,1207,1202,1216)"
        sTemp = "select JGoodsID,JCurrentOutQty=sum(JCurrentOutQty),JCurrentOutPrice=case sum(JCurrentOutQty) when 0 then 0.0 else sum(JCurrentOutAmt)/sum(JCurrentOutQty) end,JCurrentOutAmt=sum(JCurrentOutAmt) from " & sTempTableName & sTemp & " group by JGoodsID"
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
        dsResult.Merge(dsTmp)

        '余额
        sTemp = "select JGoodsID,JStockQty=sum(JStockQty),JStockPrice=case sum(JStockQty) when 0 then 0.0 else sum(JStockAmt)/sum(JStockQty) end,JStockAmt=sum(JStockAmt) from " & sTempTableName & " group by JGoodsID "
        dsTmp = objClientData.PRunSelectCmd(sTemp)
        dsTmp.Tables(0).PrimaryKey = New DataColumn() {dsTmp.Tables(0).Columns("JGoodsID")}
        dsResult.Merge(dsTmp)

        '删除收发均为0的行
        If bJNomoney Then
            For Each rowTemp In dsResult.Tables(0).Select("(JCurrentInQty=0 or JCurrentInQty is null) and (JCurrentOutQty=0 or JCurrentOutQty is null)")
                If rowTemp.RowState <> DataRowState.Deleted Then
                    rowTemp.Delete()
                End If
            Next
            dsResult.AcceptChanges()
        End If


        '计算本期发出金額
        For Each rowTemp In dsResult.Tables(0).Rows
            mdAmount = 0
            If Not IsDBNull(rowTemp.Item("JOpenAmt")) Then
                mdAmount = rowTemp.Item("JOpenAmt")
            End If
            If Not IsDBNull(rowTemp.Item("JCurrentInAmt")) Then
                mdAmount = mdAmount + rowTemp.Item("JCurrentInAmt")
            End If
            If Not IsDBNull(rowTemp.Item("JStockAmt")) Then
                mdAmount = mdAmount - rowTemp.Item("JStockAmt")
            End If
            rowTemp.Item("JCurrentOutAmt") = mdAmount
            If Not IsDBNull(rowTemp.Item("JCurrentOutQty")) Then
                If rowTemp.Item("JCurrentOutQty") <> 0 Then
                    rowTemp.Item("JCurrentOutPrice") = rowTemp.Item("JCurrentOutAmt") / rowTemp.Item("JCurrentOutQty")
                End If
            End If
        Next


        sTemp = " drop table " & sTempTableName
        objClientData.PRunSelectCmdNoReturn(sTemp)

        Return dsResult
    End Function

#End Region

End Class
