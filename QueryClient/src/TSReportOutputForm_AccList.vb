' Builds the voucher-detail listing behind this report form and fills and reacts to the account
' selector. PGetAccList first loads the opening-balance dataset. It then has PGetAccListCon
' rebuild the shared sSeleCon3 filter and appends the drill-down clauses picked by the bAcc…
' flags. Next it queries voucher rows, fills a running balance on each row, and merges them into
' the opening-balance table. PGetGeneralLedgerCon builds the sVSelectCondition and
' sOpenSelectCondition filters that PGetCarryOutSizeReport reads. The combo code relies on
' bFormLoad being True before each programmatic change, so that cmbAccID_SelectedIndexChanged
' skips the reload.
Imports C1.Win.C1FlexGrid
Imports ClientShare
Imports ClientShare.UISupportForm

Imports System.Runtime.InteropServices
Imports ClientDataManage


Partial Public Class TSReportOutputForm
    Inherits UIBrowseForm

    ''小计栏用:期初余额
    ''小计栏用
    ''小计栏用:当前年月

    '防止连续调用三次Reload

#Region " 科目 "

    ''' <summary>
    ''' Returns the opening-balance rows with the period's voucher rows merged into the same table,
    ''' each voucher row carrying the balance after it.
    ''' </summary>
    Private Function PGetAccList() As DataSet
        Dim dssource As DataSet
        Dim iStartBalance, iStartQtyBalance As Decimal
        Dim iLastFlag As Integer
        Try
            If iReportJID = 61764 Then '多栏账
                ' sMyAccConByMutilCol must be set before PGetAccListCon runs below, because for
                ' report 61764 that method appends it as the account filter.
                objAccDS = objClientData.PSelectByFields("TAccMultiColGrid", "JAccID,JDisplayName", " where JBillID=" & iAccMutilColID & " order by JOrderID")    '多栏账
                sMyAccConByMutilCol = PGetMyAccConByMutilCol()
                dssource = PGetGeneralLedgerByMutilCol() '多栏账求期初余额
            Else

                dssource = PGetGeneralList()
            End If

            ' PGetAccListCon replaces sSeleCon3 from scratch, so the clauses appended below always
            ' start from a fresh period/department/account filter.
            PGetAccListCon(iFirstYM, iLastYM, iDeptType, iJDeptID, iAccClassID, iAccID)

            Dim sFile, SSQL As String
            ' Picks the source view from the period. Example: with the current year-month at
            ' 202405, a period 202405–202405 uses the current view, 202401–202404 uses the history
            ' view, and 202401–202405 falls through to the gather view.
            If iFirstYM = iCurrentYear * 100 + iCurrentMonth Then
                sFile = "VCurVoucherList"
            ElseIf iLastYM < iCurrentYear * 100 + iCurrentMonth Then
                sFile = "VVoucherListHist"
            Else
                sFile = "VVoucherListGather"
            End If

            ' Unless bIncludeNoMarkBill is set, vouchers whose JMakerID is 0 or less are dropped.
            If Not bIncludeNoMarkBill Then sSeleCon3 = sSeleCon3 & " and JMakerID > 0"

            ' A drill-down flag is cleared only after its clause is added, so a flag whose key is
            ' missing stays set for the next call.
            If bAccPersonDoubleClick = True Then
                If Not sPersonID Is DBNull.Value Then  '''个人未记帐
                    sSeleCon3 = sSeleCon3 & " and JAuxPersonID=" & sPersonID  '''个人
                    bAccPersonDoubleClick = False
                End If
            End If

            If bAccDeptDoubleClick = True Then
                If iJDeptID > 0 Then   '''部门未记帐
                    sSeleCon3 = sSeleCon3 & " and JAuxDeptID=" & iJDeptID '''''部门
                    bAccDeptDoubleClick = False
                End If
            End If

            If bAccSupClientDC = True Then
                If Not sClientID Is DBNull.Value And Not sClientID Is Nothing Then   '''供应单位或客户
                    ' The department clause is added only when sMyDeptID is neither DBNull nor
                    ' Nothing.
                    sSeleCon3 = sSeleCon3 & sSeleID & " and JAuxSupClientID = " & sClientID
                    If Not sMyDeptID Is DBNull.Value And Not sMyDeptID Is Nothing Then sSeleCon3 = sSeleCon3 & " and JAuxDeptID =" & sMyDeptID '''内码的客户
                    bAccSupClientDC = False
                End If
            End If

            ' The item, income/expense and inner-unit flags are not cleared here, so their clauses
            ' are added again on every call while the flags stay True.
            If bAccItemDoubleClick = True Then   '''项目            '项目排序.帐本
                sSeleCon3 = sSeleCon3 & " and JAccID in(select JAccountID from TAccountAuxiliaty" _
                & " where JAuxiliatyID=7) and JAux1= " & iJItemID & " and JDeptID=" & iJDeptID
            End If

            If bAccIOitemDoubleClick = True Then   '''收入支出项目
                sSeleCon3 = sSeleCon3 & " and JAccID in(select JAccountID from TAccountAuxiliaty" _
                & " where JAuxiliatyID=10) and JAux3= " & iJIOItemID & " and JDeptID=" & iJDeptID
            End If

            If bAccInnerClientDoubleClick = True Then    '''内码的客户
                sSeleCon3 = sSeleCon3 & " and JAccID in(select JAccountID from TAccountAuxiliaty" _
                   & " where JAuxiliatyID=8) and JAux2= " & iJInnerSupClient & " and JDeptID=" & iJDeptID
            End If
            If bAccInnerSupplyDoubleClick = True Then    '''内码供货单位
                sSeleCon3 = sSeleCon3 & " and JAccID in(select JAccountID from TAccountAuxiliaty" _
                  & " where JAuxiliatyID=9) and JAux2= " & iJInnerSupClient & " and JDeptID=" & iJDeptID
            End If

            Dim strQty As String = String.Empty
            If iReportJID = 61753 Then  '数量金额帐
                ' A per-row unit price is computed in SQL, and CASE returns null for a zero
                ' quantity instead of dividing by zero. JEndQty, JEndPrice and JDCEndQty are
                ' placeholders that the loop below fills.
                strQty = ",JDebitQty,JDebitPrice=case JDebitQty when 0 then null else abs(JDebitAmt/JDebitQty) end,JCreditQty,JCreditPrice=case JCreditQty when 0 then null else abs(JCreditAmt/JCreditQty)end " _
                     & ",JEndQty=0.00,JEndPrice=0.0,JDCEndQty=0.00"
            End If

            Dim strFields As String
            ' JYear is an integer date key, for example 2024-03-07 → 20240307. JMonth and JDay are
            ' two-character strings padded with '0', for example 3 → '03'. JEndAmt and JDCEndAmt
            ' start at 0 and are filled in the loop.
            strFields = "JID,JYear=year(JBillDate)*10000+month(JBillDate)*100+datepart(dd,JBillDate),JMonth=replicate('0',2-len(month(JBillDate)))+cast(month(JBillDate) as varchar(2))," _
                & "JDay=replicate('0',2-len(datepart(dd,JBillDate)))+cast(datepart(dd,JBillDate) as varchar(2))," _
                & "JBillCode,JMemo,JDebitAmt,JCreditAmt,JDCName,JEndAmt=0.0,JDCEndAmt=0.0,JDCID" & strQty
            If iReportJID = 61764 Then strFields = strFields & ",JAccID" '多栏账

            ' The running balance below depends on this date order. Rows that fall on the same day
            ' have no fixed order among themselves.
            SSQL = " Order by JYear"

            Dim nextds As DataSet = objClientData.PSelectByFields(sFile, strFields, sSeleCon3 & SSQL)
            ' Giving both tables the same name makes the Merge at the end add the voucher rows to
            ' the opening-balance table instead of creating a second table.
            nextds.Tables(0).TableName = dssource.Tables(0).TableName  ''总账期初余额
            Dim row1 As DataRow

            ' With no opening rows, iLastFlag stays 0, so no Case below matches and every row
            ' keeps a zero balance.
            If dssource.Tables(0).Rows.Count > 0 Then
                ' The opening-balance row is the one where JYear equals JYear/1000*1000. Its JDCID
                ' sets the balance direction, and its JDCEndAmt is the signed starting balance. If
                ' no row matches, indexing (0) throws, and the Catch below hands the error to the
                ' caller.
                iLastFlag = dssource.Tables(0).Select("JYear=JYear/1000*1000")(0)("JDCID")
                iStartBalance = dssource.Tables(0).Select("JYear=JYear/1000*1000")(0)("JDCEndAmt")
                If iReportJID = 61753 Then iStartQtyBalance = dssource.Tables(0).Select("JYear=JYear/1000*1000")(0)("JDCEndQty")
            End If
            For Each row1 In nextds.Tables(0).Rows
                ' The direction decides the sign. Example: opening 100 with flag 1, then debit 30
                ' and credit 10, gives 120. With flag -1 the same row gives 80.
                Select Case iLastFlag
                    Case 1
                        iStartBalance = iStartBalance + row1("JDebitAmt") - row1("JCreditAmt")
                        If iReportJID = 61753 Then iStartQtyBalance = iStartQtyBalance + row1("JDebitQty") - row1("JCreditQty")
                    Case -1
                        iStartBalance = iStartBalance - row1("JDebitAmt") + row1("JCreditAmt")
                        If iReportJID = 61753 Then iStartQtyBalance = iStartQtyBalance - row1("JDebitQty") + row1("JCreditQty")
                End Select
                ' JEndAmt holds the size of the balance and JDCEndAmt keeps the sign. For example,
                ' -50 is stored as 50 and -50.
                row1("JEndAmt") = Math.Abs(iStartBalance)
                row1("JDCEndAmt") = iStartBalance
                If iReportJID = 61753 Then

                    row1("JEndQty") = Math.Abs(iStartQtyBalance)
                    row1("JDCEndQty") = iStartQtyBalance

                    ' The price is computed only when both the amount and the quantity are
                    ' nonzero. Example: amount 120 and quantity -4 give 120 / 4 = 30.
                    If row1("JEndQty") <> 0 AndAlso row1("JEndAmt") <> 0 Then   '数量金额账
                        row1("JEndPrice") = CDec(row1("JEndAmt") / Math.Abs(row1("JEndQty")))
                    End If
                End If
            Next

            ' Runs after the balances are filled, so inserted day-total rows take no part in the
            ' running balance.
            If iReportJID = 61763 Then '日记账
                PGetSumDayAmt(nextds)
            ElseIf iReportJID = 61764 Then  '多栏账
                PAddAccMutilCol(nextds)
            End If
            dssource.Merge(nextds)
        Catch ex As Exception
            ' Rethrows the original exception unchanged to the caller.
            Throw
        End Try

        Return dssource
    End Function

    ''' <summary>
    ''' Inserts a day-total row after each run of rows that share the same JYear date key, summing
    ''' debits and credits. It iterates over a copy, so the inserts into oListDS do not disturb the
    ''' loop. The rows must already be sorted by JYear. An empty table gets no totals.
    ''' </summary>
    Private Sub PGetSumDayAmt(ByVal oListDS As DataSet)
        Dim decDebitAmt As Decimal
        Dim decCreditAmt As Decimal
        Dim oDataTable As DataSet = oListDS.Copy
        Dim strBillDate As String = String.Empty

        Dim iCount As Integer = 0
        Dim iAllCount As Integer = oListDS.Tables(0).Rows.Count
        Dim iSumDayCount As Integer = 0

        For Each RowTemp As DataRow In oDataTable.Tables(0).Rows
            iCount = iCount + 1
            '小于Or大于
            If strBillDate <> RowTemp("JYear").ToString Then
                ' The first row has no earlier day to close, so no total is inserted for it.
                If Len(strBillDate) <> 0 Then
                    '添加本日合计行
                    Dim RowTotal As DataRow = oListDS.Tables(0).NewRow
                    RowTotal("JYear") = CInt(strBillDate)
                    RowTotal("JMemo") = "本日合计"
                    RowTotal("JDebitAmt") = decDebitAmt
                    RowTotal("JCreditAmt") = decCreditAmt
                    ' The original position iCount-1 is shifted by the totals already inserted.
                    ' Example: for dates A, A, B, row 3 gives 3+0-1 = 2, so the total for A lands
                    ' just before B.
                    oListDS.Tables(0).Rows.InsertAt(RowTotal, iCount + iSumDayCount - 1)
                    decDebitAmt = 0.0#
                    decCreditAmt = 0.0#
                    iSumDayCount = iSumDayCount + 1
                End If
                strBillDate = RowTemp("JYear")
            End If

            decDebitAmt = decDebitAmt + RowTemp("JDebitAmt")
            decCreditAmt = decCreditAmt + RowTemp("JCreditAmt")

            ' After the last row, the final day's total goes at the end. In the A, A, B example it
            ' is placed at 3+1 = 4.
            If iCount = iAllCount Then
                Dim Rowlast As DataRow = oListDS.Tables(0).NewRow
                Rowlast("JYear") = CInt(strBillDate)
                Rowlast("JMemo") = "本日合计"
                Rowlast("JDebitAmt") = decDebitAmt
                Rowlast("JCreditAmt") = decCreditAmt
                oListDS.Tables(0).Rows.InsertAt(Rowlast, iCount + iSumDayCount)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets sVSelectCondition to the full year-month range. Sets sOpenSelectCondition to the
    ''' earliest year-month in that range that has data in VAccountBalanceGather. Both then get the
    ''' same department and drill-down clauses. Unlike PGetAccList, this method clears no flags.
    ''' </summary>
    Private Sub PGetGeneralLedgerCon(ByVal iMyFirstYM As Integer, ByVal iMyLastYM As Integer, ByVal iMyDeptType As Integer, ByVal iMyDeptID As Integer, ByVal iMyAccClassID As Integer, ByVal iMyAccID As Integer)
        ''期初余额专用
        Dim sSeleTemp3, sDeptCon As String

        sSeleTemp3 = ""
        sDeptCon = ""
        Dim sPersonCon As String = " and JAccID in(select JAccountID from TAccountAuxiliaty" _
                 & " where JAuxiliatyID=2) and JAuxPersonID=" & sPersonID  '个人

        Dim sDeptCon2 As String = " and JAccID in(select JAccountID from TAccountAuxiliaty" _
                 & " where JAuxiliatyID=1) and JAuxDeptID=" & iJDeptID


        '''''项目名称选定用
        Dim strItemIDCon1 As String = " and JAccID in(select JAccountID from TAccountAuxiliaty" _
              & " where JAuxiliatyID=7) and JAux1= " & iJItemID & " and JDeptID=" & iJDeptID


        '''''收入支出项目选定
        Dim strIOItemCon1 As String = " and JAccID in(select JAccountID from TAccountAuxiliaty" _
        & " where JAuxiliatyID=10) and JAux3= " & iJIOItemID & " and JDeptID=" & iJDeptID


        ''''内码单位选定
        If bAccInnerClientDoubleClick = True Then sSeleTemp3 = " and JAccID in(select JAccountID from TAccountAuxiliaty" _
            & " where JAuxiliatyID=8) and JAux2= " & iJInnerSupClient & " and JDeptID=" & iJDeptID

        ' When both inner-unit flags are set, this assignment replaces the one above, and
        ' sSeleTemp3 is appended once for each flag further down.
        If bAccInnerSupplyDoubleClick = True Then sSeleTemp3 = " and JAccID in(select JAccountID from TAccountAuxiliaty" _
           & " where JAuxiliatyID=9) and JAux2= " & iJInnerSupClient & " and JDeptID=" & iJDeptID

        Dim sClientConB As String
        ' bAccClientDC chooses between the customer auxiliary type (3) and the supplier type (4)
        ' for the client clause.
        If bAccClientDC = True Then  '客户
            sClientConB = " and JAccID in(select JAccountID from TAccountAuxiliaty" _
                 & " where JAuxiliatyID=3) and JAuxSupClientID=" & sClientID
        Else  '供货单位
            sClientConB = " and JAccID in(select JAccountID from TAccountAuxiliaty" _
                 & " where JAuxiliatyID=4) and JAuxSupClientID=" & sClientID
        End If

        sVSelectCondition = " where (JYear*100+JMonth between " & iMyFirstYM.ToString & " and " & iMyLastYM.ToString & ") "
        ' Example: for the range 202401–202403, if the view's earliest row in the range is 202402,
        ' only 202402 rows count as the opening.
        sOpenSelectCondition = " where JYear*100+JMonth = (select min(JYear*100+JMonth) from VAccountBalanceGather where JYear*100+JMonth between " & iMyFirstYM.ToString & " and " & iMyLastYM.ToString & ")"
        ' For these report codes the filter also accepts JDeptID 0 along with the chosen
        ' department. For other reports, the PGetDeptCon clause is skipped when a person,
        ' department or client drill-down is active, because those add their own auxiliary clause.
        If iReportJID = 61752 Or iReportJID = 61753 Or iReportJID = 61763 Then
            Dim sDeptExpr As String = ""
            If iJDeptID <> 0 Then
                sDeptExpr = " and JDeptID in (0," & iJDeptID.ToString & ")"
            End If
            sVSelectCondition = sVSelectCondition & sDeptExpr
            sOpenSelectCondition = sOpenSelectCondition & sDeptExpr
        Else
            Dim sDeptExpr As String = PGetDeptCon(iMyDeptType, iMyDeptID)
            If Not bAccPersonDoubleClick And Not bAccDeptDoubleClick And Not bAccSupClientDC Then
                sVSelectCondition = sVSelectCondition & sDeptExpr
                sOpenSelectCondition = sOpenSelectCondition & sDeptExpr
            End If
        End If

        If bAccPersonDoubleClick = True Then  '''个人
            If Not sPersonID Is DBNull.Value Then
                sOpenSelectCondition = sOpenSelectCondition & sPersonCon
                sVSelectCondition = sVSelectCondition & sPersonCon
            End If
        End If

        If bAccDeptDoubleClick = True Then    '''部门
            If iJDeptID > 0 Then
                sOpenSelectCondition = sOpenSelectCondition & sDeptCon2
                sVSelectCondition = sVSelectCondition & sDeptCon2
            End If
        End If

        If bAccItemDoubleClick = True Then    '项目
            sOpenSelectCondition = sOpenSelectCondition & strItemIDCon1
            sVSelectCondition = sVSelectCondition & strItemIDCon1
        End If

        If bAccInnerClientDoubleClick = True Then    '内码
            sOpenSelectCondition = sOpenSelectCondition & sSeleTemp3
            sVSelectCondition = sVSelectCondition & sSeleTemp3
        End If

        If bAccInnerSupplyDoubleClick = True Then    '内码供货单位
            sOpenSelectCondition = sOpenSelectCondition & sSeleTemp3
            sVSelectCondition = sVSelectCondition & sSeleTemp3
        End If
        If bAccIOitemDoubleClick = True Then    '收入支出项目
            sOpenSelectCondition = sOpenSelectCondition & strIOItemCon1
            sVSelectCondition = sVSelectCondition & strIOItemCon1
        End If

        If bAccSupClientDC = True Then '供货单位
            ' Int(sClientID) needs a numeric value, so a non-numeric client key fails here.
            If Int(sClientID) > 0 Then
                sOpenSelectCondition = sOpenSelectCondition & sClientConB
                sVSelectCondition = sVSelectCondition & sClientConB
            End If

            If Not sMyDeptID Is DBNull.Value And Not sMyDeptID Is Nothing Then
                ' The department clause is added only for a value above 0 that is not 10000.
                If Int(sMyDeptID) > 0 And Int(sMyDeptID) <> 10000 Then '部门
                    sOpenSelectCondition = sOpenSelectCondition & " and JAuxDeptID=" & sMyDeptID
                    sVSelectCondition = sVSelectCondition & " and JAuxDeptID=" & sMyDeptID
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds sSeleCon3 for voucher rows, keyed on bill date. Example: a March 2024 bill gives
    ''' 2024*100+3 = 202403. Department filtering applies only when no drill-down flag is set;
    ''' otherwise pnlAccID is hidden. Report 61764 takes its prebuilt account list, and other
    ''' reports get PGetAccCon at level 3.
    ''' </summary>
    Private Sub PGetAccListCon(ByVal iMyFirstYM As Integer, ByVal iMyLastYM As Integer, ByVal iMyDeptType As Integer, ByVal iMyDeptID As Integer, ByVal iMyAccClassID As Integer, ByVal iMyAccID As Integer)

        Dim sSeleTemp2, sDeptCon As String

        sSeleCon3 = " where (year(JBillDate)*100+month(JBillDate) between " & iMyFirstYM.ToString & " and " & iMyLastYM.ToString & ")"
        If Not bAccPersonDoubleClick And Not bAccDeptDoubleClick And Not bAccSupClientDC And Not bAccIOitemDoubleClick And Not bAccItemDoubleClick And Not bAccInnerClientDoubleClick And Not bAccInnerSupplyDoubleClick Then
            sDeptCon = PGetDeptCon(iMyDeptType, iMyDeptID)
            sSeleCon3 = sSeleCon3 & sDeptCon
        Else
            pnlAccID.Visible = False
        End If

        If iReportJID = 61764 Then
            sSeleTemp2 = sMyAccConByMutilCol
        Else
            sSeleTemp2 = PGetAccCon(iMyDeptID, iMyAccClassID, iAccID, 3)
        End If
        sSeleCon3 = sSeleCon3 & sSeleTemp2
    End Sub

    ''' <summary>
    ''' Report codes 61753 and 61763 get a combo built from TAccount here. Every other report uses
    ''' the shared PBindingComboxByAcc binding.
    ''' </summary>
    Private Sub PDispAccList()
        Dim iComboSelectDept As Integer
        Dim drSelect() As DataRow
        Dim drSelectI() As DataRow
        Dim dsTempSource As DataSet
        Dim dsSource As DataSet
        Dim sFileName As String
        Dim sFields As String

        Select Case iReportJID
            Case 61753, 61763
                Dim sSeleCon As String = Nothing

                If cmbAccID.Visible = False Then Return

                iComboSelectDept = -1
                If iComboSelectDept <> iJDeptID Then
                    ' Every binding change can raise SelectedIndexChanged, and that handler resets
                    ' bFormLoad to False on exit. So the flag is set again before each change to
                    ' keep it from reloading the report.
                    bFormLoad = True
                    cmbAccID.DataSource = Nothing
                    bFormLoad = True
                    cmbAccID.ValueMember = ""
                    bFormLoad = True
                    cmbAccID.DisplayMember = ""
                End If

                ' Reselects the current account without rebinding only when the combo still has a
                ' ValueMember.
                If cmbAccID.ValueMember.Length > 0 And iAccID > 0 Then
                    bFormLoad = True
                    cmbAccID.SelectedValue = iAccID
                    Return
                End If

                iComboSelectDept = iJDeptID

                If pnlAccID.Visible = False Then Return

                sFileName = "TAccount"
                sFields = " JID,JAccName=JAccCode+' '+JAccName"
                Select Case iReportJID
                    Case 61752, 61753, 61763
                        ' sConditionJAccID is the account condition that
                        ' cmbAccID_SelectedIndexChanged sets for report 61752.
                        sSeleCon = " where JID > 0 " & sConditionJAccID

                    Case 61755 '个人明细账
                        sSeleCon = " where JID > 0 and JID in(select JAccountID from TAccountAuxiliaty" _
                           & " where JAuxiliatyID=2)"

                    Case 61759 '部门
                        sSeleCon = " where JID > 0 and JID in(select JAccountID from TAccountAuxiliaty" _
                           & " where JAuxiliatyID=1)"

                    Case 61765 '客户
                        sSeleCon = " where JID > 0 and JID in(select JAccountID from TAccountAuxiliaty" _
                           & " where JAuxiliatyID=3)"

                    Case 61767 '供货单位
                        sSeleCon = " where JID > 0 and JID in(select JAccountID from TAccountAuxiliaty" _
                           & " where JAuxiliatyID=4)"

                    Case 61771 '项目
                        sSeleCon = " where JID > 0 and JID in(select JAccountID from TAccountAuxiliaty" _
                           & " where JAuxiliatyID=7)"
                    Case 61775 '内码的客户
                        sSeleCon = " where JID > 0 and JID in(select JAccountID from TAccountAuxiliaty" _
                           & " where JAuxiliatyID=8)"
                    Case 61777 '内码供货单位
                        sSeleCon = " where JID > 0 and JID in(select JAccountID from TAccountAuxiliaty" _
                           & " where JAuxiliatyID=9)"
                    Case 61781 '收入支出项目
                        sSeleCon = " where JID > 0 and JID in(select JAccountID from TAccountAuxiliaty" _
                           & " where JAuxiliatyID=10)"
                End Select

                ' Department 0 is always accepted along with the chosen department, and the class
                ' filter applies only when a class is chosen.
                If iJDeptID > 0 Then
                    sSeleCon = sSeleCon & " and JDeptID in (0," & iJDeptID.ToString & ")"
                End If
                If iAccClassID > 0 Then
                    sSeleCon = sSeleCon & " and JClassID = " & iAccClassID.ToString()
                End If
                dsSource = objClientData.PSelectByFields(sFileName, sFields, sSeleCon & " order by JAccCode")
                bFormLoad = True
                ' Adds a "全部" entry with JID 0. The selection handler treats 0 as all accounts and
                ' swaps in sConditionTempJAccID.
                Dim drAll As DataRow = dsSource.Tables(0).NewRow
                drAll("JID") = 0
                drAll("JAccName") = "全部"
                dsSource.Tables(0).Rows.InsertAt(drAll, 0)

                ' The sort by JAccName, which begins with JAccCode, also covers the "全部" row, so
                ' its final position follows its text. Clearing dsSource and merging back writes
                ' the rows in that sorted order.
                drSelect = dsSource.Tables(0).Select("", "JAccName")
                dsTempSource = New DataSet
                dsTempSource.Merge(drSelect)
                dsSource.Clear()
                dsSource.Merge(dsTempSource)
                cmbAccID.DataSource = dsSource.Tables(0)
                bFormLoad = True
                cmbAccID.ValueMember = "JID"
                bFormLoad = True
                cmbAccID.DisplayMember = "JAccName"

                ' The current account is selected if it is listed, "全部" is selected for 0, and
                ' otherwise -1 leaves nothing selected.
                drSelectI = dsSource.Tables(0).Select("JID=" & iAccID)

                ''选定设置
                If drSelectI.Length > 0 Then
                    bFormLoad = True
                    cmbAccID.SelectedValue = iAccID
                ElseIf iAccID = 0 Then
                    bFormLoad = True
                    cmbAccID.SelectedValue = 0
                Else '''''按部门就不会进入，按科目如没有这个科目就会进入
                    bFormLoad = True
                    cmbAccID.SelectedValue = -1
                End If
                bFormLoad = False

            Case Else
                ' The arguments name the value, code and name columns to bind, and the list
                ' helpers below follow the same pattern.
                PBindingComboxByAcc(cmbAccID, "JAccID", "JAccCode", "JAccName")
        End Select

    End Sub

    Private Sub PDispDeptList()
        PBindingComboxByAcc(cmbDeptID, "JAuxDeptID", "JAuxDeptCode", "JAuxDeptName")

    End Sub

    Private Sub PDisPersonList()
        PBindingComboxByAcc(cmbPersonID, "JAuxPersonID", "JEmpCode", "JEmpName")

    End Sub

    Private Sub PDisItemList()
        PBindingComboxByAcc(cmbItemID, "JAux1", "JItemCode", "JItemName")

    End Sub

    Private Sub PDisInnerSupClientList()
        PBindingComboxByAcc(cmbJInnerSupClient, "JAux2", "JAuxInnerCode", "JAuxInnerName")
    End Sub

    Private Sub PDisSupClientList()
        PBindingComboxByAcc(cmbSupClientID, "JAuxSupClientID", "JSupClientCode", "JSupClientName")
    End Sub

    Private Sub PDisInExIDList()
        PBindingComboxByAcc(cmbJInExID, "JAux3", "JInComeExpensesCode", "JInComeExpensesName")
    End Sub

    Private Sub cmbJInExID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbJInExID.SelectedIndexChanged

        ' Skips programmatic changes. Otherwise it stores the chosen value and filters the loaded
        ' data by JAux3 instead of requerying.
        If bFormLoad = True Then Return
        iJIOitemSelectValue = cmbJInExID.SelectedValue
        PFilterDataByAccCombox("JAux3 =" & iJIOitemSelectValue, iJIOitemSelectValue)

    End Sub

    ''' <summary>
    ''' On a user change, the handler looks up the account code and builds the condition string for
    ''' the report type, then reloads through PGetReport. Auxiliary-ledger reports filter the loaded
    ''' data instead and jump past the reload. Either way bFormLoad ends False.
    ''' </summary>
    Private Sub cmbAccID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAccID.SelectedIndexChanged

        If bFormLoad = False Then

            iAccID = cmbAccID.SelectedValue
            Dim sFields As String
            Dim dsSourceTemp As DataSet
            bComboSelected = True
            sFields = "Select JAccCode from TAccount WHERE JID=" & iAccID

            dsSourceTemp = objClientData.PRunSelectCmd(sFields)

            Select Case iReportJID
                '''总账及外的三级明细账设计对应条件
                Case 61753, 61763

                    If iAccID = 0 Then
                        sStartConTemp = sConditionTempJAccID
                    Else
                        ' Rows(0) assumes the account exists in TAccount. Single quotes are
                        ' doubled so the code can sit inside the SQL literal.
                        sStartConTemp = " and JAccCode='" & Replace(dsSourceTemp.Tables(0).Rows(0)("JAccCode").ToString, "'", "''") & "'"
                    End If

                Case 61752 ''总帐基本
                    If iAccID = 0 Then
                        sConditionJAccID = sConditionTempJAccID
                    Else
                        sConditionJAccID = " and JAccCode='" & Replace(dsSourceTemp.Tables(0).Rows(0)("JAccCode").ToString, "'", "''") & "'"
                    End If

                Case 61755, 61759, 61765, 61767, 61771, 61775, 61777, 61781
                    PFilterDataByAccCombox("JAccID =" & iAccID, iAccID)
                    ' Skips PGetReport, because these reports only filter the rows already loaded.
                    GoTo Finish

            End Select
            PGetReport()
        End If
Finish:
        bFormLoad = False
    End Sub

    ''' <summary>
    ''' Takes the department as a string and places it in the IN list as given. It loads the
    ''' JID/JParentID account table and wraps the ID list that oTreeRelation.PTreeID returns for the
    ''' account and level in a JAccID IN filter.
    ''' </summary>
    Private Function PGetAccCon2(ByVal sMyDeptID As String, ByVal iMyAccClassID As Integer, ByVal iMyAccID As Integer, ByVal iMyAccLevelID As Integer) As String
        Dim dsSource As DataSet
        Dim sSeleCon1 As String = " where JDeptID in (0," & sMyDeptID & ")"
        '分类
        If iMyAccClassID > 0 Then
            sSeleCon1 = sSeleCon1 & " and JClassID = " & iMyAccClassID.ToString()
        End If

        dsSource = objClientData.PSelectByFields("TAccount", "JID,JParentID", sSeleCon1)
        Return " and JAccID in (" & oTreeRelation.PTreeID(dsSource.Tables(0), iMyAccID, iMyAccLevelID) & ")"
    End Function

    Protected Function PGetAccCon(ByVal iMyDeptID As Integer, ByVal iMyAccClassID As Integer, ByVal iMyAccID As Integer, ByVal iMyAccLevelID As Integer) As String
        Dim sSeleCon1 As String
        Dim dsSource As DataSet

        If iMyDeptID = 0 Then ''带最高数据权限的部门条件
            ' Department 0 uses the widest permitted department condition. Mid(...,5) drops its
            ' first four characters so it can follow ' where ' directly.
            sSeleCon1 = " where " & Mid(Me.PGetMaxDeptLimCondition("JDeptID", iDeptType), 5)
        Else
            sSeleCon1 = " where JDeptID in (0," & iMyDeptID.ToString & ")"
        End If

        '分类
        If iMyAccClassID > 0 Then
            sSeleCon1 = sSeleCon1 & " and JClassID = " & iMyAccClassID.ToString()
        End If
        ''科目
        dsSource = objClientData.PSelectByFields("TAccount", "JID,JParentID", sSeleCon1)

        Return " and JAccID in (" & oTreeRelation.PTreeID(dsSource.Tables(0), iMyAccID, iMyAccLevelID) & ")"
    End Function

    Protected Function PGetDeptCon(ByVal iMyDeptType As Integer, ByVal iMyDeptID As Integer) As String
        '部门值
        Select Case iMyDeptID
            Case 0 ''带最高数据权限的部门条件
                ' Unlike the other department filters here, a nonzero ID matches exactly and does
                ' not add JDeptID 0. Example: 12 gives " and JDeptID = 12".
                Return Me.PGetMaxDeptLimCondition("JDeptID", iMyDeptType)
            Case Else
                Return " and JDeptID = " & iMyDeptID.ToString
        End Select

    End Function

    Private Function PGetCarryOutSizeReport(ByVal sMyTableName As String, ByVal sMyFields As String, ByVal sMyOrderFields As String, ByVal sMyTotalField As String, ByVal sTableName As String) As DataSet
        Dim dsSource As DataSet
        ' Relies on sVSelectCondition having been set by PGetGeneralLedgerCon beforehand, and
        ' names the result table sTableName so it can merge with other tables.
        Dim sSeleCmd As String = " select " + sMyFields + " from " + sMyTableName + sVSelectCondition + " order by " + sMyOrderFields
        dsSource = objClientData.PRunSelectCmd(sSeleCmd)
        If sMyTableName.Length > 50 Then
            sMyTableName = sMyTableName.Substring(sMyTableName.LastIndexOf(" ") + 1)
        End If
        dsSource.Tables(0).TableName = sTableName
        Return dsSource
    End Function

#End Region

End Class
