' Reshapes the body definition of the report chosen by iReportJID and sets up the display grid for
' it. The body definition is the rows of oReportBodyDataSet.Tables(0), one per field and keyed by
' JFieldName, and it is matched against the columns of oReportDataSet.Tables(0). Both methods
' branch on report IDs, and many IDs appear in both. Rows are added through oRowColumn helpers
' that receive both data sets, or removed by JFieldName value. The choice often depends on
' sGroupByName, sGroupByID and iTradeVer. PChangeColumnWidthWithBodyColumnWidth also hides or
' formats columns of thisGrid.
Imports ClientShare
Imports C1.Win.C1FlexGrid

Partial Public Class TSReportOutputForm
    Inherits ClientShare.UIBrowseForm

    ''' <summary>
    ''' Adjusts the body field rows in place for the current report ID. Report IDs not listed fall
    ''' to Case Else and leave the body unchanged.
    ''' </summary>
    Private Sub PChangeBodyFieldNameWithReportColumnName()
        Select Case iReportJID
            Case 61805, 61823 '辅助明细账, 便笺明细账
                ' For these reports the rows come from PAddBodyRowWithQtyAmt, and no rows are
                ' removed afterwards.
                oRowColumn.PAddBodyRowWithQtyAmt(oReportBodyDataSet, oReportDataSet)
            Case 61503, 61504, 61511, 61512 '存货收发存月报表，存货收发存明细表
                '01 存货收发存月报表，存货收发存明细表
                If sGroupByName <> "rdbJBillDate" Then
                    oRowColumn.PAddBodyRowWithCodeName(oReportBodyDataSet, oReportDataSet)
                Else
                    ' The loop bound is read once at entry, which holds here because renaming
                    ' never changes the row count. DoEvents lets the window handle pending
                    ' messages on each pass of a long loop.
                    For i As Integer = 0 To oReportBodyDataSet.Tables(0).Rows.Count - 1
                        If oReportBodyDataSet.Tables(0).Rows(i).Item("JFieldName") = "JCode" Then
                            oReportBodyDataSet.Tables(0).Rows(i).Item("JFieldName") = "JBillDate"
                        End If
                        Application.DoEvents()
                    Next
                    oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JName")
                End If
            Case 61205, 61213
                oRowColumn.PAddBodyRowWithCodeName(oReportBodyDataSet, oReportDataSet)
                ' The model, unit and JSingleGPPercent rows are kept only when grouping by
                ' JGoodsID. Any other grouping removes all three after the code and name rows are
                ' added.
                If sGroupByID <> "JGoodsID" Then
                    oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JModel")
                    oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JUnit")
                    oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JSingleGPPercent")
                End If
            Case 61204, 61103, 61206, 61211, 61105, 61212, 61802 _
            , 61806, 61220, 61221, 61227, 61228
                '01 序时帐 , 项目序时帐, 核算项目序时帐, 核算项目数量金额序时账
                '02 记账凭证汇总表 ,02多核算项目 ,验收入库单明细 , 验收入-生产入库单明细表, 发票费用分配汇总表, 发票费用分配表, 费用分配汇总表, 费用分配表
                oRowColumn.PAddBodyRowWithCodeName(oReportBodyDataSet, oReportDataSet)
                ' Same rule as above, but JSingleGPPercent is not part of this group, so only the
                ' model and unit rows depend on goods grouping.
                If sGroupByID <> "JGoodsID" Then
                    oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JModel")
                    oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JUnit")
                End If

            Case 61902 '存货出入库汇总表
                ' Outside bill-date grouping, this report also drops the JGridAVGAmt row after the
                ' code and name rows are built.
                If sGroupByName <> "rdbJBillDate" Then
                    oRowColumn.PAddBodyRowWithCodeName(oReportBodyDataSet, oReportDataSet)
                    oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JGridAVGAmt")
                Else
                    For i As Integer = 0 To oReportBodyDataSet.Tables(0).Rows.Count - 1
                        If oReportBodyDataSet.Tables(0).Rows(i).Item("JFieldName") = "JCode" Then
                            oReportBodyDataSet.Tables(0).Rows(i).Item("JFieldName") = "JBillDate"
                        End If
                        Application.DoEvents()
                    Next
                    oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JName")
                End If
            Case 61701, 61702 '现金日记账，银行日记账
                If sGroupByName <> "rdbJBillDate" Then
                    oRowColumn.PAddBodyRowWithCodeName(oReportBodyDataSet, oReportDataSet)
                Else
                    For i As Integer = 0 To oReportBodyDataSet.Tables(0).Rows.Count - 1
                        If oReportBodyDataSet.Tables(0).Rows(i).Item("JFieldName") = "JCode" Then
                            oReportBodyDataSet.Tables(0).Rows(i).Item("JFieldName") = "JBillDate"
                        End If
                        Application.DoEvents()
                    Next
                    oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JName")
                End If

            Case 61207, 61216 '往来单位序时账,个人往来，现付入库单, 生产核算序时账
                oRowColumn.PAddBodyRowWithQtyAmt(oReportBodyDataSet, oReportDataSet)


            Case 61905, 61906 '单品序时账, 单品汇总明细表
                oRowColumn.PAddBodyRowWithQtyAmt(oReportBodyDataSet, oReportDataSet)


            ' Besides the goods-grouping rule, this report removes every body row whose JFieldName
            ' starts with JDeptName_. In the Like pattern, the underscore is literal and * matches
            ' any tail.
            Case 61219 '验收入-生产入库单汇总表
                oRowColumn.PAddBodyRowWithCodeName(oReportBodyDataSet, oReportDataSet)
                If sGroupByID <> "JGoodsID" Then
                    oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JModel")
                    oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JUnit")
                End If
                Dim iDeptNameIndex As Integer
                ' Removing a row shifts later rows up while the For bound stays fixed, so each
                ' removal restarts the For with a fresh Count. For example, with rows JCode,
                ' JDeptName_1, JDeptName_2, JAmt: i=1 is removed, the scan restarts at 1,
                ' JDeptName_2 is removed, the scan restarts at 1, JAmt does not match, and Exit Do
                ' ends the loop.
                Do While True
                    For i As Integer = iDeptNameIndex To oReportBodyDataSet.Tables(0).Rows.Count - 1
                        If oReportBodyDataSet.Tables(0).Rows(i).Item("JFieldName") Like "JDeptName_*" Then
                            oReportBodyDataSet.Tables(0).Rows.Remove(oReportBodyDataSet.Tables(0).Rows(i))
                            ' The next pass resumes at i, where the row after the removed one now
                            ' sits, so rows already checked are not scanned again.
                            iDeptNameIndex = i
                            Continue Do
                        End If
                        Application.DoEvents()
                    Next
                    Exit Do
                Loop


            Case 61223, 61224 '其他费用收入汇总单, 其他费用支出汇总单
                oRowColumn.PAddBodyRowWithQtyAmt(oReportBodyDataSet, oReportDataSet)


            Case 61804 '出入库明细汇总表
                ' Starts at 0, the Integer default. It marks both the insertion point and where
                ' the scan resumes after each expansion.
                Dim iCurInQtyIndex As Integer
                '十二个月的汇总表
                Dim pDataColumn As DataColumn
                Dim pRow As DataRow
                ' Replaces each JCurInQty row with one row per report column named JCurInQty_*,
                ' and each JCurOutQty row with one per JCurOutQty_* column, keeping them at the
                ' original position in column order.
                Do While True
                    For i As Integer = iCurInQtyIndex To oReportBodyDataSet.Tables(0).Rows.Count - 1
                        If oReportBodyDataSet.Tables(0).Rows(i).Item("JFieldName") = "JCurInQty" Then
                            iCurInQtyIndex = i
                            For Each pDataColumn In oReportDataSet.Tables(0).Columns
                                If pDataColumn.ColumnName Like "JCurInQty_*" Then
                                    pRow = oReportBodyDataSet.Tables(0).NewRow
                                    ' Each copy takes all values of the template row, and then
                                    ' only JFieldName is replaced with the report column name.
                                    pRow.ItemArray = oReportBodyDataSet.Tables(0).Rows(i).ItemArray
                                    pRow("JFieldName") = pDataColumn.ColumnName
                                    oReportBodyDataSet.Tables(0).Rows.InsertAt(pRow, iCurInQtyIndex)
                                    iCurInQtyIndex = iCurInQtyIndex + 1
                                End If
                                Application.DoEvents()
                            Next
                            ' After n inserts the original row has moved from i to i+n, which is
                            ' iCurInQtyIndex, so this removes the original. For example, an
                            ' original at 5 with two matching columns yields copies at 5 and 6 and
                            ' removes row 7. With no matching column, n is 0 and the row itself is
                            ' removed.
                            oReportBodyDataSet.Tables(0).Rows.Remove(oReportBodyDataSet.Tables(0).Rows(iCurInQtyIndex))
                            ' Restarting re-reads Count after the inserts. The scan resumes at the
                            ' row that followed the original, so the new copies are not matched
                            ' again.
                            Continue Do
                        ElseIf oReportBodyDataSet.Tables(0).Rows(i).Item("JFieldName") = "JCurOutQty" Then
                            ' The same index variable serves the JCurOutQty expansion, which
                            ' inserts JCurOutQty_* copies the same way.
                            iCurInQtyIndex = i
                            For Each pDataColumn In oReportDataSet.Tables(0).Columns
                                If pDataColumn.ColumnName Like "JCurOutQty_*" Then
                                    pRow = oReportBodyDataSet.Tables(0).NewRow
                                    pRow.ItemArray = oReportBodyDataSet.Tables(0).Rows(i).ItemArray
                                    pRow("JFieldName") = pDataColumn.ColumnName
                                    oReportBodyDataSet.Tables(0).Rows.InsertAt(pRow, iCurInQtyIndex)
                                    iCurInQtyIndex = iCurInQtyIndex + 1
                                End If
                                Application.DoEvents()
                            Next
                            oReportBodyDataSet.Tables(0).Rows.Remove(oReportBodyDataSet.Tables(0).Rows(iCurInQtyIndex))
                            Continue Do
                        End If
                        Application.DoEvents()
                    Next
                    Exit Do
                Loop
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Hides or formats grid columns for some reports and, for others, applies the same kind of
    ''' body-row changes as PChangeBodyFieldNameWithReportColumnName with per-ID differences. IDs
    ''' not listed change nothing.
    ''' </summary>
    Private Sub PChangeColumnWidthWithBodyColumnWidth()
        Select Case iReportJID
            Case 61847, 61846
                ' Each column is hidden only when the grid actually has it, so a report whose
                ' result lacks one of these fields is left as it is.
                If thisGrid.Cols.Contains("JFixAssetID") Then
                    thisGrid.Cols("JFixAssetID").Visible = False
                End If
                If thisGrid.Cols.Contains("JDeptID") Then
                    thisGrid.Cols("JDeptID").Visible = False
                End If
                If thisGrid.Cols.Contains("JAddID") Then
                    thisGrid.Cols("JAddID").Visible = False
                End If
                If thisGrid.Cols.Contains("JUseStateID") Then
                    thisGrid.Cols("JUseStateID").Visible = False
                End If
                If thisGrid.Cols.Contains("JDepreciationMethod") Then
                    thisGrid.Cols("JDepreciationMethod").Visible = False
                End If
                If thisGrid.Cols.Contains("JFixClassID") Then
                    thisGrid.Cols("JFixClassID").Visible = False
                End If
            Case 61754

                If thisGrid.Cols.Contains("JAccID") Then
                    thisGrid.Cols("JAccID").Visible = False
                End If
                If thisGrid.Cols.Contains("JClassID") Then
                    thisGrid.Cols("JClassID").Visible = False
                End If
            Case 61805
                ' The body rows for 61805 come from PAddBodyRowWithQtyAmt, and 61823 is handled
                ' separately on the next case.
                oRowColumn.PAddBodyRowWithQtyAmt(oReportBodyDataSet, oReportDataSet)
            Case 61823
                ' Here 61823 uses PAddBodyWithLikeName, whereas
                ' PChangeBodyFieldNameWithReportColumnName uses PAddBodyRowWithQtyAmt for it.
                oRowColumn.PAddBodyWithLikeName(oReportBodyDataSet, oReportDataSet)
            Case 61504, 61503, 61511, 61512 '存货收发存月报表，存货收发存明细表
                '01 存货收发存月报表，存货收发存明细表
                If sGroupByName <> "rdbJBillDate" Then
                    oRowColumn.PAddBodyRowWithCodeName(oReportBodyDataSet, oReportDataSet)
                Else
                    For i As Integer = 0 To oReportBodyDataSet.Tables(0).Rows.Count - 1
                        If oReportBodyDataSet.Tables(0).Rows(i).Item("JFieldName") = "JCode" Then
                            oReportBodyDataSet.Tables(0).Rows(i).Item("JFieldName") = "JBillDate"
                        End If
                        Application.DoEvents()
                    Next
                    oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JName")
                End If

            Case 61205, 61213
                oRowColumn.PAddBodyRowWithCodeName(oReportBodyDataSet, oReportDataSet)
                If sGroupByID <> "JGoodsID" Then
                    oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JModel")
                    oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JUnit")
                    oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JSingleGPPercent")
                End If

            ' This list includes 61219 and 61315, so here they take the generic code and name
            ' path. The JDeptName_* removal used for 61219 in the other method is not done here.
            Case 61204, 61103, 61206, 61211, 61105, 61212, 61802, 61806, 61219, 61227, 61228, 61315
                '01 序时帐 , 项目序时帐, 核算项目序时帐, 核算项目数量金额序时账
                '02 记账凭证汇总表 ,02多核算项目 ,验收入库单明细 , 验收入-生产入库单明细表, 发票费用分配汇总表, 发票费用分配表, 费用分配汇总表, 费用分配表
                '01 商品销售单汇总表 , 服务销售单汇总表 , 03返利申请单汇总表 , 点数(金额)卡消费汇总表, 送货单汇总表
                If (iReportJID = 61103 Or iReportJID = 61228) And iTradeVer = 6 And sGroupByID = "JGoodsID" Then '销售单不需要优化
                    oRowColumn.PAddBodyRowWithQtyAmt2(oReportBodyDataSet, oReportDataSet)
                Else
                    oRowColumn.PAddBodyRowWithCodeName(oReportBodyDataSet, oReportDataSet)
                    If sGroupByID <> "JGoodsID" Then
                        oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JModel")
                        oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JUnit")
                    End If
                End If

            Case 61902, 61903 '存货出入库汇总表, 存货出入库汇总明细表
                '01 红字 or 绿字出入库统计表, 存货出入库汇总明细表
                '存货入库汇总表，存货出入库汇总表，金额优于数量（在如期包装的情况下），资源的含量不具可比性，所以数量不重要
                If iReportJID = 61902 And iTradeVer = 6 And sGroupByID = "JGoodsID" Then ' 存货入库汇总表不需要优化
                    oRowColumn.PAddBodyRowWithQtyAmt2(oReportBodyDataSet, oReportDataSet)
                Else
                    If sGroupByName <> "rdbJBillDate" Then
                        oRowColumn.PAddBodyRowWithCodeName(oReportBodyDataSet, oReportDataSet)
                    Else
                        For i As Integer = 0 To oReportBodyDataSet.Tables(0).Rows.Count - 1
                            If oReportBodyDataSet.Tables(0).Rows(i).Item("JFieldName") = "JCode" Then
                                oReportBodyDataSet.Tables(0).Rows(i).Item("JFieldName") = "JBillDate"
                            End If
                            Application.DoEvents()
                        Next
                        oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JName")
                    End If
                End If
            Case 61701, 61702 '现金日记账，银行日记账
                If sGroupByName <> "rdbJBillDate" Then
                    oRowColumn.PAddBodyRowWithCodeName(oReportBodyDataSet, oReportDataSet)
                Else
                    For i As Integer = 0 To oReportBodyDataSet.Tables(0).Rows.Count - 1
                        If oReportBodyDataSet.Tables(0).Rows(i).Item("JFieldName") = "JCode" Then
                            oReportBodyDataSet.Tables(0).Rows(i).Item("JFieldName") = "JBillDate"
                        End If
                        Application.DoEvents()
                    Next
                    oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JName")
                End If
            ' These two IDs are handled here, not in the shared list above, and follow the same
            ' rule of keeping model and unit rows only for goods grouping.
            Case 61220, 61221 '其他收入汇总单，其他支出汇总单
                oRowColumn.PAddBodyRowWithCodeName(oReportBodyDataSet, oReportDataSet)
                If sGroupByID <> "JGoodsID" Then
                    oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JModel")
                    oRowColumn.PRemoveRow(oReportBodyDataSet, "JFieldName", "JUnit")

                End If
            Case 61223, 61224 '其他费用收入汇总单, 其他费用支出汇总单
                oRowColumn.PAddBodyRowWithQtyAmt(oReportBodyDataSet, oReportDataSet)


            Case 61804 '出入库明细汇总表
                Dim iCurInQtyIndex As Integer
                '十二个月的汇总表
                Dim pDataColumn As DataColumn
                Dim pRow As DataRow
                Do While True
                    For i As Integer = iCurInQtyIndex To oReportBodyDataSet.Tables(0).Rows.Count - 1
                        ' Same expansion as in the other method: copies are inserted at the
                        ' original row's position, the original ends at iCurInQtyIndex and is
                        ' removed, and the scan restarts there.
                        If oReportBodyDataSet.Tables(0).Rows(i).Item("JFieldName") = "JCurInQty" Then
                            iCurInQtyIndex = i
                            For Each pDataColumn In oReportDataSet.Tables(0).Columns
                                If pDataColumn.ColumnName Like "JCurInQty_*" Then
                                    pRow = oReportBodyDataSet.Tables(0).NewRow
                                    pRow.ItemArray = oReportBodyDataSet.Tables(0).Rows(i).ItemArray
                                    pRow("JFieldName") = pDataColumn.ColumnName
                                    oReportBodyDataSet.Tables(0).Rows.InsertAt(pRow, iCurInQtyIndex)
                                    iCurInQtyIndex = iCurInQtyIndex + 1
                                End If
                                Application.DoEvents()
                            Next
                            oReportBodyDataSet.Tables(0).Rows.Remove(oReportBodyDataSet.Tables(0).Rows(iCurInQtyIndex))
                            Continue Do
                        ElseIf oReportBodyDataSet.Tables(0).Rows(i).Item("JFieldName") = "JCurOutQty" Then
                            iCurInQtyIndex = i
                            For Each pDataColumn In oReportDataSet.Tables(0).Columns
                                If pDataColumn.ColumnName Like "JCurOutQty_*" Then
                                    pRow = oReportBodyDataSet.Tables(0).NewRow
                                    pRow.ItemArray = oReportBodyDataSet.Tables(0).Rows(i).ItemArray
                                    pRow("JFieldName") = pDataColumn.ColumnName
                                    oReportBodyDataSet.Tables(0).Rows.InsertAt(pRow, iCurInQtyIndex)
                                    iCurInQtyIndex = iCurInQtyIndex + 1
                                End If
                                Application.DoEvents()
                            Next
                            oReportBodyDataSet.Tables(0).Rows.Remove(oReportBodyDataSet.Tables(0).Rows(iCurInQtyIndex))
                            ' This branch ends with Exit Do instead of Continue Do, so once the
                            ' first JCurOutQty row is expanded, no later row is scanned.
                            Exit Do
                        End If
                        Application.DoEvents()
                    Next
                    Exit Do
                Loop
            Case 61203 '序时账
                ' The JID column is hidden when the grid has it.
                If thisGrid.Cols.Contains("JID") Then
                    thisGrid.Cols("JID").Visible = False
                End If

                If thisGrid.Cols.Contains("JBillDate") Then
                    ' HH gives 24-hour hours, so bill dates show with time down to seconds, for
                    ' example 14:05:09 for a quarter past two plus nine seconds in the afternoon.
                    thisGrid.Cols("JBillDate").Format = "yyyy-MM-dd HH:mm:ss"
                End If
            Case 61920 '一品序时账
                If thisGrid.Cols.Contains("JID") Then
                    thisGrid.Cols("JID").Visible = False
                End If
            Case Else
        End Select
    End Sub
End Class
