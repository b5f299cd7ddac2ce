Imports System.Data.SqlClient
Imports C1.C1Excel
Imports System.Drawing
Imports SystemShare
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Math
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class TransBasic
    Inherits MarshalByRefObject
    Implements ITransBasic

#Region "定义变量"

#End Region
    Public Function PRunProc(ByVal sProcName As String, ByVal sFields As String, ByVal sVSelectCondition As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = False) As DataSet Implements ITransBasic.PRunProc
        ' The procedure is named as a quoted name. The field list and the condition, which callers write as the text of a
        ' quoted string (quotes doubled), go to it as parameters holding what that string stands for.
        Dim sSQLString As String = "exec [" & Replace(sProcName, "]", "]]") & "] @sFields=@Fields,@sCon=@Con"
        Dim dsTemp As DataSet = Nothing
        Try
            If PBuildString(iDALPara) >= 0 Then
                objDataAdapter.SelectCommand = New SqlClient.SqlCommand(sSQLString, objConnection)
                objDataAdapter.SelectCommand.CommandTimeout = iSeleTimeOut
                objDataAdapter.SelectCommand.Parameters.AddWithValue("@Fields", Replace(sFields, "''", "'"))
                objDataAdapter.SelectCommand.Parameters.AddWithValue("@Con", Replace(sVSelectCondition, "''", "'"))
                dsTemp = New DataSet
                objDataAdapter.Fill(dsTemp)
            End If
        Catch ex As Exception
            dsTemp = Nothing
            PSqlExceptionHandle(sSQLString + "错误" + ex.ToString)
        End Try
        If bCompress Then
            Return PCompressDataSet(dsTemp)
        Else
            Return dsTemp
        End If
    End Function



    Protected Sub PCurStockBatchAcc(ByVal oStockAccDataTable As DataTable, _
                                    ByVal oPosBillGroupDataTable As DataTable, _
                                    ByRef oStockBatchAccDataTable As DataTable, _
                                    ByVal bWithGoodsField As Boolean)
        '这个函数需要的参数：年、月、仓库编号、物品编号、数量、批号、有效期
        '根据品名、批号、有效期生成批次累计数据
        If oPosBillGroupDataTable.Rows.Count > 0 Then

            '库存统计各期必须增加月份，年份条件
            Dim iJYear As Integer
            Dim iJMonth As Integer

            iJYear = oPosBillGroupDataTable.Rows(0)("JYear")
            iJMonth = oPosBillGroupDataTable.Rows(0)("JMonth")
            For Each oStockAccRow As DataRow In oStockAccDataTable.Rows
                Dim oPosBillGroupRows() As DataRow = oPosBillGroupDataTable.Select("JStockID = " & oStockAccRow("JStockID") & " and JGoodsID = " & oStockAccRow("JGoodsID"))
                If oPosBillGroupRows.Length > 0 Then
                    If oPosBillGroupRows(0)("JGridQty") <> 0 Then
                        PGoodsStockBatch(oStockBatchAccDataTable, oStockAccRow, oPosBillGroupRows(0)("JGridQty"), iJYear, iJMonth, bWithGoodsField)
                    End If
                End If
            Next
        End If
    End Sub

    Protected Sub PGoodsStockBatch(ByRef oStockBatchAccDataTable As DataTable, ByVal oStockAccRow As DataRow, _
                                   ByVal dPosQty As Decimal, ByVal iYear As Integer, ByVal iMonth As Integer, ByVal bWithGoodsField As Boolean)
        '需要参数：dStockID,dGoodsID,dQty,BatchCode,ExpirationDate，与前一天库存累计数不同，
        '根据品名、批号、有效期生成批次累计数据
        Dim iStockID As Integer = oStockAccRow("JStockID")
        Dim iGoodsID As Integer = oStockAccRow("JGoodsID")
        Dim iSearchPosition As Integer = 0
        Do While (True)
            Dim oTempStockBatchRows() As DataRow = oStockBatchAccDataTable.Select("JStockID = " & iStockID.ToString & " and JGoodsID = " & iGoodsID.ToString, _
                                                                                   "JExpirationDaten,JBatchCode")
            Dim iCount As Integer = oTempStockBatchRows.Length
            If iSearchPosition > iCount - 1 Then
                Dim oNewStockBatchRow As DataRow
                oNewStockBatchRow = oStockBatchAccDataTable.NewRow
                oNewStockBatchRow("JYear") = iYear
                oNewStockBatchRow("JMonth") = iMonth
                oNewStockBatchRow("JStockID") = iStockID
                oNewStockBatchRow("JGoodsID") = iGoodsID
                oNewStockBatchRow("JBatchCode") = ""
                oNewStockBatchRow("JExpirationDaten") = ""
                oNewStockBatchRow("JOpenQty") = -dPosQty
                If bWithGoodsField Then
                    oNewStockBatchRow("JGoodsCode") = oStockAccRow("JGoodsCode")
                    oNewStockBatchRow("JGoodsName") = oStockAccRow("JGoodsName")
                    oNewStockBatchRow("JModel") = oStockAccRow("JModel")
                    oNewStockBatchRow("JUnit") = oStockAccRow("JUnit")
                End If
                oStockBatchAccDataTable.Rows.Add(oNewStockBatchRow)
                Exit Do
            End If
            If dPosQty > 0 Then
                If Convert.ToDecimal(oTempStockBatchRows(iSearchPosition)("JOpenQty")) > 0 Then
                    If oTempStockBatchRows(iSearchPosition)("JOpenQty") > dPosQty Then
                        oTempStockBatchRows(iSearchPosition)("JOpenQty") = oTempStockBatchRows(iSearchPosition)("JOpenQty") - dPosQty
                    Else
                        'dPosQty=dPosQty-Openqty
                        dPosQty = dPosQty - oTempStockBatchRows(iSearchPosition)("JOpenQty")
                        oStockBatchAccDataTable.Rows.Remove(oTempStockBatchRows(iSearchPosition))
                        If dPosQty <> 0 Then
                            Continue Do
                        End If
                    End If
                ElseIf Convert.ToDecimal(oTempStockBatchRows(iSearchPosition)("JOpenQty")) < 0 Then
                    oTempStockBatchRows(iSearchPosition)("JOpenQty") = oTempStockBatchRows(iSearchPosition)("JOpenQty") - dPosQty
                End If
                Exit Do

            ElseIf dPosQty < 0 Then
                If oTempStockBatchRows(0)("JBatchCode") = "" And oTempStockBatchRows(0)("JExpirationDaten") = "" Then '为""的批号累计时记入第一行
                    oTempStockBatchRows(0)("JOpenQty") = oTempStockBatchRows(0)("JOpenQty") - dPosQty
                    Exit Do
                Else
                    iSearchPosition = iCount
                    Continue Do
                End If
            Else
                Exit Do
            End If
        Loop
    End Sub

    '清空表行内的除ID以外的数据，适用于DefaultView系列FunctionID添加函数
    Protected Sub PClearRows(ByRef myRow As DataRow, ByVal iFunctionID As Integer)
        For Each tempcol As DataColumn In myRow.Table.Columns
            If tempcol.ColumnName <> "JID" Then
                '这一段替代原有PClearRows函数
                If tempcol.DataType Is GetType(Boolean) Then
                    myRow(tempcol.ColumnName) = 0
                End If
                If tempcol.DataType Is GetType(String) Then
                    myRow(tempcol.ColumnName) = ""
                End If
                If tempcol.DataType Is GetType(Integer) Then
                    myRow(tempcol.ColumnName) = 0
                End If
                If tempcol.DataType Is GetType(Decimal) Then
                    If tempcol.ColumnName = "JDiscRate" Then
                        myRow(tempcol.ColumnName) = 1
                    Else
                        myRow(tempcol.ColumnName) = 0
                    End If

                End If
            Else
                myRow(tempcol.ColumnName) = System.DBNull.Value
            End If
            If tempcol.ColumnName = "JFunctionID" Then
                myRow(tempcol.ColumnName) = iFunctionID
            End If
            If Strings.Right(tempcol.ColumnName, 4) = "Date" Then
                myRow(tempcol.ColumnName) = Now()
            End If
        Next
    End Sub

    '处理没有价格信息的情况的保护函数
    Protected Sub PSetContractDescAmt(ByRef oReportDS As DataSet, ByVal bOpenCon As Boolean, ByVal sNoTaxAmtCol As String, ByVal sCostAmtCol As String)
        Dim oContractDS As DataSet
        Dim sContractSelectCmd As String = "select * from " & _
                                                "  (select JBillDate,TContractBill.JID,JBillType,JContractType," & _
                                                 "  TReturnContractGrid.JReturnMethodType, JSupClientID," & _
                                                 "  JBeginDate=year(TContractBill.JBeginDate)*10000+month(TContractBill.JBeginDate)*100 + day(TContractBill.JBeginDate), " & _
                                                " JEndDate=year(TContractBill.JEndDate)*10000+month(TContractBill.JEndDate)*100+day(TContractBill.JEndDate)," & _
                                                " TReturnContractGrid.JReturnPurchPer,  " & _
                                                " TReturnContractGrid.JReturnSalePer,JGoodsID=isnull(TContractGrid.JGoodsID,0),JReturnRate=0.0,TContractBill.JUseID" & _
                                                " from TContractBill " & _
                                                " left outer join TContractGrid on TContractGrid.JBillID=TContractBill.JID" & _
                                                " left outer join TReturnContractGrid on TReturnContractGrid.JBillID=TContractBill.JID " & _
                                                " where JBillType=1311 and JContractType=2 and TContractBill.JUseID>=0 " & _
                                                " union all  " & _
                                                " select JBillDate,TContractBill.JID,JBillType,JContractType,JReturnMethodType=0,JSupClientID," & _
                                                " JBeginDate=year(TContractBill.JBeginDate)*10000+month(TContractBill.JBeginDate)*100 + day(TContractBill.JBeginDate), " & _
                                                " JEndDate=year(TContractBill.JEndDate)*10000+month(TContractBill.JEndDate)*100+day(TContractBill.JEndDate)," & _
                                                " JReturnPurchPer=0.0,  " & _
                                                " JReturnSalePer=0.0,TReturnContractJoinGrid.JGoodsID,TReturnContractJoinGrid.JReturnRate,JUseID" & _
                                                "    from TContractBill  " & _
                                                " right outer join TReturnContractJoinGrid on TReturnContractJoinGrid.JBillID=TContractBill.JID" & _
                                                " where JBillType=1311 and JContractType=3 and JUseID>=0 " & _
                                                " ) as VConTractBill   "


        If bOpenCon Then
            oContractDS = PSelectWithConNoTrans2(sContractSelectCmd)
        Else
            oContractDS = PSelectWithConNoTrans(sContractSelectCmd)
        End If

        Dim oJContractDataRow() As DataRow = oReportDS.Tables(0).Select("JSupClientID >0")
        If oJContractDataRow.Length = 0 Then
            Exit Sub
        End If

        Dim iBillValueDate As Integer
        Dim oBillDataRow As DataRow
        Dim oReturnRow() As DataRow
        If oReportDS.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        For Each oBillDataRow In oJContractDataRow
            iBillValueDate = CDate(oBillDataRow("JBillDate")).Year * 10000 + CDate(oBillDataRow("JBillDate")).Month * 100 + CDate(oBillDataRow("JBillDate")).Day
            oReturnRow = oContractDS.Tables(0).Select(" (JSupClientID =" & oBillDataRow("JSupClientID") & " and JGoodsID =" & oBillDataRow("JGoodsID") & ")" & " and JContractType=3 and JBeginDate <=" & iBillValueDate & " and " & iBillValueDate & " <=JEndDate")
            If oReturnRow.Length > 0 Then
                oBillDataRow("JCostAmt") = oBillDataRow(sNoTaxAmtCol) * (1 - oReturnRow(0)("JReturnRate") / 100)

                '添加定价，用于毛利统计分析零售和批发统计
                If oReportDS.Tables(0).Columns.Contains("JPosDescAmt") Then
                    oBillDataRow("JGPAmt") = oBillDataRow(sNoTaxAmtCol) - oBillDataRow(sCostAmtCol) - oBillDataRow("JPosDescAmt")
                Else
                    oBillDataRow("JGPAmt") = oBillDataRow(sNoTaxAmtCol) - oBillDataRow(sCostAmtCol)
                End If

            Else
            End If
        Next
    End Sub

    '修改于20050304
    Protected Sub PSetContractDescAmtWithTrans(ByRef oReportDS As DataSet, ByVal bOpenCon As Boolean, ByVal sNoTaxAmtCol As String, ByVal sCostAmtCol As String)
        Dim oContractDS As DataSet = Nothing
        Dim sContractSelectCmd As String = "select * from " & _
                                                "  (select JBillDate,TContractBill.JID,JBillType,JContractType," & _
                                                 "  TReturnContractGrid.JReturnMethodType, JSupClientID," & _
                                                 "  JBeginDate=year(TContractBill.JBeginDate)*10000+month(TContractBill.JBeginDate)*100 + day(TContractBill.JBeginDate), " & _
                                                " JEndDate=year(TContractBill.JEndDate)*10000+month(TContractBill.JEndDate)*100+day(TContractBill.JEndDate)," & _
                                                " TReturnContractGrid.JReturnPurchPer,  " & _
                                                " TReturnContractGrid.JReturnSalePer,JGoodsID=isnull(TContractGrid.JGoodsID,0),JReturnRate=0.0,TContractBill.JUseID" & _
                                                " from TContractBill " & _
                                                " left outer join TContractGrid on TContractGrid.JBillID=TContractBill.JID" & _
                                                " left outer join TReturnContractGrid on TReturnContractGrid.JBillID=TContractBill.JID " & _
                                                " where JBillType=1311 and JContractType=2 and TContractBill.JUseID>=0 " & _
                                                " union all  " & _
                                                " select JBillDate,TContractBill.JID,JBillType,JContractType,JReturnMethodType=0,JSupClientID," & _
                                                " JBeginDate=year(TContractBill.JBeginDate)*10000+month(TContractBill.JBeginDate)*100 + day(TContractBill.JBeginDate), " & _
                                                " JEndDate=year(TContractBill.JEndDate)*10000+month(TContractBill.JEndDate)*100+day(TContractBill.JEndDate)," & _
                                                " JReturnPurchPer=0.0,  " & _
                                                " JReturnSalePer=0.0,TReturnContractJoinGrid.JGoodsID,TReturnContractJoinGrid.JReturnRate,JUseID" & _
                                                "    from TContractBill  " & _
                                                " right outer join TReturnContractJoinGrid on TReturnContractJoinGrid.JBillID=TContractBill.JID" & _
                                                " where JBillType=1311 and JContractType=3 and JUseID>=0 " & _
                                                " ) as VConTractBill   "


        If bOpenCon Then
            oContractDS = PSelectWithTrans(sContractSelectCmd)
        Else
            oContractDS = PSelectWithTrans(sContractSelectCmd)
        End If

        Dim oJContractDataRow() As DataRow = oReportDS.Tables(0).Select("JSupClientID >0")
        If oJContractDataRow.Length = 0 Then
            Exit Sub
        End If

        Dim iBillValueDate As Integer
        Dim oBillDataRow As DataRow
        Dim oReturnRow() As DataRow
        If oReportDS.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If

        For Each oBillDataRow In oJContractDataRow
            iBillValueDate = CDate(oBillDataRow("JBillDate")).Year * 10000 + CDate(oBillDataRow("JBillDate")).Month * 100 + CDate(oBillDataRow("JBillDate")).Day
            oReturnRow = oContractDS.Tables(0).Select(" (JSupClientID =" & oBillDataRow("JSupClientID") & " and JGoodsID =" & oBillDataRow("JGoodsID") & ")" & " and JContractType=3 and JBeginDate <=" & iBillValueDate & " and " & iBillValueDate & " <=JEndDate")
            If oReturnRow.Length > 0 Then
                oBillDataRow("JCostAmt") = oBillDataRow(sNoTaxAmtCol) * (1 - oReturnRow(0)("JReturnRate") / 100)
            Else
            End If
        Next
    End Sub

    Protected Function PSelectWithConNoTrans2(ByVal sCreStr As String) As DataSet
        Dim dsTemp As DataSet = New DataSet
        Try
            objConnection.Open()
            objDataAdapter.SelectCommand = New SqlClient.SqlCommand
            objDataAdapter.SelectCommand.Connection = objConnection
            objDataAdapter.SelectCommand.CommandText = sCreStr
            objDataAdapter.SelectCommand.CommandType = CommandType.Text
            objDataAdapter.SelectCommand.ExecuteNonQuery()
            objDataAdapter.Fill(dsTemp)
        Catch ex As Exception
            Throw
        Finally
            objConnection.Close()
        End Try
        Return dsTemp
    End Function


#Region "根据静态参数取物品单价"

    Protected Function PGetPriceFromTGoods(ByVal iMyGoodsID As Integer, ByVal iMyMultiID As Integer, ByVal iDeptID As Integer, _
                                           ByVal iGetPriceType As Integer, ByVal bTrans As Boolean) As DataRow

        '根据"取价方式"(iGetPriceType),
        '0:按该部门设定的单价;
        '1:按"物品档案"设定的单价;
        '2:修改前的该部门设定的单价;
        '函数可以判断出当前有没有事务。
        Dim dsPrice As DataSet = Nothing
        Dim bNoDeptPrice As Boolean
        Dim drFind As DataRow = Nothing
        bNoDeptPrice = False

        Dim sExtandFields As String = ",JPointSalePrice as JTaxPointSalePrice,JWholeSalePrice as JTaxWholeSalePrice,JSale3Price as JTaxSale3Price,JSale4Price as JTaxSale4Price,JSale5Price as JTaxSale5Price,JSale6Price as JTaxSale6Price,JSale7Price as JTaxSale7Price "
        Select Case iGetPriceType
            Case 0
                '查找各部门单价
                If bTrans Then
                    dsPrice = PSelectWithTrans("Select TGoodsPrice.* " & sExtandFields & " from TGoodsPrice Where JDeptID =" & iDeptID & " and JGoodsID =" & iMyGoodsID & " and JMultiUnitID =" & iMyMultiID)
                Else
                    dsPrice = PSelectWithConNoTrans("Select TGoodsPrice.*" & sExtandFields & " from TGoodsPrice Where JDeptID =" & iDeptID & " and JGoodsID =" & iMyGoodsID & " and JMultiUnitID =" & iMyMultiID)
                End If
                '如果没找到则按取价方式1：找物品的定价
                If dsPrice.Tables(0).Rows.Count = 0 Then
                    bNoDeptPrice = True
                End If
                If bNoDeptPrice Then
                    dsPrice = PGetPriceAtTGoodsOrTMultiunit(bTrans, iMyMultiID, iMyGoodsID, sExtandFields)
                End If
            Case 1
                '求成本取单价方式的函数是共用的
                dsPrice = PGetPriceAtTGoodsOrTMultiunit(bTrans, iMyMultiID, iMyGoodsID, sExtandFields)
            Case 2
                If bTrans Then
                    dsPrice = PSelectDS("TGoodsPrice", " Where JDeptID =" & iDeptID & " and JGoodsID =" & iMyGoodsID & " and JMultiUnitID =" & iMyMultiID)
                Else
                    dsPrice = PSelectDSWithNOTrans("TGoodsPrice", " Where JDeptID =" & iDeptID & " and JGoodsID =" & iMyGoodsID & " and JMultiUnitID =" & iMyMultiID)
                End If
        End Select
        If Not dsPrice Is Nothing Then
            If dsPrice.Tables(0).Rows.Count > 0 Then
                drFind = dsPrice.Tables(0).Rows(0)
            End If
        End If
        Return drFind
    End Function
    '从物品档案取默认单价
    Private Function PGetPriceAtTGoodsOrTMultiunit(ByVal bTrans As Boolean, ByVal iMyMultiID As Integer, ByVal iMyGoodsID As Integer, ByVal sExtandFields As String) As DataSet
        Dim dsPrice As DataSet
        If bTrans Then
            If iMyMultiID > 0 Then
                dsPrice = PSelectWithTrans("Select TMultiUnit.*" & sExtandFields & " from TMultiUnit Where JID =" & iMyMultiID)
            Else
                dsPrice = PSelectDS("TGoods", " Where JID =" & iMyGoodsID)
            End If
        Else
            If iMyMultiID > 0 Then
                dsPrice = PSelectWithConNoTrans("Select TMultiUnit.*" & sExtandFields & " from TMultiUnit Where JID =" & iMyMultiID)
            Else
                dsPrice = PSelectDSWithNOTrans("TGoods", " Where JID =" & iMyGoodsID)
            End If
        End If

        Return dsPrice
    End Function
#End Region

End Class
