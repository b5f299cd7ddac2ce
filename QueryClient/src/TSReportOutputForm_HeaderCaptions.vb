Imports System.Collections
Imports ClientShare
Imports ClientDataManage
Imports C1.Win.C1FlexGrid

Partial Public Class TSReportOutputForm
    Inherits UIBrowseForm

    ''' <summary>
    ''' Writes two-row headers for the per-size quantity columns and the total columns in thisGrid:
    ''' row 0 gets the size name (or the total text), row 1 gets the quantity caption. Each size in
    ''' objSizeAL is handled only when the dataset's first table has a JGridQty_ column for it, so
    ''' sizes missing from the report are skipped.
    ''' </summary>
    Private Sub PChangeHeaderCaptionForSize(ByVal iReportID)
        Dim sSize As String

        For Each sSize In objSizeAL
            ' The completion, balance and status columns for this size are captioned whenever its
            ' JGridQty_ column exists; only the audit-quantity column gets its own Contains check.
            If oReportDataSet.Tables(0).Columns.Contains("JGridQty_" & sSize) Then
                If oReportDataSet.Tables(0).Columns.Contains("JChkrQty_" & sSize) Then
                    ' Every column of a size carries the same size name in row 0, so one size's
                    ' columns show a shared top caption above their row-1 captions.
                    CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(0)("JChkrQty_" & sSize) = sSize
                    CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("JChkrQty_" & sSize) = "审核数量"
                    CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Cols("JChkrQty_" & sSize).Width = 60
                End If

                CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(0)("JGridQty_" & sSize) = sSize
                ' The row-1 caption depends on the report ID; for an ID not listed here the
                ' JGridQty_ row-1 cell is left as it was. The same ID-to-caption mapping is
                ' repeated below for the 申请数量合计 total column, so both need to change together.
                Select Case iReportID
                    Case 61301, 61302, 61304
                        CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("JGridQty_" & sSize) = "订货数量"
                    Case 61308
                        CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("JGridQty_" & sSize) = "调出数量"
                    Case 61307, 61311
                        CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("JGridQty_" & sSize) = "销售数量"
                    Case 61309, 61314
                        CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("JGridQty_" & sSize) = "入库数量"
                    Case 61303 '申请数
                        CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("JGridQty_" & sSize) = "申请数量"
                    Case 61783 '采购数
                        CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("JGridQty_" & sSize) = "采购数量"
                End Select
                CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Cols("JGridQty_" & sSize).Width = 60

                CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(0)("JCarryOutQty_" & sSize) = sSize
                CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("JCarryOutQty_" & sSize) = "完成数量"
                CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Cols("JCarryOutQty_" & sSize).Width = 60

                CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(0)("JBalanceQty_" & sSize) = sSize
                CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("JBalanceQty_" & sSize) = "未完成数量"
                CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Cols("JBalanceQty_" & sSize).Width = 70

                CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(0)("JCarryOutStatusTxt_" & sSize) = sSize
                CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("JCarryOutStatusTxt_" & sSize) = "执行情况"
                CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Cols("JCarryOutStatusTxt_" & sSize).Width = 60
            End If

        Next sSize
        ' Total columns are captioned only when the query returned them; each gets 合计 in row 0 so
        ' the totals share one top caption, as the sizes do.
        If oReportDataSet.Tables(0).Columns.Contains("申请数量合计") Then
            CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(0)("申请数量合计") = "合计"

            Select Case iReportID
                Case 61301, 61302, 61304
                    CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("申请数量合计") = "订货数量"
                Case 61308
                    CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("申请数量合计") = "调出数量"
                Case 61307, 61311
                    CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("申请数量合计") = "销售数量"
                Case 61309, 61314
                    CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("申请数量合计") = "入库数量"
                Case 61303 '申请数
                    CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("申请数量合计") = "申请数量"
                Case 61783 '采购数
                    CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("申请数量合计") = "采购数量"
            End Select

        End If
        If oReportDataSet.Tables(0).Columns.Contains("审核数量合计") Then
            CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(0)("审核数量合计") = "合计"
            CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("审核数量合计") = "审核数量"
        End If
        If oReportDataSet.Tables(0).Columns.Contains("未完成数量合计") Then
            CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(0)("未完成数量合计") = "合计"
            CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("未完成数量合计") = "未完成数量"
        End If
        If oReportDataSet.Tables(0).Columns.Contains("完成数量合计") Then
            CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(0)("完成数量合计") = "合计"
            CType(thisGrid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows(1)("完成数量合计") = "完成数量"
        End If

        ' RestrictCols is set after all captions are written, so equal adjacent header values,
        ' such as a repeated size name, can be merged under that rule.
        thisGrid.AllowMerging = AllowMergingEnum.RestrictCols

    End Sub

    ''' <summary>
    ''' Fills oReportDataSet for the report in iReportJID. Each branch runs its own query and then
    ''' renames result columns so later code can find them by fixed names. An ID that matches no
    ''' branch leaves oReportDataSet unchanged.
    ''' </summary>
    Private Sub PGetDateSetWithAllFields()
        Dim iNeedCost As Integer

        Dim sDateCon As String

        Dim sDeptCon As String

        Dim sOrderByCon As String

        Dim sGroupField As String

        If (iReportJID = 61504) Or (iReportJID = 61503) Or (iReportJID = 61512) Or (iReportJID = 61511) Then
            ' Date grouping uses CONVERT style 102 (yyyy.mm.dd). That computed column comes back
            ' unnamed, so column 0 is renamed to JBillDate. Any other grouping renames the
            ' sGroupByID column to JID.
            If sGroupByName <> "rdbJBillDate" Then
                oReportDataSet = objClientData.PSelectByFields(sVTableName, _
                                                  sFields, _
                                                   " group by " & sGroupByName)
                oReportDataSet.Tables(0).Columns(sGroupByID).ColumnName = "JID"
            Else
                oReportDataSet = objClientData.PSelectByFields(sVTableName, _
                                                  sFields, _
                                                  " group by CONVERT(char(10), jbilldate, 102)")
                oReportDataSet.Tables(0).Columns(0).ColumnName = "JBillDate"
            End If
        ElseIf (iReportJID = 61902) Or (iReportJID = 61903) Or (iReportJID = 61326) Then
            iNeedCost = 0
            sOrderByCon = ""
            ' Only report 61903 sends @iNeedCost = 1; 61902 and 61326 send 0.
            If iReportJID = 61903 Then
                iNeedCost = 1
            End If

            ' Both condition strings start empty before PChangeDeptCon and PChangeJBillDateCon
            ' receive them. A nonzero iJGoodsID then adds a goods filter to the date condition,
            ' and 0 means no goods filter.
            sDeptCon = ""
            PChangeDeptCon(sDeptCon)
            sDateCon = ""
            PChangeJBillDateCon(sDateCon)
            If Not iJGoodsID = 0 Then
                sDateCon = sDateCon & " and JGoodsID =" & iJGoodsID
            End If

            ' By default the group field is the raw sGroupByName. Day and month groupings replace
            ' it with a date expression and order by JBillDate.
            sGroupField = sGroupByName

            If sGroupByName = "rdbJBillDate" Then
                sGroupField = " CONVERT(char(10), jbilldate, 102)"
                sOrderByCon = " Order By JBillDate"
            ElseIf sGroupByName = "rdbJMonth" Then
                ' Style 102 yields a 10-character yyyy.mm.dd string. Taking LEN minus 3 characters
                ' (7) drops the ".dd" and leaves yyyy.mm, so the rows group by month.
                sGroupField = " SUBSTRING(CONVERT(char(10), JBillDate, 102),1,LEN(CONVERT(char(10), jbilldate, 102))-3)"
                sOrderByCon = " Order By JBillDate"
            End If
            ' Year*100+month turns each bound into a single integer such as YYYYMM. Integers built
            ' this way sort in month order, and they are passed as @sBeginYM and @sEndYM. Both
            ' dates must parse with CDate or this step throws.
            iFirstYM = CDate(sJBillDate1).Year * 100 + CDate(sJBillDate1).Month
            iLastYM = CDate(sJBillDate2).Year * 100 + CDate(sJBillDate2).Month
            'CPosBillListCount 
            If sGroupByName = "rdbJBillDate" Then
                ' The stored procedure call is built as one string. Single quotes in
                ' sVSelectCondition are doubled so it stays inside the @Con literal. Day grouping
                ' is the only case that also sends @iGroupID = 1; the other call is otherwise
                ' identical.
                oReportDataSet = objClientData.PRunSelectCmd(("exec CPosBillListCount @sMachineCode='" & BasicClientData.iDALPara(2) & "',@Fields='" & sFields + "',@GroupFields =' group by " & sGroupField & "',@Con='" & Replace(sVSelectCondition, "'", "''") & "',@OrderByCon='" & sOrderByCon & "',@DateCon='" & sDateCon & "',@iNeedCost=" & iNeedCost & ",@sDeptID='" & sDeptCon & "',@sGoodsID='" & iJGoodsID & "',@sBeginYM=" & iFirstYM & ",@sEndYM=" & iLastYM & ",@iGroupID = 1"))
            Else
                oReportDataSet = objClientData.PRunSelectCmd(("exec CPosBillListCount @sMachineCode='" & BasicClientData.iDALPara(2) & "',@Fields='" & sFields + "',@GroupFields =' group by " & sGroupField & "',@Con='" & Replace(sVSelectCondition, "'", "''") & "',@OrderByCon='" & sOrderByCon & "',@DateCon='" & sDateCon & "',@iNeedCost=" & iNeedCost & ",@sDeptID='" & sDeptCon & "',@sGoodsID='" & iJGoodsID & "',@sBeginYM=" & iFirstYM & ",@sEndYM=" & iLastYM))
            End If
            ' For class grouping, the class list for function 30600 is read from TBasicSort, and
            ' PGroupByDataTable regroups the result on JClassID, passing iJClassID. PGetPrice is
            ' then called with the JGridQty column, an amount column and a target price column
            ' name, which differ between 61902 and 61326.
            If (sGroupByID = "JClassID") Then
                oTempDataSet = objClientData.PRunSelectCmd("select JID,JClassCode,JClassName,JParentID from TBasicSort where JFunctionID = 30600")
                oReportDataSet = oRowColumn.PGroupByDataTable(oReportDataSet.Tables(0), _
                                                                 "JClassID", _
                                                                 oTempDataSet.Tables(0), _
                                                                 iJClassID)
                If iReportJID = 61902 Then
                    oRowColumn.PGetPrice(oReportDataSet.Tables(0), "JGridQty", "JGridAmt", "JGridPrice")
                ElseIf iReportJID = 61326 Then
                    oRowColumn.PGetPrice(oReportDataSet.Tables(0), "JGridQty", "JPointSaleAmt", "JPointSalePrice")
                End If
            Else
                ' When not grouping by class, the unnamed first column from the date expressions
                ' is renamed JBillDate (day) or JYearMonth (month). Other groupings keep the names
                ' the procedure returned.
                If sGroupByName = "rdbJBillDate" Then
                    oReportDataSet.Tables(0).Columns(0).ColumnName = "JBillDate"
                ElseIf sGroupByName = "rdbJMonth" Then
                    oReportDataSet.Tables(0).Columns(0).ColumnName = "JYearMonth"
                End If
            End If
        ElseIf (iReportJID = 61701) Or (iReportJID = 61702) Then
            ' Reports 61701 and 61702 query the view directly. Unlike the first branch, non-date
            ' grouping here renames no column.
            If sGroupByName = "rdbJBillDate" Then
                oReportDataSet = objClientData.PSelectByFields(sVTableName, _
                                                  sFields, _
                                                  " group by CONVERT(char(10), jbilldate, 102)")
                oReportDataSet.Tables(0).Columns(0).ColumnName = "JBillDate"
            Else
                oReportDataSet = objClientData.PSelectByFields(sVTableName, _
                                                  sFields, " group by " & sGroupByName)
            End If
        End If
    End Sub
End Class
