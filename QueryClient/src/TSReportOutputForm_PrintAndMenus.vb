Imports System.Data.SqlClient
Imports ClientShare

Partial Public Class TSReportOutputForm
    Inherits UIBrowseForm


#Region "pos 会员兑现业务，从销售日报表(报表主键20181)中双击会员兑现的单元格，弹出一个对话框，显示““本次兑现会员为：XXXXXXXXX , 共兑现XXXX 元，是否继续。””"

    ''' <summary>
    ''' pos 会员兑现业务，从销售日报表(报表主键20181)中双击会员兑现的单元格，弹出一个对话框，显示“本次兑现会员为：XXXXXXXXX , 共兑现XXXX 元，是否继续。”
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PEnCash()

        Dim iCurrentRow As Integer
        Dim drFind() As DataRow
        Dim oTmpDS As DataSet
        Dim dRetSum As Decimal
        Dim frm As Object
        Dim dsSaveBill As DataSet
        If oReportDataSet.Tables.Count > 1 Then
            If grdList.RowSel > 0 Then
                grdList.Focus()
                iCurrentRow = grdList.Rows(grdList.RowSel).Item("JID")

                '查找兑银，借出的所有POS收款单JID
                drFind = oReportDataSet.Tables(1).Select("JMemParentID=" & iCurrentRow & " and JBankID>0")
                If drFind.Length > 0 Then
                    oTmpDS = New DataSet
                    oTmpDS.Merge(drFind)
                    dRetSum = CDec(oTmpDS.Tables(0).Compute("sum(JChangeCashAmt)", ""))
                    If MessageBox.Show("本次兑现的会员卡号为：" & grdList.Rows(grdList.RowSel).Item("JEmpCode") & "，兑现金额为：" & Format(dRetSum, sAmtFormating) & " 是否继续？", "提示", _
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then

                        '查找所有符合条件的借银，转账单的SaveBill数据集
                        dsSaveBill = objClientData.PSelect("TSaveBill", " where jid in (" & PGetSaveBillJID(drFind) & " )")

                        '显示转账单拷单窗体
                        frm = UIBasicForm.PNewObject("BasicEdit.BankIOBillForm")
                        frm.iFunctionID = 1505
                        frm.iOperationID = 35010
                        frm.bReportUse = True

                        frm.dSumAmt = CDec(Format(dRetSum, sAmtFormating))
                        frm.objReportDS = dsSaveBill '设置要拷单的数据集
                        frm.ShowDialog(Me)
                        frm.Dispose()
                        PGetReport()
                    End If
                End If


            End If

        End If


    End Sub

    ''' <summary>
    ''' 根据所选的POS收款单JID的数据集拼出附加的SQL条件字符串
    ''' </summary>
    ''' <param name="oFindRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PGetSaveBillJID(ByVal oFindRow() As DataRow) As String
        Dim oRow As DataRow
        Dim sCon As String = ""
        For Each oRow In oFindRow
            sCon &= oRow("JID") & ","
        Next
        sCon = sCon.Substring(0, Len(sCon) - 1)
        Return sCon
    End Function

#End Region

    Private Sub PShowChartReportForm()
        '标题返回，行

        Dim oForm As New MyChartForm
        Dim oDC As DataColumn
        Dim iColumnCount As Integer
        Dim iLoop As Integer
        Dim iValueLoop As Integer
        iColumnCount = oReportDataSet.Tables(0).Columns.Count
        Dim sColName(iColumnCount) As String
        Dim sColName2(iColumnCount) As String
        iValueLoop = 1
        For Each oDC In oReportDataSet.Tables(0).Columns
            If Not IsDBNull(grdList.Rows(1).Item(oDC.ColumnName)) Then

                oDC.Caption = grdList.Rows(1).Item(oDC.ColumnName)
                If oDC.Caption <> grdList.Rows(0).Item(oDC.ColumnName) Then
                    oDC.Caption = grdList.Rows(0).Item(oDC.ColumnName) & oDC.Caption
                End If
            End If
        Next

        For iLoop = 0 To iColumnCount - 1
            If oReportDataSet.Tables(0).Columns(iLoop).ColumnName Like "*Amt*" Or _
            oReportDataSet.Tables(0).Columns(iLoop).ColumnName Like "*Price*" Or _
            oReportDataSet.Tables(0).Columns(iLoop).ColumnName Like "*Qty*" Or _
            oReportDataSet.Tables(0).Columns(iLoop).ColumnName Like "*Rate*" Or _
            oReportDataSet.Tables(0).Columns(iLoop).ColumnName Like "*Name*" Then
                If oReportDataSet.Tables(0).Columns(iLoop).ColumnName Like "*Name*" Then
                    sColName(0) = oReportDataSet.Tables(0).Columns(iLoop).ColumnName
                    sColName2(0) = oReportDataSet.Tables(0).Columns(iLoop).Caption
                Else
                    sColName(iValueLoop) = oReportDataSet.Tables(0).Columns(iLoop).ColumnName
                    sColName2(iValueLoop) = oReportDataSet.Tables(0).Columns(iLoop).Caption
                    iValueLoop = iValueLoop + 1
                End If
            End If
        Next
        ReDim Preserve sColName(iValueLoop - 1)
        ReDim Preserve sColName2(iValueLoop - 1)
        oForm.oShowDS = oReportDataSet
        oForm.sColName = sColName
        oForm.sColName2 = sColName2
        oForm.Show()
    End Sub


    Private Sub PGetPrintPreviewValue()
        oPrint = New Print
        oDSPageSetup = objClientData.PSelect("TPageSetup", " Where JReportID = " & iReportJID)
        oPrint.PChoosePaperSize(oPrintPreview.oReportPrintDocument, oDSPageSetup.Tables(0).Rows(0).Item("JPaperName"))
        oPrint.PMarginSetup(oPrintPreview.oReportPrintDocument, oDSPageSetup)
        oPrintPreview.thisGrid = thisGrid
        oPrintPreview.sReportTitle = Me.lblReportTitle.Text
        If lblReportDate.Visible = False Then
            oPrintPreview.sReportDaten = ""
        Else
            oPrintPreview.sReportDaten = lblReportDate.Text & lblDescription.Text
        End If
        oPrintPreview.pnlLittleItem = Me.pnlLittleItem
        oPrintPreview.sQtyFormat = sQtyFormat
        oPrintPreview.sPriceFormat = sPriceFormat
        oPrintPreview.sPercentFormat = sPercentFormat
        oPrintPreview.sAmtFormat = sAmtFormat
        oPrintPreview.sCmbAccCode = sCmbAccCode
        oPrintPreview.sCmbAccName = sCmbAccName

        oPrintPreview.bPrintAccCodeName = If(Not Me.iReportJID = 61753 AndAlso Not Me.iReportJID = 61763, False, True)
        If bAccClientDC OrElse bAccDeptDoubleClick OrElse bAccItemDoubleClick OrElse bAccPersonDoubleClick _
         OrElse bAccSupClientDC OrElse bAccInnerClientDoubleClick OrElse bAccInnerSupplyDoubleClick Then
            oPrintPreview.bPrintAccCodeName = False
        End If
    End Sub

    Private Sub mnuColSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuColSetup.Click

        Try
            If objClientData.PChkPower(iReportJID, 35051) Then
                Dim oTSCSForm As New ClientShare.TSParameterSetupForm()
                oTSCSForm.iBillOrReportJID = iReportJID
                oTSCSForm.iDeptID = iJDeptID
                oTSCSForm.ShowDialog()
            Else
                objMsg.PMsgIDFromXml(60091)
            End If

        Catch ex As Exception
            objMsg.PMsgIDFromXml(60117)
        End Try

    End Sub

    Private Sub mnuPageSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPageSetup.Click
        '建立页面设置用窗体属性!

        Try
            Dim frm As New PageSetupForm()
            If frm.oPrintDocument.PrinterSettings.PaperSizes.Count = 0 Then
                objMsg.PMsgIDFromXml(60118)
            Else
                frm.iReportJID = iReportJID
                frm.ShowDialog()
            End If
        Catch ex As Exception
            objMsg.PMsgIDFromXml(60117)
        End Try

    End Sub

    Private Sub mnuFresszing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFresszing.Click
        oRowColumn.PFreezingFGCells(thisGrid)
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        If bGettingReport And Not bGetReportDone Then '要制作报表中不能退出
            objMsg.PMsgIDFromXml(60851)
            e.Cancel = True
        Else
            MyBase.OnFormClosing(e)
        End If
    End Sub

    Private Sub TSReportOutputForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        UISupportForm.DelInstance(iReportJID) '实例中减去过去的引用事物
    End Sub

    Private Sub TSReportOutputForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Select Case Me.WindowState
            Case FormWindowState.Maximized
                Me.WindowState = FormWindowState.Maximized
            Case FormWindowState.Minimized
                Me.WindowState = FormWindowState.Normal
            Case FormWindowState.Normal
                Me.WindowState = FormWindowState.Normal
            Case Else
                Me.WindowState = FormWindowState.Normal
        End Select
    End Sub

    ''' <summary>
    ''' get data from the data tables which you pass on.
    ''' </summary>
    ''' <param name="oBillDataTable"></param>
    ''' <param name="oCollectDataTable"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PGetPosCollectReport(ByRef oBillDataTable As DataTable, ByRef oCollectDataTable As DataTable, ByRef oSettlementDataTable As DataTable) As DataTable
        '此函数的逻辑是需要把收款单的“结算方式”一列加到收款明细中。

        Dim oFindRowArray() As DataRow
        Dim oCollectDataRow As DataRow
        Dim oBillRow As DataRow
        Dim oNewDataRow As DataRow
        Dim oReturnDataTable As New DataTable
        Dim dBillAmt As Decimal
        Dim iFindRowCount As Integer


        oReturnDataTable.Columns.Add("JBillDate", Type.GetType("System.DateTime"))
        oReturnDataTable.Columns.Add("JUserCode", Type.GetType("System.String"))
        oReturnDataTable.Columns.Add("JUserName", Type.GetType("System.String"))
        oReturnDataTable.Columns.Add("JDeptName", Type.GetType("System.String"))
        oReturnDataTable.Columns.Add("JSettlementCode", Type.GetType("System.String"))
        oReturnDataTable.Columns.Add("JSettlementName", Type.GetType("System.String"))
        oReturnDataTable.Columns.Add("JSaleTypeName", Type.GetType("System.String"))
        oReturnDataTable.Columns.Add("JBillAmt", Type.GetType("System.Decimal"))
        For Each oBillRow In oBillDataTable.Rows
            iFindRowCount = oReturnDataTable.Rows.Count
            dBillAmt = oBillRow.Item("JBillAmt")
            oFindRowArray = oCollectDataTable.Select("JBillID = " & oBillRow.Item("JID"))

            If oFindRowArray.Length > 0 Then
                '找到POS收票，
                For Each oCollectDataRow In oFindRowArray
                    oNewDataRow = oReturnDataTable.NewRow
                    oRowColumn.PRowToRow(oBillRow, oNewDataRow, 0)
                    '取结算方式名称

                    oNewDataRow.Item("JSettlementCode") = oSettlementDataTable.Select("JID = " & CStr(oCollectDataRow.Item("JSettlementID")))(0).Item("JClassCode")
                    oNewDataRow.Item("JSettlementName") = oSettlementDataTable.Select("JID = " & CStr(oCollectDataRow.Item("JSettlementID")))(0).Item("JClassName")

                    oNewDataRow.Item("JBillAmt") = oCollectDataRow.Item("JCollectAmt")
                    dBillAmt -= oCollectDataRow.Item("JCollectAmt")
                    oReturnDataTable.Rows.Add(oNewDataRow)
                Next
                If dBillAmt <> 0 Then
                    oNewDataRow = oReturnDataTable.NewRow
                    oRowColumn.PRowToRow(oBillRow, oNewDataRow, 0)
                    '取结算方式名称
                    oNewDataRow.Item("JSettlementCode") = oSettlementDataTable.Select("JID = 1")(0).Item("JClassCode")
                    oNewDataRow.Item("JSettlementName") = oSettlementDataTable.Select("JID = 1")(0).Item("JClassName")
                    oNewDataRow.Item("JBillAmt") = dBillAmt
                    oReturnDataTable.Rows.Add(oNewDataRow)
                End If
            Else
                '没有找到POS收票，默认结算方式为现金
                oNewDataRow = oReturnDataTable.NewRow
                oRowColumn.PRowToRow(oBillRow, oNewDataRow, 0)

                oNewDataRow.Item("JSettlementCode") = oSettlementDataTable.Select("JID = 1")(0).Item("JClassCode")
                oNewDataRow.Item("JSettlementName") = oSettlementDataTable.Select("JID = 1")(0).Item("JClassName")
                oReturnDataTable.Rows.Add(oNewDataRow)
            End If

        Next

        Return oReturnDataTable

    End Function


    Private Sub PGetPosCollectReport()
        Dim oCollectDS As DataSet
        Dim oBillDS As DataSet
        Dim oSaleTypeDS As DataSet
        Dim oMergeDS As DataSet

        sVTableName = "VPosBill"
        sFields = "JID,JBillDate=CONVERT(char(10), JBillDate, 102),JDeptName,JUserCode,JUserName,JBillAmt"
        sSqlText = " select " & sFields & " from " & sVTableName & sVSelectCondition
        oBillDS = objClientData.PRunSelectCmd(sSqlText)

        sVTableName = "VPosCollectGather"
        sFields = " JBillID,JSettlementID,JCollectAmt "
        sSqlText = " select " & sFields & " from " & sVTableName & " where JBillID in (select JID from VPosBill " & sVSelectCondition & ")"
        oCollectDS = objClientData.PRunSelectCmd(sSqlText)

        sVTableName = "TPosSettlement"
        sFields = " * "
        sSqlText = " select " & sFields & " from " & sVTableName
        oSaleTypeDS = objClientData.PRunSelectCmd(sSqlText)
        oMergeDS = New DataSet

        oMergeDS.Merge(PGetPosCollectReport(oBillDS.Tables(0), oCollectDS.Tables(0), oSaleTypeDS.Tables(0)))

        oReportDataSet = New DataSet
        oReportDataSet.Merge(oRowColumn.PGroupByDataTable1(oMergeDS.Tables(0), "JBillDate,JUserCode,JDeptName,JSettlementCode", "JBillAmt"))
        sVTableName = oReportDataSet.Tables(0).TableName
        PRemoveZeroFromDataSet(oReportDataSet, 0, oReportDataSet.Tables(0).Rows.Count - 1)

        oReportDataSet.Tables(0).Columns.Remove("JUserCode")
        oReportDataSet.Tables(0).Columns.Remove("JSettlementCode")

        oRowColumn.PColumnSum(oReportDataSet, "JUserName", sQtyFormat, sAmtFormat)
    End Sub

    ''' <summary>
    ''' 取商品分类基础设置的ID，包括并到该节点下的所有子节点ID------根据传入的节点ID
    ''' </summary>
    ''' <param name="iParentID">商品分类基础设置的节点ID</param>
    ''' <returns>返回sID如：“21,22,23,24,25”返回的串供相应的查询条件添加码！</returns>
    ''' <remarks></remarks>
    Private Function PGetGoodsClassChildID(ByVal iParentID As Integer) As String
        Dim sID As String
        Dim oDS As DataSet
        '取OBclassID的所有下级节点的ID个ID之间用逗号隔开，组合成种形式：(1,2,3,4)
        oDS = objClientData.PRunSelectCmd("select JID,JClassCode,JClassName,JParentID from TBasicSort where JFunctionID = 30600")
        sID = oRowColumn.PGetChildSortID(oDS.Tables(0), iParentID)

        Return sID
    End Function

    ''' <summary>
    ''' 返回sMaxDeptCon + sMaxClassCon添构成的最终条件sCon
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PGetAddCon() As String
        Dim sCon As String = Nothing
        If sMaxDeptCon <> "" Then
            sCon = sMaxDeptCon
        End If
        If iJStockID > 0 Then
            sCon &= " and JStockID = " & iJStockID.ToString
        End If
        If sMaxClassCon <> "" Then
            sCon &= sMaxClassCon
        End If
        If iJGoodsID <> 0 Then
            sCon &= " and JGoodsID = " & iJGoodsID.ToString
        End If
        Return sCon
    End Function

#Region " TSaleAnalyseForm Report "

    ''' <summary>
    ''' '销售分析工具表
    ''' </summary>
    ''' <param name="sTableName"></param>
    ''' <remarks></remarks>
    Private Sub PGetSaleAnalyseSqlText(ByVal sTableName As String)
        Dim dBeginDH As String
        Dim dEndDH As String

        dBeginDH = oDateFormat.PGetDate(sJYear1, sJMonth1, 1, "")
        dEndDH = oDateFormat.PLastDateInMonth(sJYear2, sJMonth2, 1, "")
        '依次取部门的库存商品数量与销售商品数量
        sSqlText = "select JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName, " & _
                   "VStockSum.JGoodsCode,VStockSum.JGoodsName,VStockSum.JModel,VStockSum.JUnit, " & _
                   "JSaleQty=isnull(VSaleSum.JGridQty,0),JSaleRefQty=VStockSum.JStockQty, JSaleRatio=round(isnull(VSaleSum.JGridQty,0)/VStockSum.JStockQty,3),JStockQty=isnull(VEndStock.JStockQty,0) from " & _
                   "(select JDeptID, " & sTableName & ".JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,JStockQty=sum(" & sTableName & ".JStockQty) from " & sTableName & " " & _
                   "left outer join TGoods on TGoods.JID= " & sTableName & ".JGoodsID " & sVSelectCondition & _
                   " group by JDeptID,JGoodsID,JGoodsCode,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit having sum(JStockQty)>0) as VStockSum " & _
                   "left outer join (select JDeptID,TStockIOGrid.JGoodsID,JGridQty=sum(case TStockIOBill.JBillType when 1199 then -TStockIOGrid.JGridQty else TStockIOGrid.JGridQty end) " & _
                   "from TStockIOBill  left outer join  " & _
                   "(select JID, JBillID, JGoodsID,  JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt,  JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ,  " & _
                   "JOldPrice, JCostPrice, JTaxRate,  JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten,  JExpirationDaten, JSharedFeeAmt, JStockOutQty, " & _
                   "JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice,   JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid) " & _
                   "  as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  left outer join TGoods on TGoods.JID = TStockIOGrid.JGoodsID "
        sCon = " where JBillDate between '" & dBeginDH & "' and " & "'" & dEndDH & "'" & _
               PGetAddCon() & _
               " and TStockIOBill.JBillType in (1201,1199,1206,1209) "

        sSqlText += sCon
        sSqlText += " group by JDeptID,TStockIOGrid.JGoodsID) as VSaleSum on VSaleSum.JGoodsID=VStockSum.JGoodsID and VSaleSum.JDeptID=VStockSum.JDeptID " & _
                    "left outer join (select JDeptID,JGoodsID,JStockQty=sum(JStockQty) from " & sTableName & " " & _
                    "left outer join TGoods on TGoods.JID = " & sTableName & ".JGoodsID "

        sCon = " where JYear = " & sJYear2 & " and JMonth = " & sJMonth2 & _
                PGetAddCon()
        sSqlText += sCon
        sSqlText += " group by JDeptID,JGoodsID) as VEndStock on VEndStock.JGoodsID=VStockSum.JGoodsID and VEndStock.JDeptID=VStockSum.JDeptID "

        sSqlText += " inner join TDepartment on TDepartment.JID = VStockSum.JDeptID where round(isnull(VSaleSum.JGridQty,0)/VStockSum.JStockQty,3) < " & (iSaleRatio / 100).ToString
        sSqlText += " order by VStockSum.JDeptID,JGoodsCode "

    End Sub
#End Region

    Private Function PGeneralLedgerSqlText(ByVal sAccTableName As String, ByVal sInfoTableName As String, ByVal sGroupByFields As String, ByVal sCondition As String, _
                                       ByVal iBeginYM As Integer, ByVal iEndYM As Integer) As String
        '科目总帐[page]画面用
        Dim sPrimaryKeyName As String = Nothing         '主键字段
        Dim aStringArray() As String

        aStringArray = Split(sGroupByFields, ",")
        For Each sGroupTempName As String In aStringArray
            If sGroupTempName Like "*ID" Then
                sPrimaryKeyName = sGroupTempName
                Exit For
            End If
        Next

        sSqlText = "select " & sGroupByFields & ",JOpenAmt = isnull((select JOpenAmt from " & sAccTableName & " where JYear * 100 + JMonth = (select min(JYear * 100 + JMonth) " & _
                    "from " & sAccTableName & " where (JYear * 100 + JMonth between " & iBeginYM.ToString & " and " & iEndYM.ToString & ") and " & _
                    sPrimaryKeyName & " = TGeneralTable." & sPrimaryKeyName & ")  and " & _
                    sPrimaryKeyName & " = TGeneralTable." & sPrimaryKeyName & "),0.0)" & _
                    ",JCurrentInAmt,JCurrentOutAmt" & _
                    ",JEndAmt = isnull((select JEndAmt from " & sAccTableName & " where JYear * 100 + JMonth = " & iEndYM.ToString & _
                    " and " & sPrimaryKeyName & " = TGeneralTable." & sPrimaryKeyName & "),0.0)" & _
                    " from (select " & sGroupByFields & ",JCurrentInAmt = sum(JCurrentInAmt),JCurrentOutAmt = sum(JCurrentOutAmt) from " & sAccTableName & " left outer join " & _
                    sInfoTableName & " on " & sInfoTableName & ".JID = " & sAccTableName & "." & sPrimaryKeyName & sCondition & " group by " & sGroupByFields & ") as TGeneralTable " & _
                    "order by " & sGroupByFields

        Return sSqlText
    End Function

End Class
