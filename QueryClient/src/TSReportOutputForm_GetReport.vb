' Loads the selected report on a background thread, then shapes the grid that shows it: it binds
' the result and applies per-report column visibility, widths, formats, captions and list lookups,
' and blanks zero values. PGetReport drives the whole sequence. It relies on form-level state
' shared across the partial class, such as oReportDataSet, oReportBodyDataSet, sVTableName,
' iReportJID and the format strings. Column settings come from TBodyCol rows for the current
' iReportJID, read twice: once for rows with JIsPrint = 0 and once for rows with JIsPrint = 1. The
' other helpers build a price field list, insert per-goods subtotal rows, and assemble a bank
' ledger with an opening balance row and per-date subtotals.
Imports ClientShare
Imports System.Threading
Imports System.Threading.Thread

Partial Public Class TSReportOutputForm
    Inherits ClientShare.UIBrowseForm

    ''' <summary>
    ''' Resolves the view table name, date range and top setting before loading, so the worker
    ''' thread and the grid binding below both use the values picked for this run.
    ''' </summary>
    Private Sub PGetReport()
        PGetVTableName()
        PChooseReportDate()
        PChooseReportTop()
        ' bGettingReport guards against starting a second load while one is in progress; if it is
        ' already set, no thread is started and the method goes straight on to shaping the grid.
        If bGettingReport = False Then
            bGetReportDone = False
            bGettingReport = True

            Dim tGetReport As Thread = New Thread(AddressOf PThreadGetReport)
            tGetReport.Start()

            ' Polls every 100 ms and pumps window messages so the form stays responsive. Control
            ' passes below only once bGettingReport has been cleared, so the rest of the method
            ' sees the loaded oReportDataSet.
            While bGettingReport = True
                System.Threading.Thread.Sleep(100)
                Application.DoEvents()
            End While
        End If

        ' Report codes in this list skip PChangeDateTimeToDate; every other code has
        ' oReportDataSet passed through it.
        Select Case iReportJID
            Case 61503, 61504, 61902, 61903, 61904, 61701, 61702, 61706, 61305, 61306, 61901, 61705, 61910, 61512, 61511, 61822, _
                        61223, 61224, 61524, 61917, 61229, 61321, 61322, 61919, 61203, 61326, 61206, 61212, 61827, 61837, 61836, _
                        61844, 61845, 61751, 61911
            Case Else
                oRowColumn.PChangeDateTimeToDate(oReportDataSet)
        End Select

        Dim sSelectCon As String
        ' The first TBodyCol read takes the JIsPrint = 0 rows plus whatever
        ' PNotDisplayAmtCondition adds for the Amt, Price, Amount and GPPercent field patterns.
        sSelectCon = " Where JFunctionID = " & iReportJID & " and (JIsPrint = 0" & PNotDisplayAmtCondition("JFieldName", "'%Amt%'", True) & _
                            PNotDisplayAmtCondition("JFieldName", "'%Price%'", True) & _
                            PNotDisplayAmtCondition("JFieldName", "'%Amount%'", True) & _
                            PNotDisplayAmtCondition("JFieldName", "'%GPPercent%'", True) & ")"
        ' Unless iVerID is 40, JColorName rows are left out of the column set.
        If SystemShare.SystemPara.iVerID <> 40 Then sSelectCon = sSelectCon & " and JFieldName <> 'JColorName'"
        oReportBodyDataSet = objClientData.PSelect("TBodyCol", sSelectCon)
        PChangeBodyFieldNameWithReportColumnName()
        ' A copy of the JIsPrint = 0 column rows is kept because oReportBodyDataSet is overwritten
        ' by the next query, and PHideNoPrintColumn needs this set later.
        oTempDataSet1 = oReportBodyDataSet.Copy()

        thisGrid.SetDataBinding(oReportDataSet, sVTableName)
        If iReportJID = 61203 Or iReportJID = 61909 Then
            thisGrid.Rows(thisGrid.Rows.Count - 1).StyleNew.BackColor = Color.Ivory
        End If
        ' The second read uses the same filters with JIsPrint = 1 and the flag passed as False;
        ' these rows drive widths, visibility and formats from here on.
        sSelectCon = " Where JFunctionID = " & iReportJID & " and (JIsPrint = 1" & PNotDisplayAmtCondition("JFieldName", "'%Amt%'", False) & _
                            PNotDisplayAmtCondition("JFieldName", "'%Price%'", False) & _
                            PNotDisplayAmtCondition("JFieldName", "'%Amount%'", False) & _
                            PNotDisplayAmtCondition("JFieldName", "'%GPPercent%'", False) & ")"
        If SystemShare.SystemPara.iVerID <> 40 Then sSelectCon = sSelectCon & " and JFieldName <> 'JColorName'"
        oReportBodyDataSet = objClientData.PSelect("TBodyCol", sSelectCon)
        PChangeColumnWidthWithBodyColumnWidth()
        ' If no JIsPrint = 1 column rows exist, a message is shown and the grid is reduced to an
        ' empty placeholder instead of being formatted.
        If oReportBodyDataSet.Tables(0).Rows.Count = 0 Then
            'getreport时，临时表已经为0时提示
            objMsg.PMsgIDFromXml(60074)
            ' Clone keeps the table structure but drops every row, so the rebinding shows headers
            ' only.
            oReportDataSet = oReportDataSet.Clone()
            thisGrid.SetDataBinding(oReportDataSet, sVTableName)
            thisGrid.Cols.Count = 1
            thisGrid.Rows.Count = 2
            thisGrid.Cols(0).Width = thisGrid.Rows(0).HeightDisplay * 2
        Else
            Select Case iReportJID
                Case 61901, 61524, 61911
                    If thisGrid.Cols.Contains("JID") = True Then thisGrid.Cols("JID").Visible = False
                    If oReportDataSet.Tables(0).Columns.Contains("JBillDate") = True Then
                        thisGrid.Cols("JBillDate").Format = "yyyy-MM-dd HH:mm:ss"
                    End If
                Case 61206, 61212
                    If oReportDataSet.Tables(0).Columns.Contains("JBillDate") = True Then
                        thisGrid.Cols("JBillDate").Format = "yyyy-MM-dd"
                    End If
                Case 61406
                    If thisGrid.Cols.Contains("JID") = True Then thisGrid.Cols("JID").Visible = False
                    If thisGrid.Cols.Contains("JClassID") = True Then thisGrid.Cols("JClassID").Visible = False
            End Select

            ' Report 61406 passes 3 to the header helper; every other report passes 2.
            oHeader.PHeaderCenterEtoC(thisGrid, IIf(iReportJID = 61406, 3, 2), oReportDataSet.Tables(0).Columns.Count)
            PChangeSpecificHeaderCaption()
            Select Case iReportJID
                Case 61207, 61905, 61906, 61216
                    oRowColumn.PCorrectColumnWidthWithQtyAmt(oReportBodyDataSet, thisGrid)
                Case Else
                    oRowColumn.PCorrectColumnWidth2(oReportBodyDataSet, thisGrid)
            End Select
            oRowColumn.PShowPrintColumn(oReportBodyDataSet.Tables(0), thisGrid)
            oRowColumn.PHideNoPrintColumn(oTempDataSet1.Tables(0), thisGrid)
            Select Case iReportJID
                Case 61103, 61902, 61228
                    If iTradeVer = 6 And sGroupByID = "JGoodsID" Then
                        If oReportDataSet.Tables(0).Columns.Contains("JAuxAttName1") = True Then
                            ' Int truncates the literal, so the column width becomes 78.
                            thisGrid.Cols("JAuxAttName1").Width = Int(78.76190476190476)
                        End If
                    End If
                Case 61805, 61823
                    If iTradeVer = 6 And sGroupByID = "JStockID" Then
                        If oReportDataSet.Tables(0).Columns.Contains("JAuxAttName1") = True Then
                            thisGrid.Cols("JAuxAttName1").Width = Int(78.76190476190476)
                        End If
                    End If
                Case 61204
                    If iTradeVer = 6 And sGroupByID = "JGoodsID" Then
                        If oReportDataSet.Tables(0).Columns.Contains("JClassName1") = True Then
                            thisGrid.Cols("JClassName1").Width = Int(78.76190476190476)
                        End If
                    End If
            End Select
            If iReportJID = 61920 Then
                sPercentFormat = "0.0000%"
            End If
            oRowColumn.PQtyPriceAmtFormat(thisGrid, sQtyFormat, sPriceFormat, sAmtFormat)
            oRowColumn.PPercentFormat(thisGrid, sPercentFormat)
            If iReportJID = 61901 Then
                If thisGrid.Cols.Contains("JDiscRate") = True Then thisGrid.Cols("JDiscRate").Format = "0.00"
            End If

            PChangSpecificColAlign()
            PRemoveCostFields()
            oRowColumn.PGetDTCaptionFromFG(oReportDataSet.Tables(0), thisGrid)
            PSetUpGeneralTotal()
            If iReportJID <> 61909 Then PChangeMultiUnit(oReportDataSet)
            PHideColumnsByReport()
            ' Row numbers are shown here only when the result has exactly two tables and the
            ' second one is empty.
            If oReportDataSet.Tables.Count = 2 Then
                If oReportDataSet.Tables(1).Rows.Count = 0 Then
                    PDispRowID()
                End If
            End If
            PDispAccList()
            PDispDeptList()
            PDisSupClientList()
            PDisItemList()
            PDisInnerSupClientList()
            PDisPersonList()
            PDisInExIDList()
            PDispAccFormat()
            PSetAccNameCode()

            If iTradeVer = 6 Then
                Select Case iReportJID
                    Case 61301, 61304, 61303, 61302, 61307, 61309, 61308, 61311, 61314, 61783
                        pnlReportFormatID.Enabled = True
                End Select
            End If
            PMergethisGridCols()
            ' Runs last in this branch, after all formats are set, so the zero-blanking and row
            ' numbering act on the final grid contents.
            PRemoveZeroFromDataSet(oReportDataSet, 0, oReportDataSet.Tables(0).Rows.Count - 1)
        End If
        PSetDetailGrid()
        Select Case iReportJID
            Case 61908, 61982, 61980, 61915, 61916, 61983
                PDispRowID()
                ' For these reports, row numbers are shown and then the number cell of the last
                ' row is cleared.
                thisGrid.Item(thisGrid.Rows.Count - 1, 0) = ""
        End Select

        PSetRowColor()
        ' Any report whose grid has a JGoodsCode column reuses the tbbEmail button, showing it
        ' with the caption 图片 (picture).
        If thisGrid.Cols.Contains("JGoodsCode") = True Then
            tbbEmail.Visible = True
            tbbEmail.Text = "图片"
        End If
    End Sub

    ''' <summary>
    ''' Builds a comma-separated list of price field names from the current column rows. For
    ''' example, rows JBuyPrice and JSalePrice give "JBuyPrice,JSalePrice", and no matches give "".
    ''' </summary>
    Private Function PGetDisplayPriceWith61805() As String
        Dim sFieldName As String = ""
        ' The filter '%Price' matches names that end in Price; JPointSalePrice and JPrice are
        ' always excluded.
        For Each oRow As DataRow In oReportBodyDataSet.Tables(0).Select("JFieldName like '%Price' and JFieldName <>'JPointSalePrice'  and JFieldName <> 'JPrice'")
            sFieldName = sFieldName & "," & oRow.Item("JFieldName")
        Next
        ' Each name is prefixed with a comma, so dropping the first character removes the leading
        ' one.
        If sFieldName.Length > 0 Then sFieldName = sFieldName.Substring(1, sFieldName.Length - 1)
        Return sFieldName
    End Function

    ''' <summary>
    ''' Inserts a 小计 (subtotal) row after each run of rows with the same JGoodsID. Qty and Amt
    ''' columns are summed over the whole copied table for that goods ID, so the rows must already
    ''' be grouped by goods ID.
    ''' </summary>
    Private Sub PGoodsIDSubtotal(ByRef oDS As DataSet)
        Dim oTmpDS As DataSet
        Dim oNewRow As DataRow
        Dim iGoodsID, iRowCount As Integer
        Dim oColumn As DataColumn
        oTmpDS = oDS.Copy
        iGoodsID = 0
        iRowCount = 0
        ' Iterates the copy so that insertions into oDS do not shift the rows being read. The last
        ' row is never visited, and tables with fewer than two rows get no subtotals.
        For I As Integer = 0 To oTmpDS.Tables(0).Rows.Count - 2
            ' A goods ID of 0 means no previous group has been seen yet. When the ID changes, the
            ' previous group's subtotal goes to I + iRowCount, because iRowCount counts the rows
            ' already inserted above.
            If iGoodsID <> oTmpDS.Tables(0).Rows(I).Item("JGoodsID") AndAlso iGoodsID <> 0 Then
                oNewRow = oDS.Tables(0).NewRow
                For Each oColumn In oTmpDS.Tables(0).Columns
                    If oColumn.ColumnName Like "*Qty*" Then
                        oNewRow(oColumn.ColumnName) = Format(oTmpDS.Tables(0).Compute("Sum(" & oColumn.ColumnName & ")", "JGoodsID=" & iGoodsID), sQtyFormat)
                    ElseIf oColumn.ColumnName Like "*Amt*" Then
                        oNewRow(oColumn.ColumnName) = Format(oTmpDS.Tables(0).Compute("Sum(" & oColumn.ColumnName & ")", "JGoodsID=" & iGoodsID), sAmtFormat)
                    End If
                Next
                oNewRow("JGoodsCode") = "小计"
                oDS.Tables(0).Rows.InsertAt(oNewRow, I + iRowCount)
                iRowCount = iRowCount + 1
            End If
            iGoodsID = oTmpDS.Tables(0).Rows(I).Item("JGoodsID")
            ' At the last visited row, the final group's subtotal is placed after it. For example,
            ' copy rows A, A, B, X give oDS rows A, A, subtotal A, B, subtotal B, X.
            If I = oTmpDS.Tables(0).Rows.Count - 2 Then
                oNewRow = oDS.Tables(0).NewRow
                For Each oColumn In oTmpDS.Tables(0).Columns
                    If oColumn.ColumnName Like "*Qty*" Then
                        oNewRow(oColumn.ColumnName) = Format(oTmpDS.Tables(0).Compute("Sum(" & oColumn.ColumnName & ")", "JGoodsID=" & iGoodsID), sQtyFormat)
                    ElseIf oColumn.ColumnName Like "*Amt*" Then
                        oNewRow(oColumn.ColumnName) = Format(oTmpDS.Tables(0).Compute("Sum(" & oColumn.ColumnName & ")", "JGoodsID=" & iGoodsID), sAmtFormat)
                    End If
                Next
                iRowCount = iRowCount + 1
                oNewRow("JGoodsCode") = "小计"
                oDS.Tables(0).Rows.InsertAt(oNewRow, I + iRowCount)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads the ledger rows for one bank, adds an opening balance row from CBankAccGather, and
    ''' then derives running balances, a column sum and per-date subtotals.
    ''' </summary>
    Private Sub PGetDataBy61705(ByRef oMyDataDS As DataSet, ByVal iBankID As Integer, ByVal sBankName As String)
        Dim sSelectCon, sWQCon, sBankClassID As String
        If ClientDataManage.ClientPara.bReportAutoMemo = True Then
            ' With bReportAutoMemo set, JSummary is selected under the alias JMemo so the memo
            ' column shows the summary text.
            sFields = " JID,JBillType,JBillDate,JBankName,JMemo=JSummary,JSettlementName,JSheetNumber,JDebAmt,JCreAmt,JBalanceAmt "
        Else
            sFields = " JID,JBillType,JBillDate,JBankName,JMemo,JSettlementName,JSheetNumber,JDebAmt,JCreAmt,JBalanceAmt "
        End If

        sOrderFields = " order by JBillDate "
        sSelectCon = sVSelectCondition & " and JBankID =" & iBankID
        oMyDataDS = objClientData.PSelectByOrderFields(sVTableName, sFields, sSelectCon, sOrderFields)
        sWQCon = ""
        PChangeDeptCon(sWQCon)
        sBankClassID = "0"
        If sMaxBankClassCon IsNot Nothing Then
            If sMaxBankClassCon.Contains("=") = True Then
                ' Mid is 1-based, so IndexOf("=") + 2 starts just after the equals sign. For
                ' example, "JBankClassID = 5" yields "5".
                sBankClassID = Trim(Mid(sMaxBankClassCon, sMaxBankClassCon.IndexOf("=") + 2))
            ElseIf sMaxBankClassCon.Contains("(") And sMaxBankClassCon.Contains(")") Then
                ' Takes the text between the parentheses. For example, "JBankClassID in (3,4)" has
                ' "(" at 16 and ")" at 20, so it reads 3 characters from position 18, giving
                ' "3,4". If neither pattern is present, the class ID stays "0".
                sBankClassID = Trim(Mid(sMaxBankClassCon, sMaxBankClassCon.IndexOf("(") + 2, sMaxBankClassCon.IndexOfAny(")") - sMaxBankClassCon.IndexOf("(") - 1))
            End If
        End If
        ' Single quotes in the department and class values are doubled before they are embedded in
        ' the quoted procedure arguments.
        sSqlText = " exec CBankAccGather @sMachineCode=" & ClientDataManage.BasicClientData.iDALPara(2) & ",@sDeptID ='" & Replace(sWQCon, "'", "''") & "',@sBankID= '" & iBankID & _
                            "',@sBankClassID='" & Replace(sBankClassID, "'", "''") & "',@sBeginDate='" & CDate(sJBillDate1) & "',@sEndDate='" & CDate(sJBillDate2) & "'"
        Dim oTempDataSet As DataSet
        oTempDataSet = objClientData.PRunSelectCmd(sSqlText)
        Dim drTmp As DataRow
        ' The opening row is inserted at index 0, before the balance, sum and date helpers run, so
        ' they see it as the first row. Its JBalanceAmt is JOpenAmt from the procedure's first
        ' row, or 0 when the procedure returns no rows.
        drTmp = oMyDataDS.Tables(0).NewRow
        oMyDataDS.Tables(0).Rows.InsertAt(drTmp, 0)
        If oMyDataDS.Tables(0).Columns.Contains("JSummary") = True Then
            oMyDataDS.Tables(0).Rows(0).Item("JSummary") = "期初余额"
        ElseIf oMyDataDS.Tables(0).Columns.Contains("JMemo") = True Then
            oMyDataDS.Tables(0).Rows(0).Item("JMemo") = "期初余额"
        End If
        If oMyDataDS.Tables(0).Columns.Contains("JBankName") = True Then oMyDataDS.Tables(0).Rows(0).Item("JBankName") = sBankName
        If oTempDataSet.Tables(0).Rows.Count > 0 Then
            oMyDataDS.Tables(0).Rows(0).Item("JBalanceAmt") = oTempDataSet.Tables(0).Rows(0).Item("JOpenAmt")
        Else
            oMyDataDS.Tables(0).Rows(0).Item("JBalanceAmt") = 0
        End If
        oRowColumn.PGetBalanceAmtColumn(oMyDataDS, "JDebAmt", "JCreAmt", "JBalanceAmt")
        oRowColumn.PColumnSum(oMyDataDS, "JMemo", sQtyFormat, sAmtFormat)
        ' Clears JBalanceAmt on whatever is now the last row after PColumnSum.
        oMyDataDS.Tables(0).Rows(oMyDataDS.Tables(0).Rows.Count - 1).Item("JBalanceAmt") = System.DBNull.Value
        ' PInsertRowByDate returns a new data set, which replaces oMyDataDS before the debit and
        ' credit date subtotals are taken.
        oMyDataDS = oRowColumn.PInsertRowByDate(oMyDataDS, "JBillDate", "JMemo", 1)
        oRowColumn.PSubSumByDate(oMyDataDS, "JBillDate", "JDebAmt", sQtyFormat, sAmtFormat, 1)
        oRowColumn.PSubSumByDate(oMyDataDS, "JBillDate", "JCreAmt", sQtyFormat, sAmtFormat, 1)
    End Sub

    ''' <summary>
    ''' Works on thisGrid, where rows 0 and 1 come before the data rows. It blanks zero cells in
    ''' Decimal columns and writes the row number into column 0 of each data row.
    ''' </summary>
    Private Sub PRemoveZeroFromDataSet(ByVal oDataSet As DataSet, ByVal iFirstRowNumber As Integer, ByVal iLastRowNumber As Integer)
        Dim I, iRow As Integer
        Dim sColName As String
        ' With fewer than three rows there is no data row, and reading row 2 below would fail.
        If thisGrid.Rows.Count < 3 Then Exit Sub
        For I = 0 To thisGrid.Cols.Count - 1
            If thisGrid.Cols(I).DataType Is GetType(Decimal) Then
                sColName = thisGrid.Cols(I).Name
                Select Case sColName
                    ' These in/out quantity and amount columns keep their zeros.
                    Case "JSumInQty", "JSumInAmt", "JSumOutQty", "JSumOutAmt", "JCurrentInQty"

                    Case Else
                        For iRow = 2 To thisGrid.Rows.Count - 1
                            ' Data row 2 is numbered 1, row 3 is numbered 2, and so on; the
                            ' numbering is rewritten once for each Decimal column processed.
                            thisGrid.Rows(iRow).Item(0) = iRow - 1
                            If IsDBNull(thisGrid.Rows(iRow).Item(I)) = False Then
                                ' Only exact zeros become DBNull, so those cells display blank;
                                ' null cells are skipped.
                                If thisGrid.Rows(iRow).Item(I) = 0 Then
                                    thisGrid.Rows(iRow).Item(I) = System.DBNull.Value
                                End If
                            End If
                        Next
                End Select
            End If
        Next
        ' If no column triggered the numbering above, column 0 of row 2 is not numeric yet, so the
        ' data rows are numbered here.
        If IsNumeric(thisGrid.Rows(2).Item(0)) = False Then
            For iRow = 2 To thisGrid.Rows.Count - 1
                thisGrid.Rows(iRow).Item(0) = iRow - 1
            Next
        End If
    End Sub
End Class
