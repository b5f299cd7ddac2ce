' Builds the general-ledger report data for the output form. PGetGeneralLedger runs three grouped
' queries over balance views: monthly totals, year-to-date totals and opening balances. It merges
' them into one table, keeps only accounts inside the level range and sorts by account code. For
' the multi-column layout, PGetGeneralLedgerByMutilCol fetches gathered balances for the starting
' period, and PInitobjGeneralDS turns them into a table with one opening row. PAddAccMutilCol then
' adds one amount column per account in objAccDS and inserts subtotal rows. JYear doubles as a
' sort key throughout: yyyy0000 for opening rows, yyyymm50 for month totals and yyyymm60 for
' year-to-date rows.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart
Imports ClientShare

Partial Public Class TSReportOutputForm
    Inherits ClientShare.UIBrowseForm

    Private Function PGetGeneralLedger() As DataSet
        Dim objGeneralDS As DataSet = Nothing
        Try
            Dim objRet As DataSet
            ' Periods are encoded as year*100+month, so 2024 and 3 give 202403. This integer form
            ' lets the view choice below compare periods with plain = and <.
            iFirstYM = CInt(sJYear1) * 100 + CInt(sJMonth1)
            iLastYM = CInt(sJYear2) * 100 + CInt(sJMonth2)
            PGetGeneralLedgerCon(iFirstYM, iLastYM, iDeptType, iJDeptID, iAccClassID, iAccID)

            Dim sFields1, sFields2, sFields2r, sFields3 As String
            Dim sSelectFields2, sSelectFields2r, sSelectFields3r As String
            sFields1 = String.Empty
            sFields2 = String.Empty
            sFields2r = String.Empty
            sFields3 = String.Empty
            sSelectFields2 = String.Empty
            sSelectFields2r = String.Empty
            sSelectFields3r = String.Empty

            ' Only when iReportJID is 61753 are quantity columns appended. The strings line up
            ' with the amount columns of the monthly, year-to-date and opening queries.
            ' sSelectFields3r supplies zero quantities for the fallback opening row.
            If iReportJID = 61753 Then
                sFields1 = ",JDebitQty,JCreditQty,JEndQty"
                sFields2 = ",JYearDebitQty,JYearCreditQty"
                sFields2r = ",JOpenQty"

                sFields3 = ",JDebitQty=sum(JDebitQty),JCreditQty=sum(JCreditQty),JEndQty=abs(sum(JEndQty)),JDCEndQty=sum(JEndQty)"

                sSelectFields2 = ",JDebitQty=sum(JYearDebitQty),JCreditQty=sum(JYearCreditQty)"
                sSelectFields2r = ",JEndQty=abs(sum(JOpenQty)),JDCEndQty=sum(JOpenQty)"

                sSelectFields3r = ",JEndQty=0.0,JDCEndQty=0.0"
            End If
            ' JYear becomes a sortable key: year 2024, month 3 gives 20240350, placing month
            ' totals after that month's other keys. JMonth is left-padded to two characters, so 3
            ' becomes '03'.
            Dim sSelectFields1 As String = "JAccID,JAccCode,JAccName,JParentID,JYear=JYear*10000+JMonth*100+50," _
                                    & "JMonth=replicate('0',2-len(JMonth))+cast(JMonth as varchar(2))," _
                                    & "JDebitAmt,JCreditAmt,JDCID,JDCName,JEndAmt " & sFields1

            Dim sSelectFields2u As String = "JAccID,JAccCode,JAccName,JParentID,JYear=JYear*10000+JMonth*100+60," _
                                    & "JMonth=replicate('0',2-len(JMonth))+cast(JMonth as varchar(2))," _
                                    & "JYearDebitAmt,JYearCreditAmt " & sFields2
            ' Opening rows get JYear*10000, for example 20240000, so they sort ahead of every
            ' month of that year.
            Dim sSelectFields3 As String = " JAccID,JAccCode,JAccName,JParentID,JYear=JYear*10000," _
                                    & "JDCID,JDCName,JOpenAmt " & sFields2r
            Dim sTables1 As String
            ' The source view depends on the period. A range starting at the current period uses
            ' the current-balance views. A range ending before the current period uses history.
            ' Anything else uses the gather views. The marked/unmarked variant follows
            ' bIncludeNoMarkBill.
            If iFirstYM = iCurrentYear * 100 + iCurrentMonth Then
                If bIncludeNoMarkBill Then
                    sTables1 = "VCurAccountBalance"
                Else
                    sTables1 = "VCurMarkAccountBalance"
                End If
            ElseIf iLastYM < iCurrentYear * 100 + iCurrentMonth Then
                sTables1 = "VAccountBalanceHist"
            Else
                If bIncludeNoMarkBill Then
                    sTables1 = "VAccountBalanceGather"
                Else
                    sTables1 = "VMarkAccountBalanceGather"
                End If
            End If

            ' Accounts with JDeptID 0 are always kept alongside the chosen department; with
            ' iJDeptID 0 no department filter is applied.
            Dim ConJDeptID As String = ""
            If iJDeptID <> 0 Then
                ConJDeptID = " where JDeptID in (0," & iJDeptID.ToString & ")"
            End If
            objTemDs = objClientData.PRunSelectCmd("SELECT * FROM VAccount" & ConJDeptID)

            ' Each inner select is wrapped as a derived table, so the outer PSelectByFields calls
            ' can group and sum over it.
            Dim sTableName2 As String = "(select " & sSelectFields3 & " from " & sTables1 & sOpenSelectCondition & ") as TmpAccountBalance"
            Dim sTableName1p As String = "(select " & sSelectFields2u & " from " & sTables1 & sVSelectCondition & ") as TmpAccountBalancer"
            Dim sTableName1 As String = "(select " & sSelectFields1 & " from " & sTables1 & sVSelectCondition & ") as TmpAccountBalancer"
            Dim sFields0, sFields04 As String
            ' The opening row's memo uses the carried-forward label when the range starts in
            ' January and the opening-balance label otherwise.
            If CInt(sJMonth1) = 1 Then
                sFields04 = "上年结转"
            Else
                sFields04 = "期初余额"
            End If
            ' Month-total rows are grouped per account, period and direction. JEndAmt is the
            ' absolute sum for display, while JDCEndAmt keeps the signed sum so direction is not
            ' lost.
            sSelectFields1 = " JAccID,JAccCode,JAccName,JParentID,JYear,JMonth,JDay='',JBillCode='',JMemo='本月合计',JDebitAmt=sum(JDebitAmt)," _
                        & "JCreditAmt=sum(JCreditAmt),JDCID,JDCName," _
                        & "JEndAmt=abs(sum(JEndAmt)),JDCEndAmt=sum(JEndAmt) " & sFields3
            sFields0 = " group by JYear,JMonth,JDCID,JDCName,JAccCode,JAccName,JParentID,JAccID "
            objRet = objClientData.PSelectByFields(sTableName1, sSelectFields1, sFields0)
            ' Year-to-date rows omit JDCID/JDCName from the grouping because the year debit and
            ' credit columns carry no direction.
            sSelectFields1 = "JAccID,JAccCode,JAccName,JParentID, JYear,JMonth,JMemo='本年累计',JDebitAmt=sum(JYearDebitAmt)" _
                           & ",JCreditAmt=sum(JYearCreditAmt) " & sSelectFields2

            sFields0 = " group by JYear,JMonth,JAccCode,JAccName,JParentID,JAccID "

            Dim objRet3 As DataSet
            objRet3 = objClientData.PSelectByFields(sTableName1p, sSelectFields1, sFields0)
            ' Giving the second result the first table's name makes Merge append its rows into
            ' that same table instead of adding a second table.
            objRet3.Tables(0).TableName = objRet.Tables(0).TableName
            objRet.Merge(objRet3)

            sSelectFields1 = "JAccID,JAccCode,JAccName,JParentID, JYear,JMemo='" & sFields04 & "',JDCID,JDCName," _
                              & "JEndAmt=abs(sum(JOpenAmt)),JDCEndAmt=sum(JOpenAmt) " & sSelectFields2r
            sFields0 = " group by JYear,JDCID,JDCName,JAccCode,JAccName,JParentID,JAccID "
            Dim objRet2 As DataSet
            objRet2 = objClientData.PSelectByFields(sTableName2, sSelectFields1, sFields0)
            ' When no opening balance exists for the range, one zero-amount opening row is built
            ' per account instead. It comes from the earliest period of VAccountBalanceGather for
            ' this department and account.
            If objRet2.Tables(0).Rows.Count = 0 Then
                Dim Con3 As String = ""
                Dim Con4 As String = ""
                ' Only the first flag that is set adds an auxiliary filter, so the order of these
                ' ElseIf branches decides which one applies. A zero or negative ID adds nothing.
                If bAccPersonDoubleClick Then
                    If sPersonID IsNot System.DBNull.Value Then
                        Con3 = " and JAuxPersonID= " & sPersonID
                    End If
                ElseIf bAccInnerClientDoubleClick Then
                    If iJInnerSupClient > 0 Then
                        Con3 = " and JAux2= " & iJInnerSupClient
                    End If
                ElseIf bAccInnerSupplyDoubleClick Then
                    If iJInnerSupClient > 0 Then
                        Con3 = " and JAux2= " & iJInnerSupClient
                    End If
                ElseIf bAccItemDoubleClick Then
                    If iJItemID > 0 Then
                        Con3 = " and JAux1= " & iJItemID
                    End If
                ElseIf bAccDeptDoubleClick Then
                    If iJDeptID > 0 Then
                        Con3 = " and JAuxDeptID= " & iJDeptID
                    End If
                ElseIf bAccSupClientDC Then
                    If CDbl(sClientID) > 0 Then
                        Con3 = " and JAuxSupClientID= " & sClientID
                    End If
                End If
                objRet2 = objClientData.PSelectByFields("VAccountBalanceGather", " JAccID,JAccCode,JAccName,JParentID," _
                                                        & "JYear=JYear*10000,JMemo='期初余额',JDCID,JDCName,JEndAmt=0.0,JDCEndAmt=0.0" & sSelectFields3r,
                                                        " Where JDeptID =" & iJDeptID & " and JAccID =" & iAccID & " and JYear*100+jmonth=(Select min(JYear*100+jmonth) from VAccountBalanceGather Where JDeptID =" & iJDeptID & " and JAccID =" & iAccID & ")" & Con4 & Con3)
            End If

            objRet2.Tables(0).TableName = objRet.Tables(0).TableName
            objRet.Merge(objRet2)

            ' Clone copies only the schema, so objGeneralDS starts empty and receives just the
            ' rows selected below.
            objGeneralDS = objRet.Clone
            ' Characters after the fourth hold the month, so 202403 yields "03", passed on as 3.
            Dim startJYM As String = iFirstYM.ToString.Substring(4)
            Dim endJYM As String = iLastYM.ToString.Substring(4)
            ' PParentAccount is called once per account in VAccount with the merged rows, the
            ' month bounds and the opening-balance rows.
            For Each objAccRow As DataRow In objTemDs.Tables(0).Rows
                PParentAccount(objTemDs.Tables(0), CInt(objAccRow("JID")), objRet, CInt(startJYM), CInt(endJYM), objRet2)
            Next
            Dim objAccDs1 As DataSet
            objAccDs1 = objClientData.PRunSelectCmd("SELECT * FROM VAccount" & ConJDeptID & sConditionJAccID)
            Dim sAccIDOB1 As String = ""
            For Each objAccRow2 As DataRow In objAccDs1.Tables(0).Rows
                ' Each account contributes the IDs returned for the iMinLevel to iMaxLevel range.
                ' These are joined with a leading comma that is stripped below, for example ",5,7"
                ' becomes "5,7".
                Dim sID As String = oTreeRelation.PGetAccIDbyLevel(objAccDs1.Tables(0), CInt(objAccRow2("JID")), iMinLevel, iMaxLevel)
                If sID.Length > 0 Then sAccIDOB1 = sAccIDOB1 & "," & sID
            Next
            If sAccIDOB1.Length > 0 Then sAccIDOB1 = sAccIDOB1.Substring(1)
            ' With no qualifying accounts, the Select is skipped and the report stays empty.
            If sAccIDOB1 <> "" Then
                Dim rsf As DataRow()
                rsf = objRet.Tables(0).Select("JAccID in (" & sAccIDOB1 & ")")
                objGeneralDS.Merge(rsf)
            End If
            ' The table's rows are reordered by account code. Sorted rows go into a copy, then the
            ' original is cleared and refilled from the copy in the same order.
            Dim m As DataSet = objGeneralDS.Clone
            m.Merge(objGeneralDS.Tables(0).Select("", "JAccCode"))
            objGeneralDS.Clear()
            objGeneralDS.Merge(m.Tables(0).Select("", "JAccCode"))
        Catch err As Exception
            MessageBox.Show(err.ToString)
        End Try
        Return objGeneralDS
    End Function
    ''' <summary>
    ''' Creates the schema for the multi-column ledger and seeds it with an opening row. The row is
    ''' added only when the gathered balances are non-empty; otherwise the returned table has
    ''' columns but no rows.
    ''' </summary>
    Private Function PInitobjGeneralDS(ByVal objAccountGatherDS As DataSet) As DataSet

        Dim objReturnDataSet As New DataSet
        '按明细账组织
        objReturnDataSet.Tables.Add(New DataTable)
        objReturnDataSet.Tables(0).Columns.Add(New DataColumn("JYear", GetType(Int32)))
        objReturnDataSet.Tables(0).Columns.Add(New DataColumn("JMonth", GetType(String)))
        objReturnDataSet.Tables(0).Columns.Add(New DataColumn("JDay", GetType(String)))
        objReturnDataSet.Tables(0).Columns.Add(New DataColumn("JBillCode", GetType(String)))
        objReturnDataSet.Tables(0).Columns.Add(New DataColumn("JMemo", GetType(String)))
        objReturnDataSet.Tables(0).Columns.Add(New DataColumn("JDebitAmt", GetType(Decimal)))
        objReturnDataSet.Tables(0).Columns.Add(New DataColumn("JCreditAmt", GetType(Decimal)))
        objReturnDataSet.Tables(0).Columns.Add(New DataColumn("JDCID", GetType(Int32)))
        objReturnDataSet.Tables(0).Columns.Add(New DataColumn("JDCName", GetType(String)))
        objReturnDataSet.Tables(0).Columns.Add(New DataColumn("JEndAmt", GetType(Decimal)))
        objReturnDataSet.Tables(0).Columns.Add(New DataColumn("JDCEndAmt", GetType(Decimal)))


        '增加期初余额
        If objAccountGatherDS.Tables(0).Rows.Count > 0 Then
            Dim objOpenRow As DataRow = objReturnDataSet.Tables(0).NewRow()
            ' JYear of the first gathered row times 10000 gives the opening key, for example 2024
            ' gives 20240000.
            objOpenRow("JYear") = objAccountGatherDS.Tables(0).Rows(0)("JYear") * 10000
            objOpenRow("JMemo") = "期初余额"
            objOpenRow("JDCID") = iAccMutilColIDID
            ' iAccMutilColIDID 1 labels the opening balance as debit; any other value labels it
            ' credit.
            objOpenRow("JDCName") = IIf(iAccMutilColIDID = 1, "借", "贷")
            ' The opening amount is the total of JOpenAmt over all gathered rows, copied unchanged
            ' into JDCEndAmt.
            objOpenRow("JEndAmt") = objAccountGatherDS.Tables(0).Compute("sum(JOpenAmt)", "")
            objOpenRow("JDCEndAmt") = objOpenRow("JEndAmt")
            objReturnDataSet.Tables(0).Rows.Add(objOpenRow)
        End If

        Return objReturnDataSet

    End Function
    ''' <summary>
    ''' Builds an SQL fragment limiting JAccID to the accounts in objAccDS. The leading 0 keeps the
    ''' list valid when objAccDS is empty, giving " and JAccID in (0) ". The trailing comma is
    ''' trimmed by the Substring.
    ''' </summary>
    Private Function PGetMyAccConByMutilCol() As String
        Dim sAccID As String = " and JAccID in (0,"
        For Each objAccRow As DataRow In objAccDS.Tables(0).Rows
            sAccID = sAccID & objAccRow("JAccID") & ","
        Next
        sAccID = sAccID.Substring(0, sAccID.Length - 1) & ") "
        Return sAccID
    End Function
    Private Function PGetGeneralLedgerByMutilCol() As DataSet


        Dim sNoMakerBill As String = ""
        If Not bIncludeNoMarkBill Then
            ' Excluding unmarked bills means only rows with a positive JMakerID are gathered.
            sNoMakerBill = " and JMakerID > 0"
        End If

        Dim objMinDateDS As DataSet
        ' The earliest year-month across history and current tables becomes the starting period.
        ' If neither has rows, the current period is used.
        objMinDateDS = objClientData.PRunSelectCmd("select top 1 JYear*100+JMonth   from(select  JYear,JMonth from TAccountAccHist " & _
                                                " union all select  JYear,JMonth from TAccountAcc ) as a order by JYear*100+JMonth ")

        Dim iTempYM As Integer
        If objMinDateDS.Tables(0).Rows.Count > 0 Then
            iTempYM = objMinDateDS.Tables(0).Rows(0)(0)
        Else
            iTempYM = iCurrentYear * 100 + iCurrentMonth
        End If
        ' The start is never earlier than the requested first period, so iTempYM is the later of
        ' the two.
        If iTempYM < iFirstYM Then iTempYM = iFirstYM
        sJYear1 = Microsoft.VisualBasic.Strings.Left(iTempYM, 4)
        Dim sCondition1 As String = sMyAccConByMutilCol

        Dim objAccountGatherDS As DataSet
        ' The year is the part of iTempYM before its last two digits and the month is its last two
        ' digits. For example, 202403 gives year 2024 and month 3, passed together with the
        ' department filter and sMyAccConByMutilCol.
        objAccountGatherDS = objClientData.PRunSelectCmd("exec CAccAccountGather  'where jyear=" & CInt(iTempYM.ToString.Substring(0, iFirstYM.ToString.Length - 2)) & " and jmonth=" & CInt(Microsoft.VisualBasic.Strings.Right(iTempYM, 2)) & " and VGather.jdeptid=" & iJDeptID & sCondition1 & "','" & sNoMakerBill & "'")
        Return PInitobjGeneralDS(objAccountGatherDS)
    End Function
    ''' <summary>
    ''' Adds one decimal column per account in objAccDS and inserts month-total and year-to-date
    ''' rows after each month. Every row's JAccID must match one of these accounts, because its
    ''' value is written into the column built from that ID.
    ''' </summary>
    Private Sub PAddAccMutilCol(ByVal oListDataSet As DataSet)
        For Each objAccRow As DataRow In objAccDS.Tables(0).Rows
            oListDataSet.Tables(0).Columns.Add(New DataColumn("JAccMutilCol_" & objAccRow("JAccID") & "Amt", GetType(Decimal)))
        Next
        Dim htTemppTotal As New Hashtable
        Dim htTotal As New Hashtable
        ' htTotal holds the current month's totals and is reset after each monthly subtotal.
        ' htTemppTotal is reset when the year changes, so it accumulates from the year's first row.
        For Each oColumn As DataColumn In oListDataSet.Tables(0).Columns
            If oColumn.ColumnName = "JDebitAmt" OrElse oColumn.ColumnName = "JCreditAmt" OrElse oColumn.ColumnName Like "JAccMutilCol_*Amt" Then
                htTemppTotal.Add(oColumn.ColumnName, 0.0)
                htTotal.Add(oColumn.ColumnName, 0.0)
            End If
        Next
        Dim objRow As DataRow, objSubRow As DataRow
        Dim sColName As String = String.Empty
        ' sColName lists every summed column with a trailing comma that each loop below trims off
        ' before splitting.
        For Each oTempColName As String In htTotal.Keys
            sColName = sColName & oTempColName & ","
        Next
        ' Select returns a snapshot array, so the subtotal rows added during the loop are neither
        ' iterated nor counted in iYMCount.
        Dim iYMCount As Integer = oListDataSet.Tables(0).Select("", "JYear").Length
        Dim sHaveYM As String = ""
        Dim iYMIndex As Integer = 0

        For Each objRow In oListDataSet.Tables(0).Select("", "JYear")
            iYMIndex = iYMIndex + 1
            ' A nonzero debit is copied as is when iAccMutilColIDID is 1 and negated otherwise.
            ' Otherwise the credit is negated when iAccMutilColIDID is 1. For example, a credit of
            ' 200 with direction 1 gives -200.
            objRow("JAccMutilCol_" & objRow("JAccID") & "Amt") = IIf(objRow("JDebitAmt") <> 0, IIf(iAccMutilColIDID = 1, objRow("JDebitAmt"), -objRow("JDebitAmt")), IIf(iAccMutilColIDID = 1, -objRow("JCreditAmt"), objRow("JCreditAmt")))
            ' A change in the first six characters of JYear, the year and month, closes the
            ' previous month before the current row is added to the totals.
            If _
            Len(sHaveYM) > 0 AndAlso Microsoft.VisualBasic.Strings.Left(sHaveYM, 6) <> Microsoft.VisualBasic.Strings.Left(CStr(objRow("JYear")), 6) Then
                objSubRow = oListDataSet.Tables(0).NewRow
                ' Appending 50 to "202403" gives 20240350, so the month total sorts after that
                ' month's rows and before its year-to-date row.
                objSubRow("JYear") = sHaveYM & 50
                objSubRow("JMonth") = sHaveYM.Substring(4, 2)
                objSubRow("JMemo") = "本月合计"
                For Each stName As String In sColName.Substring(0, sColName.Length - 1).Split(CChar(","))
                    objSubRow(stName) = htTotal(stName)
                    htTotal(stName) = 0.0
                Next
                oListDataSet.Tables(0).Rows.Add(objSubRow)
                objSubRow = oListDataSet.Tables(0).NewRow
                objSubRow("JYear") = sHaveYM & 60
                objSubRow("JMonth") = sHaveYM.Substring(4, 2)
                ' The year-to-date row carries only debit and credit totals; per-account columns
                ' are left empty.
                objSubRow("JMemo") = "本年累计"
                objSubRow("JDebitAmt") = htTemppTotal("JDebitAmt")
                objSubRow("JCreditAmt") = htTemppTotal("JCreditAmt")
                oListDataSet.Tables(0).Rows.Add(objSubRow)
                ' Year-to-date totals restart only when the first four characters, the year, also
                ' change.
                If Microsoft.VisualBasic.Strings.Left(sHaveYM, 4) <> Microsoft.VisualBasic.Strings.Left(CStr(objRow("JYear")), 4) Then
                    For Each stName As String In sColName.Substring(0, sColName.Length - 1).Split(CChar(","))
                        htTemppTotal(stName) = 0.0
                    Next
                End If
            End If
            For Each stName As String In sColName.Substring(0, sColName.Length - 1).Split(CChar(","))
                ' DBNull values count as zero in both running totals.
                htTemppTotal(stName) = htTemppTotal(stName) + IIf(IsDBNull(objRow(stName)), 0, objRow(stName))
                htTotal(stName) = htTotal(stName) + IIf(IsDBNull(objRow(stName)), 0, objRow(stName))
            Next
            sHaveYM = Microsoft.VisualBasic.Strings.Left(CStr(objRow("JYear")), 6)

            ' After the last row no month change follows, so the final month's two subtotal rows
            ' are written here.
            If iYMIndex = iYMCount Then
                objSubRow = oListDataSet.Tables(0).NewRow
                objSubRow("JYear") = sHaveYM & 50
                objSubRow("JMonth") = sHaveYM.Substring(4, 2)
                objSubRow("JMemo") = "本月合计"
                For Each stName As String In sColName.Substring(0, sColName.Length - 1).Split(CChar(","))
                    objSubRow(stName) = htTotal(stName)
                    htTotal(stName) = 0.0
                Next
                oListDataSet.Tables(0).Rows.Add(objSubRow)
                objSubRow = oListDataSet.Tables(0).NewRow
                objSubRow("JYear") = sHaveYM & 60
                objSubRow("JMonth") = sHaveYM.Substring(4, 2)
                objSubRow("JMemo") = "本年累计"
                objSubRow("JDebitAmt") = htTemppTotal("JDebitAmt")
                objSubRow("JCreditAmt") = htTemppTotal("JCreditAmt")
                oListDataSet.Tables(0).Rows.Add(objSubRow)
            End If
        Next
    End Sub

End Class
