' Builds two report datasets for this form from SQL text run through objClientData.
' PGetSaleTaxCountReport works out, for each day of the requested month, a quota of POS bills and
' fills it in three passes. It then sums the amounts of the chosen bills and reshapes the result
' for report 61223 or 61224. PGetGeneralList assembles general ledger rows for an account: month
' totals, year-to-date totals and an opening balance, merged into one table. Both read form fields
' (sJYear1, sJMonth1, iJDeptID, iReportJID, selection conditions), so callers must set those
' first.
Imports ClientDataManage
Imports System.Math
Imports ClientDataManage.ClientData
Imports ClientDataManage.ClientPara
Imports System.Runtime.InteropServices

Partial Public Class TSReportOutputForm
    Inherits ClientShare.UIBrowseForm

#Region "销售税费 统计"
    Private Function PGetSaleTaxCountReport(ByVal sGroupFields As String) As DataSet
        Dim iBillQty As Integer
        Dim oRow As DataRow
        Dim JSourceDateFormat As DateTime
        Dim sBillIDStr, sUnWriteBillIDStr, sBillTableName As String
        Dim oUnWriteBillDS, oBillDS As DataSet
        Dim oTotalDS As New DataSet
        Dim sHeadWhere As String
        Dim sGoodsIDList As String
        sUnWriteBillIDStr = ""
        sGoodsIDList = ""
        sBillTableName = Nothing
        ' Aggregate appended to every per-day select below, so each grouped row carries the summed
        ' grid amount.
        Dim sAmtFields As String = "JGridAmt=sum(JGridAmt)"
        ' History rows for the current year, month and department mean the month's percentages are
        ' already stored; bCreatedReport records whether any exist.
        sSqlText = " select top 1 * from TSaleTaxHist where year(JDate) = " & iCurrentYear.ToString & " and month(JDate) =" & iCurrentMonth.ToString & " and JDeptID =" & iJDeptID.ToString
        oBillDS = objClientData.PRunSelectCmd(sSqlText)
        If oBillDS.Tables(0).Rows.Count > 0 Then bCreatedReport = True Else bCreatedReport = False
        ' Only an unstored current month takes percentages from the day-of-month setup table;
        ' every other month uses the percent kept in history. Quota example: 40 bills at
        ' JBillPercent 0.15 gives ceiling(6.0)=6, while 41 bills gives ceiling(6.15)=7.
        If iCurrentYear = CInt(sJYear1) And iCurrentMonth = CInt(sJMonth1) And Not bCreatedReport Then
            sSqlText = "select JDate=convert(char(10),VPosBill.JBillDate,120),JDay=day(VPosBill.JBillDate),JBillQty=" & _
                    "ceiling(count(*)*TSaleTaxSetup.JBillPercent),TSaleTaxSetup.JBillPercent" & _
                    " from TSaleTaxSetup" & _
                    " left outer join VPosBill" & _
                    " on TSaleTaxSetup.JDay=day(VPosBill.JBillDate)" & _
                    " where year(VPosBill.JBillDate) = " & CInt(sJYear1).ToString & _
                    " and month(VPosBill.JBillDate) = " & CInt(sJMonth1).ToString & _
                    " and JDeptID = " & iJDeptID.ToString & _
                    " and VPosBill.JSaleType=0 and TSaleTaxSetup.JDay <=" & System.DateTime.DaysInMonth(iCurrentYear, iCurrentMonth).ToString & _
                    " group by convert(char(10),VPosBill.JBillDate,120),day(VPosBill.JBillDate),TSaleTaxSetup.JBillPercent"
        Else
            ' Joins history to bills on the calendar date and the department, so each history day
            ' is paired with that day's bills.
            sSqlText = "select JDate=convert(char(10),TSaleTaxHist.JDate,120),JDay=day(TSaleTaxHist.JDate)," & _
                    " JBillQty=ceiling(count(*)*TSaleTaxHist.JBillPercent),TSaleTaxHist.JBillPercent" & _
                    " from TSaleTaxHist" & _
                    " left outer join VPosBill" & _
                    " on convert(char(10),TSaleTaxHist.JDate,120) =convert(char(10),VPosBill.JBillDate,120)" & _
                    " and TSaleTaxHist.JDeptID = VPosBill.JDeptID" & _
                    " where year(TSaleTaxHist.JDate) = " & CInt(sJYear1).ToString & _
                    " and month(TSaleTaxHist.JDate) = " & CInt(sJMonth1).ToString & _
                    "and VPosBill.JSaleType=0 and TSaleTaxHist.JDeptID = " & iJDeptID.ToString & _
                    " group by convert(char(10),TSaleTaxHist.JDate,120),day(TSaleTaxHist.JDate),TSaleTaxHist.JBillPercent"
        End If
        oSaleTaxSetupDS = objClientData.PRunSelectCmd(sSqlText)

        ' First day of the requested month; stock bills from one month earlier onward are read,
        ' within every department that shares this department's JIndieDeptID.
        JSourceDateFormat = CDate(oDateFormat.PGetDate(CInt(sJYear1), CInt(sJMonth1), 1, ""))
        sHeadWhere = "where JBillDate >= '" & (JSourceDateFormat.AddMonths(-1)).ToString & "' and JDeptID in (select JDeptID from VDeptRelation where JIndieDeptID=(select JIndieDeptID from VDeptRelation where JDeptID=" & (iJDeptID).ToString & ")) and JBillType=1101 and JGridType = 3002 and JUseID>=0"
        sSqlText = "select JID from TStockIOBill " & sHeadWhere
        oUnWriteBillDS = objClientData.PRunSelectCmd(sSqlText)
        ' IDs are built with a leading comma that Mid strips, giving "a,b,c"; an empty result
        ' skips the goods lookup.
        For Each oRow In oUnWriteBillDS.Tables(0).Rows
            sUnWriteBillIDStr = sUnWriteBillIDStr & "," & oRow("JID")
        Next
        If sUnWriteBillIDStr.Length > 0 Then
            sUnWriteBillIDStr = Mid(sUnWriteBillIDStr, 2)
            sHeadWhere = "where JBillID in (" & sUnWriteBillIDStr & ")"
            ' Distinct goods on those stock bills; if the list stays empty, the second fill pass
            ' is skipped.
            sSqlText = "select distinct JGoodsID from TStockIOGrid " & sHeadWhere
            oUnWriteBillDS = objClientData.PRunSelectCmd(sSqlText)
            For Each oRow In oUnWriteBillDS.Tables(0).Rows
                sGoodsIDList = sGoodsIDList & "," & oRow("JGoodsID")
            Next
            If sGoodsIDList.Length > 0 Then sGoodsIDList = Mid(sGoodsIDList, 2)
        End If

        For Each oRow0 As DataRow In oSaleTaxSetupDS.Tables(0).Rows
            ' Seeding with "0" keeps the IN and NOT IN lists valid even before any bill is chosen.
            sBillIDStr = "0"
            JSourceDateFormat = CDate(oRow0.Item("JDate"))
            ' Months compare as yyyymm numbers, e.g. May 2023 is 202305. Earlier months read the
            ' history bill list and the current month reads the current one.
            If (JSourceDateFormat.Year * 100 + JSourceDateFormat.Month) < (ClientPara.iCurYear * 100 + ClientPara.iCurMonth) Then
                sBillTableName = "VPosBillListHist"
            ElseIf (JSourceDateFormat.Year * 100 + JSourceDateFormat.Month) = (ClientPara.iCurYear * 100 + ClientPara.iCurMonth) Then
                sBillTableName = "VCurPosBillList"
            End If
            ' Remaining quota for this day; each pass subtracts the rows it actually got.
            iBillQty = CInt(oRow0.Item("JBillQty"))
            If iBillQty > 0 Then
                ' First pass: grid type 3002 bills of the day, lowest JBillAmt first, from the
                ' date up to the next day.
                oBillDS = objClientData.PSelectByFields("VPosBill", " top " & (iBillQty).ToString & " JID ", " where (JBillDate between '" & JSourceDateFormat.ToString & "' and '" & (JSourceDateFormat.AddDays(1)).ToString & "') and JDeptID = " & (iJDeptID).ToString & " and JGridType = 3002 and JSaleType=0 order by JBillAmt")
                For Each oRow In oBillDS.Tables(0).Rows
                    sBillIDStr = sBillIDStr & "," & oRow("JID")
                Next
                iBillQty = iBillQty - oBillDS.Tables(0).Rows.Count
            End If
            ' Second pass: distinct 3001 bills not yet chosen that contain goods from the stock
            ' bills found above.
            If iBillQty > 0 And sGoodsIDList.Length > 0 Then
                sSqlText = "select distinct top " & iBillQty.ToString & " JID from " & sBillTableName & " where (JBillDate between '" & JSourceDateFormat.ToString & "' and '" & (JSourceDateFormat.AddDays(1)).ToString & "')" & " and JID not in (" & sBillIDStr & ")" & " and JDeptID = " & (iJDeptID).ToString & " and JGridType = 3001 and JGoodsID in (" & sGoodsIDList & ")"
                oBillDS = objClientData.PRunSelectCmd(sSqlText)
                For Each oRow In oBillDS.Tables(0).Rows
                    sBillIDStr = sBillIDStr & "," & oRow("JID")
                Next
                iBillQty = iBillQty - oBillDS.Tables(0).Rows.Count
            End If
            ' Last pass: any other 3001 bills of the day not yet chosen, until the quota is met or
            ' the day runs out.
            If iBillQty > 0 Then
                sSqlText = "select distinct top " & iBillQty.ToString & " JID from " & sBillTableName & " where (JBillDate between '" & JSourceDateFormat.ToString & "' and '" & (JSourceDateFormat.AddDays(1)).ToString & "')" & " and JID not in (" & sBillIDStr.ToString & ")" & " and JDeptID = " & iJDeptID.ToString & " and JGridType = 3001"
                oBillDS = objClientData.PRunSelectCmd(sSqlText)
                For Each oRow In oBillDS.Tables(0).Rows
                    sBillIDStr = sBillIDStr & "," & oRow("JID")
                Next
                iBillQty = iBillQty - oBillDS.Tables(0).Rows.Count
            End If
            ' The text "JBillDate =" is removed from the group fields so an aliased select
            ' expression can also serve as a GROUP BY expression.
            sSqlText = "select " & sGroupFields & "," & sAmtFields & " from " & sBillTableName & " where JID in (" & sBillIDStr & ") group by " & Replace(sGroupFields, "JBillDate =", "")
            oBillDS = objClientData.PRunSelectCmd(sSqlText)
            ' Merge appends each day's grouped rows into one table across the loop.
            oTotalDS.Merge(oBillDS)
        Next
        ' With no days processed there are no tables, so a zero-row select supplies the column
        ' layout the report expects.
        If oTotalDS.Tables.Count = 0 Then
            Select Case iReportJID
                Case 61223
                    sSqlText = "select top 0 JBillDate,JGridAmt from VPosBillListHist "
                Case 61224
                    sSqlText = "select top 0 JBillDate,JMachineID,JBillCode,JGoodsCode,JGoodsName,JModel,JUnit,JGridAmt from VPosBillListHist"
            End Select
            oTotalDS = objClientData.PRunSelectCmd(sSqlText)
        Else
            oBillDS = New DataSet
            Select Case iReportJID
                Case 61223
                    ' Report 61223 regroups the merged rows by bill date with JGridAmt as the
                    ' value column and JTaxRate passed along.
                    oBillDS.Merge(oRowColumn.PGroupByDataTable2(oTotalDS.Tables(0), "JBillDate", "JGridAmt", "", "JGridAmt", "JTaxRate"))
                Case 61224
                    If bIsTransfer Then
                        ' When transferred from another view, rows are limited to the chosen bill
                        ' date; single quotes are doubled for the SQL literal.
                        sVSelectCondition = "JBillDate = '" & Replace(sJBillDate1, "'", "''") & "'"
                    Else
                        sVSelectCondition = ""
                    End If
                    oBillDS.Merge(oRowColumn.PGroupByDataTable2(oTotalDS.Tables(0), "JBillDate,JMachineID,JBillCode,JGoodsCode,JGoodsName,JModel,JUnit", "JGridAmt", sVSelectCondition, "JGridAmt", "JTaxRate"))
            End Select
            ' The regrouped set replaces the raw merge as the return value.
            oTotalDS = oBillDS
        End If

        Return oTotalDS

    End Function
#End Region
    ''' <summary>
    ''' Returns one dataset whose table holds the month-total rows, year-to-date rows and
    ''' opening-balance rows for the selected account and period.
    ''' </summary>
    Private Function PGetGeneralList() As DataSet
        Dim oDs2, oDs1, oDs As DataSet
        Dim sFields, sWhere, sGroup As String
        Dim sColumnAdd1, sColumnAdd2, sColumnAddO1, sColumnAddO2, sUserConfigDDescription, sColumnAddE1, sColumnAddE2, sColumnAddN1 As String
        Dim sVFrom, sOpenFrom, sUserConfigDValue, sUserConfigDescription, sMemo As String
        sColumnAdd1 = String.Empty : sColumnAdd2 = String.Empty : sColumnAddO1 = String.Empty
        sColumnAddO2 = String.Empty : sColumnAddE1 = String.Empty : sColumnAddE2 = String.Empty
        sColumnAddN1 = String.Empty
        ' Period bounds as yyyymm, e.g. March 2024 gives 202403.
        iFirstYM = CInt(sJYear1) * 100 + CInt(sJMonth1)
        iLastYM = CInt(sJYear2) * 100 + CInt(sJMonth2)
        ' Both calls use the department, account class and account; sSeleID is appended as a
        ' filter to each subquery below.
        sSeleID = PGetAccCon(iMyDeptID, iAccClassID, iAccID, 3)
        PGetGeneralLedgerCon(iFirstYM, iLastYM, iDeptType, iJDeptID, iAccClassID, iAccID)
        ' Report 61753 adds quantity columns to every row kind, so all merged rows keep the same
        ' columns.
        If iReportJID = 61753 Then
            sColumnAdd1 = ",JDebitQty,JCreditQty,JEndQty"
            sColumnAdd2 = ",JDebitQty=sum(JDebitQty),JCreditQty=sum(JCreditQty),JEndQty=abs(sum(JEndQty)),JDCEndQty=sum(JEndQty)"
            sColumnAddO1 = ",JYearDebitQty,JYearCreditQty"
            sColumnAddO2 = ",JDebitQty=sum(JYearDebitQty),JCreditQty=sum(JYearCreditQty)"
            sColumnAddE2 = ",JEndQty=abs(sum(JOpenQty)),JDCEndQty=sum(JOpenQty)"
            sColumnAddE1 = ",JOpenQty"
            sColumnAddN1 = ",JEndQty=0.0,JDCEndQty=0.0"
        End If

        ' JYear becomes a sortable key: month totals end in 50, year-to-date rows in 60 and
        ' opening rows are yyyy0000. For 2024 month 3 that gives 20240350, 20240360 and 20240000.
        ' JMonth is zero-padded, so 3 becomes "03".
        sFields = "JAccID,JYear=JYear*10000+JMonth*100+50,JMonth=replicate('0',2-len(JMonth))+cast(JMonth as varchar(2)),JDebitAmt,JCreditAmt,JDCID,JDCName,JEndAmt " & sColumnAdd1
        sGroup = "JAccID,JYear=JYear*10000+JMonth*100+60,JMonth=replicate('0',2-len(JMonth))+cast(JMonth as varchar(2)),JYearDebitAmt,JYearCreditAmt " & sColumnAddO1
        sUserConfigDDescription = "JAccID,JYear=JYear*10000,JDCID,JDCName,JOpenAmt " & sColumnAddE1
        ' A range starting in the current month reads the current balance view. A range wholly
        ' before it reads history, and anything else reads the gather view. Without
        ' bIncludeNoMarkBill the marked-only variant is used.
        If iFirstYM = iCurrentYear * 100 + iCurrentMonth Then
            If bIncludeNoMarkBill Then
                sVFrom = "VCurAccountBalance"
            Else
                sVFrom = "VCurMarkAccountBalance"
            End If
        ElseIf iLastYM < iCurrentYear * 100 + iCurrentMonth Then
            sVFrom = "VAccountBalanceHist"
        Else
            If bIncludeNoMarkBill Then
                sVFrom = "VAccountBalanceGather"
            Else
                sVFrom = "VMarkAccountBalanceGather"
            End If
        End If
        ' All three subqueries read the same view; the opening one uses sOpenSelectCondition while
        ' the others use sVSelectCondition.
        sOpenFrom = "(select " & sUserConfigDDescription & " from " & sVFrom & sOpenSelectCondition & sSeleID & ") as TmpAccountBalance"
        sUserConfigDValue = "(select " & sGroup & " from " & sVFrom & sVSelectCondition & sSeleID & ") as TmpAccountBalancer"
        sVFrom = "(select " & sFields & " from " & sVFrom & sVSelectCondition & sSeleID & ") as TmpAccountBalancer"
        ' A January start labels the opening row as carried forward from last year; any other
        ' month labels it as the opening balance.
        If CInt(sJMonth1) = 1 Then sMemo = "上年结转" Else sMemo = "期初余额"

        ' JEndAmt is the absolute value of the signed sum, and JDCEndAmt keeps the sign so the
        ' debit or credit side can still be told.
        sUserConfigDescription = " JAccID,JYear,JMonth,JDay='',JBillCode='',JMemo='本月合计',JDebitAmt=sum(JDebitAmt),JCreditAmt=sum(JCreditAmt),JDCID,JDCName,JEndAmt=abs(sum(JEndAmt)),JDCEndAmt=sum(JEndAmt) " & sColumnAdd2
        oDs1 = objClientData.PSelectByFields(sVFrom, sUserConfigDescription, " group by JAccID,JYear,JMonth,JDCID,JDCName")
        sUserConfigDescription = " JAccID,JYear,JMonth,JMemo='本年累计',JDebitAmt=sum(JYearDebitAmt),JCreditAmt=sum(JYearCreditAmt) " & sColumnAddO2
        oDs2 = objClientData.PSelectByFields(sUserConfigDValue, sUserConfigDescription, " group by JAccID,JYear,JMonth")
        ' Matching table names make Merge append rows into the same table instead of adding a
        ' second one.
        oDs2.Tables(0).TableName = oDs1.Tables(0).TableName
        oDs1.Merge(oDs2)

        sUserConfigDescription = " JAccID,JYear,JMemo='" & sMemo & "',JDCID,JDCName,JEndAmt=abs(sum(JOpenAmt)),JDCEndAmt=sum(JOpenAmt) " & sColumnAddE2
        oDs = objClientData.PSelectByFields(sOpenFrom, sUserConfigDescription, " group by JAccID,JYear,JDCID,JDCName")
        ' With no opening rows, a zero-balance opening row is built from the account's earliest
        ' period in the gather view for this department.
        If oDs.Tables(0).Rows.Count = 0 Then
            sWhere = ""
            sGroup = ""
            ' sGroup is reused here as an extra filter on the auxiliary dimension the ledger was
            ' opened from, checked in this order.
            If bAccPersonDoubleClick Then
                If sPersonID IsNot DBNull.Value Then
                    sGroup = " and JAuxPersonID= '" & Replace(sPersonID, "'", "''") & "'"
                End If
            ElseIf bAccInnerClientDoubleClick Then
                If iJInnerSupClient > 0 Then
                    sGroup = " and JAux2= " & CStr(iJInnerSupClient)
                End If
            ElseIf bAccInnerSupplyDoubleClick Then
                If iJInnerSupClient > 0 Then
                    sGroup = " and JAux2= " & CStr(iJInnerSupClient)
                End If
            ElseIf bAccItemDoubleClick Then
                If iJItemID > 0 Then
                    sGroup = " and JAux1= " & CStr(iJItemID)
                End If
            ElseIf bAccDeptDoubleClick Then
                If iJDeptID > 0 Then
                    sGroup = " and JAuxDeptID= " & CStr(iJDeptID)
                End If
            ElseIf bAccSupClientDC Then
                ' sClientID must be numeric text, because CDbl throws on anything else.
                If CDbl(sClientID) > 0 Then
                    sGroup = " and JAuxSupClientID= '" & Replace(sClientID, "'", "''") & "'"
                End If
            End If
            oDs = objClientData.PSelectByFields("VAccountBalanceGather", " JYear=JYear*10000,JMemo='期初余额',JDCID,JDCName,JEndAmt=0.0,JDCEndAmt=0.0" & sColumnAddN1, " Where JDeptID =" & CStr(iJDeptID) & " and JAccID =" & CStr(iAccID) & " and JYear*100+jmonth=(Select min(JYear*100+jmonth) from VAccountBalanceGather Where JDeptID =" & CStr(iJDeptID) & " and JAccID =" & CStr(iAccID) & ")" & sWhere & sGroup)
        End If
        ' Opening rows join the same table as the monthly and year-to-date rows before the merged
        ' set is returned.
        oDs.Tables(0).TableName = oDs1.Tables(0).TableName
        oDs1.Merge(oDs)
        Return oDs1
    End Function

End Class
