' Sets up sorting, subtotal rows and row colours on thisGrid for the report picked by iReportJID,
' after the grid holds that report's columns and data. It reads form fields such as sGroupByID,
' sGroupByName, sGroupByCode, iTradeVer, iAccFormatID and bIsCollect. A first Select Case picks a
' key column index i and whether sorting is allowed, and leaves early for reports it does not list
' or that need no styling. A second Select Case uses i to apply one of the shared helpers
' (PSingleLevelStyle, PMulLevelStyle, PMultiTotalStyle, PSubTotalAndAllTotal) or builds subtotals
' with the grid's own Subtotal calls.
Imports ClientShare
Imports ClientDataManage
Imports AccEdit
Imports BasicEdit
Imports System.Data.SqlClient
Imports System.DateTime
Imports C1.Win.C1Chart
Imports Microsoft.Office.Interop

Partial Public Class TSReportOutputForm
    Inherits UIBrowseForm

    '总帐报表模块(一般设置)
    Private Sub PSetUpGeneralTotal()
        ' i holds the key column index handed to the styling helpers in the second Select Case; it
        ' stays -1 when no branch sets it or no matching column exists, and -1 is passed on
        ' unchanged.
        Dim i As Integer = -1
        ' The first pass chooses the key column and sort permission. Any report not listed here
        ' leaves through Case Else, so the second pass runs only for listed reports.
        Select Case iReportJID
            Case 61601, 61602, 61519, 61521, 61703, 61704, 61706, 61402, 61404
                ' These reports switch off grid sorting and leave at once, so they get no subtotal
                ' or row styling from this method.
                thisGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
                Exit Sub
            ' Large shared group. The usual path enables sorting and uses the first column whose
            ' name ends in "Code" as the key; the If chain below handles the exceptions.
            Case 61204, 61211, 61507, 61517, 61803, 61509, 61207, 61216, _
                61905, 61906, 61401, 61403, 61518, 61520, 61802, 61806, _
                61807, 61809, 61810, 61982, 61813, 61814, 61908, 61980, _
                61991, 61522, 61912, 61217, 61914, 61904, 61915, 61916, _
                61310, 61220, 61221, 61609, 61313, 61804, 61917, 61227, _
                61315, 61825, 62301, 61327, 61323, 61324, 61214, 61104, _
                61209, 61815, 61816, 61818, 61812, 61811, 61826, 61907, 61215, _
                61305, 61306, 61301, 61302, 61304, 61314, 61309, 61303, _
                61312, 61307, 61308, 61311, 61501, 61502, 61823, 61229, 61210, _
                61983, 61920, 61230, 61203, 61833, 61834, 61835, 61837, 61530, _
                61844, 61845, 61924, 61839, 61930, 61931, 61415, 61416, 61925, _
                61765, 61766, 61767, 61768, 61755, 61757, 61759, 61760, _
                61771, 61772, 61775, 61776, 61777, 61778, 61781, 61780
                ' For 61813 or 61814 with iTradeVer 6, grouping by season keys on a name column;
                ' any other grouping keys on a code column.
                If (iReportJID = 61813 _
                            Or iReportJID = 61814) And iTradeVer = 6 Then
                    If sGroupByID = "JSeasonID" Then
                        i = PFindLikeColIndex("*Name")
                    Else
                        i = PFindLikeColIndex("*Code")
                    End If
                    PGridAllowSort(True)
                ElseIf iReportJID = 61315 _
                        And iTradeVer = 6 _
                        And sGroupByID = "JGoodsID" Then
                    ' For 61315 with iTradeVer 6 grouped by goods, the method ends here with
                    ' neither a key column nor styling.
                    Exit Sub
                ElseIf iReportJID = 61803 And iAccFormatID = 1 Then
                    i = PFindLikeColIndex("*Name")
                    sGroupByName = "JGoodsName"
                Else
                    PGridAllowSort(True)
                    ' For 61204 with iTradeVer 6 grouped by either aux attribute, the pattern
                    ' "*Code*" matches Code anywhere in the name, not only at the end.
                    If iReportJID = 61204 And iTradeVer = 6 Then
                        If sGroupByID = "JAuxAttID2" Or sGroupByID = "JAuxAttID1" Then
                            i = PFindLikeColIndex("*Code*")
                            ' Exit Select leaves the outer Select Case, so the "*Code" lookup
                            ' below does not replace the index just found.
                            Exit Select
                        End If
                    End If
                    ' Default key for the shared group: the first column whose name ends in
                    ' "Code".
                    i = PFindLikeColIndex("*Code")
                End If
            ' These two reports disable sorting but still key on a code column for styling.
            Case 61707, 61819
                PGridAllowSort(False)
                i = PFindLikeColIndex("*Code")
            Case 61504, 61503, 61512, 61511
                ' Grouping by bill date keys on JBillDate. Any other grouping keys on the column
                ' named in sGroupByCode. Each lookup checks Contains first, so a missing column
                ' leaves i at -1.
                If sGroupByName = "rdbJBillDate" Then
                    If thisGrid.Cols.Contains("JBillDate") Then
                        i = thisGrid.Cols("JBillDate").Index
                    End If
                Else
                    If thisGrid.Cols.Contains(sGroupByCode) Then
                        i = thisGrid.Cols(sGroupByCode).Index
                    End If
                End If
                PGridAllowSort(True)
            ' Same as the group above, plus a month grouping that keys on JYearMonth.
            Case 61902, 61903, 61326
                If sGroupByName = "rdbJBillDate" Then
                    If thisGrid.Cols.Contains("JBillDate") Then
                        i = thisGrid.Cols("JBillDate").Index
                    End If
                ElseIf sGroupByName = "rdbJMonth" Then
                    If thisGrid.Cols.Contains("JYearMonth") Then
                        i = thisGrid.Cols("JYearMonth").Index
                    End If
                Else
                    If thisGrid.Cols.Contains(sGroupByCode) Then
                        i = thisGrid.Cols(sGroupByCode).Index
                    End If
                End If
                PGridAllowSort(True)
            ' Same pattern, with an item-type grouping that keys on the JItemType column.
            Case 61701, 61702
                If sGroupByName = "rdbJBillDate" Then
                    If thisGrid.Cols.Contains("JBillDate") Then
                        i = thisGrid.Cols("JBillDate").Index
                    End If
                ElseIf sGroupByID = "JItemType" Then
                    If thisGrid.Cols.Contains("JItemType") Then
                        i = thisGrid.Cols("JItemType").Index
                    End If
                Else
                    If thisGrid.Cols.Contains(sGroupByCode) Then
                        i = thisGrid.Cols(sGroupByCode).Index
                    End If
                End If
                PGridAllowSort(True)
            ' The key column name comes from sGroupByID by dropping its last two characters and
            ' appending "Code". For example, "JGoodsID" becomes "JGoods" + "Code" = "JGoodsCode".
            Case 61205, 61213, 61206, 61212, 61105, 61836
                If thisGrid.Cols.Contains(Mid(sGroupByID, 1, Len(sGroupByID) - 2) + "Code") Then
                    i = thisGrid.Cols(Mid(sGroupByID, 1, Len(sGroupByID) - 2) + "Code").Index
                End If
                ' For 61206 and 61212, a bill-date grouping replaces that derived index with
                ' JBillDate's.
                If iReportJID = 61206 Or iReportJID = 61212 Then
                    If sGroupByID = "JBillDate" Then
                        i = thisGrid.Cols("JBillDate").Index
                    End If
                End If
                PGridAllowSort(True)
            ' Same derivation of the code column from sGroupByID, without the bill-date override.
            Case 61103, 61228
                If thisGrid.Cols.Contains(Mid(sGroupByID, 1, Len(sGroupByID) - 2) + "Code") Then
                    i = thisGrid.Cols(Mid(sGroupByID, 1, Len(sGroupByID) - 2) + "Code").Index
                End If
                PGridAllowSort(True)
            ' These key on a name column and leave sorting settings as they were.
            Case 61219, 61821, 61607
                i = PFindLikeColIndex("*Name")
            Case 61805
                i = PFindLikeColIndex("*Name")
                PGridAllowSort(True)
            ' No key column or sort change here; the second pass colours rows by level for these
            ' reports.
            Case 61751, 61754
            ' Bill-date reports always key on JBillDate when the column is present.
            Case 61223, 61224
                If thisGrid.Cols.Contains("JBillDate") Then
                    i = thisGrid.Cols("JBillDate").Index
                End If
                PGridAllowSort(True)
            Case 61319
                i = PFindLikeColIndex("*Code")
                PGridAllowSort(True)
            Case 61325
                ' A season grouping keys on a name column; other groupings key on a code column.
                If sGroupByID = "JSeasonID" Then
                    i = PFindLikeColIndex("*Name")
                Else
                    i = PFindLikeColIndex("*Code")
                End If
                PGridAllowSort(True)
            Case 61817
                If sGroupByID = "JSeasonID" Then
                    i = PFindLikeColIndex("*Name")
                Else
                    i = PFindLikeColIndex("*Code")
                End If
                PGridAllowSort(True)
            Case 61901
                ' Collected (bIsCollect) output keys on a date column; detail output keys on the
                ' goods code column.
                If bIsCollect Then
                    i = PFindLikeColIndex("*Date")
                Else
                    i = PFindLikeColIndex("*GoodsCode")
                End If
                PGridAllowSort(True)
            Case 61910
                i = PFindLikeColIndex("*Code")
                PGridAllowSort(True)
            ' These reports need no key column here; the second pass sorts or subtotals them by
            ' fixed column names.
            Case 61763, 61406, 61708, 61208, 61752, 61753, 61763, 61764
            Case 61827
                ' Fixed key at column index 1; the second pass sends it to PSingleLevelStyle
                ' through Case Else.
                i = 1
            ' No key column; the second pass builds totals by fixed column names.
            Case 61911, 61782
            Case 61846
                i = PFindLikeColIndex("*Code")
                PGridAllowSort(True)
                ' Set after PGridAllowSort so that multi-column sorting replaces whatever sort
                ' mode that helper chose.
                thisGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.MultiColumn
            Case 61847
                PGridAllowSort(False)
                ' Likewise set after the helper, so sorting ends up fully off for this report.
                thisGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
            ' Reports not listed above get no sorting or styling changes from this method.
            Case Else
                Exit Sub
        End Select
        ' The second pass applies totals and row styles. Reports without their own case go to Case
        ' Else, which mostly means PSingleLevelStyle on the key column.
        Select Case iReportJID
            Case 61847
            ' Single-level styling on the code column, after multi-column sorting was enabled
            ' above.
            Case 61846
                PSingleLevelStyle(i)
            Case 61219, 61821
                ' Multi-level styling; no key column is needed.
                PMulLevelStyle()
            Case 61763
                Dim iRow As Integer
                ' Sort by year first so that the row colours below are applied in the final
                ' display order.
                thisGrid.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, thisGrid.Cols("JYear").Index)
                ' The loop starts at row 2, leaving the first two rows unchanged.
                For iRow = 2 To thisGrid.Rows.Count - 1
                    Dim sMemo As String
                    sMemo = Convert.ToString(thisGrid.Rows(iRow)("JMemo"))
                    ' Rows are coloured by their JMemo text: day-total, month-total and
                    ' year-to-date rows each get their own colour.
                    If sMemo = "本日合计" Then
                        thisGrid.Rows(iRow).StyleNew.BackColor = Color.Linen
                    ElseIf sMemo = "本月合计" Then
                        thisGrid.Rows(iRow).StyleNew.BackColor = Color.Beige
                    ElseIf sMemo = "本年累计" Then
                        thisGrid.Rows(iRow).StyleNew.BackColor = Color.Moccasin
                    Else
                        ' Every other row is set back to Transparent, so colours from an earlier
                        ' pass do not remain.
                        thisGrid.Rows(iRow).StyleNew.BackColor = Color.Transparent
                    End If
                Next
            Case 61751, 61754
                Dim iRow As Integer
                Dim iLevel As Integer

                ' Rows are coloured by the numeric JLastLevelID: level 0 Linen, 2 FloralWhite, 3
                ' Beige, 4 Moccasin. Level 1 and any other level keep their current colour.
                For iRow = 2 To thisGrid.Rows.Count - 1
                    ' Convert.ToInt32 throws on text that is not a number.
                    iLevel = Convert.ToInt32(thisGrid.Rows(iRow)("JLastLevelID"))
                    Select Case iLevel
                        Case 0
                            thisGrid.Rows(iRow).StyleNew.BackColor = Color.Linen
                        Case 1
                        Case 2
                            thisGrid.Rows(iRow).StyleNew.BackColor = Color.FloralWhite
                        Case 3
                            thisGrid.Rows(iRow).StyleNew.BackColor = Color.Beige
                        Case 4
                            thisGrid.Rows(iRow).StyleNew.BackColor = Color.Moccasin
                        Case Else
                    End Select
                Next
            Case 61753
                ' These reports only need ascending order by year.
                thisGrid.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, thisGrid.Cols("JYear").Index)
            Case 61764
                thisGrid.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, thisGrid.Cols("JYear").Index)
            Case 61752
                ' Sort by account code and then by year, so each account's years sit together.
                thisGrid.Sort( _
                    C1.Win.C1FlexGrid.SortFlags.Ascending, _
                    thisGrid.Cols("JAccCode").Index, _
                    thisGrid.Cols("JYear").Index)
            Case 61325
                ' Goods grouping labels its total rows "小计"; every other grouping labels them
                ' "汇总". Both use "总计" for the grand total.
                If sGroupByID = "JGoodsID" Then
                    Call PMultiTotalStyle(i, "小计", "总计")
                Else
                    Call PMultiTotalStyle(i, "汇总", "总计")
                End If
            Case 61803
                If iAccFormatID = 1 Then
                    ' Format 1 builds goods-name subtotals plus a grand total through the shared
                    ' helper, using the column and group name set in the first pass.
                    Call PSubTotalAndAllTotal("JGoodsName", _
                        "JGoodsCode", "", "JGoodsName", "JGoodsName")
                Else
                    ' Other formats sort by JGoodsID and then style single-level on the key
                    ' column.
                    thisGrid.Refresh()
                    thisGrid.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, _
                       thisGrid.Cols("JGoodsID").Index)
                    Call PSingleLevelStyle(i)
                End If
            Case 61817
                Call PMultiTotalStyle(i, "小计", "总计")
            Case 61103, 61228, 62301
                ' With iTradeVer 6, goods, supplier/client-goods and season groupings each get
                ' subtotals and a grand total on their own name and code columns. All other cases
                ' fall back to single-level styling.
                If iTradeVer = 6 Then
                    Select Case sGroupByID
                        Case "JGoodsID"
                            Call PSubTotalAndAllTotal("JGoodsName", _
                                        "JGoodsCode", "", "JGoodsCode", "JGoodsCode")
                        Case "JSupClientJGoodsID"
                            Call PSubTotalAndAllTotal("JSupClientName", _
                                        "JSupClientCode", "", "JSupClientCode", "JSupClientCode")
                        Case "JSeasonID"
                            Call PSubTotalAndAllTotal("JSeasonName", _
                                        "JSeasonName", "", "JSeasonName", "JSeasonName")
                        Case Else
                            Call PSingleLevelStyle(i)
                    End Select
                Else
                    Call PSingleLevelStyle(i)
                End If
            Case 61902, 61326
                ' Goods grouping under iTradeVer 6 gets subtotals and a grand total; anything else
                ' gets single-level styling.
                If iTradeVer = 6 Then
                    If sGroupByID = "JGoodsID" Then
                        Call PSubTotalAndAllTotal("JGoodsName", _
                            "JGoodsCode", "", "JGoodsCode", "JGoodsCode")
                    Else
                        PSingleLevelStyle(i)
                    End If
                Else
                    Call PSingleLevelStyle(i)
                End If
            Case 61607
                ' Subtotals are grouped on the supplier/client code column.
                Call PSubTotalAndAllTotal("JSupClientCode", _
                                       "JSupClientCode", "", "JSupClientCode", "JSupClientCode")
            Case 61910
                ' Subtotals are grouped by bill date and keyed on the handler code column.
                Call PSubTotalAndAllTotal("JBillDate", _
                      "JHandleCode", "", "JHandleCode", "JHandleCode")
            Case 61782
                Call PSubTotalAndAllTotal("JBillCode", _
                       "JBillDate", "JEmpName", "JEmpName", "JEmpName")
            Case 61911
                ' Format 0 groups dates under the second date column, and format 1 groups them
                ' under the salesperson. Any other format value applies no styling.
                Select Case iAccFormatID
                    Case 0
                        Call PSubTotalAndAllTotal("JBillDate", _
                        "JBillDate2", "", "JBillDate2", "JBillDate2")
                    Case 1
                        Call PSubTotalAndAllTotal("JBillDate", _
                        "JSaleName", "", "JSaleName", "JSaleName")
                End Select
            Case 61708
                ' Earlier subtotal rows are removed first, so running this again does not stack
                ' extra total rows.
                thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)
                ' The outline tree is drawn in the bank name column, with tree lines and buttons
                ' turned off (TreeStyleFlags.None).
                thisGrid.Tree.Column = thisGrid.Cols("JBankName").Index
                thisGrid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
                Dim iCol As Integer
                Dim iStart As Integer = 0
                Dim iEnd As Integer = thisGrid.Cols.Count - 1
                iCol = iStart
                Do While (iCol <= iEnd)
                    Dim sColName As String
                    sColName = thisGrid.Cols(iCol).Name
                    ' Only numeric-looking columns are summed. Names containing Qty or Amt
                    ' anywhere match, and so do names ending in Count. For example, "JSaleQty"
                    ' matches but "JCountNo" does not.
                    If sColName Like "*Qty*" Or sColName Like "*Amt*" Or sColName Like "*Count" Then
                        ' Level 0 sums each run of adjacent rows that share a JBankType value and
                        ' labels it "小计". Because Subtotal groups consecutive equal values,
                        ' unsorted data gives one subtotal per run.
                        thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, thisGrid.Cols("JBankType").Index, thisGrid.Cols("JBankType").Index, thisGrid.Cols(sColName).Index, "小计")
                        ' Level 1 with group column -1 adds one grand-total row over the whole
                        ' grid, labelled "合计".
                        thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, -1, thisGrid.Cols(sColName).Index, "合计")
                    End If
                    iCol += 1
                Loop
                ' Colours for the grand-total and level-0 subtotal styles, with black text for
                ' readability.
                thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.GrandTotal).BackColor = Color.Wheat
                thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal0).BackColor = Color.SandyBrown
                thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal0).ForeColor = Color.Black
                thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.GrandTotal).ForeColor = Color.Black
            Case 61406
                ' Same subtotal layout as the bank report, with single-column sorting, the tree in
                ' the goods name column and groups by goods class.
                thisGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.SingleColumn
                thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)
                thisGrid.Tree.Column = thisGrid.Cols("JGoodsName").Index
                thisGrid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
                Dim iCol As Integer
                Dim iStart As Integer = 0
                Dim iEnd As Integer = thisGrid.Cols.Count - 1
                iCol = iStart
                Do While (iCol <= iEnd)
                    Dim sColName As String
                    sColName = thisGrid.Cols(iCol).Name
                    If sColName Like "*Qty*" Or sColName Like "*Amt*" Or sColName Like "*Count" Then
                        thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, thisGrid.Cols("JGoodsClass").Index, thisGrid.Cols("JGoodsClass").Index, thisGrid.Cols(sColName).Index, "小计")
                        thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, -1, thisGrid.Cols(sColName).Index, "合计")
                    End If
                    iCol += 1
                Loop
                thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.GrandTotal).BackColor = Color.Wheat
                thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal0).BackColor = Color.SandyBrown
                thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal0).ForeColor = Color.Black
                thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.GrandTotal).ForeColor = Color.Black
            Case 61507, 61517
                Select Case iAccFormatID
                    Case 0
                        ' Format 0 rebinds the grid to the report data set, reapplies formatting,
                        ' clears old totals and styles single-level.
                        thisGrid.DataSource = oReportDataSet
                        PSetGridFormated(oReportDataSet)
                        thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)
                        PSingleLevelStyle(i)

                    Case 1, 2, 3
                        ' Formats 1 to 3 map to inner cases 0 to 2 by subtracting one.
                        Select Case iAccFormatID - 1
                            Case 0
                                thisGrid.DataSource = oReportDataSet
                                PSetGridFormated(oReportDataSet)
                                thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)
                                ' Sorting by department and then class name must come before
                                ' Subtotal, so that equal class names sit next to each other and
                                ' form one group.
                                thisGrid.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, thisGrid.Cols("JDeptCode").Index, thisGrid.Cols("JClassName").Index)
                                Dim iCol As Integer
                                Dim iStart As Integer = 0
                                Dim iEnd As Integer = thisGrid.Cols.Count - 1
                                iCol = iStart
                                Do While (iCol <= iEnd)
                                    Dim sColName As String
                                    sColName = thisGrid.Cols(iCol).Name
                                    If sColName Like "*Qty*" Or sColName Like "*Amt*" Or sColName Like "*Count" Then
                                        ' Here level 0 is the grand total and level 1 is a
                                        ' subtotal per class name. "{0}" in the caption is
                                        ' replaced with the group's value.
                                        thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, iCol, "合计")
                                        thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, thisGrid.Cols("JClassName").Index, iCol, "{0} 小计")
                                    End If
                                    iCol += 1
                                Loop

                            Case 1
                                thisGrid.DataSource = oReportDataSet
                                PSetGridFormated(oReportDataSet)
                                thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)
                                ' Supplier/client format: sort by its code, then add a grand total
                                ' and one subtotal per code.
                                thisGrid.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, thisGrid.Cols("JSupClientCode").Index)
                                Dim iCol As Integer
                                Dim iStart As Integer = 0
                                Dim iEnd As Integer = thisGrid.Cols.Count - 1
                                iCol = iStart
                                Do While (iCol <= iEnd)
                                    Dim sColName As String
                                    sColName = thisGrid.Cols(iCol).Name
                                    If sColName Like "*Qty*" Or sColName Like "*Amt*" Or sColName Like "*Count" Then
                                        thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, iCol, "合计")
                                        thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, thisGrid.Cols("JSupClientCode").Index, thisGrid.Cols("JSupClientCode").Index, iCol, "{0} 小计")
                                    End If
                                    iCol += 1
                                Loop
                            Case 2
                                Dim dsTmp As DataSet
                                ' Format 3 loads a separate result by running the query text in
                                ' sSqlTextTmp and binds the grid to it instead of oReportDataSet.
                                dsTmp = objClientData.PRunSelectCmd(sSqlTextTmp)
                                thisGrid.DataSource = dsTmp
                                PSetGridFormated(dsTmp)
                                thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)
                                PSingleLevelStyle(i)
                        End Select
                        ' These colours are applied for formats 1 to 3. Here the grand total takes
                        ' SandyBrown and level-0 subtotals take Wheat, the reverse of the bank and
                        ' goods reports.
                        thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.GrandTotal).BackColor = Color.SandyBrown
                        thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.GrandTotal).ForeColor = Color.Black
                        thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal0).BackColor = Color.Wheat
                        thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal0).ForeColor = Color.Black
                End Select
                ' ID columns are hidden whenever present, whatever the format value.
                If thisGrid.Cols.Contains("JDeptID") Then
                    thisGrid.Cols("JDeptID").Visible = False
                End If
                If thisGrid.Cols.Contains("JSupClientID") Then
                    thisGrid.Cols("JSupClientID").Visible = False
                End If
            Case 61208
                Select Case iAccFormatID
                    Case 0
                        ' Format 0 sorts by date and then department, and styles on the bill code
                        ' column rather than on i.
                        thisGrid.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, thisGrid.Cols("JBillDate").Index, thisGrid.Cols("JDeptCode").Index)
                        thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)
                        ' The index comes from a fixed column name, because the first pass set no
                        ' key column for this report.
                        PSingleLevelStyle(thisGrid.Cols("JBillCode").Index)
                    Case 1
                        ' Format 1 sorts by supplier/client code before subtotaling. The outline
                        ' tree sits in the bill code column.
                        thisGrid.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, thisGrid.Cols("JSupClientCode").Index)
                        thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)
                        thisGrid.Tree.Column = thisGrid.Cols("JBillCode").Index
                        Dim iCol As Integer
                        Dim iStart As Integer = 0
                        Dim iEnd As Integer = thisGrid.Cols.Count - 1
                        iCol = iStart
                        Do While (iCol <= iEnd)
                            Dim sColName As String
                            sColName = thisGrid.Cols(iCol).Name
                            If sColName Like "*Qty*" Or sColName Like "*Amt*" Or sColName Like "*Count" Then
                                thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, iCol, "合计")
                                thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, thisGrid.Cols("JSupClientCode").Index, thisGrid.Cols("JSupClientCode").Index, iCol, "{0} 小计")
                            End If
                            iCol += 1
                        Loop
                    Case 2
                        ' Format 2 moves the supplier/client column right after the department
                        ' column, then sorts by both, so totals group by supplier within each
                        ' department.
                        thisGrid.Cols("JSupClientCode").Move(thisGrid.Cols("JDeptCode").Index + 1)
                        thisGrid.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, thisGrid.Cols("JDeptCode").Index, thisGrid.Cols("JSupClientCode").Index)
                        thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)
                        thisGrid.Tree.Column = thisGrid.Cols("JBillCode").Index
                        Dim iCol As Integer
                        Dim iStart As Integer = 0
                        Dim iEnd As Integer = thisGrid.Cols.Count - 1
                        iCol = iStart
                        Do While (iCol <= iEnd)
                            Dim sColName As String
                            sColName = thisGrid.Cols(iCol).Name
                            If sColName Like "*Qty*" Or sColName Like "*Amt*" Or sColName Like "*Count" Then
                                thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, iCol, "合计")
                                thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, thisGrid.Cols("JSupClientCode").Index, thisGrid.Cols("JSupClientCode").Index, iCol, "{0} 小计")
                            End If
                            iCol += 1
                        Loop
                    Case Else
                End Select
                ' Shared colours for every format of this report, including values that matched no
                ' case.
                thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.GrandTotal).BackColor = Color.SandyBrown
                thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.GrandTotal).ForeColor = Color.Black
                thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal0).BackColor = Color.Wheat
                thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal0).ForeColor = Color.Black
            Case 61805
                ' Class grouping gets multi-level styling; other groupings are styled on the name
                ' key column.
                If sGroupByID = "JClassID" Then
                    PMulLevelStyle()
                Else
                    Call PSingleLevelStyle(i)
                End If

            Case 61204
                ' Class grouping gets multi-level styling. Under iTradeVer 6, goods grouping
                ' re-enables sorting and builds goods subtotals; every other case is single-level.
                If sGroupByID = "JClassID" Then
                    Call PMulLevelStyle()
                ElseIf iTradeVer = 6 Then
                    Select Case sGroupByID
                        Case "JGoodsID"
                            PGridAllowSort(True)
                            Call PSubTotalAndAllTotal("JGoodsName", _
                               "JGoodsCode", "", "JGoodsCode", "JGoodsCode")
                        Case Else
                            PSingleLevelStyle(i)
                    End Select
                Else
                    PSingleLevelStyle(i)
                End If
            ' Reports without their own case above, including most of the shared group from the
            ' first pass.
            Case Else
                ' For 61813 or 61814 with iTradeVer 6, goods grouping is single-level. Other
                ' groupings get "汇总" subtotals and a "总计" grand total.
                If (iReportJID = 61813 Or iReportJID = 61814) And iTradeVer = 6 Then
                    If sGroupByID = "JGoodsID" Then
                        PSingleLevelStyle(i)
                    Else
                        PMultiTotalStyle(i, "汇总", "总计")
                    End If
                ElseIf iReportJID = 61315 And iTradeVer = 6 And (sGroupByID = "JSeasonID" Or sGroupByID = "JSupClientJGoodsID") Then
                    ' For 61315 with iTradeVer 6, season and supplier/client-goods groupings end
                    ' with no styling, as goods grouping already did in the first pass.
                    Exit Sub
                ElseIf iReportJID = 61204 And sGroupByID = "JClassID" Then
                    Call PMulLevelStyle()
                Else
                    ' Default: single-level styling on the key column chosen in the first pass,
                    ' which may be -1.
                    Call PSingleLevelStyle(i)
                End If
        End Select
    End Sub


End Class
