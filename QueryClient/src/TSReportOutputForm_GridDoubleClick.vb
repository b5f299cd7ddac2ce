Imports System.Windows.Forms
Imports System.Data
Imports ClientShare
Imports C1.Win.C1FlexGrid
Imports ClientDataManage
Imports AccEdit
Imports BasicEdit
Imports ClientShare.CPublic

Partial Public Class TSReportOutputForm
    Inherits UIBrowseForm

    Private Sub grdList_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdList.DoubleClick
        Dim rowOpen As Integer = thisGrid.Row
        If rowOpen < thisGrid.Rows.Fixed Then
            Exit Sub
        End If
        Dim ofrmReportDetail As TSReportOutputForm
        ofrmReportDetail = New TSReportOutputForm
        ofrmReportDetail.MdiParent = Me.MdiParent
        Try
            Select Case Me.iReportJID
                Case 61803  '商品流水帐
                    ofrmReportDetail.sJYear1 = Me.sJYear1
                    ofrmReportDetail.sJMonth1 = Me.sJMonth1
                    ofrmReportDetail.sJYear2 = Me.sJYear2
                    ofrmReportDetail.sJMonth2 = Me.sJMonth2
                    ofrmReportDetail.sJStockID = Me.sJStockID
                    ofrmReportDetail.sJGoodsID = Me.thisGrid.Rows(rowOpen).Item("JGoodsCode")
                    ofrmReportDetail.sJGoodsName = Me.thisGrid.Rows(rowOpen).Item("JGoodsName")
                    ofrmReportDetail.sJModel = Me.thisGrid.Rows(rowOpen).Item("JModel")
                    ofrmReportDetail.sJUnit = Me.thisGrid.Rows(rowOpen).Item("JUnit")
                    ofrmReportDetail.iJDeptID = Me.iJDeptID
                    ofrmReportDetail.iJStockID = Me.iJStockID
                    If Me.thisGrid.Rows(rowOpen).Item("JGoodsID") Is Nothing Or IsDBNull(Me.thisGrid.Rows(rowOpen).Item("JGoodsID")) Then
                        Exit Try
                    End If
                    ofrmReportDetail.iJGoodsID = Me.thisGrid.Rows(rowOpen).Item("JGoodsID")
                    ofrmReportDetail.iReportJID = "61801"
                    ofrmReportDetail.sJStockID = Me.thisGrid.Rows(rowOpen).Item("JStockName")
                    ofrmReportDetail.sVSelectCondition = " where year(JBillDate)*100+month(JBillDate) >= " + CStr(CDbl(Me.sJYear1) * 100 + CDbl(Me.sJMonth1)) + " and  " + "year(JBillDate)*100+month(JBillDate) <= " + CStr(CDbl(Me.sJYear2) * 100 + CDbl(Me.sJMonth2)) + " and JDeptID = " & Me.thisGrid.Rows(rowOpen).Item("JDeptID") & " and JStockID = " & Me.thisGrid.Rows(rowOpen).Item("JStockID") & " and JGoodsID = " & Me.thisGrid.Rows(rowOpen).Item("JGoodsID")
                    '期初、期末 
                    If (CInt(Me.sJYear1) * 100 + CInt(Me.sJMonth1)) < (Me.iCurrentYear * 100 + Me.iCurrentMonth) Then
                        ofrmReportDetail.sOpenSelectCondition = " where JYear*100+JMonth = (select min(JYear*100+JMonth) from TStockAccHist where JYear*100+JMonth between " + CStr(CInt(Me.sJYear1) * 100 + CInt(Me.sJMonth1)) + " and " + CStr(CInt(Me.sJYear2) * 100 + CInt(Me.sJMonth2)) + ") and JDeptID = " & Me.thisGrid.Rows(rowOpen).Item("JDeptID") & " and  JStockID = " & Me.thisGrid.Rows(rowOpen).Item("JStockID") & " and JGoodsID = " & Me.thisGrid.Rows(rowOpen).Item("JGoodsID")
                    ElseIf (CInt(Me.sJYear1) * 100 + CInt(Me.sJMonth1)) = (Me.iCurrentYear * 100 + Me.iCurrentMonth) Then
                        ofrmReportDetail.sOpenSelectCondition = " where JYear*100+JMonth = " + CStr(CInt(Me.sJYear1) * 100 + CInt(Me.sJMonth1)) + " and JDeptID = " & Me.thisGrid.Rows(rowOpen).Item("JDeptID") & " and  JStockID = " & Me.thisGrid.Rows(rowOpen).Item("JStockID") & " and JGoodsID = " & Me.thisGrid.Rows(rowOpen).Item("JGoodsID")

                    End If

                Case 61504, 61503 '客户对帐单, 供应商对帐单
                    ofrmReportDetail.sJDeptID = Me.sJDeptID
                    ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                    ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                    ofrmReportDetail.iReportJID = iReportJID - 2
                    If sGroupByName <> "rdbJBillDate" Then
                        If thisGrid.Rows(rowOpen).Item("JID") Is Nothing Or IsDBNull(thisGrid.Rows(rowOpen).Item("JID")) Then
                            Exit Try
                        End If
                        ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and " & sGroupByID & " = " & thisGrid.Rows(rowOpen).Item("JID")
                    Else
                        If thisGrid.Rows(rowOpen).Item("JBillDate") Is Nothing Or IsDBNull(thisGrid.Rows(rowOpen).Item("JBillDate")) Then
                            Exit Try
                        End If
                        ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and CONVERT(char(10), jbilldate, 102) = '" & thisGrid.Rows(rowOpen).Item("JBillDate") & "'"
                    End If

                Case 61416  ' 经手人业绩流水
                    ofrmReportDetail.iReportJID = 61415
                    ofrmReportDetail.sJYear1 = sJYear1
                    ofrmReportDetail.sJYear2 = sJYear2
                    ofrmReportDetail.sJMonth1 = sJMonth1
                    ofrmReportDetail.sJMonth2 = sJMonth2
                    If thisGrid.Rows(rowOpen).Item("JHandleID") Is Nothing Or IsDBNull(thisGrid.Rows(rowOpen).Item("JHandleID")) Then
                        Exit Try
                    Else
                        ofrmReportDetail.iJHandleID = thisGrid.Rows(rowOpen).Item("JHandleID")
                        ofrmReportDetail.iJDeptID = thisGrid.Rows(rowOpen).Item("JDeptID")
                    End If


                Case 61931
                    ofrmReportDetail.iReportJID = 61930
                    ofrmReportDetail.sJDeptID = sJDeptID
                    ofrmReportDetail.sJBillDate1 = sJBillDate1
                    ofrmReportDetail.sJBillDate2 = sJBillDate2
                    If Me.oReportDataSet.Tables(0).Columns.Contains("JMemCardID") Then
                        If thisGrid.Rows(rowOpen).Item("JMemCardID") Is Nothing Or IsDBNull(thisGrid.Rows(rowOpen).Item("JMemCardID")) Then
                            Exit Try
                        Else
                            ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and  JMemCardID= " & thisGrid.Rows(rowOpen).Item("JMemCardID")
                        End If
                    Else
                        Exit Try
                    End If

                Case 61507, 61517, 61518, 61520 '收入分析，支出分析
                    ofrmReportDetail.sJDeptID = sJDeptID
                    ofrmReportDetail.sJSupClientID = thisGrid.Rows(rowOpen).Item("JSupClientName")
                    If thisGrid.Rows(rowOpen).Item("JSupClientID") Is Nothing Or IsDBNull(thisGrid.Rows(rowOpen).Item("JSupClientID")) Then
                        Exit Try
                    End If
                    Dim sTemp As String = ""
                    Select Case iReportJID
                        Case 61507
                            ofrmReportDetail.iReportJID = 61601
                            sTemp = " and JBillType in (1101,1299,1109,1404,1501,1413)"
                        Case 61517
                            ofrmReportDetail.iReportJID = 61602
                            sTemp = " and JBillType in (1302,1201,1199,1209,1402,1502,1207)"
                        Case 61518
                            ofrmReportDetail.iReportJID = 61519
                            sTemp = " and JBillType in (1206,1508)"
                        Case 61520
                            ofrmReportDetail.iReportJID = 61521
                            sTemp = " and JBillType in (1106,1507)"
                    End Select
                    Select Case iReportJID
                        Case 61518, 61520
                            ofrmReportDetail.sVSelectCondition = " where JBillDate >= '" + Me.sJBillDate1 + "' and JBillDate <'" + CStr(CDate(Me.sJBillDate2).AddDays(1)) + "' and JDeptID = " + CStr(iJDeptID) + " and JSecondDeptID = " & thisGrid.Rows(rowOpen).Item("JSupClientID") & sTemp
                            ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                            ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                            ofrmReportDetail.sMaxDeptCon = CStr(iJDeptID)
                            ofrmReportDetail.sMaxSupClientID = thisGrid.Rows(rowOpen).Item("JSupClientID")
                        Case 61507, 61517
                            Select Case iAccFormatID
                                Case 3
                                    ofrmReportDetail.sVSelectCondition = " where JBillDate >= '" + Me.sJBillDate1 + "' and JBillDate <'" + CStr(CDate(Me.sJBillDate2).AddDays(1)) + "' and JSupClientID = " & thisGrid.Rows(rowOpen).Item("JSupClientID") & sTemp
                                    ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                                    ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                                    ofrmReportDetail.sMaxSupClientID = thisGrid.Rows(rowOpen).Item("JSupClientID")
                                Case Else
                                    iJDeptID = thisGrid.Rows(rowOpen).Item("JDeptID")
                                    ofrmReportDetail.sVSelectCondition = " where JBillDate >= '" + Me.sJBillDate1 + "' and JBillDate <'" + CStr(CDate(Me.sJBillDate2).AddDays(1)) + "' and JDeptID = " + CStr(iJDeptID) + " and JSupClientID = " & thisGrid.Rows(rowOpen).Item("JSupClientID") & sTemp
                                    ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                                    ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                                    ofrmReportDetail.sMaxDeptCon = CStr(iJDeptID)
                                    ofrmReportDetail.sMaxSupClientID = thisGrid.Rows(rowOpen).Item("JSupClientID")
                            End Select
                        Case Else
                            iJDeptID = thisGrid.Rows(rowOpen).Item("JDeptID")
                            ofrmReportDetail.sVSelectCondition = " where JBillDate >= '" + Me.sJBillDate1 + "' and JBillDate <'" + CStr(CDate(Me.sJBillDate2).AddDays(1)) + "' and JDeptID = " + CStr(iJDeptID) + " and JSupClientID = " & thisGrid.Rows(rowOpen).Item("JSupClientID") & sTemp
                            ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                            ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                            ofrmReportDetail.sMaxDeptCon = CStr(iJDeptID)
                            ofrmReportDetail.sMaxSupClientID = thisGrid.Rows(rowOpen).Item("JSupClientID")

                    End Select


                Case 61801, 61501, 61502, 61506, 61516, 61601, 61602, 61705, 61208, 61209, 61210, 61104, 61402, 61404, 61519, 61811, 61812, 61815, 61816, 61818, 61521, 61214, 61215, 61703, 61704, 61707, 61312, 61313, 61524, 61309, 61307, 61308, 61303, 61311, 61312, 61304, 61314, 61324, 61826, 61834, 61782, 61783

                    Dim iJID, iJBillType As Integer
                    If Not (IsDBNull(thisGrid.Rows(rowOpen).Item("JID"))) Then
                        iJID = thisGrid.Rows(rowOpen).Item("JID")
                    End If
                    If Not (IsDBNull(thisGrid.Rows(rowOpen).Item("JBillType"))) Then
                        iJBillType = thisGrid.Rows(rowOpen).Item("JBillType")
                    End If

                    If iJID > 0 And iJBillType > 0 Then '判断是否是真实单据
                        Me.oUIBasic.PUseBillFormFromReport(iJBillType, iJID)
                    End If

                    Exit Try

                Case 61301, 61302  '收发货日报表合计行
                    If Len(sGroupByID) > 0 Then
                        Exit Try
                    End If
                    Dim iJID, iJBillType As Integer
                    If Not (IsDBNull(thisGrid.Rows(rowOpen).Item("JID"))) Then
                        iJID = thisGrid.Rows(rowOpen).Item("JID")
                    End If
                    If Not (IsDBNull(thisGrid.Rows(rowOpen).Item("JBillType"))) Then
                        iJBillType = thisGrid.Rows(rowOpen).Item("JBillType")
                    End If

                    If iJID > 0 And iJBillType > 0 Then '判断是否是真实单据
                        Me.oUIBasic.PUseBillFormFromReport(iJBillType, iJID)
                    End If
                    Exit Try

                Case 61505, 61515, 61523 '采购退货废品率，销售"退货废品率"

                    '点门店
                    Dim sJID, sJBillType As String
                    Dim iJID, iJBillType As Integer
                    If thisGrid.Cols(thisGrid.Col).Name Like "*Clr*" Then
                        sJID = "JClrID"
                        sJBillType = "JClrBillType"
                    Else
                        sJID = "JID"
                        sJBillType = "JBillType"
                    End If
                    If Not (IsDBNull(thisGrid.Rows(rowOpen).Item(sJID))) Then
                        iJID = thisGrid.Rows(rowOpen).Item(sJID)
                    End If
                    If Not (IsDBNull(thisGrid.Rows(rowOpen).Item(sJBillType))) Then
                        iJBillType = thisGrid.Rows(rowOpen).Item(sJBillType)
                    End If

                    If iJID > 0 And iJBillType > 0 Then '判断是否是真实单据
                        Me.oUIBasic.PUseBillFormFromReport(iJBillType, iJID)
                    End If
                    Exit Try

                Case 61836
                    If thisGrid.Rows(rowOpen).Item(sGroupByID) Is Nothing OrElse IsDBNull(thisGrid.Rows(rowOpen).Item(sGroupByID)) Then
                        Me.bIsRowIDSubstantial = False
                    Else
                        Me.bIsRowIDSubstantial = True
                    End If

                    If Me.bIsRowIDSubstantial Then
                        ofrmReportDetail.iReportJID = 61837 '月收货单据明细帐
                        ofrmReportDetail.sJDeptID = Me.sJDeptID
                        ofrmReportDetail.sJStockID = Me.sJStockID
                        ofrmReportDetail.sMaxDeptCon = Me.sMaxDeptCon
                        ofrmReportDetail.sMaxClassCon = Me.sMaxClassCon
                        ofrmReportDetail.iJGoodsID = Me.iJGoodsID
                        ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                        ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                        If Me.sGroupByID = "JHandleID" Then
                            ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and JInputrID" & " = " & thisGrid.Rows(rowOpen).Item(sGroupByID)
                        Else
                            ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and " & sGroupByID & " = " & thisGrid.Rows(rowOpen).Item(sGroupByID)
                        End If
                    Else
                        Exit Try
                    End If

                Case 61406 '调拨分析
                    If thisGrid.Rows(rowOpen).Item("JID") Is Nothing Then
                        Exit Try
                    End If
                    Dim iCol As Integer = grdList.Col
                    Dim sColName As String = Me.thisGrid.Cols(iCol).Name
                    sGroupByID = "JGoodsID"
                    If sColName = "JSaleQty" Or sColName = "JSaleAmt" Or sColName = "JSalePrice" Then
                        ofrmReportDetail.sJDeptID = Me.sJDeptID
                        ofrmReportDetail.sJSupClientID = Me.sJSupClientID
                        ofrmReportDetail.sMaxDeptCon = Me.sMaxDeptCon
                        ofrmReportDetail.sMaxClassCon = Me.sMaxClassCon
                        ofrmReportDetail.iJGoodsID = Me.iJGoodsID
                        ofrmReportDetail.iReportJID = 61208
                        ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                        ofrmReportDetail.sJBillDate2 = Me.sJBillDate1 '分析成销售日报表时，日期只取第一个月
                        Dim sVSelectCondition1 As String = " where JBillType in (1201,1199,1402,1209) and year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate)= " & (CDate(Me.sJBillDate1).Year * 10000 + CDate(Me.sJBillDate1).Month * 100 + CDate(Me.sJBillDate1).Day) & Me.sVSelectCondition
                        ofrmReportDetail.sVSelectCondition = sVSelectCondition1 & " and " & sGroupByID & " = " & thisGrid.Rows(rowOpen).Item("JID")
                    ElseIf sColName = "JInCostQty" Or sColName = "JInCostAmt" Or sColName = "JChangeAmt" Or sColName = "JChangePrice" Then
                        ofrmReportDetail.sJDeptID = Me.sJDeptID
                        ofrmReportDetail.sJSupClientID = Me.sJSupClientID
                        ofrmReportDetail.iReportJID = 61104
                        ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                        ofrmReportDetail.sJBillDate2 = Me.sJBillDate1 '分析成入库日报表时，日期只取第一个月
                        Dim sVSelectCondition1 As String = " where  JBillType in (1101,1299,1404,1109) and year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate)= " & (CDate(Me.sJBillDate1).Year * 10000 + CDate(Me.sJBillDate1).Month * 100 + CDate(Me.sJBillDate1).Day) & Me.sVSelectCondition
                        ofrmReportDetail.sVSelectCondition = sVSelectCondition1 & " and " & sGroupByID & " = " & thisGrid.Rows(rowOpen).Item("JID")
                    Else
                        Exit Try
                    End If

                Case 61206, 61204, 61205, 61211, 61212, 61227
                    If iReportJID = 61204 Then
                        If sGroupByID = "JClassID" Or sGroupByID = "JAuxAttID1" Or sGroupByID = "JAuxAttID2" Then
                            Exit Try
                        End If
                    End If
                    If thisGrid.Rows(rowOpen).Item(sGroupByID) Is Nothing Then
                        Me.bIsRowIDSubstantial = False
                    Else
                        Me.bIsRowIDSubstantial = True
                    End If
                    If (iReportJID = 61204 Or iReportJID = 61227) And sGroupByID = "JSupplierID" Then
                        If thisGrid.Rows(rowOpen).Item("JSupplyType") = 1 Then
                            Me.bIsRowIDSubstantial = False
                        End If
                    End If

                    If Me.bIsRowIDSubstantial Then
                        ofrmReportDetail.sJDeptID = Me.sJDeptID
                        ofrmReportDetail.sJSupClientID = Me.sJSupClientID
                        ofrmReportDetail.sMaxDeptCon = Me.sMaxDeptCon
                        ofrmReportDetail.sMaxClassCon = Me.sMaxClassCon
                        ofrmReportDetail.iJGoodsID = Me.iJGoodsID
                        Select Case iReportJID
                            Case 61206
                                ofrmReportDetail.iReportJID = 61208
                                ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                                ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                            Case 61204, 61227
                                ofrmReportDetail.iReportJID = 61209
                                ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                                ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                            Case 61205
                                ofrmReportDetail.iReportJID = 61210
                                ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                                ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                            Case 61211
                                ofrmReportDetail.iReportJID = 61215
                                ofrmReportDetail.sJBillDate1 = oSysRowColumn.PFirstDateInMonth(CInt(sJYear1), CInt(sJMonth1), "")
                                ofrmReportDetail.sJBillDate2 = oDateFormat.PLastDateInMonth(CInt(sJYear2), CInt(Me.sJMonth2), "")
                            Case 61212
                                ofrmReportDetail.iReportJID = 61214
                                ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                                ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                        End Select
                        If (iReportJID = 61211 Or iReportJID = 61212) And sGroupByID = "JSupClientID" Then
                            ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and JSecondDeptID = " & thisGrid.Rows(rowOpen).Item(sGroupByID)
                        ElseIf (iReportJID = 61204 Or iReportJID = 61227) And sGroupByID = "JClassID" Then
                            If thisGrid.Rows(rowOpen).Item(sGroupByID) = 0 Then
                                ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and JClassID = 0"
                            Else
                                ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and " & sGroupByID & " in (" & PGetGoodsClassChildID(thisGrid.Rows(rowOpen).Item(sGroupByID)) & ")"
                            End If
                        Else
                            ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and " & sGroupByID & " = " & thisGrid.Rows(rowOpen).Item(sGroupByID)
                        End If

                    Else
                        Exit Try
                    End If

                Case 61325 ' 销售毛利分析 打开门店间销售日报表（本期）
                    ofrmReportDetail.sJDeptID = Me.sJDeptID
                    ofrmReportDetail.sMaxDeptCon = Me.sMaxDeptCon
                    ofrmReportDetail.sMaxClassCon = Me.sMaxClassCon
                    ofrmReportDetail.iJGoodsID = Me.iJGoodsID
                    ofrmReportDetail.iReportJID = 61209
                    ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                    ofrmReportDetail.sJBillDate2 = Me.sJBillDate1
                    If sGroupByID = "JSupClientID" Then
                        If thisGrid.Rows(rowOpen).Item(sGroupByID) = 0 Then
                            Exit Try
                        Else
                            ofrmReportDetail.sJSupClientID = thisGrid.Rows(rowOpen).Item("JSupClientName")
                            ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and " & sGroupByID & " = " & thisGrid.Rows(rowOpen).Item(sGroupByID)
                        End If

                    End If
                Case 61509, 61609
                    Me.bIsRowIDSubstantial = oDataAnalyse.PIsSubstantial(thisGrid.Rows(rowOpen).Item("JDeptID"))
                    If Me.bIsRowIDSubstantial Then
                        Select Case iReportJID
                            Case 61509
                                ofrmReportDetail.iReportJID = 61517
                            Case 61609
                                ofrmReportDetail.iReportJID = 61507
                        End Select

                        ofrmReportDetail.sJDeptID = thisGrid.Rows(rowOpen).Item("JDeptName")
                        ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                        ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                        iJDeptID = thisGrid.Rows(rowOpen).Item("JDeptID")
                        ofrmReportDetail.iJDeptID = iJDeptID
                        ofrmReportDetail.iIsZeroStatus = -1
                        ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and JDeptID = " & iJDeptID
                    Else
                        Exit Try
                    End If

                Case 61103, 61228 '"入库流水帐" 退货流水帐
                    If ((iTradeVer = 6) AndAlso (sGroupByID = "JGoodsID" OrElse sGroupByID = "JSupClientJGoodsID" OrElse sGroupByID = "JSeasonID")) Then
                        Exit Try
                    End If
                    Me.bIsRowIDSubstantial = oDataAnalyse.PIsSubstantial(thisGrid.Rows(rowOpen).Item(sGroupByID))
                    If Me.bIsRowIDSubstantial Then
                        ofrmReportDetail.sJDeptID = Me.sJDeptID
                        ofrmReportDetail.sJSupClientID = Me.sJSupClientID
                        ofrmReportDetail.iReportJID = 61104
                        ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                        ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                        ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and " & sGroupByID & " = " & thisGrid.Rows(rowOpen).Item(sGroupByID)
                    Else
                        Exit Try
                    End If

                Case 61401, 61403 ' 现金流水帐 "银行存款日记帐"
                    ofrmReportDetail.sJDeptID = Me.sJDeptID
                    ofrmReportDetail.sJAccID = thisGrid.Rows(rowOpen).Item("JAccName")
                    ofrmReportDetail.sJYear1 = Me.sJYear1
                    ofrmReportDetail.sJMonth1 = Me.sJMonth1
                    ofrmReportDetail.sJYear2 = Me.sJYear2
                    ofrmReportDetail.sJMonth2 = Me.sJMonth2
                    iJAccID = thisGrid.Rows(rowOpen).Item("JAccID")

                    If iReportJID = 61401 Then
                        ofrmReportDetail.iReportJID = 61402
                    ElseIf iReportJID = 61403 Then

                        ofrmReportDetail.iReportJID = 61404
                    End If

                    ofrmReportDetail.sVSelectCondition = " where year(JBillDate)*100+month(JBillDate) between " + CStr(iFirstYM) + " and " + CStr(iLastYM) + " and JAccID=" + CStr(iJAccID)
                    ofrmReportDetail.sOpenSelectCondition = " where JYear*100+JMonth= (select min(JYear*100+JMonth) from VInOneAccGather  where JYear*100+JMonth between " + CStr(iFirstYM) + " and " + CStr(iLastYM) + " and JAccID = " + CStr(iJAccID) + ") and JAccID= " + CStr(iJAccID)

                Case 61708
                    If grdList.Rows(grdList.Row).Item("JBankID") Is Nothing Or IsDBNull(grdList.Rows(grdList.Row).Item("JBankID")) Then
                        Exit Try
                    End If
                    ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                    ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                    ofrmReportDetail.iJBankID = grdList.Rows(grdList.Row).Item("JBankID")
                    ofrmReportDetail.sJBankID = grdList.Rows(grdList.Row).Item("JBankName")
                    ofrmReportDetail.iReportJID = 61705
                    ofrmReportDetail.sVSelectCondition = " where JBillDate >= '" + Me.sJBillDate1 + "' and JBillDate < '" + CStr(CDate(sJBillDate2).AddDays(1)) + "' and JBankID = " & grdList.Rows(grdList.Row).Item("JBankID")

                Case 61809, 61810  '客户供应商明细表(仅支持商品)
                    If sGroupByID = "JGoodsID" Then
                        ofrmReportDetail.sJDeptID = Me.sJDeptID
                        ofrmReportDetail.sJSecondDeptID = Me.sJSecondDeptID
                        ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                        ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                        iJGoodsID = thisGrid.Rows(rowOpen).Item("JGoodsID")
                        If iReportJID = 61809 Then
                            ofrmReportDetail.iReportJID = 61811
                        ElseIf iReportJID = 61810 Then
                            ofrmReportDetail.iReportJID = 61812
                        End If
                        ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and JGoodsID=" & iJGoodsID
                    End If

                Case 61813, 61814  '客户供应商明细表(仅支持商品)
                    ofrmReportDetail.sJDeptID = Me.sJDeptID
                    ofrmReportDetail.sJStockID = Me.sJStockID
                    ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                    ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                    iJGoodsID = thisGrid.Rows(rowOpen).Item("JGoodsID")
                    If iReportJID = 61813 Then
                        ofrmReportDetail.iReportJID = 61815
                    ElseIf iReportJID = 61814 Then
                        ofrmReportDetail.iReportJID = 61816
                    End If
                    ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and JGoodsID=" & iJGoodsID

                Case 61833 '供应商商品明细帐查询
                    If thisGrid.Rows(rowOpen).Item("JGoodsID") Is Nothing Or IsDBNull(thisGrid.Rows(rowOpen).Item("JGoodsID")) Then
                        Exit Try
                    End If
                    ofrmReportDetail.sJDeptID = Me.sJDeptID
                    ofrmReportDetail.sJStockID = Me.sJStockID
                    ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                    ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                    iJGoodsID = thisGrid.Rows(rowOpen).Item("JGoodsID")
                    ofrmReportDetail.iReportJID = 61834
                    ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and JGoodsID=" & iJGoodsID

                Case 61323 '客户商品明细帐查询
                    iJGoodsID = thisGrid.Rows(rowOpen).Item("JGoodsID")
                    sJGoodsID = thisGrid.Rows(rowOpen).Item("JGoodsCode")
                    ofrmReportDetail.sJDeptID = Me.sJDeptID
                    ofrmReportDetail.sJStockID = Me.sJStockID
                    ofrmReportDetail.sJSupClientID = Me.sJSupClientID
                    ofrmReportDetail.sJGoodsID = Me.sJGoodsID
                    ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                    ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                    ofrmReportDetail.iReportJID = 61324
                    ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and JGoodsID=" & iJGoodsID


                Case 61817
                    ofrmReportDetail.sJDeptID = Me.sJDeptID
                    ofrmReportDetail.sJStockID = Me.sJStockID
                    ofrmReportDetail.sJSecondDeptID = Me.sJSecondDeptID
                    ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                    ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                    iJGoodsID = thisGrid.Rows(rowOpen).Item("JGoodsID")
                    ofrmReportDetail.iReportJID = 61818
                    ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and JGoodsID=" & iJGoodsID

                Case 61825
                    ofrmReportDetail.sJDeptID = Me.sJDeptID
                    ofrmReportDetail.sJStockID = Me.sJStockID
                    ofrmReportDetail.sJSecondDeptID = Me.sJSecondDeptID
                    ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                    ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                    iJGoodsID = thisGrid.Rows(rowOpen).Item("JGoodsID")
                    ofrmReportDetail.iReportJID = 61826
                    ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and JGoodsID=" & iJGoodsID

                    '批次辅助属性商品分布表
                Case 61819
                    If ofrmAuxAttGridForm Is Nothing Then
                        ofrmAuxAttGridForm = New frmAuxAttGridForm
                    End If
                    If rowOpen >= 0 Then
                        If ClientPara.bAutoAuxCode Then
                            '可输入辅助属性时，进行允许输入辅助属性判断
                            If thisGrid.Rows(rowOpen).Item("JAuxClassID1") = 0 And thisGrid.Rows(rowOpen).Item("JAuxClassID2") = 0 Then
                                Exit Try
                            End If
                        Else
                            If thisGrid.Rows(rowOpen).Item("JUseAuxID") = UseAuxID.Null Then  '不允许输入辅助属性时
                                Exit Try
                            End If
                        End If

                        ofrmAuxAttGridForm.oAuxAttRecordDataSet = Me.oTempDataSet
                        ofrmAuxAttGridForm.oCurGoodsRow = Me.oReportDataSetCopy.Tables(0).Rows(rowOpen - Me.thisGrid.Rows.Fixed)
                        ofrmAuxAttGridForm.iAllowEdit = -1
                        ofrmAuxAttGridForm.ShowDialog()
                    End If
                    Exit Try

                    '库存分布表
                Case 61805
                    Select Case iTradeVer
                        Case 6
                            If sGroupByID = "JDeptID" Then
                                '库存分布表为单个商品时有效
                                Me.bIsRowIDSubstantial = oDataAnalyse.PIsSubstantial(thisGrid.Rows(rowOpen).Item("JGoodsID"))
                                If Not Me.bIsRowIDSubstantial Then
                                    Exit Try
                                End If
                            Else
                                Exit Try
                            End If

                            If ofrmAuxAttGridForm Is Nothing Then
                                ofrmAuxAttGridForm = New frmAuxAttGridForm
                            End If

                            If ClientPara.bAutoAuxCode Then
                                '可输入辅助属性时，进行允许输入辅助属性判断
                                If thisGrid.Rows(rowOpen).Item("JAuxClassID1") = 0 And thisGrid.Rows(rowOpen).Item("JAuxClassID2") = 0 Then
                                    Exit Try
                                End If
                            Else
                                If thisGrid.Rows(rowOpen).Item("JUseAuxID") = UseAuxID.Null Then
                                    Exit Try
                                End If
                            End If
                            If thisGrid.Cols(Me.thisGrid.Col).DataType IsNot GetType(System.Decimal) Then
                                Exit Try
                            End If
                            Dim sColName As String = Me.thisGrid.Cols(Me.thisGrid.Col).Name
                            Dim iStockColID As Integer
                            Dim sCol2 As String
                            If sColName Like "JStock*" Then
                                iStockColID = CInt(Mid(sColName, 10))
                                sCol2 = " where JDeptID = " + iStockColID.ToString + " and JGoodsID = " & thisGrid.Rows(rowOpen).Item("JGoodsID") & " and JStockQty<>0 "
                            Else
                                sCol2 = " where JGoodsID = " & thisGrid.Rows(rowOpen).Item("JGoodsID") & sMaxDeptCon & " and JStockQty<>0 "
                            End If
                            sSqlText = "select JGoodsID,JAuxAttID1,JAuxAttID2,JAuxQty=sum(JStockQty) from VAuxStockDistribut" & sCol2 & "group by JGoodsID,JAuxAttID1,JAuxAttID2"
                            oTempDataSet = UISupportForm.objClientData.PRunSelectCmd(sSqlText)

                            ofrmAuxAttGridForm.oAuxAttRecordDataSet = Me.oTempDataSet
                            ofrmAuxAttGridForm.oCurGoodsRow = Me.oReportDataSetCopy.Tables(0).Rows(rowOpen - Me.thisGrid.Rows.Fixed)
                            ofrmAuxAttGridForm.iAllowEdit = -1
                            ofrmAuxAttGridForm.ShowDialog()
                        Case 3, 9
                            Dim ofrm订货统计 As Object = UIBasicForm.PNewObject("BasicEdit.ProductCodeQueryForm")
                            Me.bIsRowIDSubstantial = oDataAnalyse.PIsSubstantial(thisGrid.Rows(rowOpen).Item("JGoodsID"))
                            If Not Me.bIsRowIDSubstantial Then
                                Exit Try
                            End If
                            Dim sColName As String = Me.thisGrid.Cols(Me.thisGrid.Col).Name
                            Dim iStockColID As Integer
                            Dim sCol2 As String
                            If sColName Like "JStock*" Then
                                iStockColID = CInt(Mid(sColName, 10))
                                If sGroupByID = "JDeptID" Then
                                    sCol2 = " where JDeptID = " + iStockColID.ToString + " and JGoodsID = " & thisGrid.Rows(rowOpen).Item("JGoodsID")
                                Else
                                    sCol2 = " where JStockID = " + iStockColID.ToString + " and JGoodsID = " & thisGrid.Rows(rowOpen).Item("JGoodsID")
                                End If
                            Else
                                If sGroupByID = "JDeptID" Then
                                    sCol2 = " where JGoodsID = " & thisGrid.Rows(rowOpen).Item("JGoodsID") & sMaxDeptCon
                                Else
                                    sCol2 = " where JGoodsID = " & thisGrid.Rows(rowOpen).Item("JGoodsID") & " and JDeptID = " + iJDeptID.ToString
                                End If
                            End If
                            ofrm订货统计.iFunctionID = iReportJID
                            ofrm订货统计.sVSelectCondition = sCol2
                            ofrm订货统计.ShowDialog()
                            ofrm订货统计.Dispose()

                    End Select
                    Exit Try

                Case 62001  '现金流量表细目
                    '判断是否是真实单据
                    If Not thisGrid.Rows(rowOpen).Item("JInExID") Is Nothing AndAlso Not thisGrid.Rows(rowOpen).Item("JInExID") = 0 Then
                    Else
                        Exit Try
                    End If
                    sGroupByID = "JInExID"
                    ofrmReportDetail.sJDeptID = Me.sJDeptID
                    ofrmReportDetail.iReportJID = 61703
                    Dim iYear, iMonth As Integer
                    Dim dateFrom, dateTo As Date
                    iYear = LSet(sJYear1, 4)
                    iMonth = RSet(sJMonth1, 2)
                    dateFrom = iYear & "-" & iMonth & "-1"
                    dateTo = dateFrom.AddMonths(1).AddDays(-1)
                    ofrmReportDetail.sJBillDate1 = dateFrom.Year & "-" & dateFrom.Month & "-" & dateFrom.Day
                    ofrmReportDetail.sJBillDate2 = dateTo.Year & "-" & dateTo.Month & "-" & dateTo.Day
                    Dim stemp As String = " where JBillType in (1503,1601,1201,1502,1207)" + " and year(JBillDate)*10000+month(JBillDate)*100=" + (CStr(dateFrom.Year * 10000 + dateFrom.Month * 100)) + Me.sVSelectCondition
                    ofrmReportDetail.sVSelectCondition = stemp & " and " + Me.sGroupByID + " = " & thisGrid.Rows(rowOpen).Item(sGroupByID)

                Case 61701, 61702
                    If sGroupByName = "rdbJBillDate" Then
                        Me.bIsRowIDSubstantial = oDataAnalyse.PIsSubstantial(thisGrid.Rows(rowOpen).Item("JBillDate"))
                    Else
                        Me.bIsRowIDSubstantial = oDataAnalyse.PIsSubstantial(thisGrid.Rows(rowOpen).Item(sGroupByID))
                    End If
                    If Me.bIsRowIDSubstantial Then
                        ofrmReportDetail.sJDeptID = Me.sJDeptID
                        Select Case iReportJID
                            Case 61701
                                ofrmReportDetail.iReportJID = 61703
                            Case 61702
                                ofrmReportDetail.iReportJID = 61704
                        End Select
                        If sGroupByName = "rdbJBillDate" Then
                            ofrmReportDetail.sJBillDate1 = thisGrid.Rows(rowOpen).Item("JBillDate")
                            ofrmReportDetail.sJBillDate2 = thisGrid.Rows(rowOpen).Item("JBillDate")
                            ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and CONVERT(char(10), jbilldate, 102) = '" & thisGrid.Rows(rowOpen).Item("JBillDate") & "'"
                        Else
                            ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                            ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                            ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and " & sGroupByID & " = " & thisGrid.Rows(rowOpen).Item(sGroupByID)
                        End If
                    Else
                        Exit Try
                    End If

                Case 61522   '可退量
                    ofrmReportDetail.sJDeptID = Me.sJDeptID
                    ofrmReportDetail.sJSupClientID = Me.sJSupClientID
                    ofrmReportDetail.sJClassID = Me.sJClassID
                    ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                    ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                    iJGoodsID = thisGrid.Rows(rowOpen).Item("JGoodsID")
                    ofrmReportDetail.iReportJID = 61523
                    ofrmReportDetail.sVSelectCondition = Me.sVSelectCondition & " and JGoodsID=" & iJGoodsID

                Case 61223 ' 打开日退货单据
                    Me.bIsRowIDSubstantial = oDataAnalyse.PIsSubstantial(thisGrid.Rows(rowOpen).Item("JBillDate"))
                    If Not Me.bIsRowIDSubstantial Then
                        Exit Try
                    End If
                    ofrmReportDetail.iJDeptID = Me.iJDeptID
                    ofrmReportDetail.sJYear1 = Me.sJYear1
                    ofrmReportDetail.sJMonth1 = Me.sJMonth1
                    ofrmReportDetail.sJBillDate1 = thisGrid.Rows(rowOpen).Item("JBillDate")
                    ofrmReportDetail.iReportJID = 61224 '退货日单据
                Case 61222 '供应商退货明细帐
                    Me.bIsRowIDSubstantial = oDataAnalyse.PIsSubstantial(thisGrid.Rows(rowOpen).Item("JSupClientID"))
                    If Not Me.bIsRowIDSubstantial Then
                        Exit Try
                    End If
                    Me.bIsRowIDSubstantial = oDataAnalyse.PIsSubstantial(thisGrid.Rows(rowOpen).Item("JGoodsID"))
                    If Not Me.bIsRowIDSubstantial Then
                        Exit Try
                    End If
                    Dim sColName = Me.thisGrid.Cols(Me.thisGrid.Col).Name
                    If sColName = "JContractUseQty" Then
                        ofrmReportDetail.sJDeptID = Me.sJDeptID
                        ofrmReportDetail.iJDeptID = Me.iJDeptID
                        ofrmReportDetail.iJGoodsID = thisGrid.Rows(rowOpen).Item("JGoodsID")
                        ofrmReportDetail.sVSelectCondition = " where JDeptID = " + iJDeptID.ToString + " and JGoodsID = " & thisGrid.Rows(rowOpen).Item("JGoodsID") & " and JChkrID>0 and JCarryOutID=0" '已审核，未结转
                        ofrmReportDetail.iReportJID = 61312 '供应商退货查询-进货折扣额

                    ElseIf sColName = "JKeepQty" Then
                        ofrmReportDetail.sJDeptID = Me.sJDeptID
                        ofrmReportDetail.iJDeptID = Me.iJDeptID
                        ofrmReportDetail.iJSupClientID = thisGrid.Rows(rowOpen).Item("JSupClientID")
                        ofrmReportDetail.sJSupClientID = Me.sJSupClientID
                        ofrmReportDetail.iJGoodsID = thisGrid.Rows(rowOpen).Item("JGoodsID")
                        ofrmReportDetail.sVSelectCondition = " where JDeptID = " + iJDeptID.ToString + " and JGoodsID = " & thisGrid.Rows(rowOpen).Item("JGoodsID") & " and JKeepID=1"
                        ofrmReportDetail.iReportJID = 61313 '供应商退货查询-进货寄存量
                    Else
                        Exit Try
                    End If
                Case 61316 ' 经营收入统计表
                    If thisGrid.Cols(thisGrid.Col).Name Like "JC_*" Then '点售卡
                        ofrmReportDetail.sSaleTypeName = "售卡"
                        ofrmReportDetail.iSaleType = 3
                    ElseIf thisGrid.Cols(thisGrid.Col).Name Like "JF_*" Then '点充值
                        ofrmReportDetail.sSaleTypeName = "充值"
                        ofrmReportDetail.iSaleType = 2
                    ElseIf thisGrid.Cols(thisGrid.Col).Name Like "JG_*" Then '点商品金额
                        ofrmReportDetail.sSaleTypeName = "产品销售"
                        ofrmReportDetail.iSaleType = 0
                    ElseIf thisGrid.Cols(thisGrid.Col).Name Like "JS_*" Then '点服务项目
                        ofrmReportDetail.sSaleTypeName = "服务项目"
                        ofrmReportDetail.iSaleType = 1
                    Else
                        Exit Try
                    End If
                    ofrmReportDetail.sJDeptID = Me.sJDeptID
                    ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                    ofrmReportDetail.sJBillDate2 = Me.sJBillDate2
                    ofrmReportDetail.sGroupByID = "JGoodsID"
                    ofrmReportDetail.iReportJID = 61317
                    ofrmReportDetail.sVSelectCondition = sVSelectCondition

                Case 61317 '按单品统计
                    Dim sRes As String
                    Dim dt2 As DateTime
                    If thisGrid.Cols.Contains("JBillDate") Then
                        If thisGrid.Rows(rowOpen).Item("JBillDate") Is Nothing Or IsDBNull(thisGrid.Rows(rowOpen).Item("JBillDate")) Then
                            Exit Try
                        End If
                    End If
                    If thisGrid.Cols(thisGrid.Col).Name Like "JC_*" Then '点售卡
                        ofrmReportDetail.sSaleTypeName = "售卡"
                        ofrmReportDetail.iSaleType = 3
                    ElseIf thisGrid.Cols(thisGrid.Col).Name Like "JF_*" Then '点充值
                        ofrmReportDetail.sSaleTypeName = "充值"
                        ofrmReportDetail.iSaleType = 2
                    ElseIf thisGrid.Cols(thisGrid.Col).Name Like "JG_*" Then '点商品金额
                        ofrmReportDetail.sSaleTypeName = "产品销售"
                        ofrmReportDetail.iSaleType = 0
                    ElseIf thisGrid.Cols(thisGrid.Col).Name Like "JS_*" Then '点服务项目
                        ofrmReportDetail.sSaleTypeName = "服务项目"
                        ofrmReportDetail.iSaleType = 1
                    Else
                        Exit Try
                    End If

                    ofrmReportDetail.sJDeptID = Me.sJDeptID

                    If thisGrid.Cols.Contains("JGoodsID") Then
                        dt2 = Me.sJBillDate2
                        sRes = " where JBillDate>='" + sJBillDate1 + "' and JBillDate< '" + dt2.AddDays(1).ToShortDateString() + "' "
                    Else
                        dt2 = thisGrid.Rows(rowOpen).Item("JBillDate")
                        sRes = " where JBillDate>='" + dt2.ToShortDateString() + "' and JBillDate< '" + dt2.AddDays(1).ToShortDateString() + "' "
                    End If
                    If thisGrid.Cols.Contains("JCustomID") Then
                        sRes = sRes + " and JCustomID=" + CStr(thisGrid.Rows(rowOpen).Item("JCustomID"))
                    End If
                    If thisGrid.Cols.Contains("JHandleID") Then
                        sRes = sRes + " and JHandleID=" + CStr(thisGrid.Rows(rowOpen).Item("JHandleID"))
                    End If

                    If iJDeptID > 0 Then
                        sRes = sRes + " and JDeptID=" + iJDeptID.ToString
                    End If
                    If thisGrid.Cols.Contains("JGoodsID") Then
                        If thisGrid.Cols(thisGrid.Col).Name Like "JC_*" Or thisGrid.Cols(thisGrid.Col).Name Like "JF_*" Then
                            sRes = sRes + " and JCardID=" + CStr(thisGrid.Rows(rowOpen).Item("JGoodsID"))
                        ElseIf thisGrid.Cols(thisGrid.Col).Name Like "JG_*" Or thisGrid.Cols(thisGrid.Col).Name Like "JS_*" Then
                            sRes = sRes + " and JGoodsID=" + CStr(thisGrid.Rows(rowOpen).Item("JGoodsID"))
                        End If
                    End If

                    ofrmReportDetail.sJBillDate1 = Me.sJBillDate1
                    ofrmReportDetail.sJBillDate2 = dt2.ToShortDateString()
                    ofrmReportDetail.iReportJID = 61322 '日销售统计单详细
                    ofrmReportDetail.sVSelectCondition = sRes

                Case 61751
                    Select Case Convert.ToInt32(thisGrid.Rows(rowOpen).Item("JLastLevelID"))
                        Case 3, 4
                            Exit Try

                        Case Else
                            '会计科目余额报表
                            ofrmReportDetail.sJYear1 = Me.sJYear1
                            ofrmReportDetail.sJMonth1 = Me.sJMonth1
                            ofrmReportDetail.sJYear2 = Me.sJYear2
                            ofrmReportDetail.sJMonth2 = Me.sJMonth2
                            ofrmReportDetail.iDeptType = Me.iDeptType
                            ofrmReportDetail.iJDeptID = Me.iJDeptID
                            ofrmReportDetail.iAccClassID = Me.iAccClassID
                            ofrmReportDetail.bIncludeNoMarkBill = Me.bIncludeNoMarkBill
                            ofrmReportDetail.iAccID = CInt(thisGrid.Rows(rowOpen).Item("JID"))
                            Select Case Me.iAccFormatID
                                Case 0
                                    ofrmReportDetail.iAccFormatID = 0
                                Case Else
                                    ofrmReportDetail.iAccFormatID = 1
                            End Select
                            ofrmReportDetail.iReportJID = 61753
                    End Select


                Case 61752 '缺省数据，工作平台
                    ofrmReportDetail.sJYear1 = Me.sJYear1
                    ofrmReportDetail.sJMonth1 = Me.sJMonth1
                    ofrmReportDetail.sJYear2 = Me.sJYear2
                    ofrmReportDetail.sJMonth2 = Me.sJMonth2
                    ofrmReportDetail.iDeptType = -1
                    ofrmReportDetail.iJDeptID = Me.iJDeptID
                    ofrmReportDetail.iAccClassID = Me.iAccClassID
                    ofrmReportDetail.sStartConTemp = " AND JAccCode='" & Convert.ToString(thisGrid.Rows(rowOpen).Item("JAccCode")).Replace("'", "''") & "'"
                    ofrmReportDetail.bIncludeNoMarkBill = Me.bIncludeNoMarkBill
                    ofrmReportDetail.iAccFormatID = Me.iAccFormatID
                    ofrmReportDetail.iMinLevel = Me.iMinLevel
                    ofrmReportDetail.iMaxLevel = Me.iMaxLevel
                    ofrmReportDetail.iAccID = CInt(thisGrid.Rows(rowOpen).Item("JAccID"))
                    ofrmReportDetail.iReportJID = 61753



                Case 61753, 61763, 61764
                    Dim ofrm As Object = UIBasicForm.PNewObject("AccEdit.AccBill")
                    If Not IsDBNull(thisGrid.Rows(rowOpen).Item("JID")) Then
                        ofrm.iJVID = thisGrid.Rows(rowOpen).Item("JID")
                    Else
                        Exit Try
                    End If
                    ofrm.iOperationID = "35020"
                    ofrm.iSendOperaID = MenuDisplayJID.AccDayBookD
                    ofrm.bAllowEdit = False
                    ofrm.ShowDialog()
                    ofrm.Dispose()
                    Exit Try

                Case 61925
                    ofrmReportDetail.sJYear1 = Me.sJYear1
                    ofrmReportDetail.sJMonth1 = Me.sJMonth1
                    ofrmReportDetail.sJYear2 = Me.sJYear2
                    ofrmReportDetail.sJMonth2 = Me.sJMonth2
                    ofrmReportDetail.sVSelectCondition = " where year(JBillDate)*100+month(JBillDate) >= " + CStr(CInt(Me.sJYear1) * 100 + CInt(Me.sJMonth1)) + " and  " + "year(JBillDate)*100+month(JBillDate) <= " + CStr(CInt(Me.sJYear2) * 100 + CInt(Me.sJMonth2))
                    If Me.sMemberCardCode Is Nothing OrElse Me.sMemberCardCode = "" Then
                        ofrmReportDetail.sMemberCardCode = Me.grdList.Rows(Me.grdList.Row).Item("JCardCode")
                    Else
                        ofrmReportDetail.sMemberCardCode = Me.sMemberCardCode
                    End If

                    If Me.grdList.Cols(Me.grdList.Col).Caption = "积分" Then
                        ofrmReportDetail.iReportJID = 61923
                    ElseIf Me.grdList.Cols(Me.grdList.Col).Caption = "储值额" Then
                        ofrmReportDetail.iReportJID = 61922
                    Else
                        Exit Try
                    End If
                Case 61926
                    Dim sarrBillDate1() As String = sJBillDate1.Split("-"c) '格式"2006-2-3"
                    Dim sarrBillDate2() As String = sJBillDate2.Split("-"c) '格式"2006-2-3"
                    Dim ssJBillDate1, ssJBillDate2 As String
                    ssJBillDate1 = CDbl(sarrBillDate1(0)) * 10000 + CDbl(sarrBillDate1(1)) * 100 + CDbl(sarrBillDate1(2))
                    ssJBillDate2 = CDbl(sarrBillDate2(0)) * 10000 + CDbl(sarrBillDate2(1)) * 100 + CDbl(sarrBillDate2(2))
                    ofrmReportDetail.sMemberCardCode = Me.grdList.Rows(Me.grdList.Row).Item("JCardCode")
                    ofrmReportDetail.sVSelectCondition = " where year(JBillDate)*10000+month(JBillDate)*100+ DAY(JBillDate) >= " + ssJBillDate1 + " " + "and  " + "year(JBillDate)*10000+month(JBillDate)*100+ DAY(JBillDate) <= " + ssJBillDate2 + " and JCardCode='" & Convert.ToString(Me.grdList.Rows(Me.grdList.Row).Item("JCardCode")).Replace("'", "''") & "'"
                    ofrmReportDetail.iReportJID = 61923
                    ofrmReportDetail.lblReportDate.Visible = False
                    ofrmReportDetail.lblSeleDate.Visible = True
                    ofrmReportDetail.lblSeleDate.Text = "时间：" + sJBillDate1 + " 到 " + sJBillDate2
                    ofrmReportDetail.bShowBanlce = True
                Case 61927
                    Dim sarrBillDate1() As String = sJBillDate1.Split("-"c) '格式"2006-2-3"
                    Dim sarrBillDate2() As String = sJBillDate2.Split("-"c) '格式"2006-2-3"
                    Dim ssJBillDate1, ssJBillDate2 As String
                    ssJBillDate1 = CDbl(sarrBillDate1(0)) * 10000 + CDbl(sarrBillDate1(1)) * 100 + CDbl(sarrBillDate1(2))
                    ssJBillDate2 = CDbl(sarrBillDate2(0)) * 10000 + CDbl(sarrBillDate2(1)) * 100 + CDbl(sarrBillDate2(2))
                    ofrmReportDetail.sMemberCardCode = Me.grdList.Rows(Me.grdList.Row).Item("JCardCode")
                    ofrmReportDetail.sVSelectCondition = " where year(JBillDate)*10000+month(JBillDate)*100+ DAY(JBillDate) >= " + ssJBillDate1 + " " + "and  " + "year(JBillDate)*10000+month(JBillDate)*100+ DAY(JBillDate) <= " + ssJBillDate2 + " and JCardCode='" & Convert.ToString(Me.grdList.Rows(Me.grdList.Row).Item("JCardCode")).Replace("'", "''") & "'"
                    ofrmReportDetail.iReportJID = 61922
                    ofrmReportDetail.lblReportDate.Visible = False
                    ofrmReportDetail.lblSeleDate.Visible = True
                    ofrmReportDetail.lblSeleDate.Text = "时间：" + sJBillDate1 + " 到 " + sJBillDate2
                    ofrmReportDetail.bShowBanlce = True
                Case 61846
                    ofrmReportDetail.sJYear1 = sJYear1
                    ofrmReportDetail.sJMonth1 = sJMonth1
                    ofrmReportDetail.sJYear2 = sJYear2
                    ofrmReportDetail.sJMonth2 = sJMonth2
                    ofrmReportDetail.iFirstYM = iFirstYM
                    ofrmReportDetail.iLastYM = iLastYM
                    ofrmReportDetail.iDeptType = iDeptType
                    ofrmReportDetail.iJDeptID = iJDeptID
                    ofrmReportDetail.sFixAssetID = grdList.Rows(grdList.Row).Item("JFixAssetID")
                    ofrmReportDetail.sVSelectCondition = " where YEAR(JBillDate) * 100 + MONTH(JBillDate) >= " + CStr(iFirstYM) + " and YEAR(JBillDate) * 100 + MONTH(JBillDate) <= " + CStr(iLastYM) + " and JFixAssetID = " & grdList.Rows(grdList.Row).Item("JFixAssetID")
                    ofrmReportDetail.iReportJID = 61847
                Case Else
                    Exit Try
            End Select
            If Not objClientData.PChkPower(ofrmReportDetail.iReportJID, MenuDisplayJID.AccDayBookD) Then

                Dim stxt As String = ""
                Dim oDataSet As New DataSet
                oDataSet.ReadXml(Windows.Forms.Application.StartupPath & "\CFixInfo.xml", XmlReadMode.ReadSchema)
                If Not oDataSet Is Nothing Then
                    Dim drsearch() As DataRow = oDataSet.Tables(0).Select("JID =" & CStr(ofrmReportDetail.iReportJID))
                    If drsearch.Length > 0 Then
                        stxt = "没有" & drsearch(0)("JClassName") & "查询权限。"
                    End If
                End If
                objMsg.PMsgIDFromXml("60091", stxt)
                Exit Try
            End If
            ofrmReportDetail.bIsTransfer = True
            ofrmReportDetail.Show()
        Catch ex As Exception
            objMsg.PMsgIDFromXml("60127")
            Exit Try
        End Try
    End Sub
End Class
