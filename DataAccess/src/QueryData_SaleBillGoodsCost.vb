Imports SystemShare
Partial Public Class QueryData
    Inherits TransBasic
    Implements IQueryData

    Public Function PCreateCurStockAccQueue(ByVal iCurYear As Int32, ByVal iCurMonth As Int32, ByVal sAddCon As String, ByVal bCreateStockQueueAcc As Boolean, ByVal iDALPara() As Int32) As Int32 Implements SystemShare.IQueryData.PCreateCurStockAccQueue
        Dim i As Int32 = -1, sTempCon As String = Nothing, oRow As DataRow, oRow2 As DataRow
        Dim sTempField As String, oDs As DataSet, oDs2 As DataSet
        Dim oDs3 As DataSet, oDs4 As DataSet, oDs5 As DataSet, oDs6 As DataSet, oRowNew As DataRow
        Dim oTransData As New TransData, oDataTable As DataTable
        Dim sTableCode As String, sSql As String, oRowTemp As DataRow
        Try
            If sAddCon <> "" Then
                sTempCon = " where " & Right(sAddCon, Len(sAddCon) - 4)
            End If
            oDs4 = PSelectIntoDataset1("VOpenStockAcc", sTempCon, iDALPara, False)
            oDs = oDs4.Clone()
            For Each oRow In oDs4.Tables(0).Rows
                oRowNew = oDs.Tables(0).NewRow()
                oRowNew.ItemArray = oRow.ItemArray()
                oDs.Tables(0).Rows.Add(oRowNew)
            Next
            oDs4 = PSelectIntoDataset1("VStockQueueAcc", sTempCon, iDALPara, False)
            oDs2 = oDs4.Clone()
            For Each oRow In oDs4.Tables(0).Rows
                oRowNew = oDs2.Tables(0).NewRow()
                oRowNew.ItemArray = oRow.ItemArray()
                oDs2.Tables(0).Rows.Add(oRowNew)
            Next

            oDs4 = Nothing
            sSql = " JID,JDeptID,JStockID,JGridID,JUseID,JSecondStockID,JBillDate,JGoodsID,JBillType,JCurrentInQty,JCurrentInPrice=round(JCurrentInPrice," & iPriceBitID.ToString() & "),JCurrentInAmt,JCurrentOutQty,JCurrentOutPrice=round(JCurrentOutPrice," & iPriceBitID.ToString() & "),JCurrentOutAmt,JStockQty=0.0,JStockPrice=0.0,JStockAmt=0.0 "
            sTempCon = " where year(JBillDate)*100 + month(JBillDate) = " & iCurYear * 100 + iCurMonth & Replace(sAddCon, "JClassID", "JClassID")
            oDs5 = PRunProc("CGoodsIOQueue", sSql, sTempCon, iDALPara, False)
            For Each oRow In oDs.Tables(0).Rows
                oDs3 = oDs5.Clone()
                oDs6 = oDs2.Clone()
                sTempCon = "JStockID = " & oRow("JStockID").ToString() & " and JGoodsID = " & oRow("JGoodsID").ToString()
                oDs3.Merge(oDs5.Tables(0).Select(sTempCon))
                oDs6.Merge(oDs2.Tables(0).Select(sTempCon))
                oRowTemp = PGoodsListAccQueue(oDs3.Tables(0), oDs6.Tables(0), 1, iDALPara)
                oRow("JCurrentInQty") = oRowTemp("JCurrentInQty")
                oRow("JCurrentInAmt") = oRowTemp("JCurrentInAmt")
                oRow("JCurrentOutQty") = oRowTemp("JCurrentOutQty")
                oRow("JCurrentOutAmt") = oRowTemp("JCurrentOutAmt")
                oRow("JStockQty") = oRow("JOpenQty") + oRow("JCurrentInQty") - oRow("JCurrentOutQty")
                oRow("JStockAmt") = oRow("JOpenAmt") + oRow("JCurrentInAmt") - oRow("JCurrentOutAmt")
                If oRow("JStockQty") = 0 Then
                    oRow("JStockPrice") = 0
                Else
                    oRow("JStockPrice") = Math.Round(oRow("JStockAmt") / oRow("JStockQty"), iPriceBitID)
                End If
                sTempCon = "not (" & sTempCon & ")"
                oDs5 = oSysRowColumn.PSelectFromDS(oDs5, sTempCon)
                oDs2 = oSysRowColumn.PSelectFromDS(oDs2, sTempCon)
                For Each oRow2 In oDs6.Tables(0).Rows
                    oRow2("JYear") = iCurYear
                    oRow2("JMonth") = iCurMonth
                    oRow2("JStockID") = oRow("JStockID")
                    oRow2("JGoodsID") = oRow("JGoodsID")
                Next
                oDs2.Merge(oDs6.Tables(0).Select(""))
            Next
            Do
                For Each oRow In oDs5.Tables(0).Rows
                    oRowNew = oDs.Tables(0).NewRow()
                    oDs3 = oDs5.Clone()
                    oDs6 = oDs2.Clone()
                    sTempCon = "JStockID = " & oRow("JStockID").ToString() & " and JGoodsID = " & oRow("JGoodsID").ToString()
                    oDs3.Merge(oDs5.Tables(0).Select(sTempCon))
                    oRowTemp = PGoodsListAccQueue(oDs3.Tables(0), oDs6.Tables(0), 1, iDALPara)
                    oRowNew("JYear") = iCurYear
                    oRowNew("JMonth") = iCurMonth
                    oRowNew("JDeptID") = oRow("JDeptID")
                    oRowNew("JStockID") = oRow("JStockID")
                    oRowNew("JGoodsID") = oRow("JGoodsID")
                    oRowNew("JOpenQty") = 0
                    oRowNew("JOpenAmt") = 0
                    oRowNew("JCurrentInQty") = oRowTemp("JCurrentInQty")
                    oRowNew("JCurrentInAmt") = oRowTemp("JCurrentInAmt")
                    oRowNew("JCurrentOutQty") = oRowTemp("JCurrentOutQty")
                    oRowNew("JCurrentOutAmt") = oRowTemp("JCurrentOutAmt")
                    oRowNew("JStockQty") = oRowNew("JCurrentInQty") - oRowNew("JCurrentOutQty")
                    oRowNew("JStockAmt") = oRowNew("JCurrentInAmt") - oRowNew("JCurrentOutAmt")
                    If oRowNew("JStockQty") = 0 Then
                        oRowNew("JStockPrice") = 0
                    Else
                        oRowNew("JStockPrice") = Math.Round(oRowNew("JStockAmt") / oRowNew("JStockQty"), iPriceBitID)
                    End If
                    oDs.Tables(0).Rows.Add(oRowNew)
                    For Each oRow2 In oDs6.Tables(0).Rows
                        oRowNew = oDs2.Tables(0).NewRow()
                        oRowNew.ItemArray = oRow2.ItemArray
                        oRowNew("JYear") = iCurYear
                        oRowNew("JMonth") = iCurMonth
                        oRowNew("JStockID") = oRow("JStockID")
                        oRowNew("JGoodsID") = oRow("JGoodsID")
                        oDs2.Tables(0).Rows.Add(oRowNew)
                    Next
                    sTempCon = "not (" & sTempCon & ")"
                    oDs5 = oSysRowColumn.PSelectFromDS(oDs5, sTempCon)
                    Continue Do
                Next
                Exit Do
            Loop
            sTempField = " if exists(select * from sysobjects where name='tmpTStockAcc_" & iDALPara(2).ToString() & "') drop table tmpTStockAcc_" & iDALPara(2).ToString()
            PRunSelectCmd(sTempField, iDALPara, False)
            sTempField = " select top 0 * into tmpTStockAcc_" & iDALPara(2).ToString() & " from TStockAcc"
            PRunSelectCmd(sTempField, iDALPara, False)
            oDs.Tables(0).TableName = "tmpTStockAcc_" & iDALPara(2).ToString()
            i = oTransData.PUpdate(oDs, iDALPara, 0)
            If bCreateStockQueueAcc And i >= 0 Then
                sTempField = " if exists(select * from sysobjects where name='tmpTStockQueueAcc_" & iDALPara(2).ToString() & "') drop table tmpTStockQueueAcc_" & iDALPara(2).ToString()
                PRunSelectCmd(sTempField, iDALPara, False)
                sTempField = " select top 0 * into tmpTStockQueueAcc_" & iDALPara(2).ToString() & " from TStockQueueAcc"
                PRunSelectCmd(sTempField, iDALPara, False)
                oDs2.Tables(0).TableName = "tmpTStockQueueAcc_" & iDALPara(2).ToString()
                i = oTransData.PUpdate(oDs2, iDALPara, 0)
            End If
        Catch oExp As Exception
            i = -1
        End Try
        Return i
    End Function

    Private Sub PSaleBillGoodsCost(ByRef oSaleBillDataTable As DataTable, ByVal sCostAmtColName As String, ByVal sGPAmtColName As String, ByVal sBeginDate As String, ByVal sEndDate As String, ByVal sAddCon As String, ByVal iDALPara() As Int32)
        Dim sTempCon As String, oRow As DataRow, i As Int32, oDs2 As DataSet, oDs4 As DataSet
        Dim iBeginDate As Int32, iEndDate As Int32, oDs As DataSet, dTempDate As Date
        Dim sSql As String, sTableCode As String
        Dim sTempStr1 As String, sTempstr2 As String, sTempStr3 As String, iQueueID As Int32, oTempDs3 As DataSet
        Dim dCostPrice As Decimal
        If InStr(sBeginDate, "-") > 0 Then
            dTempDate = sBeginDate
            iBeginDate = dTempDate.Year * 100 + dTempDate.Month
            dTempDate = sEndDate
            iEndDate = dTempDate.Year * 100 + dTempDate.Month
            sBeginDate = oSysRowColumn.PFirstDateInMonth(Int(iBeginDate / 100), iBeginDate - Int(iBeginDate / 100) * 100, "")
            sEndDate = oSysRowColumn.PLastDateInMonth(Int(iEndDate / 100), iEndDate - Int(iEndDate / 100) * 100, 1, "")
        Else
            iBeginDate = CInt(sBeginDate)
            iEndDate = CInt(sEndDate)
            sBeginDate = oSysRowColumn.PFirstDateInMonth(Int(iBeginDate / 100), iBeginDate - Int(iBeginDate / 100) * 100, "")
            sEndDate = oSysRowColumn.PLastDateInMonth(Int(iEndDate / 100), iEndDate - Int(iEndDate / 100) * 100, 1, "")
        End If
        sSql = " where (JBillDate between '" & sBeginDate & "' and '" & sEndDate & "') " & sAddCon
        sTempstr2 = " where (JYear*100+JMonth between " & iBeginDate.ToString() & " and " & iEndDate.ToString() & ") " & sAddCon
        sTableCode = "CGoodsIOQueue"
        sTempStr1 = " JID,JBillType,JBillDate,JStockID,JGridID,JUseID,JSecondStockID,JQueueID,JGoodsID,JCurrentInQty,JCurrentInPrice=round(JCurrentInPrice," & iPriceBitID.ToString() & "),JCurrentInAmt,JCurrentOutQty,JCurrentOutPrice=round(JCurrentOutPrice," & iPriceBitID.ToString() & "),JCurrentOutAmt "
        oDs4 = PRunProc(sTableCode, sTempStr1, Replace(sSql, "'", "''"), iDALPara, False)
        For Each oRow In oDs4.Tables(0).Rows
            i = i + 1
            oRow("JQueueID") = i
        Next
        sTempStr3 = "select TStockQueueAcc.* from TStockQueueAcc left outer join TStock on TStock.JID = TStockQueueAcc.JStockID left outer join TGoods on TGoods.JID = TStockQueueAcc.JGoodsID " & sTempstr2
        sTempStr3 = sTempStr3 & " union all select TStockQueueAccHist.* from TStockQueueAccHist left outer join TStock on TStock.JID = TStockQueueAccHist.JStockID left outer join TGoods on TGoods.JID = TStockQueueAccHist.JGoodsID " & sTempstr2
        oDs2 = PRunSelectCmd(sTempStr3, iDALPara, False)
        For Each oRow In oSaleBillDataTable.Rows
            Select Case Convert.ToInt32(oRow("JBillType"))
                Case 1206
                    sTempCon = "JBillDate >= '" & oSysRowColumn.PFirstDateInMonth(oRow("JBillDate").Year, oRow("JBillDate").Month, "") & "' and JBillDate <= '" & oSysRowColumn.PLastDateInMonth(oRow("JBillDate").Year, oRow("JBillDate").Month, 1, "") & "' and JStockID = " & oRow("JStockID").ToString() & " and JGoodsID = " & oRow("JGoodsID").ToString()
                    oTempDs3 = oSysRowColumn.PSelectDsByOrderCon(oDs4, sTempCon, "JQueueID")
                    sTempCon = "JYear = " & oRow("JBillDate").Year.ToString() & " and JMonth = " & oRow("JBillDate").Month.ToString() & " and JStockID = " & oRow("JStockID").ToString() & " and JGoodsID = " & oRow("JGoodsID").ToString()
                    oDs = oSysRowColumn.PSelectDsByOrderCon(oDs2, sTempCon, "JQueueID")
                    If oRow("JPurchSaleMethod") <> 5002 Then
                        oRow(sCostAmtColName) = PCurSaleBillGoodsCost(oRow("JBillType"), oRow("JID"), oRow("JGridID"), oTempDs3.Tables(0), oDs.Tables(0), True, iDALPara)
                        If sGPAmtColName <> "" Then
                            oRow(sGPAmtColName) = oRow("JSaleAmt") - oRow(sCostAmtColName)
                        End If
                    End If
                Case 1199, 1201
                    sTempCon = "JBillDate >= '" & oSysRowColumn.PFirstDateInMonth(oRow("JBillDate").Year, oRow("JBillDate").Month, "") & "' and JBillDate <= '" & oSysRowColumn.PLastDateInMonth(oRow("JBillDate").Year, oRow("JBillDate").Month, 1, "") & "' and JStockID = " & oRow("JStockID").ToString() & " and JGoodsID = " & oRow("JGoodsID").ToString()
                    oTempDs3 = oSysRowColumn.PSelectDsByOrderCon(oDs4, sTempCon, "JQueueID")
                    sTempCon = "JYear = " & oRow("JBillDate").Year.ToString() & " and JMonth = " & oRow("JBillDate").Month.ToString() & " and JStockID = " & oRow("JStockID").ToString() & " and JGoodsID = " & oRow("JGoodsID").ToString()
                    oDs = oSysRowColumn.PSelectDsByOrderCon(oDs2, sTempCon, "JQueueID")
                    If oRow("JPurchSaleMethod") <> 5002 Then
                        If oRow("JInOutMethodID") = 1 Then
                            dCostPrice = PCurSaleBillGoodsCost2(1202, oRow("JByRefBillID"), oRow("JByRefGridID"), oTempDs3.Tables(0), oDs.Tables(0), True, iDALPara)
                            oRow(sCostAmtColName) = dCostPrice * oRow("JSaleQty")
                        Else
                            oRow(sCostAmtColName) = PCurSaleBillGoodsCost(oRow("JBillType"), oRow("JID"), oRow("JGridID"), oTempDs3.Tables(0), oDs.Tables(0), True, iDALPara)
                        End If
                        If sGPAmtColName <> "" Then
                            oRow(sGPAmtColName) = oRow("JSaleAmt") - oRow(sCostAmtColName)
                        End If
                    End If
            End Select
        Next
    End Sub
    ''' <summary>
    ''' 同PCurSaleBillGoodsCost，返回该出库行的成本单价（成本金额/出库数量）
    ''' </summary>
    Private Function PCurSaleBillGoodsCost2(ByVal iBillType As Integer, ByVal iBillJID As Integer, ByVal iGridID As Integer, _
        ByVal oCurGoodsQueueDataTable As DataTable, ByVal oOpenPriceQueueDataTable As DataTable, ByVal bWithOpen As Boolean, ByVal iDALPara() As Integer) As Decimal
        Dim oRows() As DataRow = oCurGoodsQueueDataTable.Select("JBillType=" & iBillType & " and JID=" & iBillJID & " and JGridID=" & iGridID)
        Dim dCostAmt As Decimal = PCurSaleBillGoodsCost(iBillType, iBillJID, iGridID, oCurGoodsQueueDataTable, oOpenPriceQueueDataTable, bWithOpen, iDALPara)
        If oRows.Length = 0 OrElse oRows(0)("JCurrentOutQty") = 0 Then Return 0
        Return Math.Round(dCostAmt / oRows(0)("JCurrentOutQty"), iPriceBitID)
    End Function
End Class
