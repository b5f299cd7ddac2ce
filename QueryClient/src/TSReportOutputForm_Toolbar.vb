' Dispatches the report form's toolbar buttons by their Tag text. Each button edits a memo,
' prints, previews, re-queries, toggles summary and detail mode, exports to Excel, emails a goods
' photo, generates tax rows or closes the form. Most actions read the form's shared state:
' iReportJID, oReportDataSet, the grids and the filter fields. The query action refreshes that
' state from TSReportQueryConditionForm and then rebuilds the report through PGetReport.
' PVisbleYearTotal toggles the year-to-date grid columns, and PSetAccNameCode splits the account
' combo text into a code and a name.
Imports ClientShare.ModuleGlobal
Imports ClientDataManage
Imports ClientDataManage.BasicClientData
Imports SystemShare
Imports ClientShare
Imports C1.Win.C1Chart
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing

Partial Public Class TSReportOutputForm
    Inherits UIBrowseForm
#Region "工具条和菜单事件处理"
    ''' <summary>
    ''' 工具条按钮的事件处理
    ''' </summary>
    ''' <param name="sender">事件发送者</param>
    ''' <param name="e">事件参数</param>
    ''' <remarks></remarks>
    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
        ' The Tag string chooses the action; a Tag not listed below does nothing.
        Select Case e.Button.Tag.ToString()
            Case "PModify"
                '更改备注
                Select Case iReportJID
                    ' Memo editing is handled only for report 61901; every other report falls to
                    ' the empty Case Else and nothing happens.
                    Case 61901
                        If Not grdList Is Nothing Then
                            ' Index 0 is taken here as the header row, so a memo is edited only
                            ' when a data row is current.
                            If grdList.Row > 0 Then
                                Dim iJID As Integer = CInt(grdList.Rows(grdList.Row)("JID"))
                                Dim sOldMemo As String = Convert.ToString(grdList.Rows(grdList.Row)("JMemo"))
                                ' A JID of 0 or less means the row has no saved bill, so no dialog
                                ' is shown.
                                If iJID > 0 Then
                                    Dim MyMaskPSW As New MaskPSW
                                    Dim strNewMemo As String
                                    ' MaskPSW is reused as a plain text prompt: masking is
                                    ' switched off and objMask carries the old memo in and the
                                    ' edited memo out.
                                    MyMaskPSW.txtPSW.UseSystemPasswordChar = False
                                    With MyMaskPSW
                                        .objMask = sOldMemo
                                        .iFunctionID = 61901
                                        .showTitle = "请输入当前单据( 编号为 " & grdList.Rows(grdList.Row)("JBillCode") & " )的备注："
                                        .Text = "修改备注"
                                    End With
                                    MyMaskPSW.ShowDialog()
                                    strNewMemo = CStr(MyMaskPSW.objMask)
                                    ' An unchanged memo, including a cancelled dialog that leaves
                                    ' objMask untouched, skips the database write.
                                    If strNewMemo <> sOldMemo Then
                                        Dim strSql As String
                                        ' Each statement updates one table and is guarded by its
                                        ' own existence test, so a bill found only in TposBill or
                                        ' only in TposBillHist is still updated. Single quotes are
                                        ' doubled so the memo stays inside the SQL literal; for
                                        ' example, O'Neil is sent as O''Neil.
                                        strSql = "if exists (select * from Tposbill where JID=" & iJID & ") " & _
                                                   " Update TposBill Set JMemo='" & Replace(strNewMemo, "'", "''") & "' where JID=" & iJID & _
                                                   " " & _
                                                   " if exists (select * from TposbillHist where JBillID=" & iJID & ") " & _
                                                   "Update TposBillHist Set JMemo='" & Replace(strNewMemo, "'", "''") & "' where JBillID=" & iJID
                                        ' The dataset rows change only after the database reports
                                        ' success, so a failed write leaves the grid showing the
                                        ' old memo.
                                        If objClientData.PRunSelectCmdNoReturn(strSql) Then
                                            objMsg.PMsgIDFromXml(60020)
                                            Dim drYNS As DataRow()
                                            ' Every loaded row with this JID gets the new memo, so
                                            ' the grid matches the database without running the
                                            ' query again.
                                            drYNS = oReportDataSet.Tables(0).Select("JID = " & iJID)
                                            If drYNS.Length > 0 Then
                                                Dim MyDataRow As DataRow
                                                For Each MyDataRow In drYNS
                                                    MyDataRow.Item("JMemo") = strNewMemo
                                                Next
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ' No other report supports memo editing.
                    Case Else
                End Select
            Case "PPrint"
                '打印报表
                If BasicClientData.iDALPara(3) = 80008 And (iReportJID = 61904 Or iReportJID = 61910 Or iReportJID = 61911 Or iReportJID = 61914 Or iReportJID = 61902) Then
                    ' For the listed reports, when iDALPara(3) equals 80008, POSOperate prints
                    ' straight away and skips the permission check and the preview dialog.
                    Dim oPosOperate As New POSOperate
                    Select Case iReportJID
                        Case 61904, 61911 '销售总汇表
                            ' Each call receives a Copy of the first result table, a separate
                            ' DataTable, so the printer never works on the table bound to the
                            ' grid.
                            oPosOperate.PPrintLocalCollectedData(oReportDataSet.Tables(0).Copy, iReportJID)
                        Case 61910 '处理汇总表
                            oPosOperate.PPrintHandleDailyReport(oReportDataSet.Tables(0).Copy)
                        Case 61914
                            oPosOperate.PPrnReliefsReport(oReportDataSet.Tables(0).Copy, lblReportDate.Text, sJInputrID)
                        Case 61902 '销售明细表
                            oPosOperate.PPrintSaleReport(oReportDataSet.Tables(0).Copy, lblReportDate.Text)
                    End Select
                    ' Returning here keeps the preview dialog below from opening after a direct
                    ' print.
                    Return
                ElseIf BasicClientData.iDALPara(3) = 80008 And (iReportJID = 61911 Or iReportJID = 61914 Or iReportJID = 61904 Or iReportJID = 61901) Then
                Else
                    If Not objClientData.PChkPower(iReportJID, 35050) Then
                        objMsg.PMsgIDFromXml(60091)
                        Return
                    End If
                End If
                Try
                    ' PGetPrintPreviewValue must run first so oPrintPreview holds the current grid
                    ' data before its fields are set.
                    PGetPrintPreviewValue()
                    oPrintPreview.iReportID = iReportJID
                    ' Zero is used for the begin page, end page and bound method before the
                    ' preview dialog opens.
                    oPrintPreview.iBeginPageNum = 0
                    oPrintPreview.iEndPageNum = 0
                    oPrintPreview.iPageBoundMethod = 0
                    ' The Using block disposes the dialog once it closes; the print document
                    ' belongs to oPrintPreview and is kept.
                    Using MyPrintPreview As New CoolPrintPreviewDialog
                        MyPrintPreview.Document = oPrintPreview.oReportPrintDocument
                        MyPrintPreview.ShowDialog(Me)
                    End Using
                Catch ex As Exception
                    ' Report 61805 has its own failure message; every other report shows 60080.
                    If iReportJID = 61805 Then
                        objMsg.PMsgIDFromXml(60212)
                    Else
                        objMsg.PMsgIDFromXml(60080)
                    End If
                End Try
            Case "PPreview"
                ' Unlike printing, preview has no 80008 exemption and every report needs the 35050
                ' permission.
                If Not objClientData.PChkPower(iReportJID, 35050) Then
                    objMsg.PMsgIDFromXml(60091)
                    Return
                End If
                Try
                    PGetPrintPreviewValue()
                    oPrintPreview.iReportID = iReportJID
                    ' oPrintPreview acts as the preview dialog itself, showing its own report
                    ' document.
                    oPrintPreview.Document = oPrintPreview.oReportPrintDocument
                    oPrintPreview.ShowDialog()
                Catch ex As Exception
                    If iReportJID = 61805 Then
                        objMsg.PMsgIDFromXml(60212)
                    Else
                        objMsg.PMsgIDFromXml(60080)
                    End If
                End Try
            Case "PSeek"
                Try
                    ' The current filter state is copied into the dialog so it opens with the
                    ' previous query's values.
                    Dim oReportQueryForm As New TSReportQueryConditionForm
                    oReportQueryForm.iReportJID = iReportJID
                    oReportQueryForm.iStockCostMethod = iStockCostMethod
                    oReportQueryForm.iCurrentYear = iCurrentYear
                    oReportQueryForm.iCurrentMonth = iCurrentMonth
                    oReportQueryForm.oReportConditDataSet = oReportCondDataSet
                    oReportQueryForm.sSelectConditionNew = sSelectConditionTemp
                    oReportQueryForm.iJIDNew = iJIDTemp
                    oReportQueryForm.sStartCon = sStartConTemp
                    oReportQueryForm.sOverAccCode = sOverAccCodeTemp
                    oReportQueryForm.sStartAccCode = sStartAccCodeTemp
                    oReportQueryForm.iSeleBillFunctionID = iJPurchSaleMethod
                    oReportQueryForm.Text = lblReportTitle.Text & "查询"
                    oReportQueryForm.ShowDialog()
                    ' Form state changes only when the dialog reports the query was carried out; a
                    ' cancel leaves the current report and filters as they were.
                    If oReportQueryForm.bIsCarryOut Then
                        oReportCondDataSet = oReportQueryForm.oReportConditDataSet
                        ' Cloned arrays keep later changes made in the dialog from reaching the
                        ' saved copies through a shared array.
                        iJIDTemp = CType(oReportQueryForm.iJID.Clone(), Integer())
                        sSelectConditionTemp = CType(oReportQueryForm.sSelectCondition.Clone(), String())
                        sStartAccCodeTemp = oReportQueryForm.sStartAccCode
                        sOverAccCodeTemp = oReportQueryForm.sOverAccCode
                        sStartConTemp = oReportQueryForm.sStartCon
                        iCardType = oReportQueryForm.iCardType
                        sJBillDate1 = oReportQueryForm.sJBillDate1
                        sJBillDate2 = oReportQueryForm.sJBillDate2
                        sJYear1 = oReportQueryForm.sJYear1
                        sJMonth1 = oReportQueryForm.sJMonth1
                        sJYear2 = oReportQueryForm.sJYear2
                        sJMonth2 = oReportQueryForm.sJMonth2
                        sJBillCode = oReportQueryForm.sJBillCode
                        sJDeptID = oReportQueryForm.sJDeptID
                        sJStockID = oReportQueryForm.sJStockID
                        sJHandleID = oReportQueryForm.sJHandleID
                        sJSupClientID = oReportQueryForm.sJSupClientID
                        sJClassID = oReportQueryForm.sJClassID
                        sJGoodsID = oReportQueryForm.sJGoodsID
                        sJGoodsName = oReportQueryForm.sJGoodsName
                        sJModel = oReportQueryForm.sJModel
                        sJUnit = oReportQueryForm.sJUnit
                        sJBankID = oReportQueryForm.sJBankID
                        sJSecondDeptID = oReportQueryForm.sJSecondDeptID
                        iYear = oReportQueryForm.iYear
                        iIsZeroStatus = oReportQueryForm.iIsZeroStatus
                        iCompetition = oReportQueryForm.iCompetition
                        sCompetitionNumber = oReportQueryForm.sCompetitionNumber
                        sJAccID = oReportQueryForm.sJAccID
                        sMemberCardCode = oReportQueryForm.sMemberCardCode
                        sJMoveInStockID = oReportQueryForm.sJMoveInStockID
                        sJInputrID = oReportQueryForm.sJInputrID
                        sSaleTypeName = oReportQueryForm.sJSaleTypeName
                        sColorName = oReportQueryForm.sColorName
                        iColorID = oReportQueryForm.iColorID
                        ' Several values come from fixed positions in sSelectCondition and iJID;
                        ' the indexes must match the layout TSReportQueryConditionForm fills.
                        sAccID = oReportQueryForm.sSelectCondition(51)
                        sPersonCon = oReportQueryForm.sSelectCondition(3)
                        ' The handler condition is reused as a filter on JAuxPersonID, so the same
                        ' person selection also matches that column.
                        sPersonCon = Replace(sPersonCon, "JHandleID", "JAuxPersonID")
                        iPersonID = oReportQueryForm.iJID(3)
                        iJItemID = oReportQueryForm.iJID(80)
                        iJInnerSupClient = oReportQueryForm.iJID(8)
                        iJIOitemSelectValue = oReportQueryForm.iJID(95)
                        sForPosDate = oReportQueryForm.sPosDate
                        iJInputrID = oReportQueryForm.iJID(17)
                        sJMachineID = oReportQueryForm.sJMachineID
                        iClearType = oReportQueryForm.iClearType
                        sBatchCode = oReportQueryForm.sBatchCode
                        sDeptScopeCon = oReportQueryForm.sDeptScopeCon
                        iLadderDays = oReportQueryForm.iLadderDays
                        iSaleType = oReportQueryForm.iJID(69)
                        sPosBillCon = oReportQueryForm.sPosBillCon
                        sGroupByName = oReportQueryForm.sGroupByName
                        sGroupByID = oReportQueryForm.sGroupByID
                        sGroupByCode = oReportQueryForm.sGroupByCode
                        iMinLevel = oReportQueryForm.iMinLevel
                        iMaxLevel = oReportQueryForm.iMaxLevel
                        ' 记录一下本次是从哪个部门下查找,以后工具栏返回时跳到还原会用到.
                        iJDeptID = oReportQueryForm.iJDeptID
                        iJPurchSaleMethod = oReportQueryForm.iSeleBillFunctionID
                        ' iMyDeptID gets the same department so later drill-down code starts from
                        ' the department just queried.
                        iMyDeptID = iJDeptID
                        iJStockID = oReportQueryForm.iJStockID
                        iJBankID = oReportQueryForm.iJBankID
                        iJAccID = oReportQueryForm.iJAccID
                        iJClassID = oReportQueryForm.iJClassID
                        iJGoodsID = oReportQueryForm.iJGoodsID
                        iJSupClientID = oReportQueryForm.iJSupClientID
                        iJCardClassID = oReportQueryForm.iJCardClassID
                        isupclienttype = oReportQueryForm.isupclienttype
                        iJBrandID = oReportQueryForm.iJBrandID
                        iJHandleID = oReportQueryForm.iJHandleID
                        bJNomoney = oReportQueryForm.bJNomoney

                        iPurchSaleAim = oReportQueryForm.iPurchSaleAim
                        sJSaveCardID = oReportQueryForm.sJSaveCardID
                        iSaleRatio = oReportQueryForm.iSaleRatio

                        iAccClassID = oReportQueryForm.iAccClassID
                        iAccID = oReportQueryForm.iAccID
                        iAccLevelID = oReportQueryForm.iAccLevelID
                        bIncludeNoMarkBill = oReportQueryForm.bIncludeNoMarkBill
                        iAccMutilColID = oReportQueryForm.iAccMutilColID
                        iAccMutilColIDID = oReportQueryForm.iAccMutilColIDID
                        sJMultiColName = oReportQueryForm.sJMultiColName
                        iBillType = oReportQueryForm.iJID(25)

                        sConditionJAccID = oReportQueryForm.sCondition93
                        ' Both the working and the temporary account conditions start from the
                        ' same sCondition93 text.
                        sConditionTempJAccID = oReportQueryForm.sCondition93
                        sConditionJNomoney = oReportQueryForm.sCondition94

                        oArrayAcc = oReportQueryForm.oArrayAccIDs
                        iLevelTemp = oReportQueryForm.iLevel1
                        sFixAssetID = CStr(oReportQueryForm.iFixAssetID) 'C1:固定资产
                        iFirstYM = oReportQueryForm.iFirstYM 'C2:批量帐存查询时第一张单据对应的YearMonth值
                        iLastYM = oReportQueryForm.iLastYM   'C3:批量帐存查询时最后一张单据对应的YearMonth值
                        sVSelectCondition = oReportQueryForm.sSelectCondition(0)

                        sOpenSelectCondition = oReportQueryForm.sOpenSelectCondition

                        '包含无商品信息单据
                        sSeleCon3 = oReportQueryForm.sSeleCon3

                        sMaxDeptCon = oReportQueryForm.sMaxDeptCon
                        sMaxClassCon = oReportQueryForm.sMaxClassCon
                        sInSupGoodsCon = oReportQueryForm.sInSupGoodsCon
                        sMaxBankClassCon = oReportQueryForm.sMaxBankClassCon
                        sMaxSupClientID = oReportQueryForm.sSelectCondition(4)
                        If iReportJID = 61846 Then
                            ' For report 61846 a leading " and " becomes " where "; for example "
                            ' and JDeptID=5" turns into " where JDeptID=5". Substring(5) removes
                            ' exactly the five characters of " and ".
                            If sVSelectCondition.StartsWith(" and ") Then
                                sVSelectCondition = " where " & sVSelectCondition.Substring(5)
                            End If
                        End If
                        ' The wait cursor and status form stay up while PGetReport rebuilds the
                        ' report from the fields set above.
                        Try
                            Cursor.Current = Cursors.WaitCursor
                            oStatusForm = New StatusForm
                            oStatusForm.Show("正在查询数据......", Me)
                            PGetReport()
                        Catch ex As Exception
                            ' The error is passed to the outer Catch, which shows its full text,
                            ' while Finally still closes the status form.
                            Throw ex
                        Finally
                            oStatusForm.Close()
                            Cursor.Current = Cursors.Default
                        End Try
                    End If
                Catch ex As Exception
                    objMsg.PMsgString(ex.ToString)
                End Try

            Case "PSet"
                ' Column setup reuses the menu handler, passing no sender and the toolbar's event
                ' arguments.
                Me.mnuColSetup_Click(Nothing, e)
            Case "PProduct"
                '生产汇总表
                Dim bOldCollect As Boolean = bIsCollect
                ' The old mode is saved first so a failed reload can restore both the flag and the
                ' caption.
                Try
                    Cursor.Current = Cursors.WaitCursor
                    oStatusForm = New StatusForm
                    oStatusForm.Show("正在转换数据…", Me)
                    ' The caption names the mode the button switches to: "汇总" means the report is
                    ' in detail mode and will switch to summary.
                    If Me.tlbUISupport.Buttons(Me.tlbUISupport.Buttons.IndexOf(Me.tbbPProduct)).Text = "汇总" Then
                        bIsCollect = True

                        Me.tlbUISupport.Buttons(Me.tlbUISupport.Buttons.IndexOf(Me.tbbPProduct)).Text = "明细"

                        PGetReport()
                        ' Sorting is turned off in summary mode and multi-column sorting is turned
                        ' back on in detail mode.
                        grdList.AllowSorting = AllowSortingEnum.None
                    Else
                        bIsCollect = False

                        Me.tlbUISupport.Buttons(Me.tlbUISupport.Buttons.IndexOf(Me.tbbPProduct)).Text = "汇总"
                        PGetReport()
                        grdList.AllowSorting = AllowSortingEnum.MultiColumn
                    End If
                Catch ex As Exception
                    ' On failure the flag and caption return to the saved mode, so the button
                    ' still matches bIsCollect.
                    bIsCollect = bOldCollect
                    If bOldCollect Then
                        Me.tlbUISupport.Buttons(Me.tlbUISupport.Buttons.IndexOf(Me.tbbPProduct)).Text = "明细"
                    Else
                        Me.tlbUISupport.Buttons(Me.tlbUISupport.Buttons.IndexOf(Me.tbbPProduct)).Text = "汇总"
                    End If
                    objMsg.PMsgString(ex.ToString)
                Finally
                    oStatusForm.Close()
                    Cursor.Current = Cursors.Default
                End Try
            Case "PEmail"
                Try
                    '邮寄商品照片
                    If thisGrid.Row > 0 Then
                        ' A missing, DBNull or empty goods code ends the handler without a
                        ' message.
                        If thisGrid.Rows(thisGrid.Row)("JGoodsCode") Is Nothing OrElse IsDBNull(thisGrid.Rows(thisGrid.Row)("JGoodsCode")) OrElse _
                            thisGrid.Rows(thisGrid.Row)("JGoodsCode") = "" Then
                            Exit Sub
                        Else
                            ' The goods code and its column name go to PUseDisplayPhoto, which
                            ' works from that code.
                            PUseDisplayPhoto(thisGrid.Rows(thisGrid.Row)("JGoodsCode"), "JGoodsCode")
                        End If
                    End If
                Catch ex As Exception
                    objMsg.PShowMsgFrom("错误", ex.ToString())
                End Try
            Case "PExcel"
                ' This exemption matches the 80008 print case: those four reports export without
                ' the 35050 permission check.
                If BasicClientData.iDALPara(3) = 80008 And (iReportJID = 61911 Or iReportJID = 61914 Or iReportJID = 61904 Or iReportJID = 61901) Then
                Else
                    If Not objClientData.PChkPower(iReportJID, 35050) Then
                        objMsg.PMsgIDFromXml(60091)
                        Exit Sub
                    End If
                End If
                ' Report 61230 uses the older PLoadToExcel export with the title, date and
                ' small-item panel, then ends the handler.
                If iReportJID = 61230 Then
                    Dim oControl(2) As Control
                    oControl(0) = lblReportTitle
                    oControl(1) = lblReportDate
                    oControl(2) = pnlLittleItem
                    oPrint = New Print
                    oPrint.PLoadToExcel(thisGrid, oControl, lblReportTitle.Text)
                    Exit Sub
                End If

                Dim oControls(2) As Control
                Dim myExcel As New ExcelOperate
                Dim oExcelDataset As DataSet = Nothing
                If iReportJID = 61104 Then '库存结存表 
                    ' For stock balance report 61104, a No answer to message 10046 removes one row
                    ' before export and also drops the title, date and panel controls.
                    If Not objMsg.PMsgAskForYesOrNo(10046) Then
                        oExcelDataset = CType(thisGrid.DataSource, DataSet)

                        ' Only the first row whose JDeptID is null is deleted, even if the select
                        ' returns several.
                        Dim arrDeptIDRow As DataRow() = oExcelDataset.Tables(0).Select("JDeptID is null")
                        If arrDeptIDRow.Length > 0 Then
                            ' AcceptChanges runs before the delete so the RejectChanges after
                            ' export undoes only that deletion and the row returns to the grid.
                            oExcelDataset.AcceptChanges()
                            arrDeptIDRow(0).Delete()
                        End If
                        ' The jump skips filling oControls, so all three slots stay Nothing for
                        ' this export.
                        GoTo LoadBegin
                    End If
                End If
                oControls(0) = lblReportTitle
                oControls(1) = lblReportDate
                oControls(2) = pnlLittleItem
LoadBegin:
                ' An existing Print object is reused; only the thread-warning flag is set again.
                If oPrint Is Nothing Then
                    oPrint = New Print
                End If
                oPrint.bThreadWaning = bThreadWaning
                oPrint.PExportExcelByReport(thisGrid, lblReportTitle.Text, oControls, 2)
                ' oExcelDataset is set only on the 61104 No path, so this undo runs only after
                ' that deletion.
                If Not oExcelDataset Is Nothing Then
                    oExcelDataset.RejectChanges()
                End If
            Case "PAutoGen"
                '自动生成
                If oReportDataSet.Tables(0).Rows.Count = 0 Then
                    ' Auto-generation needs loaded report rows; an empty result shows message
                    ' 60332 and stops.
                    objMsg.PMsgIDFromXml(60332)
                    Return
                End If

                ' Rows are generated only when the queried start year and month equal the current
                ' period; sJYear1 and sJMonth1 must hold numbers for CInt to succeed.
                If (iCurrentYear = CInt(sJYear1) And iCurrentMonth = CInt(sJMonth1)) Then
                    ' When bCreatedReport is set, nothing is inserted and only the 60527 message
                    ' is shown.
                    If Not bCreatedReport Then
                        Dim iDays As Integer = System.DateTime.DaysInMonth(iCurrentYear, iCurrentMonth)

                        Dim oAnswerDataSet As DataSet
                        ' "top 0 *" returns an empty table with the TSaleTaxHist schema, so NewRow
                        ' builds rows with the right columns.
                        oAnswerDataSet = objClientData.PSelectByFields("TSaleTaxHist", " top 0 * ", "")
                        If oAnswerDataSet Is Nothing Then Return

                        Dim oRow As DataRow
                        Dim oNewRow As DataRow
                        ' Each setup row gives one history row with its date and percent, stamped
                        ' with the department of the last query.
                        For Each oRow In oSaleTaxSetupDS.Tables(0).Rows
                            oNewRow = oAnswerDataSet.Tables(0).NewRow()
                            oNewRow.Item("JDate") = oRow.Item("JDate")
                            oNewRow.Item("JDeptID") = iJDeptID
                            oNewRow.Item("JBillPercent") = oRow.Item("JBillPercent")
                            oAnswerDataSet.Tables(0).Rows.Add(oNewRow)
                        Next

                        ' With no setup rows the update is skipped, but message 60527 is still
                        ' shown.
                        If oSaleTaxSetupDS.Tables(0).Rows.Count > 0 Then
                            '插入倒新纪录
                            If Not objClientData.PUpdate(oAnswerDataSet) Then Return
                        End If
                    End If
                    ' A failed PUpdate returns before this message, so it appears only when
                    ' nothing was written or the write succeeded.
                    objMsg.PMsgIDFromXml(60527)
                Else
                    ' Any other period shows message 60528 and writes nothing.
                    objMsg.PMsgIDFromXml(60528)
                End If

            Case "PSurplus"
                ' Toggles the year-to-date columns; see PVisbleYearTotal.
                PVisbleYearTotal()
            Case "PBalance"
                ' Opens the chart view of the report.
                PShowChartReportForm()

            Case "PAdding"  '2006.03.11: 新增自定义报表

                ' Custom reports need permission 35010 instead of the 35050 used by output
                ' actions.
                If Not objClientData.PChkPower(iReportJID, 35010) Then
                    objMsg.PMsgIDFromXml(60091)
                    Exit Sub
                Else
                End If
                ' PEnCash runs only after the permission check passes.
                PEnCash()

            ' Closing the form ends all report actions.
            Case "PExit"
                '退出窗体
                Me.Close()

        End Select


    End Sub
#End Region

    ''' <summary>
    ''' 设置"年累计"字段的可见性
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PVisbleYearTotal()
        ' The new visibility is the inverse of the current state: both amount columns visible
        ' means hide; otherwise show.
        Dim IsVisible As Boolean
        ' Only the two amount columns are tested; for example, debit amount shown and credit
        ' amount hidden gives IsVisible True, which shows both.
        If (CType(thisGrid.Cols("JYearDebitAmt"), RowCol).Visible = True AndAlso _
             CType(thisGrid.Cols("JYearCreditAmt"), RowCol).Visible = True) Then
            IsVisible = False
        Else
            IsVisible = True
        End If
        '隐藏"年累计"
        Select Case iAccFormatID
            ' Formats 0 and 2 show or hide all four year columns together.
            Case 0, 2
                CType(thisGrid.Cols("JYearDebitQty"), RowCol).Visible = IsVisible
                CType(thisGrid.Cols("JYearDebitAmt"), RowCol).Visible = IsVisible
                CType(thisGrid.Cols("JYearCreditQty"), RowCol).Visible = IsVisible
                CType(thisGrid.Cols("JYearCreditAmt"), RowCol).Visible = IsVisible
            ' Format 1 keeps both quantity columns hidden and toggles only the amounts; other
            ' formats change nothing.
            Case 1
                CType(thisGrid.Cols("JYearDebitQty"), RowCol).Visible = False
                CType(thisGrid.Cols("JYearDebitAmt"), RowCol).Visible = IsVisible
                CType(thisGrid.Cols("JYearCreditQty"), RowCol).Visible = False
                CType(thisGrid.Cols("JYearCreditAmt"), RowCol).Visible = IsVisible
        End Select

    End Sub
    ''' <summary>
    ''' Sets sCmbAccCode and sCmbAccName from the account combo for reports 61753 and 61763 only;
    ''' other reports leave both unchanged.
    ''' </summary>
    Private Sub PSetAccNameCode()
        If iReportJID = 61753 Or iReportJID = 61763 Then
            If iAccID > 0 Then
                ' The combo text is split on spaces, first token as code and second as name; for
                ' example "1001 Cash" gives code "1001" and name "Cash".
                Dim sArray() As String = cmbAccID.Text.Split(" "c)
                ' Text with no space leaves the previous code and name in place, and a name with
                ' spaces keeps only its first word.
                If sArray.Length > 1 Then
                    sCmbAccCode = sArray(0)
                    sCmbAccName = sArray(1)
                End If
            ElseIf iAccID = 0 Then
                ' An iAccID of 0 means all accounts, so both fields get the "全部" label.
                sCmbAccCode = "全部"
                sCmbAccName = "全部"
            Else
                ' A negative iAccID clears both fields.
                sCmbAccCode = ""
                sCmbAccName = ""
            End If
        End If
    End Sub

End Class
