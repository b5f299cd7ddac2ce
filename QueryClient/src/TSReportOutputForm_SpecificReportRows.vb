' Report-specific adjustments for the report output form, chosen by the report ID in iReportJID.
' One routine sets alignment on particular grid columns, and another adds month-by-month subtotal
' rows over the selected period. Two further routines run the same three stored-procedure queries
' for a single day and total their JEndAmt columns. The 61406 routine writes those totals into the
' header text boxes, while the 61407 routine appends them as labelled rows to a report DataSet.
' All of them read shared form state: thisGrid, iJIDTemp, the period strings, the format strings
' and objSystemLogic.
Imports C1.Win.C1FlexGrid

Partial Public Class TSReportOutputForm
    Inherits ClientShare.UIBrowseForm

    '''''ÓÉÓÚ²»Í¬¿â´æµÄÊý×Ö×Ö¶ÎÊÇÓÐµÄ¾ÓÖÐÏÔÊ¾,ÓÐµÄ¾Å×ÊÏÔÊ¾,ÔÚ±¾´ÎÉÏÏß×öÓÐÒõÏó×Ö¶Î¶¨Î»,ÒÔºó¿ÉÒÔ¿¼ÂÇ·½°¸¸Ä»»Ò»ÏÂ
    Private Sub PChangSpecificColAlign()
        ' Each column is checked with Contains before it is aligned, so a missing column is
        ' skipped. Report IDs not listed here keep their existing alignment.
        Select Case iReportJID
            Case 62000
                If thisGrid.Cols.Contains("JCurrentTermAmt") Then
                    thisGrid.Cols("JCurrentTermAmt").TextAlign = TextAlignEnum.RightCenter
                End If
                If thisGrid.Cols.Contains("JAddUpAmt") Then
                    thisGrid.Cols("JAddUpAmt").TextAlign = TextAlignEnum.RightCenter
                End If
            Case 61851
                If thisGrid.Cols.Contains("JDeliveryPeriod") Then
                    thisGrid.Cols("JDeliveryPeriod").TextAlign = TextAlignEnum.RightCenter
                End If
            ' These two text columns are centred, unlike the right-aligned numeric columns above.
            Case 61764
                If thisGrid.Cols.Contains("JDCName") Then
                    thisGrid.Cols("JDCName").TextAlign = TextAlignEnum.CenterCenter
                End If
                If thisGrid.Cols.Contains("JEndDCName") Then
                    thisGrid.Cols("JEndDCName").TextAlign = TextAlignEnum.CenterCenter
                End If
        End Select
    End Sub


    '¼ÓÁ¬ÐøÔÂ·Ý
    Private Sub PAddAllMonthsRowSubSum()
        ' Both branches pass the period bounds as integers of the form year*100+month, so year
        ' 2010 with month 3 becomes 201003.
        Select Case iReportJID
            Case 61506, 61516, 61402, 61404, 61922, 61923
                oRowColumn.PAddAllMonthsRowSubSum(oReportDataSet, "JBillDate", (CInt(sJYear1) * 100 + CInt(sJMonth1)), (CInt(sJYear2) * 100 + CInt(sJMonth2)), sQtyFormat, sAmtFormat)
            Case 61703, 61704, 61601, 61602, 61519
                ' These reports take their bounds from full date strings, so sJBillDate1 and
                ' sJBillDate2 must parse with CDate in the current culture or a conversion error
                ' is raised.
                oRowColumn.PAddAllMonthsRowSubSum(oReportDataSet, "JBillDate", (Year(CDate(sJBillDate1)) * 100 + Month(CDate(sJBillDate1))), (Year(CDate(sJBillDate2)) * 100 + Month(CDate(sJBillDate2))), sQtyFormat, sAmtFormat)
        End Select
    End Sub

    Private Sub PSetReportTop61406()
        Dim objIncomeTDS As DataSet
        Dim objPayoutTDS As DataSet
        Dim objBalanceTDS As DataSet
        ' iJIDTemp(0) must render as an eight-digit yyyymmdd number; 20100305 becomes
        ' "2010-03-05". Fewer digits make Substring throw.
        Dim sysDateStr As String = iJIDTemp(0).ToString.Substring(0, 4) & "-" & iJIDTemp(0).ToString.Substring(4, 2) & "-" & iJIDTemp(0).ToString.Substring(6, 2)
        Dim sysEndDateStr As String = CDate(iJIDTemp(0).ToString.Substring(0, 4) & "-" & iJIDTemp(0).ToString.Substring(4, 2) & "-" & iJIDTemp(0).ToString.Substring(6, 2)).AddDays(1).ToShortDateString

        ' The same day is passed as both begin and end date, so each query covers one day for the
        ' department in iJIDTemp(1).
        Dim sIncomeSql As String = "CPayCollectAccGather @sDeptID='" & iJIDTemp(1) & "',@sReportID='61517',@sBeginDate='" & sysDateStr & "' ,@sEndDate='" & sysDateStr & "', @sFields='JFunctionID,JEndAmt',@sSelectCon=' where JFunctionID in (30700,30800) order by JFunctionID'"
        Dim sBalanceSql As String = "CBankAccGather @sDeptID='" & iJIDTemp(1) & "', @sBeginDate='" & sysDateStr & "',@sEndDate='" & sysDateStr & "'"
        ' AND binds tighter than OR, so this keeps every 30800 row plus only those 30700 rows with
        ' JPropertiesID = 1.
        Dim sPayoutSql As String = "CPayCollectAccGather @sDeptID='" & iJIDTemp(1) & "',@sReportID='61507',@sBeginDate='" & sysDateStr & "' ,@sEndDate='" & sysDateStr & "', @sFields='JFunctionID,JEndAmt',@sSelectCon='  where (JFunctionID=30800 or JFunctionID =30700 and JPropertiesID = 1) order by JFunctionID'"

        objIncomeTDS = ClientShare.UISupportForm.objClientData.PRunSelectCmd(sIncomeSql)
        objBalanceTDS = ClientShare.UISupportForm.objClientData.PRunSelectCmd(sBalanceSql)
        objPayoutTDS = ClientShare.UISupportForm.objClientData.PRunSelectCmd(sPayoutSql)
        ' The income query returns both function IDs, but only the 30700 rows are summed here. The
        ' payout and balance totals take every row.
        txtGathering.Text = Format(objSystemLogic.PGetGridSum(objIncomeTDS.Tables(0), "sum(JEndAmt)", "JFunctionID=30700"), sAmtFormat)
        txtPayment.Text = Format(objSystemLogic.PGetGridSum(objPayoutTDS.Tables(0), "sum(JEndAmt)", ""), sAmtFormat)
        txtBalance.Text = Format(objSystemLogic.PGetGridSum(objBalanceTDS.Tables(0), "sum(JEndAmt)", ""), sAmtFormat)
        ' The profit figure is recomputed from the formatted text, so sAmtFormat output must
        ' convert back with CDec. The formula is income minus payout plus balance, so 500 - 200 +
        ' 100 gives 400.
        txtPAL.Text = Format(CDec(txtGathering.Text) - CDec(txtPayment.Text) + CDec(txtBalance.Text), sAmtFormat)
    End Sub
    ''' <summary>
    ''' This routine builds the same three single-day queries as PSetReportTop61406, but its results
    ''' go into oReprotDS as rows instead of text boxes.
    ''' </summary>
    Private Sub PAddReoprtRowWith61407(ByRef oReprotDS As DataSet)
        Dim objIncomeTDS As DataSet
        Dim objPayoutTDS As DataSet
        Dim objBalanceTDS As DataSet
        Dim oRow4ItemAmt, oRow5ItemAmt, oRow6ItemAmt, oRow7ItemAmt As DataRow
        Dim sysDateStr As String = iJIDTemp(0).ToString.Substring(0, 4) & "-" & iJIDTemp(0).ToString.Substring(4, 2) & "-" & iJIDTemp(0).ToString.Substring(6, 2)
        Dim sysEndDateStr As String = CDate(iJIDTemp(0).ToString.Substring(0, 4) & "-" & iJIDTemp(0).ToString.Substring(4, 2) & "-" & iJIDTemp(0).ToString.Substring(6, 2)).AddDays(1).ToShortDateString

        Dim sIncomeSql As String = "CPayCollectAccGather @sDeptID='" & iJIDTemp(1) & "',@sReportID='61517',@sBeginDate='" & sysDateStr & "' ,@sEndDate='" & sysDateStr & "', @sFields='JFunctionID,JEndAmt',@sSelectCon=' where JFunctionID in (30700,30800) order by JFunctionID'"
        Dim sBalanceSql As String = "CBankAccGather @sDeptID='" & iJIDTemp(1) & "', @sBeginDate='" & sysDateStr & "',@sEndDate='" & sysDateStr & "'"
        Dim sPayoutSql As String = "CPayCollectAccGather @sDeptID='" & iJIDTemp(1) & "',@sReportID='61507',@sBeginDate='" & sysDateStr & "' ,@sEndDate='" & sysDateStr & "', @sFields='JFunctionID,JEndAmt',@sSelectCon='  where (JFunctionID=30800 or JFunctionID =30700 and JPropertiesID = 1) order by JFunctionID'"

        objIncomeTDS = ClientShare.UISupportForm.objClientData.PRunSelectCmd(sIncomeSql)
        objBalanceTDS = ClientShare.UISupportForm.objClientData.PRunSelectCmd(sBalanceSql)
        objPayoutTDS = ClientShare.UISupportForm.objClientData.PRunSelectCmd(sPayoutSql)


        ' Each PInsertRows call yields a new row of oReprotDS. Four rows are filled with a fixed
        ' JItemName label and a JItemAmt total.
        oRow4ItemAmt = objSystemLogic.PInsertRows(oReprotDS)
        oRow4ItemAmt.Item("JItemName") = "至本日累计应收款"
        oRow4ItemAmt.Item("JItemAmt") = objSystemLogic.PGetGridSum(objIncomeTDS.Tables(0), "sum(JEndAmt)", "JFunctionID=30700")

        oRow5ItemAmt = objSystemLogic.PInsertRows(oReprotDS)
        oRow5ItemAmt.Item("JItemName") = "至本日货币资金"
        oRow5ItemAmt.Item("JItemAmt") = objSystemLogic.PGetGridSum(objBalanceTDS.Tables(0), "sum(JEndAmt)", "")

        oRow6ItemAmt = objSystemLogic.PInsertRows(oReprotDS)
        oRow6ItemAmt.Item("JItemName") = "至本日累计应付款"
        oRow6ItemAmt.Item("JItemAmt") = objSystemLogic.PGetGridSum(objPayoutTDS.Tables(0), "sum(JEndAmt)", "")



        oRow7ItemAmt = objSystemLogic.PInsertRows(oReprotDS)
        oRow7ItemAmt.Item("JItemName") = "至本日累计损益"
        ' This applies the same receivable minus payable plus funds formula as txtPAL, but on
        ' unformatted values. It uses late-bound arithmetic because Item returns Object.
        oRow7ItemAmt.Item("JItemAmt") = oRow4ItemAmt.Item("JItemAmt") - oRow6ItemAmt.Item("JItemAmt") + oRow5ItemAmt.Item("JItemAmt")


    End Sub
End Class
