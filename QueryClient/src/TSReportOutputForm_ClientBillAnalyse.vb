Option Explicit On

Imports ClientDataManage.DataAccessDotNet
Imports C1.Win.C1FlexGrid
Imports ClientShare
Imports ClientDataManage
Imports BasicEdit
Imports AccEdit
Imports System.Windows.Forms
Imports SystemShare.PublicClass

Partial Public Class TSReportOutputForm
    Inherits UIBrowseForm



    '功能： 部长会统计
    Private Function PGetClientBillAnalyse() As DataSet
        If sJMachineID <> "全部" Then
            sVSelectCondition &= " and JMachineID=" & sJMachineID
        End If
        sSqlText = " exec CPClientBillAnalyse  '" & sVSelectCondition & "'"
        Return objClientData.PRunSelectCmd(sSqlText)

    End Function
    '功能： 部长会日提成
    Private Function PGetTeamCommisionData() As DataSet
        Dim otherDataSet As DataSet
        Dim sWhere As String = sVSelectCondition
        Dim sFromTable As String = Nothing
        Dim sSelectFields As String = Nothing

        sGroupByName = Mid(sGroupByName, 4)

        If iJInputrID > 0 Then
            sWhere &= " and JInputrID =" & iJInputrID.ToString
        End If
        If sJMachineID <> "全部" Then
            sWhere &= " and JMachineID=" & sJMachineID
        End If

        If iJDeptID <> 0 Then
            sWhere &= " and jstockid in (select jid from tstock where jdeptid=" & iJDeptID.ToString & ")"
        End If

        Select Case sGroupByName
            Case "JMachineID"
                sFromTable = "(select JMachineID,JBillAmt,JCommissionRate from	TPosBill " & sWhere & " and 	JCommissionRate>0 union all " & _
               " select 	JMachineID,JBillAmt,JCommissionRate from	TPosBillHist " & sWhere & " and 	JCommissionRate>0) as TmpPosBill group by JMachineID "
                sSelectFields = "JMachineID,JSumAmt=sum(JBillAmt),JCommissionAmt=sum(JBillAmt*JCommissionRate) "

            Case "JHandleID"    '按收款员汇总
                sFromTable = "(select JInputrID,JBillAmt,JCommissionRate from	TPosBill " & sWhere & " and 	JCommissionRate>0 union all " & _
               " select 	JInputrID,JBillAmt,JCommissionRate from	TPosBillHist " & sWhere & " and 	JCommissionRate>0) as TmpPosBill inner join TUser on JInputrID=TUser.JID group by JInputrID,JUserCode,JUserName "
                sSelectFields = " JInputrID,JUserCode,JUserName,JSumAmt=sum(JBillAmt),JCommissionAmt=sum(JBillAmt*JCommissionRate) "

            Case "JDeptID"
                '求部长制总人数与总金额
                sFromTable = "(select JStockID,JBillAmt,JCommissionRate " & _
                "	from	TPosBill " & sWhere & " and	JCommissionRate>0  " & _
                "	union all  " & _
                "	select 	JStockID,JBillAmt,JCommissionRate " & _
                "	from	TPosBillHist " & sWhere & " and	JCommissionRate>0 ) as TmpPosBill " & _
                " inner join TStock on TmpPosBill.JStockID=TStock.JID  " & _
                " inner join TDepartment on TStock.JDeptID =TDepartment.JID " & _
                "group by TDepartment.JID,TDepartment.JClassCode,TDepartment.JClassName "
                sSelectFields = "TDepartment.JID,TDepartment.JClassCode,TDepartment.JClassName, " & _
                "	JSumAmt=sum(JBillAmt),JCommissionAmt=sum(JBillAmt*JCommissionRate)"

            Case "JGoodsID"    '按货品汇总
                sFromTable = "(select JGoodsID,JGridQty,JPointSalePrice,JCommissionRate  " & _
                "	 " & _
                "	from " & _
                "	TPosBill  " & _
                "	inner join TPosGrid on TPosBill.JID=TPosGrid.JBillID   " & sWhere & "	and " & _
                "	JCommissionRate>0 " & _
                "	 " & _
                "	union all " & _
                "	 " & _
                "	select 	JGoodsID,JGridQty,JPointSalePrice,JCommissionRate  " & _
                "	 " & _
                "	from " & _
                "	TPosBillHist  " & _
                "	inner join TPosGridHist on TPosBillHist.JBillID=TPosGridHist.JBillID   " & sWhere & "	and  " & _
                "	JCommissionRate>0) as TmpDT  " & _
                "inner join TGoods on TmpDT.JGoodsID=TGoods.JID  " & _
                "group by JGoodsID,JGoodsCode,JGoodsName,TmpDT.JPointSalePrice,TmpDT.JCommissionRate order by JGoodsID  "

                sSelectFields = "JGoodsID,JGoodsCode,JGoodsName,JGridQty=sum(JGridQty),TmpDT.JPointSalePrice, " & _
               "	 JGridAmt=sum(JGridQty*TmpDT.JPointSalePrice),TmpDT.JCommissionRate,     JCommissionAmt = sum(JGridQty * TmpDT.JPointSalePrice * JCommissionRate)"

        End Select
        otherDataSet = objClientData.PSelectByFields(sFromTable, sSelectFields, "")
        If otherDataSet.Tables.Count > 0 Then
            otherDataSet.Tables(0).TableName = "TeamCommision"
            Select Case sGroupByName
                Case "JMachineID"
                    sGroupByName = "台号"
                    Dim oRow3 As DataRow = otherDataSet.Tables(0).NewRow
                    otherDataSet.Tables(0).Rows.Add(oRow3)
                    otherDataSet.Tables(0).Rows(otherDataSet.Tables(0).Rows.Count - 1)("JCommissionAmt") = oRowColumn.PSingleColumnSum(otherDataSet, "JCommissionAmt", sQtyFormat, sAmtFormat)
                Case "JHandleID"
                    sGroupByName = "收款员"
                    oRowColumn.PColumnSum(otherDataSet, "JUserName", sQtyFormat, sAmtFormat)
                Case "JDeptID"
                    sGroupByName = "机构"
                    oRowColumn.PColumnSum(otherDataSet, "JClassName", sQtyFormat, sAmtFormat)
                Case "JGoodsID"
                    sGroupByName = "货品"
                    oRowColumn.PColumnSum(otherDataSet, "JGoodsName", sQtyFormat, sAmtFormat)
            End Select
        End If

        Dim sCondition As String = Nothing
        If sJDeptID <> "" Then
            sCondition &= "机构：" & sJDeptID & "   "
        End If
        If sJInputrID <> "" Then
            sCondition &= "收款员：" & sJInputrID & "   "
        Else
            sCondition &= "收款员：全部   "
        End If
        If sJMachineID <> "" Then
            sCondition &= "台号：" & sJMachineID & "   "
        End If
        sCondition &= "  按" & sGroupByName & "汇总"
        lblTeamCommintion.Visible = True
        lblTeamCommintion.Text = sCondition
        Return otherDataSet

    End Function

    ''' <summary>
    ''' 按帐务分类汇总数据集
    ''' </summary>
    ''' <param name="oDataTable">数据集</param>
    ''' <param name="sSumFields">汇总字段(逗号分隔)</param>
    Private Sub PAccClassSubSum(ByRef oDataTable As DataTable, ByVal sSumFields As String)
        Dim i, j, iEndRow As Integer
        Dim iColIndex As Integer
        Dim oRow As DataRow
        Dim oAddUpDataSet As New DataSet
        Dim oAccDataTable As DataTable
        Dim oDataRow As DataRow
        Dim oDataRows() As DataRow
        Dim sFilter, sValue As String
        Dim sSumArry() As String

        oAccDataTable = oDataTable.Copy
        sSumArry = Split(sSumFields, ",")
        sFilter = "JClassID in (1,4) and JDCID=-1"
        oDataRows = oAccDataTable.Select(sFilter)
        For Each oDataRow In oDataRows
            For Each sValue In sSumArry

                Select Case sValue
                    Case "JOpenQty", "JOpenAmt", "JEndQty", "JEndAmt"
                        oDataRow(sValue) = -oDataRow(sValue)		'转为期初或期末时，将数据转为负号 );	
                    Case Else
                End Select
            Next
        Next
        sFilter = "JClassID in (2,3,5) and JDCID=1"
        oDataRows = oAccDataTable.Select(sFilter)
        For Each oDataRow In oDataRows
            For Each sValue In sSumArry
                Select Case sValue
                    Case "JOpenQty", "JOpenAmt", "JEndQty", "JEndAmt"
                        oDataRow(sValue) = -oDataRow(sValue)		'转为期初或期末时，将数据转为负号 );	
                    Case Else
                End Select
            Next
        Next
        oAddUpDataSet.Merge(oRowColumn.PGroupByDataTable2(oAccDataTable, "JLevelID,JClassID,JClassName", sSumFields, ""))

        iEndRow = oDataTable.Rows.Count
        If iEndRow > 0 Then
            iColIndex = oDataTable.Rows(0)("JClassID")
        End If
RestartLoop:
        For i = j To iEndRow - 1
            If oDataTable.Rows(i)("JClassID") <> iColIndex Then
                oDataRows = oAddUpDataSet.Tables(0).Select("JClassID = " & iColIndex.ToString)
                iColIndex = oDataTable.Rows(i)("JClassID")
                If oDataRows.Length > 0 Then
                    oRow = oDataTable.NewRow
                    oRowColumn.PRowToRow(oDataRows(0), oRow)
                    oRow("JAccCode") = oRow("JClassName") & "小计"
                    oRow("JAccName") = ""
                    oRow("JLastLevelID") = 3
                    oDataTable.Rows.InsertAt(oRow, i)
                    j = i + 1
                    iEndRow = iEndRow + 1
                    GoTo RestartLoop
                End If
            End If
        Next
        If iEndRow > 0 Then
            iColIndex = oDataTable.Rows(iEndRow - 1)("JClassID")
            oDataRows = oAddUpDataSet.Tables(0).Select("JClassID = " & iColIndex.ToString)
            If oDataRows.Length > 0 Then
                oRow = oDataTable.NewRow
                oRowColumn.PRowToRow(oDataRows(0), oRow)
                oRow("JAccCode") = oRow("JClassName") & "小计"
                oRow("JAccName") = ""
                oRow("JLastLevelID") = 3
                oDataTable.Rows.Add(oRow)
            End If
            oAccDataTable = oAddUpDataSet.Tables(0).Copy
            sFilter = "JClassID in (2,3,5)"
            oDataRows = oAccDataTable.Select(sFilter)
            For Each oDataRow In oDataRows
                For Each sValue In sSumArry
                    Select Case sValue
                        Case "JOpenQty", "JOpenAmt", "JEndQty", "JEndAmt"
                            oDataRow(sValue) = -oDataRow(sValue)		'转为期初或期末时，将数据转为负号 );	
                        Case Else
                    End Select
                Next
            Next
            oAddUpDataSet = New DataSet
            oAddUpDataSet.Merge(oRowColumn.PGroupByDataTable2(oAccDataTable, "JLevelID", sSumFields))
            If oAddUpDataSet.Tables(0).Rows.Count > 0 Then
                oRow = oDataTable.NewRow
                oRowColumn.PRowToRow(oAddUpDataSet.Tables(0).Rows(0), oRow)
                oRow("JAccCode") = "合计"
                oRow("JAccName") = ""
                oRow("JLastLevelID") = 4
                oRow("JDCName") = ""
                oDataTable.Rows.Add(oRow)
            End If
        End If
    End Sub
    '功能： 财务格式
    Private Sub cmbAccFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAccFormat.SelectedIndexChanged
        If Not bFormLoad Then
            iAccFormatID = cmbAccFormat.SelectedIndex
            Select Case iReportJID
                Case 61751, 61752, 61753, 61763     '柜组全单，柜组单品，专柜单品，专柜全单
                    PChangeAccFormat(cmbAccFormat.SelectedIndex)
                Case 61507, 61517
                    PSetUpGeneralTotal()
                Case 61208
                    PSetUpGeneralTotal()
                Case 61803
                    PSetUpGeneralTotal()
                    PRemoveZeroFromDataSet(oReportDataSet, 0, oReportDataSet.Tables(0).Rows.Count - 1)
                Case 61911
                    PSetUpGeneralTotal()
                Case 61904
                    PGetReport()
            End Select
        End If
        bFormLoad = False

    End Sub
    '功能： 列是否可视
    Private Sub PSetColVisbileBy61753(ByVal bVisible As Boolean)
        If thisGrid.Rows.Count > 2 Then
            thisGrid.Cols("JDebitQty").Visible = bVisible
            thisGrid.Cols("JCreditQty").Visible = bVisible
            thisGrid.Cols("JEndQty").Visible = bVisible
            thisGrid.Cols("JDebitPrice").Visible = bVisible
            thisGrid.Cols("JCreditPrice").Visible = bVisible
            thisGrid.Cols("JEndPrice").Visible = bVisible
        End If
    End Sub

End Class
