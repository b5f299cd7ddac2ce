' Post-processes report data and handles grid interaction for this report form. Quantity columns
' are turned into multi-unit text, and the units produced are summed into the grid's last row.
' Department and supplier/client IDs are cut out of stored SQL condition strings, and a bill-date
' WHERE clause is built. oReportDataSet is shared state: table 0 feeds the grid and the account
' combo, and table 1 holds detail rows kept in step with grid edits. PBindingComboxByAcc builds a
' combo whose JID 0 row means "all", and PFilterDataByAccCombox reads that value back to clear the
' filter.
Imports Microsoft.Office.Interop.Excel
Imports ClientDataManage.DataAccess
Imports ClientDataManage.ClientData
Imports ClientShare.clsShareFunction
Imports C1.Win.C1FlexGrid.HeaderRowsLevelEnum
Imports ClientShare.SystemData.SystemLogic
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports ClientDataManage

Partial Public Class TSReportOutputForm
    Inherits ClientShare.UIBrowseForm
    Public Structure DTFledName
        Public sRetFileName As String
        Public sRetTableName As String
    End Structure

    ''' <summary>
    ''' Runs only when table 0 has JGoodsID and at least one JAuxStockText* column. The unit table
    ''' is loaded once, ordered by descending rate. Each row's units are then re-selected in
    ''' ascending rate order before PReurnMultiQty is called.
    ''' </summary>
    Private Sub PChangeMultiUnit(ByVal oDataSet As DataSet)
        Dim bMultiUnit As Boolean = False
        Dim dTransRate As Decimal
        Dim aryMultiUnit() As DataRow
        Dim oColumn As DataColumn
        Dim oRow As DataRow
        Dim oMultiUnitSet As DataSet
        If Not oDataSet.Tables(0).Columns.Contains("JGoodsID") Then
            Exit Sub
        End If
        For Each oColumn In oDataSet.Tables(0).Columns()
            If oColumn.ColumnName Like "JAuxStockText*" Then
                bMultiUnit = True
                Exit For
            End If
        Next
        If bMultiUnit = False Then
            Exit Sub
        End If
        If oDataSet.Tables(0).Rows.Count > 0 Then
            oMultiUnitSet = objClientData.PSelectByOrderFields("VGoodsMultiUnit", "JID,JGoodsID,JUnit,JTransRate", " where JTransRate>0", " order by JGoodsID,JTransRate desc")
            For Each oRow In oDataSet.Tables(0).Rows
                ' Goods with no unit having JTransRate > 0 are skipped, so their auxiliary text
                ' stays as loaded.
                aryMultiUnit = oMultiUnitSet.Tables(0).Select("JGoodsID=" & oRow.Item("JGoodsID"), "JTransRate ASC")
                If aryMultiUnit.Length = 0 Then
                    Continue For
                End If
                For Each oColumn In oDataSet.Tables(0).Columns()
                    ' dTransRate is reset for each column so that a column which is skipped or
                    ' null adds nothing to the last-row sum.
                    dTransRate = 0
                    If Not IsDBNull(oRow.Item(oColumn.ColumnName)) Then
                        Select Case oColumn.ColumnName
                            Case "JQty", "JPurchaseQty", "JGridQty", "JSaleQty", "JOrderQty"
                                oRow.Item("JAuxStockText") = objSystemLogic.PReurnMultiQty(oRow.Item(oColumn.ColumnName), aryMultiUnit, _
                                    ClientPara.sQtyDecBit, dTransRate)
                                ' The same column in grdList's last row accumulates dTransRate
                                ' across all rows. A null or Nothing cell there is set to 0 first
                                ' so that CDec can add to it.
                                If IsDBNull(grdList.Rows(grdList.Rows.Count - 1).Item("JAuxStockText")) OrElse grdList.Rows(grdList.Rows.Count - 1).Item("JAuxStockText") Is Nothing Then
                                    grdList.Rows(grdList.Rows.Count - 1).Item("JAuxStockText") = 0
                                End If
                                grdList.Rows(grdList.Rows.Count - 1).Item("JAuxStockText") = CDec(grdList.Rows(grdList.Rows.Count - 1).Item("JAuxStockText")) + dTransRate
                            Case Else
                                If oColumn.ColumnName Like "JStockQty*" And (iReportJID <> 61805) And (iReportJID <> 61801) Then
                                    Dim sMultiStockQty As String
                                    ' "JStockQty" is 9 characters, so Mid from position 10 yields
                                    ' the suffix. For example, "JStockQty3" gives Mid(..., 10, 1)
                                    ' = "3", which maps to "JAuxStockText3".
                                    sMultiStockQty = "JAuxStockText" & Mid(oColumn.ColumnName, 10, Len(oColumn.ColumnName) - 9)
                                    oRow.Item(sMultiStockQty) = objSystemLogic.PReurnMultiQty(oRow.Item(oColumn.ColumnName), aryMultiUnit, _
                                        ClientPara.sQtyDecBit, dTransRate)
                                    If IsDBNull(grdList.Rows(grdList.Rows.Count - 1).Item(sMultiStockQty)) OrElse grdList.Rows(grdList.Rows.Count - 1).Item(sMultiStockQty) Is Nothing Then
                                        grdList.Rows(grdList.Rows.Count - 1).Item(sMultiStockQty) = 0
                                    End If
                                    grdList.Rows(grdList.Rows.Count - 1).Item(sMultiStockQty) = CDec(grdList.Rows(grdList.Rows.Count - 1).Item(sMultiStockQty)) + dTransRate
                                End If
                        End Select
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' sDept is left unchanged when sMaxDeptCon is Nothing. IndexOf is 0-based and Mid is 1-based,
    ''' so IndexOf + 2 starts just after the symbol. "JDeptID = 5" gives "5". "JDeptID in (3,4)" has
    ''' "(" at index 11 and ")" at 15, so Mid(s, 13, 3) = "3,4".
    ''' </summary>
    Private Sub PChangeDeptCon(ByRef sDept As String)
        If Not sMaxDeptCon Is Nothing Then
            If sMaxDeptCon.Contains("=") Then
                sDept = Trim(Mid(sMaxDeptCon, (sMaxDeptCon.IndexOf("=") + 2)))
            Else
                If sMaxDeptCon.Contains("(") And sMaxDeptCon.Contains(")") Then
                    sDept = Trim(Mid(sMaxDeptCon, (sMaxDeptCon.IndexOf("(") + 2), sMaxDeptCon.IndexOfAny(")") - sMaxDeptCon.IndexOf("(") - 1))
                Else
                    sDept = sMaxDeptCon
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each date is folded into an integer yyyymmdd, so the comparison ignores time of day; month
    ''' 7, day 9 contributes 709. CDate throws if sJBillDate1 or sJBillDate2 cannot be parsed.
    ''' </summary>
    Private Sub PChangeJBillDateCon(ByRef sRetBillDate As String)
        Dim dtJBillDate1 As Date = CDate(sJBillDate1)
        Dim dtJBillDate2 As Date = CDate(sJBillDate2)
        sRetBillDate = " where year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate) > = " & _
                        dtJBillDate1.Year * 10000 + dtJBillDate1.Month * 100 + dtJBillDate1.Day & _
                        " and year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate) <= " & _
                        dtJBillDate2.Year * 10000 + dtJBillDate2.Month * 100 + dtJBillDate2.Day
    End Sub

    ''' <summary>
    ''' sMaxSupID is left unchanged when the condition is Nothing, equals "10000" or mentions
    ''' TDepartment. Extraction follows the same index arithmetic as PChangeDeptCon.
    ''' </summary>
    Private Sub PChangeSupClientCon(ByRef sMaxSupID As String)
        If Not sMaxSupClientID Is Nothing AndAlso sMaxSupClientID <> "10000" AndAlso Not sMaxSupClientID.Contains("TDepartment") Then
            If Not ClientDataManage.ClientPara.bLimitSupClient Then
                If sMaxSupClientID.Contains("=") Then
                    sMaxSupID = Trim(Mid(sMaxSupClientID, (sMaxSupClientID.IndexOf("=") + 2)))
                Else
                    If sMaxSupClientID.Contains("(") And sMaxSupClientID.Contains(")") Then
                        sMaxSupID = Trim(Mid(sMaxSupClientID, (sMaxSupClientID.IndexOf("(") + 2), sMaxSupClientID.IndexOfAny(")") - sMaxSupClientID.IndexOf("(") - 1))
                    Else
                        sMaxSupID = sMaxSupClientID
                    End If
                End If
            Else
                ' In limited mode, a condition containing both "=" and "(" yields the
                ' parenthesised list rather than the text after "=".
                If sMaxSupClientID.Contains("=") And Not sMaxSupClientID.Contains("(") Then
                    sMaxSupID = Trim(Mid(sMaxSupClientID, (sMaxSupClientID.IndexOf("=") + 2)))
                Else
                    If sMaxSupClientID.Contains("(") And sMaxSupClientID.Contains(")") Then
                        sMaxSupID = Trim(Mid(sMaxSupClientID, (sMaxSupClientID.IndexOf("(") + 2), sMaxSupClientID.IndexOfAny(")") - sMaxSupClientID.IndexOf("(") - 1))
                    Else
                        sMaxSupID = sMaxSupClientID
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any edit on a selected data row (row 0 excluded) copies that row's JBankID to every detail
    ''' row in table 1 with the same JID. The whole bill therefore always shares one bank.
    ''' </summary>
    Private Sub flgDetail_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flgDetail.AfterEdit
        Dim iBillID As Integer
        Dim iBankID As Integer
        Dim oMainRow, oDetailRow As DataRow
        Dim aryDetail() As DataRow
        Dim icount As Integer
        If flgDetail.RowSel > 0 Then
            iBillID = flgDetail.Rows(flgDetail.RowSel)("JID")
            iBankID = flgDetail.Rows(flgDetail.RowSel)("JBankID")
            aryDetail = oReportDataSet.Tables(1).Select("JID=" & iBillID)
            For icount = 0 To aryDetail.Length - 1
                oDetailRow = aryDetail(icount)
                oDetailRow("JBankID") = iBankID
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copy Row needs grid row &gt; 1. Copy Cell also needs column &gt; 0. The ElseIf is the exact
    ''' complement, so one of the two assignments always runs.
    ''' </summary>
    Private Sub cmClipboard_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmClipboard.Popup
        If grdList.Row <= 1 Then
            cmiCopyRow.Enabled = False
        Else
            cmiCopyRow.Enabled = True
        End If
        If grdList.Col <= 0 Or grdList.Row <= 1 Then
            cmiCopyCell.Enabled = False
        ElseIf grdList.Col > 0 And grdList.Row > 1 Then
            cmiCopyCell.Enabled = True
        End If
    End Sub

    Private Sub grdList_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdList.MouseClick

    End Sub

    Private Sub cmiCopyCell_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmiCopyCell.Click
        ' Clipboard.SetText throws on an empty string, so null, Nothing and empty cells are never
        ' copied.
        If grdList.Row >= 0 And grdList.Col > 0 Then
            If Not IsDBNull(grdList.Rows(grdList.Row).Item(grdList.Col)) AndAlso Not grdList.Rows(grdList.Row).Item(grdList.Col) Is Nothing AndAlso _
                grdList.Rows(grdList.Row).Item(grdList.Col).ToString <> "" Then
                Clipboard.SetText(grdList.Rows(grdList.Row).Item(grdList.Col))
            End If
        End If
    End Sub

    ''' <summary>
    ''' An iSelectValue of 0 matches the "all" entry that PBindingComboxByAcc puts at JID 0, and it
    ''' clears the filter. The view is built over table 0 only, so rows hidden by an earlier filter
    ''' come back.
    ''' </summary>
    Private Sub PFilterDataByAccCombox(ByVal sFilter As String, ByVal iSelectValue As Integer)
        Dim oFilterDataView As New DataView(oReportDataSet.Tables(0), "", String.Empty, DataViewRowState.CurrentRows)
        If iSelectValue = 0 Then
            oFilterDataView.RowFilter = ""
        Else
            oFilterDataView.RowFilter = sFilter
        End If
        ' DataSource is cleared before the new view is assigned so the grid rebinds. The header,
        ' captions, hidden columns, widths, number formats and totals are reapplied afterwards.
        ' The header level is 3 for report 61406 and 2 for every other report.
        thisGrid.DataSource = Nothing
        thisGrid.DataSource = oFilterDataView
        oHeader.PHeaderCenterEtoC(thisGrid, IIf(iReportJID = 61406, 3, 2), oReportDataSet.Tables(0).Columns.Count)
        PChangeSpecificHeaderCaption()
        PHideColumnsByReport()
        oRowColumn.PCorrectColumnWidth2(oReportBodyDataSet, thisGrid)
        oRowColumn.PQtyPriceAmtFormat(thisGrid, sQtyFormat, sPriceFormat, sAmtFormat)
        PSetUpGeneralTotal()
    End Sub

    ''' <summary>
    ''' Returns without binding when the combo is hidden. The list begins with a JID 0 "全部" row,
    ''' followed by each distinct sIDCol value from table 0 in first-seen order, shown as "code
    ''' name".
    ''' </summary>
    Private Sub PBindingComboxByAcc(ByRef oComBox As System.Windows.Forms.ComboBox, ByVal sIDCol As String, ByVal sCodeCol As String, ByVal sNameCol As String)
        If oComBox.Visible = False Then
            Exit Sub
        End If
        Dim oDataSet As New DataSet
        oDataSet.Tables.Add("Combox")
        oDataSet.Tables(0).Columns.Add("JID", Type.GetType("System.Int32"))
        oDataSet.Tables(0).Columns.Add(sNameCol, Type.GetType("System.String"))
        Dim oRow As DataRow = oDataSet.Tables(0).NewRow
        oRow.Item("JID") = 0
        oRow.Item(sNameCol) = "全部"
        oDataSet.Tables(0).Rows.InsertAt(oRow, 0)
        For Each oRow In oReportDataSet.Tables(0).Rows
            ' The Select on JID skips IDs already added, so repeated report rows produce one entry
            ' each.
            If oDataSet.Tables(0).Select("JID =" & oRow.Item(sIDCol)).Length = 0 Then
                Dim oNewRow As DataRow = oDataSet.Tables(0).NewRow
                oNewRow.Item("JID") = oRow.Item(sIDCol)
                oNewRow.Item(sNameCol) = oRow.Item(sCodeCol) & " " & oRow.Item(sNameCol)
                oDataSet.Tables(0).Rows.Add(oNewRow)
            End If
        Next
        ' Assigning DataSource, ValueMember or DisplayMember can each raise the combo's
        ' selection-change events. bFormLoad is therefore held True across all three and cleared
        ' only after the last one.
        bFormLoad = True
        oComBox.DataSource = oDataSet.Tables(0)
        bFormLoad = True
        oComBox.ValueMember = "JID"
        bFormLoad = True
        oComBox.DisplayMember = sNameCol
        bFormLoad = False
    End Sub

End Class
