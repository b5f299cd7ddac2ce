Imports ClientShare
Imports ClientDataManage
Imports ClientDataManage.BasicClientData
Imports Microsoft.Office.Interop


Partial Public Class TSReportOutputForm
    Inherits ClientShare.UIBrowseForm
    '各财务模块查询条件
    '各报表的JID
    '报表要用到的临时表名

    '每个报表表头起始期
    '每个报表表头截止期



    Private Function PGetGoodsDailyGenLedgerByFirstIn(ByVal sMyFirstDate As String, ByVal sMyLastDate As String, ByVal iMyDeptID As Integer, ByVal iMyStockID As Integer, ByVal iMyClassID As Integer, ByVal iMyGoodsID As Integer) As DataSet
        Return objClientData.PGetGoodsDailyGenLedgerByFirstIn(sMyFirstDate, sMyLastDate, sVSelectCondition)
    End Function
    Private Sub cmbDeptID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDeptID.SelectedIndexChanged
        If bFormLoad Then
            Exit Sub
        End If


        PFilterDataByAccCombox("JAuxDeptID =" & cmbDeptID.SelectedValue, cmbDeptID.SelectedValue)

    End Sub

    Private Sub cmbPersonID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPersonID.SelectedIndexChanged
        If Not bFormLoad Then
            bComboSelected = True


            iJDeptID = cmbDeptID.SelectedValue

            iPersonID = cmbPersonID.SelectedValue


            ''根据[职员(人员)]过滤其他下拉框
            PFilterDataByAccCombox("JAuxPersonID =" & iPersonID, iPersonID)
        End If
        bFormLoad = False
    End Sub

    Private Sub cmbItemID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbItemID.SelectedIndexChanged
        If Not bFormLoad Then
            bComboSelected = True

            iJItemID = cmbItemID.SelectedValue

            PFilterDataByAccCombox("JAux1 =" & iJItemID, iJItemID)
        End If
        bFormLoad = False
    End Sub

    Private Sub cmbJInnerSupClient_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbJInnerSupClient.SelectedIndexChanged
        If Not bFormLoad Then
            bComboSelected = True

            iJInnerSupClient = cmbJInnerSupClient.SelectedValue

            PFilterDataByAccCombox("JAux2 =" & iJInnerSupClient, iJInnerSupClient)
        End If
        bFormLoad = False
    End Sub

    Private Sub cmbSupClientID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSupClientID.SelectedIndexChanged
        If Not bFormLoad Then
            bComboSelected = True


            iJSupClientID = cmbSupClientID.SelectedValue

            Select Case iReportJID
                Case 61766, 61768
                    PFilterDataByAccCombox("JAuxSupClientID =" & iJSupClientID, iJSupClientID)
            End Select
        End If
        bFormLoad = False

    End Sub

    Private Sub PGetStockAnalyseDataSet()
        Dim sTempBillDate1, sTempBillDate2, sTempBillDate3 As Date
        Dim i As Integer

        Dim oTempDataSet, oReturnDataSet As DataSet
        Dim sClientFilter As String

        Dim iFromDay, iToDay As Integer

        Dim iEndStockQty, iEndStockAmt As Object
        Dim iCurrentInQty, iCurrentOutQty, iCurrentInAmt As Object
        Dim decQty As Decimal
        Dim iGoodsID, iTempGoodsID As Integer
        Dim drTempRow() As DataRow
        Dim oTempRow As DataRow

        Dim drOneRow As DataRow

        Try

            sTempBillDate2 = CDate(Format(CDate(sJBillDate2), "yyyy-MM-dd"))

            If iJSupClientID = 10000 Or iJSupClientID = 0 Then
                sClientFilter = ""
            Else
                sClientFilter = " and JSupClientID =" & iJSupClientID
            End If

            '从主库查询要用的数据
            sVTableName = "VStockAnalyse"
            '查临时表名
            sTempTableName = "Tmp" & iDALPara(2)
            '先删除临时表(如果已存在的话)
            sSqlText = " if exists(select * from sysobjects where name='" & sTempTableName & "') drop table " & sTempTableName
            objClientData.PRunSelectCmd(sSqlText)
            sSqlText = " select  * into " & sTempTableName & " from " & sVTableName & " where JBillDate < '" & sTempBillDate2.AddDays(1) & "'" & sVSelectCondition
            objClientData.PRunSelectCmdNoReturn(sSqlText)

            '查主要数据时,要过滤掉过滤条件中的JSupClientID=0的数据,并且不要查回单
            sSqlText = " select JClassID,JClassName,JGoodsID,JGoodsCode,JGoodsName,JEndStockQty_0=0.0,JEndStockAmt_0=0.0,JEndStockQty_1=0.0,JEndStockAmt_1=0.0,JEndStockQty_2=0.0,JEndStockAmt_2=0.0,JEndStockQty_3=0.0,JEndStockAmt_3=0.0,JEndStockQty_4=0.0,JEndStockAmt_4=0.0,JSupClientID,JSupClientCode,JSupClientName from " & sTempTableName & " where JSupClientID<>0 and JBillType=1102 " & sClientFilter & " group by JClassID,JClassName,JGoodsID,JGoodsCode,JGoodsName,JSupClientID,JSupClientCode,JSupClientName order by JClassID,JGoodsCode,JSupClientCode "

            oReportDataSet = objClientData.PRunSelectCmd(sSqlText)
            '表名要改为被执行的存储过程中所查的主表名
            oReportDataSet.Tables(0).TableName = sVTableName


            sSqlText = "select * from " & sTempTableName
            oTempDataSet = objClientData.PRunSelectCmd(sSqlText)
            '销毁临时表
            sSqlText = "drop table " & sTempTableName
            objClientData.PRunSelectCmdNoReturn(sSqlText)

            For i = 0 To 4 '共5段
                iFromDay = i * 2
                iToDay = i * 2 + 1
                If iLadderDays(iFromDay) >= 1 And iLadderDays(iToDay) >= 1 And iLadderDays(iFromDay) <= iLadderDays(iToDay) Then
                    If i = 4 Then
                        sTempBillDate1 = sTempBillDate2.AddYears(-50)
                    Else
                        sTempBillDate1 = sTempBillDate2.AddDays(0 - iLadderDays(iToDay))
                    End If
                    sTempBillDate3 = sTempBillDate2.AddDays(0 - iLadderDays(iFromDay))

                    oReturnDataSet = oTempDataSet.Copy

                    '依次遍历每个商品(整行),计算该商品在该时间段的 某列的值
                    iTempGoodsID = 0
                    For Each drOneRow In oReportDataSet.Tables(0).Rows

                        iGoodsID = CInt(drOneRow("JGoodsID"))
                        If Not iTempGoodsID = iGoodsID Then
                            iTempGoodsID = iGoodsID

                            '先计算期初,有出入库才能算合计
                            iEndStockQty = oReturnDataSet.Tables(0).Compute("sum(JCurrentInQty)-sum(JCurrentOutQty)", " JBillDate <'" & sTempBillDate1 & "' and JGoodsID = " & CStr(drOneRow("JGoodsID")))
                            If IsDBNull(iEndStockQty) Then
                                iEndStockQty = 0
                            End If

                            iCurrentOutQty = oReturnDataSet.Tables(0).Compute("sum(JCurrentOutQty)", " JBillDate >='" & sTempBillDate1 & "' and JBillDate <'" & sTempBillDate2.AddDays(1) & "' and JGoodsID = " & CStr(drOneRow("JGoodsID")))
                            If IsDBNull(iCurrentOutQty) Then
                                iCurrentOutQty = 0
                            End If
                            iCurrentInAmt = oReturnDataSet.Tables(0).Compute("sum(JCurrentInQty)", " JBillDate >='" & sTempBillDate1 & "' and JBillDate <'" & sTempBillDate2.AddDays(1) & "' and JGoodsID = " & CStr(drOneRow("JGoodsID")) & " and JCurrentInQty < 0")
                            If IsDBNull(iCurrentInAmt) Then
                                iCurrentInAmt = 0
                            End If

                            decQty = iEndStockQty - iCurrentOutQty - Math.Abs(iCurrentInAmt)

                            drTempRow = oReturnDataSet.Tables(0).Select(" JBillDate >='" & sTempBillDate1 & "' and JBillDate <'" & sTempBillDate3.AddDays(1) & "' and JGoodsID = " & CStr(drOneRow("JGoodsID")) & " and JBillType in (1102,1104,1108,1101,1299,1106,1103,1107,1110,1111)")

                            For Each oTempRow In drTempRow
                                If decQty >= 0 Then
                                    Exit For
                                End If

                                '只有以下几种情况才会因计算"期初"为负数而影响"出库"数量
                                '查询在期初后的入库单中的入库数(双冲/红冲)
                                If oTempRow("JCurrentInQty") > 0 Then
                                    decQty += oTempRow("JCurrentInQty")
                                    If decQty = 0 Then
                                        '期初冲完后,还要用"0"冲一次,因为在到达入库冲完单据的时候,计算的出库数量不准
                                        oTempRow("JCurrentInQty") = 0
                                        oTempRow("JCurrentInAmt") = oTempRow("JCurrentInPrice") * oTempRow("JCurrentInQty")
                                    ElseIf decQty < 0 Then
                                        '如果双冲入库后还是为负数,还要把"0"冲掉,并继续"循环"
                                        oTempRow("JCurrentInQty") = 0
                                        oTempRow("JCurrentInAmt") = oTempRow("JCurrentInPrice") * oTempRow("JCurrentInQty")
                                    ElseIf decQty > 0 Then
                                        '其他情况下,即已冲成正数时:跳出循环
                                        oTempRow("JCurrentInQty") = decQty
                                        oTempRow("JCurrentInAmt") = oTempRow("JCurrentInPrice") * oTempRow("JCurrentInQty")
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        iCurrentInQty = oReturnDataSet.Tables(0).Compute("sum(JCurrentInQty)", " JBillDate >='" & sTempBillDate1 & "' and JBillDate <'" & sTempBillDate3.AddDays(1) & "' and JGoodsID = " & CStr(drOneRow("JGoodsID")) & " and JBillType=1102 and JSupClientID =" & CStr(drOneRow("JSupClientID")) & " and JCurrentInQty>0")
                        If IsDBNull(iCurrentInQty) Then
                            iCurrentInQty = 0
                        End If
                        iEndStockAmt = oReturnDataSet.Tables(0).Compute("sum(JCurrentInAmt)", " JBillDate >='" & sTempBillDate1 & "' and JBillDate <'" & sTempBillDate3.AddDays(1) & "' and JGoodsID = " & CStr(drOneRow("JGoodsID")) & " and JBillType=1102  and JSupClientID =" & CStr(drOneRow("JSupClientID")) & " and JCurrentInQty>0")
                        If IsDBNull(iEndStockAmt) Then
                            iEndStockAmt = 0
                        End If

                        '做到下一时段,写入数据
                        drOneRow("JEndStockQty_" & i) = iCurrentInQty
                        drOneRow("JEndStockAmt_" & i) = iEndStockAmt

                    Next

                Else
                    oReportDataSet.Tables(0).Columns.Remove("JEndStockQty_" & i)
                    oReportDataSet.Tables(0).Columns.Remove("JEndStockAmt_" & i)
                End If
            Next

        Catch ex As Exception
            '出错时销毁临时表(如果已存在的话),再把错误交给调用者
            Try
                sSqlText = " if exists(select * from sysobjects where name='" & sTempTableName & "') drop table " & sTempTableName
                objClientData.PRunSelectCmdNoReturn(sSqlText)
            Catch
            End Try
            Throw
        End Try

    End Sub

    Private Function PGetColSumAmt(ByVal oDataTable As DataTable, ByVal sColName As String, ByVal sFilter As String) As Decimal
        Dim oTotalAmt As Object
        oTotalAmt = oDataTable.Compute("sum(" & sColName & ")", sFilter)
        If IsDBNull(oTotalAmt) Then
            oTotalAmt = 0
        End If
        Return CDec(oTotalAmt)
    End Function


    Private Sub PAddSupClientCurAmt()
        Dim iYear, iMonth, iDay As Integer
        Dim iYear1, iMonth1, iDay1 As Integer

        iYear = CDate(sJBillDate1).Year
        iMonth = CDate(sJBillDate1).Month
        iDay = CDate(sJBillDate1).Day
        iYear1 = CDate(sJBillDate2).Year
        iMonth1 = CDate(sJBillDate2).Month
        iDay1 = CDate(sJBillDate2).Day
        Dim sSql As String

        Dim oFirstDataSet As DataSet
        Dim oPayCollectDataSet As DataSet
        Dim sTempFilter As String


        sSql = "select isnull(min(JYear*100+JMonth),0) from VPayCollectGather " & sOpenSelectCondition
        oFirstDataSet = objClientData.PRunSelectCmd(sSql)
        If oFirstDataSet.Tables(0).Rows(0).Item(0) = 0 Then
            iYear = iYear1
            iMonth = iMonth1
            iDay = 1
        Else
            iYear = oFirstDataSet.Tables(0).Rows(0).Item(0) / 100
            iMonth = oFirstDataSet.Tables(0).Rows(0).Item(0) - iYear * 100
            iDay = 1
        End If

        if iReportJID=61506 then
        sTempFilter = Replace(sVSelectCondition, "JBillDate >= '" & sJBillDate1 & "'", "(JBillDate >= '" & iYear.ToString & "-" & iMonth.ToString & "-01" & "' and JBillDate<'" & sJBillDate1 & "')")
        sSql = " select JCurOpenAmt=isnull(sum(JGoodsAmt),0)-isnull(sum(JPayAmt),0) from " & sVTableName & sTempFilter
        Else
        sTempFilter = Replace(sVSelectCondition, "JBillDate >= '" & sJBillDate1 & "'", "(JBillDate >= '" & iYear.ToString & "-" & iMonth.ToString & "-01" & "' and JBillDate<'" & sJBillDate1 & "')")
        sSql = " select JCurOpenAmt=isnull(sum(JGoodsAmt),0)-isnull(sum(JCollectAmt),0) from " & sVTableName & sTempFilter
        End if


        oPayCollectDataSet = objClientData.PRunSelectCmd(sSql)

        oReportDataSet.Tables(0).Rows(0).Item("JBalanceAmt") += oPayCollectDataSet.Tables(0).Rows(0).Item("JCurOpenAmt")

    End Sub

    Private Sub PAddReportRowColSum(ByRef oRecReportDS As DataSet)
        Dim sColName As String = vbNullString
        Dim sPosSettleID As String = vbNullString
        Dim dictPosSettle As New System.Collections.Specialized.ListDictionary
        Dim oColumn As DataColumn
        Dim dRow As DataRow
        Dim decSumColAmt As Decimal
        Dim enumtor As System.Collections.IDictionaryEnumerator
        If iReportJID = 61316 Then '应收
            For Each dRow In oReportDataSet.Tables(0).Rows
                If oReportDataSet.Tables(0).Columns.Contains("JC_PosSettleID") Then
                    sPosSettleID = dRow("JC_PosSettleID")
                ElseIf oReportDataSet.Tables(0).Columns.Contains("JF_PosSettleID") Then
                    sPosSettleID = dRow("JF_PosSettleID")
                ElseIf oReportDataSet.Tables(0).Columns.Contains("JG_PosSettleID") Then
                    sPosSettleID = dRow("JG_PosSettleID")
                ElseIf oReportDataSet.Tables(0).Columns.Contains("JS_PosSettleID") Then
                    sPosSettleID = dRow("JS_PosSettleID")
                End If

                If Not dictPosSettle.Contains(sPosSettleID) Then
                    dictPosSettle.Add(sPosSettleID, "JPosSettle_" & sPosSettleID)
                End If
            Next

            dictPosSettle.Add(0, "JPosSettleSum")
            enumtor = dictPosSettle.GetEnumerator
            Do While enumtor.MoveNext
                oReportDataSet.Tables(0).Columns.Add(New DataColumn(enumtor.Value, Type.GetType("System.Decimal")))
            Loop

            For Each dRow In oRecReportDS.Tables(0).Rows
                decSumColAmt = 0
                If oRecReportDS.Tables(0).Columns.Contains("JC_PosSettleAmt") Then
                    sColName = "JPosSettle_" & dRow("JC_PosSettleID")
                    decSumColAmt += dRow("JC_PosSettleAmt")
                End If
                If oRecReportDS.Tables(0).Columns.Contains("JF_PosSettleAmt") Then
                    sColName = "JPosSettle_" & dRow("JF_PosSettleID")
                    decSumColAmt += dRow("JF_PosSettleAmt")
                End If
                If oRecReportDS.Tables(0).Columns.Contains("JG_PosSettleAmt") Then
                    sColName = "JPosSettle_" & dRow("JG_PosSettleID")
                    decSumColAmt += dRow("JG_PosSettleAmt")
                End If
                If oRecReportDS.Tables(0).Columns.Contains("JS_PosSettleAmt") Then
                    sColName = "JPosSettle_" & dRow("JS_PosSettleID")
                    decSumColAmt += dRow("JS_PosSettleAmt")
                End If
                dRow(sColName) = decSumColAmt
            Next

        ElseIf iReportJID = 61317 Then '付款
            For Each oColumn In oReportDataSet.Tables(0).Columns
                If oColumn.ColumnName Like "JC_PosSettle_*" Then
                    sPosSettleID = Mid(oColumn.ColumnName, 14, Len(oColumn.ColumnName) - 13)
                    If Not dictPosSettle.Contains(sPosSettleID) Then
                        dictPosSettle.Add(sPosSettleID, "JPosSettle_" & sPosSettleID)
                    End If
                ElseIf oColumn.ColumnName Like "JF_PosSettle_*" Then
                    sPosSettleID = Mid(oColumn.ColumnName, 14, Len(oColumn.ColumnName) - 13)
                    If Not dictPosSettle.Contains(sPosSettleID) Then
                        dictPosSettle.Add(sPosSettleID, "JPosSettle_" & sPosSettleID)
                    End If
                ElseIf oColumn.ColumnName Like "JG_PosSettle_*" Then
                    sPosSettleID = Mid(oColumn.ColumnName, 14, Len(oColumn.ColumnName) - 13)
                    If Not dictPosSettle.Contains(sPosSettleID) Then
                        dictPosSettle.Add(sPosSettleID, "JPosSettle_" & sPosSettleID)
                    End If
                ElseIf oColumn.ColumnName Like "JS_PosSettle_*" Then
                    sPosSettleID = Mid(oColumn.ColumnName, 14, Len(oColumn.ColumnName) - 13)
                    If Not dictPosSettle.Contains(sPosSettleID) Then
                        dictPosSettle.Add(sPosSettleID, "JPosSettle_" & sPosSettleID)
                    End If
                End If
            Next

            dictPosSettle.Add(0, "JPosSettleSum")
            enumtor = dictPosSettle.GetEnumerator
            Do While enumtor.MoveNext
                oReportDataSet.Tables(0).Columns.Add(New DataColumn(enumtor.Value, Type.GetType("System.Decimal")))
            Loop

            For Each dRow In oRecReportDS.Tables(0).Rows
                For Each oColumn In oReportDataSet.Tables(0).Columns
                    If oColumn.ColumnName Like "JC_PosSettle_*" Or oColumn.ColumnName Like "JF_PosSettle_*" Or oColumn.ColumnName Like "JG_PosSettle_*" Or oColumn.ColumnName Like "JS_PosSettle_*" Then
                        sPosSettleID = Mid(oColumn.ColumnName, 14, Len(oColumn.ColumnName) - 13)
                        sColName = "JPosSettle_" & sPosSettleID
                        If IsDBNull(dRow(sColName)) Then
                            dRow(sColName) = 0
                        End If
                        dRow(sColName) += dRow(oColumn.ColumnName)
                    End If
                Next
            Next
        End If


    End Sub

End Class
