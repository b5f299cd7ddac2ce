Imports SystemShare
Imports System.Data.SqlClient


Partial Public Class QueryData
    Inherits TransBasic
    Implements SystemShare.IQueryData

#Region "销售分析类"
    ''' <summary>
    ''' 商品销售金额占比分析表、数量占比分析表
    ''' </summary>
    ''' <param name="iFirstYM"></param>
    ''' <param name="iLastYM"></param>
    ''' <param name="sSelectCon"></param>
    ''' <param name="sMaxDeptCon"></param>
    ''' <param name="sMaxClassCon"></param>
    ''' <param name="iGoodsID"></param>
    ''' <param name="sGroupByID"></param>
    ''' <param name="iDALPara"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PSaleAnalyseReport(ByVal iFirstYM As Integer, ByVal iLastYM As Integer, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, _
                                            ByVal sGroupByID As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.IQueryData.PSaleAnalyseReport

        sVTableName = "VSaleStatus"
        sGroupByFields = Mid(sGroupByID, 1, Len(sGroupByID) - 2)
        If sGroupByID = "JGoodsID" Then
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name,JModel,JUnit"
            sFields = " JID,JBillDate,JBillCode,JBillType,JPurchSaleMethod,JStockID,JGridID,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JSaleQty,JSaleQuantityPercent=0.0,JGridAmt,JSaleAmt,JSaleAmountPercent=0.0,JCostAmt=0.0,JGPAmt=0.0,JGPPercent=0.0,JSingleGPPercent=0.0 ,JByRefBillID,JInOutMethodID,JByRefGridID "
        Else
            sGroupByFields = sGroupByFields + "Code," + sGroupByFields + "ID," + sGroupByFields + "Name"
            sFields = " JID,JBillDate,JBillCode,JBillType,JPurchSaleMethod,JStockID,JGridID,JGoodsID," + sGroupByFields + ",JSaleQty,JSaleQuantityPercent=0.0,JGridAmt,JSaleAmt,JSaleAmountPercent=0.0,JCostAmt=0.0,JGPAmt=0.0,JGPPercent=0.0 ,JByRefBillID,JInOutMethodID,JByRefGridID "
        End If
        sOrderFields = " order by JBillDate "
        Try
            PSaleAnalyseReport = PSelectByOrderFields(sVTableName, sFields, sSelectCon, sOrderFields, iDALPara, False)
            If sMaxDeptCon <> "" Then
                sCon = sMaxDeptCon
            End If
            If sMaxClassCon <> "" Then
                sCon = sCon & Replace(sMaxClassCon, "JClassID", "JClassID")
            End If
            If iGoodsID <> 0 Then
                sCon = sCon & " and JGoodsID = " & iGoodsID.ToString
            End If
            Call PSaleBillGoodsCost(PSaleAnalyseReport.Tables(0), "JCostAmt", "JGPAmt", iFirstYM, iLastYM, sCon, iDALPara)
            PSaleAnalyseReport.Tables(0).Columns.Remove("JID")
            PSaleAnalyseReport.Tables(0).Columns.Remove("JBillDate")
            PSaleAnalyseReport.Tables(0).Columns.Remove("JBillCode")
            PSaleAnalyseReport.Tables(0).Columns.Remove("JBillType")
            PSaleAnalyseReport.Tables(0).Columns.Remove("JPurchSaleMethod")
            PSaleAnalyseReport.Tables(0).Columns.Remove("JStockID")
            PSaleAnalyseReport.Tables(0).Columns.Remove("JCostAmt")
            PSaleAnalyseReport.Tables(0).Columns.Remove("JGridID")
            If sGroupByID <> "JGoodsID" Then
                PSaleAnalyseReport.Tables(0).Columns.Remove("JGoodsID")
            End If
            PSaleAnalyseReport.Tables(0).Columns.Remove("JByRefBillID")
            PSaleAnalyseReport.Tables(0).Columns.Remove("JInOutMethodID")
            PSaleAnalyseReport.Tables(0).Columns.Remove("JByRefGridID")
            PSaleAnalyseReport = oSysRowColumn.PGroupByDataTable2(PSaleAnalyseReport.Tables(0), sGroupByFields, "JSaleQty,JGridAmt,JSaleAmt,JGPAmt")
        Catch e As Exception
            PSaleAnalyseReport = Nothing
        End Try

        If bCompress Then
            Return PCompressDataSet(PSaleAnalyseReport)
        Else
            Return PSaleAnalyseReport
        End If
    End Function

    ''' <summary>
    ''' 销售利润详细表
    ''' </summary>
    ''' <param name="sBeginDate"></param>
    ''' <param name="sEndDate"></param>
    ''' <param name="sSelectCon"></param>
    ''' <param name="sMaxDeptCon"></param>
    ''' <param name="sMaxClassCon"></param>
    ''' <param name="iGoodsID"></param>
    ''' <param name="iFuncID"></param>
    ''' <param name="iDALPara"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PSaleProfitDeatilReport(ByVal sBeginDate As String, ByVal sEndDate As String, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, _
                                             ByVal iFuncID As Integer, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.IQueryData.PSaleProfitDeatilReport

        sVTableName = "VSaleStatus"
        If iFuncID = 61209 Then
            sFields = " JID,JBillDate,JBillCode,JBillType,JPurchSaleMethod,JStockID,JGridID,JSupClientCode,JSupClientName,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0,JHandleName,JMemo,JSupClientID ,JByRefBillID,JInOutMethodID,JByRefGridID "
        Else
            sFields = " JID,JBillDate,JBillCode,JBillType,JPurchSaleMethod,JStockID,JGridID,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JSaleQty,JSaleAmt,JSaleTax as JTaxAmt,JGridAmt,JCostAmt=0.0,JGPAmt=0.0,JSingleGPPercent=0.0,JHandleName,JMemo,JSupClientID ,JByRefBillID,JInOutMethodID,JByRefGridID "
        End If
        sOrderFields = " order by JBillDate "
        Try
            PSaleProfitDeatilReport = PSelectByOrderFields(sVTableName, sFields, sSelectCon, sOrderFields, iDALPara, False)
            If sMaxDeptCon <> "" Then
                sCon = sMaxDeptCon
            End If
            If sMaxClassCon <> "" Then
                sCon = sCon & sMaxClassCon
            End If
            If iGoodsID <> 0 Then
                sCon = sCon & " and JGoodsID = " & iGoodsID.ToString
            End If
            Call PSaleBillGoodsCost(PSaleProfitDeatilReport.Tables(0), "JCostAmt", "JGPAmt", sBeginDate, sEndDate, sCon, iDALPara)

            Call PSetContractDescAmt(PSaleProfitDeatilReport, True, "JSaleAmt", "JCostAmt")

            PSaleProfitDeatilReport.Tables(0).Columns.Remove("JGridID")
            If PSaleProfitDeatilReport.Tables(0).Columns.Contains("JSupClientID") Then
                PSaleProfitDeatilReport.Tables(0).Columns.Remove("JSupClientID")
            End If
            PSaleProfitDeatilReport.Tables(0).Columns.Remove("JByRefBillID")
            PSaleProfitDeatilReport.Tables(0).Columns.Remove("JInOutMethodID")
            PSaleProfitDeatilReport.Tables(0).Columns.Remove("JByRefGridID")
            PSaleProfitDeatilReport.Tables(0).AcceptChanges()
        Catch e As Exception
            PSaleProfitDeatilReport = Nothing
        End Try
        If bCompress Then
            Return PCompressDataSet(PSaleProfitDeatilReport)
        Else
            Return PSaleProfitDeatilReport
        End If
    End Function

    ''' <summary>
    ''' 销售分析汇总表
    ''' </summary>
    ''' <param name="sBeginDate"></param>
    ''' <param name="sEndDate"></param>
    ''' <param name="sSelectCon"></param>
    ''' <param name="sMaxDeptCon"></param>
    ''' <param name="sMaxClassCon"></param>
    ''' <param name="iGoodsID"></param>
    ''' <param name="iDALPara"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PSaleAnalyseDetailReport(ByVal sBeginDate As String, ByVal sEndDate As String, ByVal sSelectCon As String, ByVal sMaxDeptCon As String, ByVal sMaxClassCon As String, ByVal iGoodsID As Integer, _
                                             ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.IQueryData.PSaleAnalyseDetailReport

        sVTableName = "VSaleStatus"
        sFields = " JID,JBillDate,JBillCode,JBillType,JPurchSaleMethod,JStockID,JGridID,JGoodsID,JGoodsCode,JSupClientCode,JSupClientName,JGoodsName,JModel,JUnit,JSaleQty,JSaleQuantityPercent=0.0,JGridAmt,JSaleAmt,JSaleAmountPercent=0.0,JCostAmt=0.0,JGPAmt=0.0,JGPPercent=0.0,JSingleGPPercent=0.0,JHandleName,JMemo ,JByRefBillID,JInOutMethodID,JByRefGridID "
        sOrderFields = " order by JBillDate "
        Try
            PSaleAnalyseDetailReport = PSelectByOrderFields(sVTableName, sFields, sSelectCon, sOrderFields, iDALPara, False)
            If sMaxDeptCon <> "" Then
                sCon = sMaxDeptCon
            End If
            If sMaxClassCon <> "" Then
                sCon = sCon & Replace(sMaxClassCon, "JClassID", "JClassID")
            End If
            If iGoodsID <> 0 Then
                sCon = sCon & " and JGoodsID = " & iGoodsID.ToString
            End If
            Call PSaleBillGoodsCost(PSaleAnalyseDetailReport.Tables(0), "JCostAmt", "JGPAmt", sBeginDate, sEndDate, sCon, iDALPara)
            PSaleAnalyseDetailReport.Tables(0).Columns.Remove("JGridID")
            PSaleAnalyseDetailReport.Tables(0).Columns.Remove("JByRefBillID")
            PSaleAnalyseDetailReport.Tables(0).Columns.Remove("JInOutMethodID")
            PSaleAnalyseDetailReport.Tables(0).Columns.Remove("JByRefGridID")
        Catch e As Exception
            PSaleAnalyseDetailReport = Nothing
        End Try
        If bCompress Then
            Return PCompressDataSet(PSaleAnalyseDetailReport)
        Else
            Return PSaleAnalyseDetailReport
        End If
    End Function
#End Region
    ''' <summary>
    ''' 获取商品库存变动流水账清单
    ''' </summary>
    ''' <param name="sCon"></param>
    ''' <param name="iYear"></param>
    ''' <param name="iMonth"></param>
    ''' <param name="iStockID"></param>
    ''' <param name="iGoodsID"></param>
    ''' <param name="iDALPara"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PGoodsIOSListReport(ByVal sCon As String, ByVal iYear As Integer, ByVal iMonth As Integer, ByVal iStockID As Integer, ByVal iGoodsID As Integer, _
                                        ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.IQueryData.PGoodsIOSListReport
        Dim myDataSet, dsPre As DataSet
        Dim sSql As String
        Try
            sVTableName = "CGoodsIOQueue"
            sFields = " JID,JBillType,JGridID,JUseID,JStockID,JSecondStockID,JGoodsID,JBillDate,JBillCode,JSummary,JCurrentInQty,JCurrentInPrice=round(JCurrentInPrice," & iPriceBitID.ToString & "),JCurrentInAmt,JCurrentOutQty,JCurrentOutPrice=round(JCurrentOutPrice," & iPriceBitID.ToString & "),JCurrentOutAmt,JStockQty=0.0,JStockPrice=0.0,JStockAmt=0.0 "
            myDataSet = PRunProc(sVTableName, sFields, Replace(sCon, "JClassID", "JClassID"), iDALPara, False)
            sSql = " select JOpenPrice,JOpenQty,JOpenAmt,JQueueID from VStockQueueAccGather where JYear = " & iYear & " and JMonth = " & iMonth & " and JStockID = " & iStockID.ToString & " and JGoodsID = " & iGoodsID.ToString & " order by JQueueID"
            dsPre = PRunSelectCmd(sSql, iDALPara, False)
            Call PGoodsListAccQueue(myDataSet.Tables(0), dsPre.Tables(0), 0, iDALPara)
            myDataSet.Tables(0).Columns.Remove("JGridID")
            myDataSet.Tables(0).Columns.Remove("JUseID")
            myDataSet.Tables(0).Columns.Remove("JStockID")
            myDataSet.Tables(0).Columns.Remove("JSecondStockID")
            myDataSet.Tables(0).Columns.Remove("JGoodsID")
        Catch e As Exception
            myDataSet = Nothing
        End Try
        If bCompress Then
            Return PCompressDataSet(myDataSet)
        Else
            Return myDataSet
        End If
    End Function

    ''' <summary>
    ''' 计算当前单据商品的成本价
    ''' </summary>
    ''' <param name="sCon"></param>
    ''' <param name="dBillDate"></param>
    ''' <param name="iStockID"></param>
    ''' <param name="iGoodsID"></param>
    ''' <param name="iUseID"></param>
    ''' <param name="iBilltype"></param>
    ''' <param name="dQty"></param>
    ''' <param name="iDALPara"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PCurGoodsCostPriceForBill(ByVal sCon As String, ByVal dBillDate As Date, ByVal iStockID As Integer, ByVal iGoodsID As Integer, _
                                            ByVal iUseID As Integer, ByVal iBilltype As Integer, ByVal dQty As Decimal, ByVal iDALPara() As Integer) As Decimal Implements SystemShare.IQueryData.PCurGoodsCostPriceForBill
        Dim myDataSet, dsPre As DataSet
        Dim drs() As DataRow
        Dim sSql As String
        Dim drNew As DataRow
        PCurGoodsCostPriceForBill = 0
        Try
            If PBuildString(iDALPara) < 0 Then
                Exit Try
            End If
            sVTableName = "CGoodsIOQueue"
            sFields = " JID,JBillType,JGridID,JUseID,JStockID,JSecondStockID,JGoodsID,JBillDate,JBillCode,JSummary,JCurrentInQty,JCurrentInPrice=round(JCurrentInPrice," & iPriceBitID.ToString & "),JCurrentInAmt,JCurrentOutQty,JCurrentOutPrice=round(JCurrentOutPrice," & iPriceBitID.ToString & "),JCurrentOutAmt,JStockQty=0.0,JStockPrice=0.0,JStockAmt=0.0 "
            myDataSet = PRunProc(sVTableName, sFields, Replace(sCon, "JClassID", "JClassID"), iDALPara, False)
            If Not myDataSet Is Nothing Then
                drNew = myDataSet.Tables(0).NewRow
                Call oSystemLogic.PClearRows(drNew, 0)
                drNew("JID") = -1
                drNew("JBillDate") = dBillDate.ToShortDateString & " " & Now.ToShortTimeString
                drNew("JBillType") = iBilltype
                drNew("JStockID") = iStockID
                drNew("JGoodsID") = iGoodsID
                drNew("JUseID") = iUseID
                If iBilltype = 1103 Then
                    drNew("JCurrentInQty") = dQty
                Else
                    drNew("JCurrentOutQty") = dQty
                End If
                myDataSet.Tables(0).Rows.Add(drNew)
            Else
                Exit Try
            End If
            dsPre = myDataSet.Copy
            myDataSet.Clear()
            myDataSet.Merge(dsPre.Tables(0).Select("", "JBillDate"))

            sSql = " select JOpenPrice,JOpenQty,JOpenAmt,JQueueID from VStockQueueAccGather where JYear = " & dBillDate.Year & " and JMonth = " & dBillDate.Month & " and JStockID = " & iStockID.ToString & " and JGoodsID = " & iGoodsID.ToString & " order by JQueueID"
            dsPre = PRunSelectCmd(sSql, iDALPara, False)

            Call PGoodsListAccQueue(myDataSet.Tables(0), dsPre.Tables(0), 0, iDALPara)
            drs = myDataSet.Tables(0).Select("JID =-1")
            If drs.Length > 0 Then
                If iBilltype = 1103 Then
                    PCurGoodsCostPriceForBill = drs(0)("JCurrentInPrice")
                Else
                    PCurGoodsCostPriceForBill = drs(0)("JCurrentOutPrice")
                End If
            End If
        Catch e As Exception
        End Try
    End Function

    ''' <summary>
    ''' 获取拼音助记码
    ''' </summary>
    ''' <param name="sSourText"></param>
    ''' <param name="iDALPara"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PGetPYMnemonicCode(ByVal sSourText As String, ByVal iDALPara() As Integer) As String Implements SystemShare.IQueryData.PGetPYMnemonicCode
        Dim myDataSet As DataSet
        Dim pyCon As String
        pyCon = oMnemonicCode.PGetChnCharCon(sSourText)
        myDataSet = PSelectIntoDataset1("TMnemonicCode", pyCon, iDALPara, False)
        If Not myDataSet Is Nothing Then
            If myDataSet.Tables(0).Rows.Count > 0 Then
                PGetPYMnemonicCode = oMnemonicCode.PGetMnemonicCode(sSourText, myDataSet.Tables(0), "JPyCode")
            End If
        End If
    End Function
    ''' <summary>
    ''' 门店批号库存查询
    ''' </summary>
    ''' <param name="sCondition"></param>
    ''' <param name="sBatchCode"></param>
    ''' <param name="iDALPara"></param>
    ''' <param name="bCompress"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PStockBatchReport(ByVal sCondition As String, ByVal sBatchCode As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.IQueryData.PStockBatchReport
        Dim rDataSet, dsStock, dsSaleOut As DataSet
        Dim dsData As DataSet = Nothing
        Try
            dsStock = PSelectByFields("VStockDistribut", "JStockID,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit", sCondition, iDALPara, False)
            dsSaleOut = PSelectByFields("VCurPosBillGroup", "JYear,JMonth,JStockID,JGoodsID,JGridQty", sCondition, iDALPara, False)
            rDataSet = PSelectByFields("VCurClientBatchAcc2", "JYear,JMonth,JStockID,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JBatchCode,JExpirationDaten,JOpenQty", sCondition, iDALPara, False)
            Call PCurStockBatchAcc(dsStock.Tables(0), dsSaleOut.Tables(0), rDataSet.Tables(0), True)
            dsData = rDataSet.Clone()
            If sBatchCode = "" Then
                dsData.Merge(rDataSet.Tables(0).Select("", "JGoodsCode,JExpirationDaten,JBatchCode"))
            Else
                dsData.Merge(rDataSet.Tables(0).Select("JBatchCode = '" & Replace(sBatchCode, "'", "''") & "'", "JGoodsCode,JExpirationDaten,JBatchCode"))
            End If

        Catch e As Exception
        End Try
        If bCompress Then
            Return PCompressDataSet(dsData)
        Else
            Return dsData
        End If
    End Function


    ''' <summary>
    ''' 商品导入
    ''' </summary>
    ''' <param name="sCon"></param>
    ''' <param name="iDeptID"></param>
    ''' <param name="iFuncID"></param>
    ''' <param name="iDALPara"></param>
    ''' <param name="bCompress"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PImportGoodsBySortVer5(ByVal sCon As String, ByVal iDeptID As Integer, ByVal iFuncID As Integer, _
                                         ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.IQueryData.PImportGoodsBySortVer5

        Dim dsTmp As DataSet
        Dim drTemp, drNew As DataRow
        Dim dsStock As DataSet = Nothing
        Dim dsNewGoods As DataSet
        Dim sSql, sStockQty As String
        Dim dExpirationDaten As Date
        Dim bAllowDate As Boolean
        sStockQty = ""
        sSql = ""
        If PBuildString(iDALPara) >= 0 Then
            dsNewGoods = PStockBatchReport(sCon, "", iDALPara, False)
            If Not dsNewGoods Is Nothing Then
                If dsNewGoods.Tables(0).Rows.Count > 0 Then
                    If iFuncID = 1403 Then
                        sStockQty = "JStockQty"
                    ElseIf iFuncID = 1407 Then
                        sStockQty = "JGridQty"
                    End If
                    Try
                        objConnection.Open()
                        dsStock = PSelectWithConNoTrans("Select top 0 * from VInventTableGrid")
                        For Each drData As DataRow In dsNewGoods.Tables(0).Rows
                            drNew = oSystemLogic.PInsertRows(dsStock)
                            Call oSystemLogic.PClearRows(drNew, 0)
                            dsTmp = PSelectWithConNoTrans("Select JBarCode,JAuthorisationCode,JQualityPeriod,JPointSalePrice from TGoods Where JID =" & drData("JGoodsID"))
                            Call oSystemLogic.PGoodsRowToRow(drNew, drData, 1)
                            If dsTmp.Tables(0).Rows.Count > 0 Then
                                drTemp = dsTmp.Tables(0).Rows(0)
                                drNew("JBarCode") = drTemp("JBarCode")
                                drNew("JAuthorisationCode") = drTemp("JAuthorisationCode")
                                drNew("JPointSalePrice") = drTemp("JPointSalePrice")
                                If drData.Table.Columns.Contains("JExpirationDaten") And drTemp.Table.Columns.Contains("JQualityPeriod") Then
                                    bAllowDate = oSystemLogic.PConvertDateType(drData("JExpirationDaten"), "yyyy-MM-dd")
                                    If bAllowDate Then
                                        dExpirationDaten = CDate(drData("JExpirationDaten"))
                                        drNew("JProductiveDaten") = Format(dExpirationDaten.AddDays(-(drTemp("JQualityPeriod"))), "yyyy-MM-dd")
                                        drNew("JExpirationDaten") = drData("JExpirationDaten")
                                    End If
                                End If
                            End If
                            sSql = ("Select JPointSalePrice from TGoodsPrice where JDeptID =" & iDeptID.ToString & " and JGoodsID =" & drData("JGoodsID").ToString)
                            dsTmp = PSelectWithConNoTrans(sSql)
                            If Not dsTmp Is Nothing Then
                                If dsTmp.Tables(0).Rows.Count > 0 Then
                                    drNew("JPointSalePrice") = dsTmp.Tables(0).Rows(0)("JPointSalePrice")
                                End If
                            End If
                            drNew("JBatchCode") = drData("JBatchCode")
                            drNew(sStockQty) = drData("JOpenQty")
                            drNew("JPointSaleStockAmt") = drNew(sStockQty) * drNew("JPointSalePrice")
                            drNew("JPointSaleAmt") = drNew(sStockQty) * drNew("JPointSalePrice")
                        Next
                    Catch e As Exception
                        dsStock = Nothing
                    Finally
                        objConnection.Close()
                    End Try
                End If
            End If
        End If
        If bCompress Then
            Return PCompressDataSet(dsStock)
        Else
            Return dsStock
        End If
    End Function

    Public Function PGetLastRecordByPos(ByVal iYear As Integer, ByVal iMonth As Integer, ByVal iBillCode As Integer, ByVal iMachineID As Integer, ByVal iDALPara() As Integer) As DataSet Implements SystemShare.IQueryData.PGetLastRecordByPos
        Dim dsHeadBill, dsHeadBillHist, dsGrid, dsTPosCollectGrid As DataSet
        Dim dsBillCode As DataSet = Nothing
        Dim sSql As String = " Where JMachineID =" & iMachineID & " and year(JBillDate) =" & iYear & " and month(JBillDate) =" & iMonth & " and JSequenceID =" & iBillCode
        If PBuildString(iDALPara) >= 0 Then
            Try
                objConnection.Open()
                dsHeadBill = PSelectWithConNoTrans("Select * from TPosBill " & sSql)
                If dsHeadBill.Tables(0).Rows.Count > 0 Then
                    dsBillCode = New DataSet
                    dsHeadBill.Tables(0).TableName = "TPosBill"
                    dsBillCode.Merge(dsHeadBill.Tables(0))

                    dsGrid = PSelectWithConNoTrans("Select * from VPosGridByPrint Where JBillID = " & dsHeadBill.Tables(0).Rows(0)("JID"))
                    dsGrid.Tables(0).TableName = "VPosGrid"
                    dsBillCode.Merge(dsGrid.Tables(0))

                    dsTPosCollectGrid = PSelectWithConNoTrans("Select * from TPosCollectGrid Where JBillID = " & dsHeadBill.Tables(0).Rows(0)("JID"))
                    dsTPosCollectGrid.Tables(0).TableName = "TPosCollectGrid"
                    dsBillCode.Merge(dsTPosCollectGrid.Tables(0))
                Else
                    dsHeadBillHist = PSelectWithConNoTrans("Select * from TPosBillHist " & sSql)
                    If dsHeadBillHist.Tables(0).Rows.Count > 0 Then
                        dsBillCode = New DataSet
                        dsHeadBillHist.Tables(0).TableName = "TPosBill"
                        dsBillCode.Merge(dsHeadBillHist.Tables(0))

                        dsGrid = PSelectWithConNoTrans("Select * from VPosGridHistByPrint Where JBillID = " & dsHeadBillHist.Tables(0).Rows(0)("JBillID"))
                        dsGrid.Tables(0).TableName = "VPosGrid"
                        dsBillCode.Merge(dsGrid.Tables(0))

                        dsTPosCollectGrid = PSelectWithConNoTrans("select * from TPosCollectGridHist Where JBillID = " & dsHeadBillHist.Tables(0).Rows(0)("JBillID"))

                        dsTPosCollectGrid.Tables(0).TableName = "TPosCollectGrid"
                        dsBillCode.Merge(dsTPosCollectGrid.Tables(0))
                    End If
                End If
            Catch e As Exception
                dsBillCode = Nothing
            Finally
                objConnection.Close()
            End Try
        End If

        Return dsBillCode
    End Function

End Class
