' Builds the order-completion tracking reports for several report IDs and binds them to the form's
' grid. A toolbar click picks a view and a column list from iReportJID and the button's format
' number. PDispAuxAttReport then loads that view through PGetCarryOutReport, or
' PGetCarryOutSizeReport for format 2, caches the table in oAuxDS under the view name, and copies
' it into oReportDataSet for display. For format 2 the cached rows also go through
' PSetSizeDataSet, which turns each size into its own set of columns and adds a grand-total row.
' The form fields iReportFormatID, oAuxDS, objSizeAL and sVSelectCondition carry state between
' clicks.
Imports ClientShare
Imports ClientDataManage

Partial Public Class TSReportOutputForm : Inherits ClientShare.UIBrowseForm
    '******************************************************************
    '******************************************************************
    Private Function PGetCarryOutReport(ByVal sMyTableName As String, ByVal sMyFields As String, ByVal sMyOrderFields As String, ByVal sMyTotalField As String) As DataSet
        Dim sSQLStr As String
        ' sVSelectCondition is joined directly after the table name, so it must bring its own
        ' leading space and filter keyword, or be empty.
        sSQLStr = " select " & sMyFields & " from " & sMyTableName & sVSelectCondition & " order by " & sMyOrderFields
        ' The table returned as the first table of the result is the only one the callers read.
        PGetCarryOutReport = objClientData.PRunSelectCmd(sSQLStr)

        ' A name longer than 50 characters is treated as an expression ending in an alias, and
        ' only the text after the last space is kept. For example, "(select ...) T" becomes "T",
        ' so the table name is a plain identifier.
        If sMyTableName.Length > 50 Then
            sMyTableName = sMyTableName.Substring(sMyTableName.LastIndexOf(" ") + 1)
        End If
        PGetCarryOutReport.Tables(0).TableName = sMyTableName
    End Function
    ''' <summary>
    ''' Shows one report format. It loads the data once per table name, copies it for display, reads
    ''' the column layout from TBodyCol, and then binds and formats thisGrid.
    ''' </summary>
    Private Sub PDispAuxAttReport(ByVal sMyTableName As String, ByVal sMyFields As String, ByVal sMyOrderFields As String, ByVal sMyTotalField As String, _
      ByVal iMyFormatID As Integer)
        '需要有辅助核算
        Dim oReportAuxDS, oReportForSizeAuxDs As DataSet
        ' Pressing the button of the format already shown does nothing. iReportFormatID is updated
        ' before any loading, so a format whose query returns no rows is still recorded as
        ' current.
        If iMyFormatID = iReportFormatID Then Exit Sub
        iReportFormatID = iMyFormatID
        ' oAuxDS keeps every table already loaded, keyed by table name, so switching back to a
        ' format reuses that data without querying again.
        If oAuxDS.Tables.Contains(sMyTableName) = True Then
            '2 createlabel
        Else
            '1 addrows
            If iMyFormatID = 2 Then
                ' Format 2 view names end in "1", as in "VAuxPOrderCarryOutStatus1". Dropping the
                ' last character gives the base name, and the full name is passed as well.
                oReportAuxDS = PGetCarryOutSizeReport(sMyTableName.Substring(0, sMyTableName.Length - 1), sMyFields, sMyOrderFields, sMyTotalField, sMyTableName)
            Else
                oReportAuxDS = PGetCarryOutReport(sMyTableName, sMyFields, sMyOrderFields, sMyTotalField)
            End If

            ' The table is renamed to the full view name so the cache lookup above finds it on the
            ' next click.
            oReportAuxDS.Tables(0).TableName = sMyTableName
            ' Select("") returns every row, and merging those rows creates or fills the table of
            ' the same name in oAuxDS.
            oAuxDS.Merge(oReportAuxDS.Tables(0).Select(""))

            ' When the query returns no rows, the merge has nothing to add, so the table can be
            ' absent and the grid is left as it was.
            If oAuxDS.Tables.Contains(sMyTableName) = False Then Exit Sub
            '如果是按数量段汇总，而且有单据时，还需要转换
            If iMyFormatID = 2 Then
                ' PSetSizeDataSet also adds the per-size columns to the cached table. Its pivoted
                ' copy then replaces the cached table, so the cache holds the pivoted form from
                ' here on.
                oReportForSizeAuxDs = PSetSizeDataSet(oReportAuxDS, sMyTableName)
                oAuxDS.Tables.Remove(sMyTableName)
                oAuxDS.Merge(oReportForSizeAuxDs.Tables(sMyTableName).Copy)
            End If

        End If

        ' The grid gets a fresh DataSet holding a copy of the cached table. Changes made for
        ' display, such as totals or removed zeros, therefore never reach oAuxDS.
        oReportDataSet = New DataSet
        oReportDataSet.Tables.Add(oAuxDS.Tables(sMyTableName).Copy) '3 select......as reportdataset

        ' Format 2 already ends with the total row built by PSetSizeDataSet, so the column sum is
        ' skipped for it.
        If iMyFormatID <> 2 Then oRowColumn.PColumnSum(oReportDataSet, sMyTotalField, sQtyFormat, sAmtFormat) '算合计行


        sVTableName = oReportDataSet.Tables(0).TableName

        ' The range runs from row 0 to the second-to-last row, so the last row stays out of it.
        ' For example, 10 rows give the range 0 to 8.
        PRemoveZeroFromDataSet(oReportDataSet, 0, oReportDataSet.Tables(0).Rows.Count - 2)

        ' First query: the columns with JIsPrint = 0, plus the amount, price and percent
        ' conditions. After renaming, this list is kept in oTempDataSet1 and later drives which
        ' grid columns are hidden.
        oReportBodyDataSet = objClientData.PSelect("TBodyCol", " Where JFunctionID = " & iReportJID & " and (JIsPrint = 0" & _
          PNotDisplayAmtCondition("JFieldName", "'%Amt%'", True) & _
          PNotDisplayAmtCondition("JFieldName", "'%Price%'", True) & _
          PNotDisplayAmtCondition("JFieldName", "'%Amount%'", True) & _
          PNotDisplayAmtCondition("JFieldName", "'%GPPercent%'", True) & ")")

        PChangeBodyFieldNameWithReportColumnName()
        ' The copy is taken before oReportBodyDataSet is replaced by the second query.
        oTempDataSet1 = oReportBodyDataSet.Copy
        ' Second query: the printable columns (JIsPrint = 1). This result is what sets the column
        ' widths and decides whether the report can be shown at all.
        oReportBodyDataSet = objClientData.PSelect("TBodyCol", " Where JFunctionID = " & iReportJID & " and (JIsPrint = 1" & _
          PNotDisplayAmtCondition("JFieldName", "'%Amt%'", False) & _
          PNotDisplayAmtCondition("JFieldName", "'%Price%'", False) & _
          PNotDisplayAmtCondition("JFieldName", "'%Amount%'", False) & _
          PNotDisplayAmtCondition("JFieldName", "'%GPPercent%'", False) & ")")


        '2006-01-16 if record count = 0, display an error message
        PChangeColumnWidthWithBodyColumnWidth()
        ' With no printable column defined, message 60074 is shown and an empty grid is displayed
        ' instead of the data.
        If oReportBodyDataSet.Tables(0).Rows.Count = 0 Then
            objMsg.PMsgIDFromXml(60074)
            ' Clone keeps the schema and drops all rows, so the binding still has a table with the
            ' name held in sVTableName.
            oReportDataSet = oReportDataSet.Clone
            thisGrid.SetDataBinding(oReportDataSet, sVTableName)
            ' One column and two rows are left. The single column is made twice as wide as the
            ' first row's display height.
            thisGrid.Cols.Count = 1
            thisGrid.Rows.Count = 2
            thisGrid.Cols(0).Width = thisGrid.Rows(0).HeightDisplay * 2
        Else

            ' The grid must be bound before the header, width, format and hiding calls below,
            ' because they all work on the bound grid columns.
            thisGrid.SetDataBinding(oReportDataSet, sVTableName)
            ' The header is centred from column 2 up to the number of columns in the bound table.
            oHeader.PHeaderCenterEtoC(thisGrid, 2, oReportDataSet.Tables(0).Columns.Count)
            PChangeSpecificHeaderCaption()

            oRowColumn.PCorrectColumnWidth2(oReportBodyDataSet, thisGrid)
            ' Columns from the first body query (JIsPrint = 0) are the ones hidden here.
            oRowColumn.PHideNoPrintColumn(oTempDataSet1.Tables(0), thisGrid)
            oRowColumn.PQtyPriceAmtFormat(thisGrid, sQtyFormat, sPriceFormat, sAmtFormat)
            oRowColumn.PPercentFormat(thisGrid, sPercentFormat)
            PChangSpecificColAlign()
            oRowColumn.PGetDTCaptionFromFG(oReportDataSet.Tables(0), thisGrid)
            PHideColumnsByReport()

            PDispRowID()
        End If
    End Sub
    '******************************************************************
    '******************************************************************
    Private Function PSetSizeDataSet(ByVal oMyDataSet As DataSet, ByVal sMyTableName As String) As DataSet

        '数量段在最后一个商品上显示
        Dim iGridQty, iChkrQty, iCarryOutQty, iBalanceQty As Integer
        ' Turns the row-per-size data into one row per bill and goods, with a group of columns for
        ' each size, and then adds one row holding the grand totals. Example: bill 12, goods 7,
        ' with rows for size S (qty 3) and size M (qty 2) becomes a single row with JGridQty_S = 3
        ' and JGridQty_M = 2.
        Dim oNewDataRow As DataRow
        Dim sSizeName As String
        Dim oReportSizeDS As DataSet
        Dim dr As DataRow
        Dim sGoodsIDAL As New ArrayList
        ' Grand totals over every row whose size is listed in objSizeAL. They fill the final total
        ' row.
        iGridQty = 0
        iChkrQty = 0
        iBalanceQty = 0
        iCarryOutQty = 0
        ' This pass collects the distinct sizes and the distinct bill-and-goods pairs, each in
        ' first-seen order, which is also the order of the size columns and output rows.
        For Each dr In oMyDataSet.Tables(0).Rows
            '得出尺码组
            If objSizeAL.Count = 0 Then
                ' objSizeAL is a form-level list that is not cleared here, so sizes added by
                ' earlier calls stay in it and get columns too.
                objSizeAL.Add(dr("JAuxAttName2"))
            Else
                ' ArrayList.IndexOf Method (Object)返回 Object 在 ArrayList 中第一个匹配项的从零开始的索引（如果 ArrayList 中不存在 value，则返回 -1）。
                If objSizeAL.IndexOf(dr("JAuxAttName2")) = -1 Then
                    objSizeAL.Add(dr("JAuxAttName2"))
                End If
            End If
            '计算商品数
            If sGoodsIDAL.Count = 0 Then
                ' The key joins JID and JGoodsID with a comma. The split further down relies on
                ' that comma, so neither value may contain one.
                sGoodsIDAL.Add(dr("JID") & "," & dr("JGoodsID"))
            Else
                If sGoodsIDAL.IndexOf(dr("JID") & "," & dr("JGoodsID")) = -1 Then
                    sGoodsIDAL.Add(dr("JID") & "," & dr("JGoodsID"))
                End If
            End If
        Next
        '加尺码段列
        For Each sSizeName In objSizeAL
            ' JGridQty and JChkrQty columns per size are only added when the source has that
            ' column. Balance, carry-out and status columns are always added.
            If oMyDataSet.Tables(sMyTableName).Columns.Contains("JGridQty") Then
                oAuxDS.Tables(sMyTableName).Columns.Add("JGridQty_" & sSizeName, Type.GetType("System.Int32"))
            End If
            If oMyDataSet.Tables(sMyTableName).Columns.Contains("JChkrQty") Then
                oAuxDS.Tables(sMyTableName).Columns.Add("JChkrQty_" & sSizeName, Type.GetType("System.Int32"))
            End If
            oAuxDS.Tables(sMyTableName).Columns.Add("JBalanceQty_" & sSizeName, Type.GetType("System.Int32"))
            oAuxDS.Tables(sMyTableName).Columns.Add("JCarryOutQty_" & sSizeName, Type.GetType("System.Int32"))
            oAuxDS.Tables(sMyTableName).Columns.Add("JCarryOutStatusTxt_" & sSizeName, Type.GetType("System.String"))
        Next
        '为了实现将原出库数量，移库数量，返修出库数量，其他入库数量插入到同一列
        Dim oNewReportSizeDS As DataSet = oAuxDS.Clone
        Dim sGoodsStrAry() As String
        Dim sGoodsStr As String
        ' The clone of oAuxDS has the per-size columns just added but no rows, so new rows can be
        ' built on the widened schema.
        For Each sGoodsStr In sGoodsIDAL
            sGoodsStrAry = sGoodsStr.Split(",")
            ' The keys come from rows already merged into this table, so at least one row matches,
            ' and dr1(0) below is always present.
            Dim dr1() As DataRow = oAuxDS.Tables(sMyTableName).Select("JID=" & sGoodsStrAry(0) & "and JGoodsID=" & sGoodsStrAry(1)) '得到源单据中满足当前商品所在单据的所有行
            Dim newdr As DataRow = oNewReportSizeDS.Tables(sMyTableName).NewRow '定义自己的一行
            ' Bill and goods details are copied from the first matching row only.
            newdr("JID") = dr1(0)("JID")
            newdr("JBillType") = dr1(0)("JBillType")
            newdr("JBillDate") = dr1(0)("JBillDate")
            newdr("JBillCode") = dr1(0)("JBillCode")
            newdr("JDeptName") = dr1(0)("JDeptName")
            If oNewReportSizeDS.Tables(sMyTableName).Columns.Contains("JSecondDeptName") Then newdr("JSecondDeptName") = dr1(0)("JSecondDeptName")
            If oNewReportSizeDS.Tables(sMyTableName).Columns.Contains("JInSupName") Then newdr("JInSupName") = dr1(0)("JInSupName")
            If oNewReportSizeDS.Tables(sMyTableName).Columns.Contains("JSupClientName") Then newdr("JSupClientName") = dr1(0)("JSupClientName")
            newdr("JGoodsID") = dr1(0)("JGoodsID")
            newdr("JGoodsCode") = dr1(0)("JGoodsCode")
            newdr("JGoodsName") = dr1(0)("JGoodsName")
            newdr("JModel") = dr1(0)("JModel")
            newdr("JUnit") = dr1(0)("JUnit")
            newdr("JAuxAttName1") = dr1(0)("JAuxAttName1")
            newdr("JAuxAttName2") = dr1(0)("JAuxAttName2")
            ' Only one base quantity column is copied: JChkrQty when present, otherwise JGridQty.
            If oNewReportSizeDS.Tables(sMyTableName).Columns.Contains("JChkrQty") Then
                newdr("JChkrQty") = dr1(0)("JChkrQty")
            Else
                If oNewReportSizeDS.Tables(sMyTableName).Columns.Contains("JGridQty") Then
                    newdr("JGridQty") = dr1(0)("JGridQty")
                End If
            End If
            newdr("JCarryOutQty") = dr1(0)("JCarryOutQty") 'JCarryOutQty，用于求OrderquotetermID是Null的完成数量
            newdr("JBalanceQty") = dr1(0)("JBalanceQty")
            newdr("JCarryOutStatusTxt") = dr1(0)("JCarryOutStatusTxt")
            ' Each matching row adds its quantities to the columns of its own size. Several rows
            ' of the same size are summed, for example 3 + 4 gives JGridQty_S = 7.
            For Each drGoods As DataRow In dr1
                For Each sSizeName In objSizeAL
                    If drGoods("JAuxAttName2") = sSizeName Then '取相等的那一行
                        If oNewReportSizeDS.Tables(sMyTableName).Columns.Contains("JChkrQty") Then
                            ' A new row starts with DBNull in every cell, so the first value is
                            ' assigned and later values are added to it.
                            If newdr("JChkrQty_" & sSizeName) Is DBNull.Value Then
                                newdr("JChkrQty_" & sSizeName) = drGoods("JChkrQty")
                            Else
                                newdr("JChkrQty_" & sSizeName) = newdr("JChkrQty_" & sSizeName) + drGoods("JChkrQty")
                            End If
                            ' The running total counts every matched row, across all bills and
                            ' goods.
                            iChkrQty = iChkrQty + drGoods("JChkrQty")
                        End If
                        If oNewReportSizeDS.Tables(sMyTableName).Columns.Contains("JGridQty") Then
                            If newdr("JGridQty_" & sSizeName) Is DBNull.Value Then
                                newdr("JGridQty_" & sSizeName) = drGoods("JGridQty")
                            Else
                                newdr("JGridQty_" & sSizeName) = newdr("JGridQty_" & sSizeName) + drGoods("JGridQty")
                            End If
                            iGridQty = iGridQty + drGoods("JGridQty")
                        End If

                        If newdr("JCarryOutQty_" & sSizeName) Is DBNull.Value Then
                            newdr("JCarryOutQty_" & sSizeName) = drGoods("JCarryOutQty")
                        Else
                            newdr("JCarryOutQty_" & sSizeName) = newdr("JCarryOutQty_" & sSizeName) + drGoods("JCarryOutQty")
                        End If
                        iCarryOutQty = iCarryOutQty + drGoods("JCarryOutQty")
                        If newdr("JBalanceQty_" & sSizeName) Is DBNull.Value Then
                            newdr("JBalanceQty_" & sSizeName) = drGoods("JBalanceQty")
                        Else
                            newdr("JBalanceQty_" & sSizeName) = newdr("JBalanceQty_" & sSizeName) + drGoods("JBalanceQty")
                        End If
                        iBalanceQty = iBalanceQty + drGoods("JBalanceQty")
                        ' For the status text there is nothing to add up, so the last matching row
                        ' of each size wins.
                        newdr("JCarryOutStatusTxt_" & sSizeName) = drGoods("JCarryOutStatusTxt")
                    End If
                Next
            Next
            '每一个单据行加在上面
            oNewReportSizeDS.Tables(sMyTableName).Rows.Add(newdr)
        Next
        '加合计数量行
        oNewReportSizeDS.Tables(sMyTableName).Columns.Add("申请数量合计", Type.GetType("System.Int32"))
        ' The review-quantity total column exists only for report 61303, the only report whose
        ' size view selects JChkrQty.
        If iReportJID = 61303 Then
            oNewReportSizeDS.Tables(sMyTableName).Columns.Add("审核数量合计", Type.GetType("System.Int32"))
        End If
        oNewReportSizeDS.Tables(sMyTableName).Columns.Add("未完成数量合计", Type.GetType("System.Int32"))
        oNewReportSizeDS.Tables(sMyTableName).Columns.Add("完成数量合计", Type.GetType("System.Int32"))
        ' The total row fills only the total columns. All other cells of this last row stay
        ' DBNull.
        oNewDataRow = oNewReportSizeDS.Tables(sMyTableName).NewRow
        oNewDataRow("申请数量合计") = iGridQty
        If iReportJID = 61303 Then
            oNewDataRow("审核数量合计") = iChkrQty
        End If
        oNewDataRow("未完成数量合计") = iBalanceQty
        oNewDataRow("完成数量合计") = iCarryOutQty
        oNewReportSizeDS.Tables(sMyTableName).Rows.Add(oNewDataRow)
        PSetSizeDataSet = oNewReportSizeDS

    End Function
    '******************************************************************
    '******************************************************************
    '同Purch33
    Private Sub tlbReportFormatID_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbReportFormatID.ButtonClick
        ' Maps the report ID and the button's format to a view, a field list, a sort order and a
        ' total field, then hands them to PDispAuxAttReport. A report ID not listed below leaves
        ' all four strings Nothing.
        Dim sTableName As String = Nothing
        Dim sFields As String = Nothing
        Dim sOrderFields As String = Nothing
        Dim sTotalField As String = Nothing
        ' The format number is the last character of the button tag, for example a tag ending in
        ' "2" gives 2. A tag that does not end in a digit makes CInt throw.
        Dim iMyFormatID As Integer = CInt(CStr(e.Button.Tag).Substring(CStr(e.Button.Tag).Length - 1, 1))
        Select Case iReportJID
            ' In every report, format 0 uses the plain view and format 2 uses the size view whose
            ' name ends in "1". Any other format uses the aux-attribute view.
            Case 61301, 61302 '退货在途跟踪
                If iMyFormatID = 0 Then
                    '全部商品
                    If iReportJID = 61301 Then
                        sTableName = "VPOrderCarryOutStatus" '进货订单完成状态查询
                    Else
                        sTableName = "VSOrderCarryOutStatus" '销货订单完成状态查询
                    End If
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSupClientName,JGoodsCode,JGoodsName,JModel,JUnit,JGridQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                ElseIf iMyFormatID = 2 Then
                    If iReportJID = 61301 Then
                        sTableName = "VAuxPOrderCarryOutStatus1" '进货订单完成状态查询
                    Else
                        sTableName = "VAuxSOrderCarryOutStatus1" '销货订单完成状态查询
                    End If
                    ' "JGridQty=JAuxQty" is SQL Server alias syntax, so the JGridQty column holds
                    ' JAuxQty. JGoodsID is selected only for format 2 because PSetSizeDataSet
                    ' builds its keys from it.
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSupClientName,JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit,JAuxAttName1,JAuxAttName2,JGridQty=JAuxQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                Else
                    If iReportJID = 61301 Then
                        sTableName = "VAuxPOrderCarryOutStatus" '进货订单完成状态查询
                    Else
                        sTableName = "VAuxSOrderCarryOutStatus" '销货订单完成状态查询
                    End If
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSupClientName,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1,JAuxAttName2,JGridQty=JAuxQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                End If
                sOrderFields = "JBillDate,JBillCode"
                sTotalField = "JDeptName"
                ' Only reports 61301 and 61302 replace the select condition with the marked one,
                ' and only when it has been set.
                If Not sMarkSelectCondition Is Nothing Then
                    sVSelectCondition = sMarkSelectCondition
                End If

            Case 61314 '增加工程采购完成状态
                If iMyFormatID = 0 Then
                    '全部商品
                    sTableName = "VLFlowPurchStatus2" '流程工程采购完成状态查询
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JStockName,JSupClientName,JGoodsCode,JGoodsName,JModel,JUnit,JGridQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt,JUseAuxID"
                ElseIf iMyFormatID = 2 Then
                    sTableName = "VAuxLFlowPurchStatus21" '流程工程采购完成状态查询
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSupClientName,JGoodsCode,JGoodsID,JGoodsName,JModel,JAuxAttName1,JAuxAttName2,JUnit,JGridQty=JAuxQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                Else
                    sTableName = "VAuxLFlowPurchStatus2" '流程工程采购完成状态查询
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSupClientName,JGoodsCode,JGoodsName,JModel,JAuxAttName1,JAuxAttName2,JUnit,JGridQty=JAuxQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                End If
                sOrderFields = "JBillDate,JBillCode"
                sTotalField = "JDeptName"

            Case 61304 '工程领用状态表
                If iMyFormatID = 0 Then
                    '全部商品
                    sTableName = "VDeptOrderConfirmList"
                    sFields = "JID,JBillType,JInClientName,JBillDate,JBillCode,JInSupName,JGoodsCode,JGoodsName,JModel,JUnit,JGridQty,JConfirmQty,JBillStatus,JMemo"
                Else
                    sTableName = "VAuxDeptOrderConfirmList" '进货订单完成状态查询
                    sFields = "JID,JBillType,JInClientName,JBillDate,JBillCode,JInSupName,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1,JAuxAttName2,JGridQty=JAuxQty,JConfirmQty,JBillStatus,JMemo"
                End If
                ' Style 102 of CONVERT formats the date as yyyy.mm.dd. The sort therefore uses the
                ' day only, then bill code and goods code.
                sOrderFields = "CONVERT(char(10), JBillDate, 102),JBillCode,JGoodsCode"
                sTotalField = "JBillCode"
            Case 61303 '返修在途跟踪
                If iMyFormatID = 0 Then
                    '全部商品
                    sTableName = "VRepairBillCarryOutStatus" '返修单完成状态查询
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSecondDeptName,JGoodsCode,JGoodsName,JModel,JUnit,JGridQty,JChkrQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                ElseIf iMyFormatID = 2 Then
                    sTableName = "VAuxRepairBillCarryOutStatus1" '进货订单完成状态查询
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSecondDeptName,JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit,JAuxAttName1,JAuxAttName2,JGridQty,JChkrQty=JAuxChkrQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                Else
                    sTableName = "VAuxRepairBillCarryOutStatus" '进货订单完成状态查询
                    '数量汇总不好
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSecondDeptName,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1,JAuxAttName2,JGridQty,JChkrQty=JAuxChkrQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                End If
                sOrderFields = "JBillDate,JBillCode"
                sTotalField = "JDeptName"
            Case 61783 '入库在途跟踪'自制,委外入库跟踪
                If iMyFormatID = 0 Then
                    '全部商品
                    sTableName = "VInStockPurchStatus" '生产入库完成状态查询
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JStockName,JSupClientName,JGoodsCode,JGoodsName,JModel,JUnit,JGridQty, JCarryOutQty,JBalanceQty,JCarryOutStatusTxt,JUseAuxID"
                ElseIf iMyFormatID = 2 Then
                    sTableName = "VAuxInStockPurchStatus1" '生产入库完成状态查询
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JStockName,JSupClientName,JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit,JAuxAttName1,JAuxAttName2,JGridQty=JAuxQty, JCarryOutQty,JBalanceQty,JCarryOutStatusTxt,JUseAuxID"
                Else
                    sTableName = "VAuxInStockPurchStatus" '生产入库完成状态查询
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JStockName,JSupClientName,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1,JAuxAttName2,JGridQty=JAuxQty, JCarryOutQty,JBalanceQty,JCarryOutStatusTxt,JUseAuxID"

                End If
                sOrderFields = "JBillDate,JBillCode"
                sTotalField = "JDeptName"
            Case 61307 '销售出库在途跟踪
                If iMyFormatID = 0 Then
                    '全部商品
                    If iJPurchSaleMethod = 5002 Then
                        sTableName = "VInStockSaleStatus" '没汇总数量
                    Else
                        sTableName = "VLFlowSBillCarryOutStatus" '销售出库完成状态查询
                    End If
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSupClientName,JGoodsCode,JGoodsName,JModel,JUnit,JGridQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                ElseIf iMyFormatID = 2 Then
                    If iJPurchSaleMethod = 5002 Then
                        sTableName = " VAuxInStockSaleStatus " '没汇总数量
                    Else
                        sTableName = "VAuxLFlowSBillCarryOutStatus1" '销售出库完成状态查询
                    End If
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSupClientName,JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit,JAuxAttName1,JAuxAttName2,JGridQty=JAuxQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                Else
                    If iJPurchSaleMethod = 5002 Then
                        sTableName = " VAuxInStockSaleStatus " '没汇总数量
                    Else
                        sTableName = " VAuxLFlowSBillCarryOutStatus " '销售出库完成状态查询
                    End If
                    sFields = " JID,JBillType,JBillDate,JBillCode,JDeptName,JSupClientName,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1,JAuxAttName2,JGridQty=JAuxQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"

                End If
                sOrderFields = "JBillDate,JBillCode"
                sTotalField = "JDeptName"
            Case 61309 '采购入库在途跟踪
                If iMyFormatID = 0 Then
                    '全部商品
                    sTableName = "VLFlowStockInCarryOutStatus" '采购入库完成状态查询
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSupClientName,JGoodsCode,JGoodsName,JModel,JUnit,JGridQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                ElseIf iMyFormatID = 2 Then
                    sTableName = "VAuxLFlowStockInCarryOutStatus1" '采购入库完成状态查询
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSupClientName,JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit,JAuxAttName1,JAuxAttName2,JGridQty=JAuxQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                Else
                    sTableName = "VAuxLFlowStockInCarryOutStatus" '采购入库完成状态查询
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSupClientName,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1,JAuxAttName2,JGridQty=JAuxQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                End If
                sOrderFields = "JBillDate,JBillCode"
                sTotalField = "JDeptName"
            Case 61308 '移库在途跟踪
                If iMyFormatID = 0 Then
                    '全部商品
                    sTableName = "VMoveOutCarryOutStatus" '移库完成状态查询
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSecondDeptName,JGoodsCode,JGoodsName,JModel,JUnit,JGridQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                ElseIf iMyFormatID = 2 Then
                    sTableName = "VAuxMoveOutCarryOutStatus1" '移库完成状态查询
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSecondDeptName,JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit,JAuxAttName1,JAuxAttName2,JGridQty=JAuxQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                Else
                    sTableName = "VAuxMoveOutCarryOutStatus" '移库完成状态查询
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSecondDeptName,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1,JAuxAttName2,JGridQty=JAuxQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                End If
                sOrderFields = "JBillDate,JBillCode"
                sTotalField = "JDeptName"
            Case 61311 '其他出库在途跟踪
                If iMyFormatID = 0 Then
                    '全部商品
                    sTableName = "VInSBillCarryOutStatus" '其他出库完成状态查询
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSecondDeptName,JGoodsCode,JGoodsName,JModel,JUnit,JGridQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                ElseIf iMyFormatID = 2 Then
                    sTableName = "VAuxInSBillCarryOutStatus1"
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSecondDeptName,JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit,JAuxAttName1,JAuxAttName2,JGridQty=JAuxQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                Else
                    sTableName = "VAuxInSBillCarryOutStatus"
                    sFields = "JID,JBillType,JBillDate,JBillCode,JDeptName,JSecondDeptName,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1,JAuxAttName2,JGridQty=JAuxQty,JCarryOutQty,JBalanceQty,JCarryOutStatusTxt"
                End If
                sOrderFields = "JBillDate,JBillCode"
                sTotalField = "JDeptName"
        End Select
        ' Every branch ends here. An unchanged format returns at once inside PDispAuxAttReport.
        PDispAuxAttReport(sTableName, sFields, sOrderFields, sTotalField, iMyFormatID)
    End Sub


End Class
