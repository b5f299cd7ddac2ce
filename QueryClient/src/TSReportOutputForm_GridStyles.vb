' Holds the TSReportOutputForm routines that shape the report grid after its data is loaded: zero
' cleanup, header and column formatting, sort settings, and C1FlexGrid subtotal rows with their
' colours. The subtotal styles (single-level, multi-level, two-level, grouped) each pick a tree
' column and add Sum subtotals for Qty, Amt and Count columns, then set the Subtotal0..Subtotal4
' cell styles. Columns whose names match "*Qty*", "*Amt*" or "*Count" are summed; a name like
' "JCountNo" is not, because "*Count" must end the name. Cost columns are removed from
' oReportDataSet by user permission, and a SQL filter fragment is built from the user's
' JQtyAmtManage flag.
Imports System.Data.SqlClient
Imports ClientDataManage.ClientPara
Imports ClientShare.UISupportForm
Imports ClientShare.AccMisc
Imports ClientShare.AccMaintain
Imports ClientShare.MultiDB
Imports Microsoft.Office.Interop
Imports BasicEdit.AddNew
Imports AccEdit.AccLoadUIData
Imports ClientShare.AccountInitiate
Imports ClientShare.AccountInfoModule
Imports ClientShare.MsgManage
Imports ClientShare.TranslateNumberToString

Partial Public Class TSReportOutputForm
    Inherits ClientShare.UIBrowseForm

    ''' <summary>
    ''' Uses objTmpDS only to clear zeros in every row (0 to Count-1) and to give the column count
    ''' for header centering. Widths and printable columns come from oReportBodyDataSet, and hidden
    ''' columns come from oTempDataSet1. The header call's second argument is 3 for report 61406 and
    ''' 2 for any other report.
    ''' </summary>
    Private Sub PSetGridFormated(ByVal objTmpDS As DataSet)

        PRemoveZeroFromDataSet(objTmpDS, 0, objTmpDS.Tables(0).Rows.Count - 1)

        oHeader.PHeaderCenterEtoC(thisGrid, IIf(iReportJID = 61406, 3, 2), objTmpDS.Tables(0).Columns.Count)

        PChangeSpecificHeaderCaption()

        oRowColumn.PCorrectColumnWidth2(oReportBodyDataSet, thisGrid)
        oRowColumn.PShowPrintColumn(oReportBodyDataSet.Tables(0), thisGrid)
        oRowColumn.PHideNoPrintColumn(oTempDataSet1.Tables(0), thisGrid)
        oRowColumn.PQtyPriceAmtFormat(thisGrid, sQtyFormat, sPriceFormat, sAmtFormat)
        oRowColumn.PPercentFormat(thisGrid, sPercentFormat)
    End Sub

    ''' <summary>
    ''' Clears old subtotal rows first so repeated calls do not stack totals. It then sorts, because
    ''' C1FlexGrid subtotals group adjacent rows with equal values, and unsorted data would split
    ''' one group into several rows. An empty sSortCol2 sorts on sSortCol1 alone.
    ''' </summary>
    Private Sub PSubTotalAndAllTotal(ByVal sTreeColName As String, ByVal sSortCol1 As String, ByVal sSortCol2 As String, ByVal sGroupFrom As String, ByVal sGroupTo As String)

        thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)
        thisGrid.Tree.Column = thisGrid.Cols(sTreeColName).Index
        thisGrid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        If sSortCol2 = "" Then
            thisGrid.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, thisGrid.Cols(sSortCol1).Index)
        Else
            thisGrid.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, thisGrid.Cols(sSortCol1).Index, thisGrid.Cols(sSortCol2).Index)
        End If
        Dim sColName As String

        For iCol As Integer = 0 To thisGrid.Cols.Count - 1
            sColName = thisGrid.Cols(iCol).Name
            ' Each summed column gets a level-0 grand total ("合计", groupOn -1) and a level-1
            ' subtotal ("小计") grouped on the columns from sGroupFrom through sGroupTo.
            If sColName Like "*Qty*" Or sColName Like "*Amt*" Or sColName Like "*Count" Then
                '公司 客户 供应商 用户 科目 账号 包装 行业 规格  区域  等分组的Count字段的小计与表头的“合计”字段相同？
                thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, iCol, "合计")
                thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, thisGrid.Cols(sGroupFrom).Index, thisGrid.Cols(sGroupTo).Index, iCol, "小计")
            End If
        Next
        PSubTotalColor()
    End Sub

    ''' <summary>
    ''' Subtotal0 styles the grand-total level and Subtotal1 the group level, matching the levels
    ''' used in PSubTotalAndAllTotal.
    ''' </summary>
    Private Sub PSubTotalColor()
        thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal0).BackColor = Color.SandyBrown
        thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal1).BackColor = Color.Wheat
        thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal1).ForeColor = Color.Black
        thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal0).ForeColor = Color.Black
    End Sub

    Private Sub PACCMulLevelStyle()


    End Sub

    ''' <summary>
    ''' Redraw is switched off while the many Subtotal calls run and switched back on at the end.
    ''' The tree is drawn in column 1, and subtotals sit above their detail rows so each node heads
    ''' its children. In each caption, "{0}" is replaced by the group's value.
    ''' </summary>
    Private Sub PMulLevelStyle()
        Dim iAllColCount As Integer = thisGrid.Cols.Count
        With thisGrid
            .Redraw = False
            .Tree.Column = 1
            .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Complete
            .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.AboveData
            .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)
            If iReportJID = 61204 Then
                'E1  销售汇总表
                For iLevelCol As Integer = 0 To iLevels - 1
                    For iAllCol As Integer = 0 To iAllColCount - 1
                        Dim sColName As String = thisGrid.Cols(iAllCol).Name
                        If sColName Like "*Qty*" Or sColName Like "*Amt*" Or sColName Like "*Count" Then
                            If iLevelCol = 0 Then
                                thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, iLevelCol, iLevelCol, iAllCol, "合计  {0}")
                            Else
                                thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, iLevelCol, iLevelCol, iAllCol, "小计  {0}")
                            End If
                        End If
                    Next iAllCol
                Next iLevelCol
            Else
                '--新增
                '将用户层级换过来的时候，增加列的小计，不然会因为没有小计的列无法展开所属的明细；
                For iLevelCol As Integer = 0 To iLevels
                    For iAllCol As Integer = 0 To iAllColCount - 1
                        Dim sColName As String = thisGrid.Cols(iAllCol).Name
                        If sColName Like "*Qty*" Or sColName Like "*Amt*" Or sColName Like "*Count" Then
                            thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, iLevelCol, iLevelCol, iAllCol, "{0}")
                        End If
                    Next iAllCol
                Next iLevelCol
            End If
            ' Styles are defined only for Subtotal0 to Subtotal4, so deeper levels keep the grid's
            ' default subtotal style.
            .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal0).BackColor = Color.Moccasin
            .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal0).ForeColor = Color.Black

            .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal1).BackColor = Color.Linen
            .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal1).ForeColor = Color.Black

            .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal2).BackColor = Color.Beige
            .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal2).ForeColor = Color.Black

            .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal3).BackColor = Color.WhiteSmoke
            .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal3).ForeColor = Color.Black

            .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal4).BackColor = Color.White
            .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal4).ForeColor = Color.Black

            ' With more than one level, the tree opens to level 2 and deeper nodes start
            ' collapsed; otherwise only level 1 is shown.
            If iLevels > 1 Then
                .Tree.Show(2)
            Else
                .Tree.Show(1)
            End If
            .Redraw = True
        End With
    End Sub

    ''' <summary>
    ''' iTreeCol is the index of the column that shows the tree.
    ''' </summary>
    Private Sub PSingleLevelStyle(ByVal iTreeCol As Integer)
        ' Adds only a grand-total row. The later edits read the grid's last row as that total,
        ' which holds when SubtotalPosition is BelowData, as PGridAllowSort sets.
        Dim iAllColCount As Integer = thisGrid.Cols.Count
        thisGrid.Tree.Column = iTreeCol
        thisGrid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Clear)


        For iAllCol As Integer = 0 To iAllColCount - 1
            Dim sColName As String = thisGrid.Cols(iAllCol).Name
            If sColName Like "*Qty*" Or sColName Like "*Amt*" Or sColName Like "*Count" Then
                thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, iAllCol, "合计")
            End If
            ' The summed ratio is replaced by a true ratio from the summed amounts. For example,
            ' JGPAmt 50 and JSaleAmt 200 give 0.25, and a zero JSaleAmt gives 0 instead of a
            ' division error.
            If sColName Like "*Percent" And iReportJID = 61209 Then
                If IsNumeric(thisGrid.Rows(thisGrid.Rows.Count - 1)("JSaleAmt")) AndAlso IsNumeric(thisGrid.Rows(thisGrid.Rows.Count - 1)("JGPAmt")) Then
                    '调整小计毛利率
                    If thisGrid.Rows(thisGrid.Rows.Count - 1)("JSaleAmt") = 0 Then
                        thisGrid.Rows(thisGrid.Rows.Count - 1)("JSingleGPPercent") = 0.0
                    Else
                        thisGrid.Rows(thisGrid.Rows.Count - 1)("JSingleGPPercent") = thisGrid.Rows(thisGrid.Rows.Count - 1)("JGPAmt") / thisGrid.Rows(thisGrid.Rows.Count - 1)("JSaleAmt")
                    End If
                End If
            End If
            '库存现存量表中数量、金额单价是在保存在行的属性中，当没有包含库存开始日期时，所有汇总行的单价/金额/成本都等于相同库房相同物料的期初值，所以按1405进行小计时单价/金额/成本会累加，要除以2
            If (iTradeVer = 6 And iStockCostMethod = 0 And sGroupByID = "JStockID" And iReportJID = 61805) Then
                ' Runs for each column, not only summed ones. DBNull is mapped to "" so TryParse
                ' fails and the cell is left alone. A parsable value is halved: an opening value
                ' of 100 counted twice sums to 200 and is restored to 100.
                If thisGrid.Rows(thisGrid.Rows.Count - 1)(iAllCol) IsNot Nothing Then
                    Dim opriceOrValue As Decimal
                    If Decimal.TryParse(IIf(thisGrid.Rows(thisGrid.Rows.Count - 1)(iAllCol) Is DBNull.Value, "", thisGrid.Rows(thisGrid.Rows.Count - 1)(iAllCol)), opriceOrValue) = True Then
                        thisGrid.Rows(thisGrid.Rows.Count - 1)(iAllCol) = thisGrid.Rows(thisGrid.Rows.Count - 1)(iAllCol) / 2
                    End If
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Adds a level-1 subtotal grouped on column 1 only, plus a level-0 grand total, with
    ''' caller-supplied captions. Unlike PSingleLevelStyle, it does not clear earlier subtotals
    ''' first.
    ''' </summary>
    Private Sub PMultiTotalStyle(ByVal iTreeCol As Integer, Optional ByVal sGroupTxt As String = "汇总", Optional ByVal sTotalTxt As String = "总计")

        Dim iAllColCount As Integer = thisGrid.Cols.Count
        thisGrid.Tree.Column = iTreeCol
        thisGrid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None

        For iAllCol As Integer = 0 To iAllColCount - 1
            Dim sColName As String = thisGrid.Cols(iAllCol).Name
            If sColName Like "*Qty*" Or sColName Like "*Amt*" Or sColName Like "*Count" Then
                thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, 1, iAllCol, sGroupTxt)
                thisGrid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, iAllCol, sTotalTxt)
            End If
        Next

        thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal0).BackColor = Color.Wheat
        thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal1).BackColor = Color.OldLace
        thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal1).ForeColor = Color.Black
        thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal0).ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' When bSort is False, the sorting settings are left as they are. Subtotals are still placed
    ''' below data and the Subtotal0 style is still set in every case.
    ''' </summary>
    Private Sub PGridAllowSort(ByVal bSort As Boolean)
        '窗体属性--排序
        If bSort Then
            thisGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.SingleColumn
            thisGrid.ShowSort = True
        End If
        '窗体属性--合计在下面
        thisGrid.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
        With thisGrid.Styles(C1.Win.C1FlexGrid.CellStyleEnum.Subtotal0)
            .BackColor = Color.Ivory
            .ForeColor = Color.Black
        End With
    End Sub

    '不同权限下，成本字段是不一样的!
    Private Sub PRemoveCostFields()
        ' Columns are removed from oReportDataSet, not from the grid, so this must run before the
        ' data is bound. A report ID outside the listed cases keeps all its columns.
        If ClientDataManage.ClientPara.bQueryCost = False Then
            Select Case iReportJID
                Case 61204, 61211, 61209, 61219, 61903, 61227
                    If oReportDataSet.Tables(0).Columns.Contains("JCostAmt") Then
                        oReportDataSet.Tables(0).Columns.Remove("JCostAmt")
                    End If
                    If oReportDataSet.Tables(0).Columns.Contains("JGPAmt") Then
                        oReportDataSet.Tables(0).Columns.Remove("JGPAmt")
                    End If
                    If oReportDataSet.Tables(0).Columns.Contains("JSingleGPPercent") Then
                        oReportDataSet.Tables(0).Columns.Remove("JSingleGPPercent")
                    End If
                Case 61205, 61210, 61213
                    If oReportDataSet.Tables(0).Columns.Contains("JGPAmt") Then
                        oReportDataSet.Tables(0).Columns.Remove("JGPAmt")
                    End If
                    If oReportDataSet.Tables(0).Columns.Contains("JGPPercent") Then
                        oReportDataSet.Tables(0).Columns.Remove("JGPPercent")
                    End If
                    If oReportDataSet.Tables(0).Columns.Contains("JSingleGPPercent") Then
                        oReportDataSet.Tables(0).Columns.Remove("JSingleGPPercent")
                    End If
                Case 61805, 61803, 61801, 61813, 61815, 61814, 61816, 61802, 61806, 61817, 61818, 61809, 61811, 61810, 61812, 61821, 61804, 61323, 61324, 61845
' Removing a column while For Each is walking the collection invalidates the enumerator. So after
' each removal the loop restarts from the first column. With three matching columns it restarts
' three times and ends after a pass that finds no match.
RemoveAgain:
                    For Each col As DataColumn In oReportDataSet.Tables(0).Columns
                        Dim sColName As String = col.ColumnName
                        If sColName Like "*Amt*" Or sColName Like "*Price" Then
                            oReportDataSet.Tables(0).Columns.Remove(col)
                            GoTo RemoveAgain
                        End If
                    Next
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Returns the index of the first grid column whose name matches the Like pattern, or -1 when
    ''' none does. For example, "*Percent" yields the first column whose name ends in Percent.
    ''' </summary>
    Private Function PFindLikeColIndex(ByVal sLikeColName As String) As Integer
        Dim iLikeColIndex As Integer = -1
        For Each oTmpCol As C1.Win.C1FlexGrid.Column In thisGrid.Cols
            If oTmpCol.Name Like sLikeColName Then
                iLikeColIndex = oTmpCol.Index
                Exit For
            End If
        Next
        Return iLikeColIndex
    End Function

    ''' <summary>
    ''' Reads the current user's JQtyAmtManage flag from TUser and returns a SQL fragment only when
    ''' that flag is False. For report 61901 the flag is forced to True in the local DataSet, so the
    ''' result is Nothing. Any exception, including a user with no row, also leaves the result
    ''' Nothing.
    ''' </summary>
    Private Function PNotDisplayAmtCondition(ByVal sColName As String, ByVal sPartOfDisplayColName As String, ByVal bIsChoose As Boolean) As String
        Dim objds As New DataSet
        Dim sRetString As String = Nothing
        Try
            objds = objClientData.PSelectByFields(" TUser ", " JQtyAmtManage ", " where JID = " & ClientDataManage.ClientPara.iUserID)
            '仓储成本/金额核算报表中如果是采购入/采购退没有权限查看“本年累计成本”
            If iReportJID = 61901 Then
                objds.Tables(0).Rows(0).Item("JQtyAmtManage") = True
            End If
            If objds.Tables(0).Rows(0).Item("JQtyAmtManage") = False Then
                If bIsChoose Then
                    ' sPartOfDisplayColName is inserted verbatim, so the caller supplies the
                    ' quotes. For example, "JName" with "'%Amt%'" and bIsChoose False gives " and
                    ' JName not like '%Amt%'".
                    sRetString = " or " & sColName & " like " & sPartOfDisplayColName
                Else
                    sRetString = " and " & sColName & " not like " & sPartOfDisplayColName
                End If
            End If
        Catch ex As Exception
        End Try

        Return sRetString

    End Function

End Class
