Imports System
Imports System.Math
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Data
Imports System.Data.SqlClient
Imports SystemShare

Partial Public Class QueryData
    Inherits TransBasic
    Implements SystemShare.IQueryData

#Region "成员变量声明"

#End Region

#Region "统计每日的库存"
    ''' <summary>
    ''' 统计每日的库存 (按照先进先出原则计算成本
    ''' </summary>
    Public Function PGetGoodsDailyGenLedgerByFirstIn(ByVal sMyFirstDate As String, ByVal sMyLastDate As String, ByVal sMyAddCon As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.IQueryData.PGetGoodsDailyGenLedgerByFirstIn
        Dim C_YEAR, C_MONTH, C_DAY As Integer
        Dim L_YEAR, L_MONTH, L_DAY As Integer

        Dim DS1, DS2 As DataSet
        Dim DS3 As DataSet
        Dim DS As DataSet = Nothing
        Dim tmpDS As DataSet
        Dim tmpDR, tmpRow As DataRow
        '-----------------------------------------------------------
        C_YEAR = CType(sMyFirstDate, Date).Year
        C_MONTH = CType(sMyFirstDate, Date).Month
        C_DAY = CType(sMyFirstDate, Date).Day

        L_YEAR = CType(sMyLastDate, Date).Year
        L_MONTH = CType(sMyLastDate, Date).Month
        L_DAY = CType(sMyLastDate, Date).Day
        '------------------------------------------------------------------
        Try
            Dim sMyMaxCon, sMyMinCon, sMySql, sBillTable, sBeginDate As String
            Dim sTableName As String

            sMyMinCon = "where JYear*100+JMonth between " & C_YEAR * 100 + C_MONTH & " and " & L_YEAR * 100 + L_MONTH
            sMyMaxCon = " and  JBillDate between " & C_YEAR * 10000 + C_MONTH * 100 + C_DAY & " and " & L_YEAR * 10000 + L_MONTH * 100 + L_DAY
            '先查找出已经统计的最后日期--------------------------------------------------------------------
            sMySql = "select isnull(min(JYear*100+JMonth),0) from TStockAccHist " & sMyMinCon
            DS1 = PRunSelectCmd(sMySql, iDALPara, False)

            If DS1.Tables(0).Rows(0).Item(0) = 0 Then
                '不曾有过结转的--------------------------------------------------------------------------------------------
                C_YEAR = L_YEAR
                C_MONTH = L_MONTH
                C_DAY = 1
            Else
                C_YEAR = DS1.Tables(0).Rows(0).Item(0) / 100
                C_MONTH = DS1.Tables(0).Rows(0).Item(0) - C_YEAR * 100
                C_DAY = 1

            End If

            If C_YEAR * 100 + C_MONTH = iCurrYear * 100 + iCurrMonth Then
                sTableName = "TStockAcc"
            Else
                sTableName = "TStockAccHist"
            End If

            sBillTable = "tmp" & iDALPara(2)
            sMySql = " if exists(select * from sysobjects where name='" & sBillTable & "') drop table " & sBillTable
            PRunSelectCmdNoReturn(sMySql, iDALPara)

            '统计上月的库存------------------------------------------------------------------------------------------
            sMyMinCon = " where JYear = " & C_YEAR.ToString & " and JMonth = " & C_MONTH.ToString & sMyAddCon

            sMySql = "select JBillType=0,JOperType=0," & _
                    "JBillDate=" & sTableName & ".JYear*10000+" & sTableName & ".JMonth*100, " & _
                    sTableName & ".JDeptID," & sTableName & ".JStockID,TGoods.JClassID," & sTableName & ".JGoodsID, TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit, " & _
                    sTableName & ".JOpenQty," & sTableName & ".JOpenAmt,JCurrentInQty=cast(0 as decimal(18,4))," & _
                    "JCurrentInAmt=cast(0 as decimal(18,4))," & _
                    " JCurrentOutQty=cast(0 as decimal(18,4))," & _
                    "JCurrentOutAmt=cast(0 as decimal(18,4))," & _
                    "JStockQty=" & sTableName & ".JOpenQty,JStockAmt=cast(0 as decimal(18,4)) into " & sBillTable & _
                    " from " & sTableName & " left outer join TGoods on TGoods.JID=" & sTableName & ".JGoodsID " & sMyMinCon

            PRunSelectCmdNoReturn(sMySql, iDALPara)
            '--------------------------------------------------------------------------------------------------------------------------------------------------------------
            '查找出前次库存的日期范围
            sBeginDate = C_YEAR.ToString & "-" & C_MONTH.ToString & "-" & "01"
            sMyMinCon = " where (JBillDate >= '" & C_YEAR.ToString & "-" & C_MONTH.ToString & "-" & "01" & "' and JBillDate < '" & sMyFirstDate & "')" & sMyAddCon


            sMySql = " select VGoodsIOSListByFirstIn.JID,VGoodsIOSListByFirstIn.JGridID,VGoodsIOSListByFirstIn.JBillType,VGoodsIOSListByFirstIn.JOperType," & _
                    " JBillDate,JBillDateID=year(VGoodsIOSListByFirstIn.JBillDate)*10000+month(VGoodsIOSListByFirstIn.JBillDate)*100+day(VGoodsIOSListByFirstIn.JBillDate)," & _
                    " VGoodsIOSListByFirstIn.JDeptID,VGoodsIOSListByFirstIn.JStockID,VGoodsIOSListByFirstIn.JSecondStockID,VGoodsIOSListByFirstIn.JClassID,VGoodsIOSListByFirstIn.JGoodsID, VGoodsIOSListByFirstIn.JGoodsCode,VGoodsIOSListByFirstIn.JGoodsName,VGoodsIOSListByFirstIn.JModel,VGoodsIOSListByFirstIn.JUnit," & _
                    " JOpenQty=VGoodsIOSListByFirstIn.JCurrentInQty-VGoodsIOSListByFirstIn.JCurrentOutQty," & _
                    " JOpenAmt=0.0," & _
                    " JCurrentInQty=0.0,JCurrentInAmt,JCurrentOutQty=0.0,JCurrentOutAmt=0.0," & _
                    " JStockQty=VGoodsIOSListByFirstIn.JCurrentInQty-VGoodsIOSListByFirstIn.JCurrentOutQty,JStockAmt=0.0," & _
                   "VGoodsIOSListByFirstIn.JUseID from VGoodsIOSListByFirstIn " & sMyMinCon & _
                   " order by JBillDate "

            DS1 = PRunSelectCmd(sMySql, iDALPara, False)
            If DS1.Tables(0).Rows.Count > 0 Then
                '先将价格赋好------------------------------------------------------------------------------------------------------------------------------
                Call PPosBillGoodsCost(DS1.Tables(0), "JCurrentOutAmt", "", sBeginDate, sMyFirstDate, sMyAddCon, iDALPara)

                DS2 = DS1.Clone

                For Each tmpRow In DS1.Tables(0).Rows
                    tmpDR = oSystemLogic.PInsertRows(DS2)

                    tmpDR.ItemArray = tmpRow.ItemArray
                    tmpDR("JOpenAmt") = tmpDR("JCurrentInAmt") - tmpDR("JCurrentOutAmt")
                    tmpDR("JCurrentOutAmt") = 0

                Next

                DS2.Tables(0).TableName = sBillTable
                DS2.Tables(0).Columns.Remove("JID")
                DS2.Tables(0).Columns.Remove("JGridID")
                DS2.Tables(0).Columns.Remove("JBillDate")

                DS2.Tables(0).Columns("JBillDateID").ColumnName = "JBillDate"

                If PUpdate(DS2, iDALPara) < 0 Then
                    Throw New Exception("写入临时表出错")
                End If
            End If

            '计算本月本金额的单据-------------------------------------------------------------------------
            sMyMinCon = " where (JBillDate >= '" & sMyFirstDate & "' and JBillDate < '" & Format(CType(sMyLastDate, Date).AddDays(1), "yyyy-MM-dd") & "')" & sMyAddCon
            sMySql = " select VGoodsIOSListByFirstIn.JID,VGoodsIOSListByFirstIn.JGridID,VGoodsIOSListByFirstIn.JBillType,VGoodsIOSListByFirstIn.JOperType," & _
                    " JBillDate,JBillDateID=year(VGoodsIOSListByFirstIn.JBillDate)*10000+month(VGoodsIOSListByFirstIn.JBillDate)*100+day(VGoodsIOSListByFirstIn.JBillDate)," & _
                    " VGoodsIOSListByFirstIn.JDeptID,VGoodsIOSListByFirstIn.JStockID,VGoodsIOSListByFirstIn.JSecondStockID,VGoodsIOSListByFirstIn.JClassID,VGoodsIOSListByFirstIn.JGoodsID, VGoodsIOSListByFirstIn.JGoodsCode,VGoodsIOSListByFirstIn.JGoodsName,VGoodsIOSListByFirstIn.JModel,VGoodsIOSListByFirstIn.JUnit," & _
                    " JOpenQty=0.0,JOpenAmt=0.0," & _
                    " VGoodsIOSListByFirstIn.JCurrentInQty,VGoodsIOSListByFirstIn.JCurrentInAmt,VGoodsIOSListByFirstIn.JCurrentOutQty," & _
                    " JCurrentOutAmt=0.0," & _
                    " JStockQty=0.0,JStockAmt=0.0," & _
                    "VGoodsIOSListByFirstIn.JUseID from VGoodsIOSListByFirstIn " & sMyMinCon.Replace("JDeptID", "VGoodsIOSListByFirstIn.JDeptID").Replace("JGoodsID", "VGoodsIOSListByFirstIn.JGoodsID") & _
                   " order by JBillDate "

            DS1 = PRunSelectCmd(sMySql, iDALPara, False)

            If DS1.Tables(0).Rows.Count > 0 Then
                '先将价格赋好------------------------------------------------------------------------------------------------------------------------------
                Call PPosBillGoodsCost(DS1.Tables(0), "JCurrentOutAmt", "", sMyFirstDate, sMyLastDate, sMyAddCon, iDALPara)


                DS3 = DS1.Clone
                For Each tmpRow In DS1.Tables(0).Rows
                    tmpDR = oSystemLogic.PInsertRows(DS3)
                    tmpDR.ItemArray = tmpRow.ItemArray
                Next
                '先将本月的单据赋气到临时表中--------------------------------------------------------------------------
                DS3.Tables(0).TableName = sBillTable
                DS3.Tables(0).Columns.Remove("JID")
                DS3.Tables(0).Columns.Remove("JGridID")
                DS3.Tables(0).Columns.Remove("JBillDate")
                DS3.Tables(0).Columns("JBillDateID").ColumnName = "JBillDate"
                If PUpdate(DS3, iDALPara) < 0 Then
                    Throw New Exception("写入临时表出错")
                End If
            End If

            '先将期初统计完成
            sMySql = "select JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit,JOpenQty=sum(JOpenQty),JOpenPrice=case sum(JOpenQty) when 0 then 0.0 else sum(JOpenAmt)/sum(JOpenQty) end,JOpenAmt=sum(JOpenAmt)" & _
                    " from " & sBillTable & _
                    " group by JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit" & _
                    " order by JGoodsCode,JModel"

            DS = PRunSelectCmd(sMySql, iDALPara, False)
            DS.Tables(0).PrimaryKey = New DataColumn() {DS.Tables(0).Columns("JGoodsID")}


            '进货-采购入库
            sMyMinCon = " where JBillType in (1101,1299,1106) or (JBillType = 1102 and JOperType=1)"
            sMySql = "select JGoodsID,JCurInQty_Purch=sum(JCurrentInQty) from " & sBillTable & sMyMinCon & " group by JGoodsID"

            DS3 = PRunSelectCmd(sMySql, iDALPara, False)
            DS3.Tables(0).PrimaryKey = New DataColumn() {DS3.Tables(0).Columns("JGoodsID")}
            DS.Merge(DS3) '汇合
            '进货-调拨入库
            sMyMinCon = " where JBillType in (1107,1103)"
            sMySql = "select JGoodsID,JCurInQty_MoveIn=sum(JCurrentInQty) from " & sBillTable & sMyMinCon & " group by JGoodsID"

            DS3 = PRunSelectCmd(sMySql, iDALPara, False)
            DS3.Tables(0).PrimaryKey = New DataColumn() {DS3.Tables(0).Columns("JGoodsID")}
            DS.Merge(DS3) '汇合
            '进货-盘点入库
            sMyMinCon = " where JBillType in (1104)"
            sMySql = "select JGoodsID,JCurInQty_Overage=sum(JCurrentInQty) from " & sBillTable & sMyMinCon & " group by JGoodsID"

            DS3 = PRunSelectCmd(sMySql, iDALPara, False)
            DS3.Tables(0).PrimaryKey = New DataColumn() {DS3.Tables(0).Columns("JGoodsID")}
            DS.Merge(DS3) '汇合
            '进货-寄售进货
            sMyMinCon = " where JBillType in (1108)"
            sMySql = "select JGoodsID,JCurInQty_ConsIn=sum(JCurrentInQty) from " & sBillTable & sMyMinCon & " group by JGoodsID"

            DS3 = PRunSelectCmd(sMySql, iDALPara, False)
            DS3.Tables(0).PrimaryKey = New DataColumn() {DS3.Tables(0).Columns("JGoodsID")}
            DS.Merge(DS3) '汇合
            '进货-组装入库
            sMyMinCon = " where JBillType in (1110)"
            sMySql = "select JGoodsID,JCurInQty_Combination=sum(JCurrentInQty) from " & sBillTable & sMyMinCon & " group by JGoodsID"

            DS3 = PRunSelectCmd(sMySql, iDALPara, False)
            DS3.Tables(0).PrimaryKey = New DataColumn() {DS3.Tables(0).Columns("JGoodsID")}
            DS.Merge(DS3) '汇合
            '进货-拆卸入库
            sMyMinCon = " where JBillType in (1111)"
            sMySql = "select JGoodsID,JCurInQty_Dismantle=sum(JCurrentInQty) from " & sBillTable & sMyMinCon & " group by JGoodsID"

            DS3 = PRunSelectCmd(sMySql, iDALPara, False)
            DS3.Tables(0).PrimaryKey = New DataColumn() {DS3.Tables(0).Columns("JGoodsID")}
            DS.Merge(DS3) '汇合
            '进货-其他入库
            sMyMinCon = " where JInOutType=1 and JID<>1 order by JClassCode"
            sMySql = "select JID from TInOutType " & sMyMinCon
            tmpDS = PRunSelectCmd(sMySql, iDALPara, False)
            '对其他收入要区分类别
            For Each tmpDR In tmpDS.Tables(0).Rows
                sMyMinCon = " where JBillType in (1102) and JOperType = " & tmpDR("JID")
                sMySql = "select JGoodsID,JCurInQty_" & tmpDR("JID") & " = sum(JCurrentInQty) from " & sBillTable & sMyMinCon & " group by JGoodsID"

                DS3 = PRunSelectCmd(sMySql, iDALPara, False)
                DS3.Tables(0).PrimaryKey = New DataColumn() {DS3.Tables(0).Columns("JGoodsID")}
                DS.Merge(DS3) '汇合
            Next

            '所有进货
            sMyMinCon = " where JBillType in (1101,1299,1106,1107,1103,1104,1108,1110,1111,1401,1404,1102)" & sMyMaxCon
            sMySql = "select JGoodsID,JCurrentInQty=sum(JCurrentInQty),JCurrentInPrice=case sum(JCurrentInQty) when 0 then 0.0 else sum(JCurrentInAmt)/sum(JCurrentInQty) end,JCurrentInAmt=sum(JCurrentInAmt) from " & sBillTable & sMyMinCon & " group by JGoodsID"

            DS3 = PRunSelectCmd(sMySql, iDALPara, False)
            DS3.Tables(0).PrimaryKey = New DataColumn() {DS3.Tables(0).Columns("JGoodsID")}
            DS.Merge(DS3) '汇合

            '先将本期的进货赋好-------------------------------------------------
            '销售-销售出库
            sMyMinCon = " where JBillType in (1201,1199,1206) or (JBillType = 1202 and JOperType=4)"
            sMySql = "select JGoodsID,JCurOutQty_Sale=sum(JCurrentOutQty) from " & sBillTable & sMyMinCon & " group by JGoodsID"

            DS3 = PRunSelectCmd(sMySql, iDALPara, False)
            DS3.Tables(0).PrimaryKey = New DataColumn() {DS3.Tables(0).Columns("JGoodsID")}
            DS.Merge(DS3) '汇合
            '销售-销售调拨出库 
            sMyMinCon = " where JBillType in (1205,1203)"
            sMySql = "select JGoodsID,JCurOutQty_MoveOut=sum(JCurrentOutQty) from " & sBillTable & sMyMinCon & " group by JGoodsID"

            DS3 = PRunSelectCmd(sMySql, iDALPara, False)
            DS3.Tables(0).PrimaryKey = New DataColumn() {DS3.Tables(0).Columns("JGoodsID")}
            DS.Merge(DS3) '汇合
            '销售-盘点出库
            sMyMinCon = " where JBillType in (1204)"
            sMySql = "select JGoodsID,JCurOutQty_Shortage=sum(JCurrentOutQty) from " & sBillTable & sMyMinCon & " group by JGoodsID"

            DS3 = PRunSelectCmd(sMySql, iDALPara, False)
            DS3.Tables(0).PrimaryKey = New DataColumn() {DS3.Tables(0).Columns("JGoodsID")}
            DS.Merge(DS3) '汇合
            '销售-借出商品出库
            sMyMinCon = " where JBillType in (1208)"
            sMySql = "select JGoodsID,JCurOutQty_LoanOut=sum(JCurrentOutQty) from " & sBillTable & sMyMinCon & " group by JGoodsID"

            DS3 = PRunSelectCmd(sMySql, iDALPara, False)
            DS3.Tables(0).PrimaryKey = New DataColumn() {DS3.Tables(0).Columns("JGoodsID")}
            DS.Merge(DS3) '汇合
            '销售-组装出库
            sMyMinCon = " where JBillType in (1211)"
            sMySql = "select JGoodsID,JCurOutQty_Combination=sum(JCurrentOutQty) from " & sBillTable & sMyMinCon & " group by JGoodsID"

            DS3 = PRunSelectCmd(sMySql, iDALPara, False)
            DS3.Tables(0).PrimaryKey = New DataColumn() {DS3.Tables(0).Columns("JGoodsID")}
            DS.Merge(DS3) '汇合
            '销售-拆卸出库
            sMyMinCon = " where JBillType in (1210)"
            sMySql = "select JGoodsID,JCurOutQty_Dismantle=sum(JCurrentOutQty) from " & sBillTable & sMyMinCon & " group by JGoodsID"

            DS3 = PRunSelectCmd(sMySql, iDALPara, False)
            DS3.Tables(0).PrimaryKey = New DataColumn() {DS3.Tables(0).Columns("JGoodsID")}
            DS.Merge(DS3) '汇合
            '销售-零售发货
            sMyMinCon = " where JBillType in (1207)"
            sMySql = "select JGoodsID,JCurOutQty_PointSale=sum(JCurrentOutQty) from " & sBillTable & sMyMinCon & " group by JGoodsID"

            DS3 = PRunSelectCmd(sMySql, iDALPara, False)
            DS3.Tables(0).PrimaryKey = New DataColumn() {DS3.Tables(0).Columns("JGoodsID")}
            DS.Merge(DS3) '汇合
            '销售-其他出库
            sMyMinCon = " where JInOutType=2 and JID<>4 order by JClassCode"
            sMySql = "select JID from TInOutType " & sMyMinCon
            tmpDS = PRunSelectCmd(sMySql, iDALPara, False)
            '对其他出库要区分类别
            For Each tmpDR In tmpDS.Tables(0).Rows
                sMyMinCon = " where JBillType in (1202) and JOperType = " & tmpDR("JID")
                sMySql = "select JGoodsID,JCurOutQty_" & tmpDR("JID") & " = sum(JCurrentOutQty) from " & sBillTable & sMyMinCon & " group by JGoodsID"

                DS3 = PRunSelectCmd(sMySql, iDALPara, False)
                DS3.Tables(0).PrimaryKey = New DataColumn() {DS3.Tables(0).Columns("JGoodsID")}
                DS.Merge(DS3) '汇合
            Next

            '所有出库
            sMyMinCon = " where JBillType in (1201,1199,1206,1205,1203,1204,1208,1211,1210,1207,1202)" & sMyMaxCon
            sMySql = "select JGoodsID,JCurrentOutQty=sum(JCurrentOutQty),JCurrentOutPrice=case sum(JCurrentOutQty) when 0 then 0.0 else sum(JCurrentOutAmt)/sum(JCurrentOutQty) end,JCurrentOutAmt=sum(JCurrentOutAmt) from " & sBillTable & sMyMinCon & " group by JGoodsID"

            DS3 = PRunSelectCmd(sMySql, iDALPara, False)
            DS3.Tables(0).PrimaryKey = New DataColumn() {DS3.Tables(0).Columns("JGoodsID")}
            DS.Merge(DS3) '汇合

            '-----------------------------------------------------------------------------------------------
            '再计算余额
            DS.Tables(0).Columns.Add("JStockQty", System.Type.GetType("System.Decimal"))
            DS.Tables(0).Columns.Add("JStockPrice", System.Type.GetType("System.Decimal"))
            DS.Tables(0).Columns.Add("JStockAmt", System.Type.GetType("System.Decimal"))

            Call oSysRowColumn.PGetEndAmtColumn(DS, "JOpenQty", "JCurrentInQty", "JCurrentOutQty", "JStockQty")
            Call oSysRowColumn.PGetEndAmtColumn(DS, "JOpenAmt", "JCurrentInAmt", "JCurrentOutAmt", "JStockAmt")

            '单价的处理
            For Each tmpRow In DS.Tables(0).Rows
                If tmpRow("JStockQty") = 0 Then
                    tmpRow("JStockPrice") = 0
                Else
                    tmpRow("JStockPrice") = Math.Round(tmpRow("JStockAmt") / tmpRow("JStockQty"), iPriceBitID)
                End If
            Next
            '------------------------------------------------------------------------------------
            ''删除临时表
            sMySql = " drop table " & sBillTable
            PRunSelectCmdNoReturn(sMySql, iDALPara)
        Catch ex As Exception
            Throw
        End Try

        If bCompress = True Then
            Return PCompressDataSet(DS)
        Else
            Return DS
        End If

    End Function

#End Region

#Region "更新数据库 Public Function PUpdate(ByVal UpDataSet1 As DataSet, ByVal iDALPara() As Integer) As Integer"
    Public Function PUpdate(ByVal UpDataSet1 As DataSet, ByVal iDALPara() As Integer) As Integer
        ''连接数据库并自动修改数据库
        Dim iBuildID As Integer = PBuildString(iDALPara)

        If iBuildID >= 0 Then
            Try
                objTrans = Nothing
                objConnection.Open()
                objTrans = objConnection.BeginTransaction
                PUpdate = PUpdateByBuildCommand(UpDataSet1)
                objTrans.Commit()
            Catch ex As Exception
                '修改出错回退
                If objTrans IsNot Nothing Then objTrans.Rollback()
                iDBID = -25005
                PUpdate = iDBID
            Finally
                objConnection.Close()
            End Try
        Else
            PUpdate = iBuildID
        End If
    End Function

#End Region

End Class
