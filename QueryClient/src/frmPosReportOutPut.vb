' Builds and shows one of two read-only reports from the local POS data, chosen by iReportJID: a
' per-day, per-settlement summary of the current user's collections (61909) or current stock net
' of POS grid lines (61820). On load, the title, the empty column layout, the data and then the
' grid captions are set up in that order, all keyed by the same report ID. oReportDataSet holds a
' single table that the grid binds to and the print button hands on. Lookups for goods and
' auxiliary attribute names come from the shared ClientPara.oPosDataDS.
Imports ClientDataManage
Imports ClientShare
Imports C1.Win.C1FlexGrid
Public Class frmPosReportOutPut
    Dim oReportDataSet As DataSet
    Dim oReportDataTable As DataTable
    ''' <summary>
    ''' Report ID chosen by the caller; it must be set before the form loads, because every step in
    ''' Load branches on it and any other value leaves the grid with no columns.
    ''' </summary>
    Public iReportJID As Integer

    Dim sAppPath As String = Application.StartupPath
    Dim sPosBillPath As String = sAppPath & "\PPosBill.xml"
    Dim sPosCollectPath As String = sAppPath & "\PPosCollectGrid.xml"
    Dim sStockAccPath As String = sAppPath & "\PPosGoodsStock.xml"
    Dim sPosGridPath As String = sAppPath & "\PPosGrid.xml"
    Dim oHeader As New Header
    Dim oRowColumn As New RowColumn
    Dim oControlFix As New ControlFix
    Dim oSysRowColumn As New SystemShare.SysRowColumn
    Dim oPosOperate As New POSOperate
    Dim sQtyFormat As String = ClientDataManage.ClientPara.sQtyDecBit
    Dim sPriceFormat As String = ClientDataManage.ClientPara.sPriceDecBit
    Dim sAmtFormat As String = "0.00"
    ''' <summary>
    ''' First character of the version ID as a number; the value 6 adds auxiliary-attribute name and
    ''' per-attribute quantity columns to the stock report.
    ''' </summary>
    Dim iTradeVer As Integer = Microsoft.VisualBasic.Left(SystemShare.SystemPara.iVerID, 1)
    ''' <summary>
    ''' Shared with the report loops; PGetPosCollectReport declares its own oAddRow, so it does not
    ''' touch this one.
    ''' </summary>
    Dim oRow1, oRow2, oAddRow As DataRow
    Dim oCol As Column
    ''' <summary>
    ''' Reused by PGetReport and PDispEspecialCaption for lookup results.
    ''' </summary>
    Dim oSeleDR() As DataRow
    Dim objAccess As New AccessOperate
    Private Sub frmPosReportOutPut_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oReportDataSet = New DataSet
        oReportDataTable = New DataTable
        oReportDataSet.Tables.Add(oReportDataTable)
        Try
            PGetReportTitle()
            PGetReportStru()
            PGetReport()
            ' Binding happens only after PGetReport, because the stock branch may add columns and
            ' PGetReport may replace oReportDataSet.
            grdList.SetDataBinding(oReportDataSet, oReportDataSet.Tables(0).TableName)
            oRowColumn.PQtyPriceAmtFormat(grdList, sQtyFormat, sPriceFormat, sAmtFormat)
            ' Two header rows are centred; PDispEspecialCaption writes into grid rows 0 and 1
            ' because of this.
            oHeader.PHeaderCenterEtoC(grdList, 2, oReportDataSet.Tables(0).Columns.Count)
            Call PDispEspecialCaption()
            oRowColumn.PGetDTCaptionFromFG(oReportDataSet.Tables(0), grdList)
        Catch ex As Exception
            ' Any failure in the sequence shows message 60114, and the form stays open with
            ' whatever was built so far.
            objMsg.PMsgIDFromXml(60114)
        End Try
    End Sub

    Private Sub PGetReport()
        Select Case iReportJID
            Case 61909  '未上传单据收款查询
                Dim oPosBillDataDS, oPosCollectDS As New DataSet
                oPosBillDataDS = objAccess.PSelectIntoDS("TPosBill", " * ", "")
                sVSelectCondition = "JInputrID = " & ClientDataManage.ClientPara.iUserID
                oPosBillDataDS = oSysRowColumn.PSelectDsByOrderCon(oPosBillDataDS, sVSelectCondition, "")
                oPosCollectDS = objAccess.PSelectIntoDS("TPosCollectGrid", " * ", "")
                Dim oReportCollectDS As New DataSet
                ' Per-collection rows for this user's bills are merged into a holding set so the
                ' date conversion and grouping below work on a plain table.
                oReportCollectDS.Merge(PGetPosCollectReport(oPosBillDataDS.Tables(0), oPosCollectDS.Tables(0), ClientDataManage.ClientPara.oPosDataDS.Tables("TPosSettlement")))
                oRowColumn.PChangeDateTimeToDate(oReportCollectDS.Tables(0))
                ' Grouped by date, user and settlement with JBillAmt as the value column;
                ' MissingSchemaAction.Ignore keeps the schema built by PGetReportStru rather than
                ' adding new columns from the source.
                oReportDataSet.Merge(oRowColumn.PGroupByDataTable1(oReportCollectDS.Tables(0), "JBillDate,JUserCode,JSettlementCode", "JBillAmt"), True, MissingSchemaAction.Ignore)
                sVTableName = oReportDataSet.Tables(0).TableName
                ' The collector name is the logged-in user for every row, since the bills were
                ' already filtered by JInputrID.
                oRowColumn.PFillDTColumnValue(oReportDataTable, "JInputrName", ClientDataManage.ClientPara.sUserName)
                oRowColumn.PColumnSum(oReportDataSet, "JInputrName", sQtyFormat, sAmtFormat)
                ' PInsertRowByDate returns a new set, so oReportDataSet is reassigned before the
                ' per-date subtotals are added.
                oReportDataSet = oRowColumn.PInsertRowByDate(oReportDataSet, "JBillDate", "JInputrName", 0)
                oRowColumn.PSubSumByDate(oReportDataSet, "JBillDate", "JBillAmt", sQtyFormat, sAmtFormat, 0)
            Case 61820
                Dim oPosStockDs, oPosGridDs As New DataSet
                Dim sCurrentGoods As String
                Dim sPrevGoods As String = Nothing
                oPosStockDs = objAccess.PSelectIntoDS("TAuxGoodsStock", " * ", "")
                oPosGridDs = objAccess.PSelectIntoDS("TPosGrid", " * ", "")
                ' Each POS grid line is appended to the stock rows with its quantity negated, so
                ' grouping nets it out: stock 10 plus a grid line of 3 gives rows 10 and -3, which
                ' group to 7.
                For Each oRow1 As DataRow In oPosGridDs.Tables(0).Rows
                    oAddRow = oPosStockDs.Tables(0).NewRow
                    oAddRow("JGoodsID") = oRow1("JGoodsID")
                    oAddRow("JAuxAttID1") = oRow1("JAuxAttID1")
                    oAddRow("JAuxAttID2") = oRow1("JAuxAttID2")
                    oAddRow("JStockQty") = -oRow1("JGridQty")
                    oPosStockDs.Tables(0).Rows.Add(oAddRow)
                Next
                Dim oStockNewCopyDs As DataSet = oPosStockDs.Clone
                ' Only non-zero net quantities are kept, sorted by goods and then by the first
                ' attribute, which the loop below depends on.
                oStockNewCopyDs.Merge(oRowColumn.PGroupByDataTable1(oPosStockDs.Tables(0), "JGoodsID,JAuxAttID1,JAuxAttID2", "JStockQty").Select("JStockQty<>0", "JGoodsID,JAuxAttID1"))
                If iTradeVer = 6 Then
                    ' One extra column per distinct second-attribute ID above zero, named
                    ' "JStockQty_" plus the ID, for example "JStockQty_15".
                    Dim oAuxID2Filter() As DataRow = oRowColumn.PGetUniqueValueBySingleCol(oStockNewCopyDs.Tables(0).Select("", "JAuxAttID2"), "JAuxAttID2")
                    For Each oRow1 As DataRow In oAuxID2Filter
                        If oRow1("JAuxAttID2") > 0 Then oReportDataTable.Columns.Add("JStockQty_" & oRow1("JAuxAttID2").ToString)
                    Next
                End If
                For Each oRow2 As DataRow In oStockNewCopyDs.Tables(0).Rows
                    ' Rows arrive sorted, so consecutive rows with the same goods and
                    ' first-attribute key collapse into one report row.
                    sCurrentGoods = oRow2("JGoodsID").ToString & "_" & oRow2("JAuxAttID1").ToString
                    If sCurrentGoods <> sPrevGoods Then
                        oAddRow = oReportDataTable.NewRow
                        ' Goods fields are copied from TGoods; if the goods ID is missing, the row
                        ' keeps only quantities.
                        oSeleDR = ClientDataManage.ClientPara.oPosDataDS.Tables("TGoods").Select("JID = " & oRow2("JGoodsID").ToString)
                        If oSeleDR.Length > 0 Then
                            oRowColumn.PRowToRow(oSeleDR(0), oAddRow, 1)
                            If iTradeVer = 6 Then
                                If ClientDataManage.ClientPara.bAutoAuxCode = True Then
                                    ' The attribute name view depends on bAutoAuxCode; function
                                    ' 30020 is used for the first attribute.
                                    oSeleDR = ClientDataManage.ClientPara.oPosDataDS.Tables("VAuxRelation").Select("JFunctionID = 30020 and JAuxAttID = " & oRow2("JAuxAttID1"))
                                Else '==录入名称==,取得基本档案属性关联视图,数据源:品牌
                                    oSeleDR = ClientDataManage.ClientPara.oPosDataDS.Tables("VAuxRelation1").Select("JFunctionID = 30020 and JAuxAttID = " & oRow2("JAuxAttID1"))
                                End If
                                If oSeleDR.Length > 0 Then oAddRow("JAuxAttName1") = oSeleDR(0)("JAuxAttName")
                            End If
                        End If
                        oAddRow("JStockQty") = oRow2("JStockQty")
                        oReportDataTable.Rows.Add(oAddRow)
                    Else
                        ' Same key as the previous row: the total is added into the row already in
                        ' the table. For goods 5 with second attributes 7 (qty 4) and 8 (qty 6),
                        ' this gives JStockQty 10, JStockQty_7 4 and JStockQty_8 6.
                        oAddRow("JStockQty") = oAddRow("JStockQty") + oRow2("JStockQty")
                    End If
                    If oRow2("JAuxAttID2") > 0 Then
                        oAddRow("JStockQty_" & oRow2("JAuxAttID2").ToString) = oRow2("JStockQty")
                    End If
                    sPrevGoods = sCurrentGoods
                Next
                If iTradeVer = 6 Then
                    ' Final order is by goods code, and also by attribute name under version 6.
                    oReportDataSet = oSysRowColumn.PSelectDsByOrderCon(oReportDataSet, "", "JGoodsCode,JAuxAttName1")
                Else
                    oReportDataSet = oSysRowColumn.PSelectDsByOrderCon(oReportDataSet, "", "JGoodsCode")
                End If
        End Select
    End Sub

    Private Sub PGetReportTitle()
        Select Case iReportJID
            Case 61909  '本地未上传数据
                lblReportTitle.Text = "未上传单据收款查询"
            Case 61820  '库存查询
                lblReportTitle.Text = "库存查询"
                ' The stock report hides the print button, so only the collection report reaches
                ' PPrintLocalCollectedData.
                tlbUISupport.Buttons(tlbUISupport.Buttons.IndexOf(tbbPPrint)).Visible = False
        End Select
        Text = "启网POS.NET - [" & lblReportTitle.Text & "]"
        ' Centres the title label across the form's current width.
        lblReportTitle.Location = New Point((Me.Width - lblReportTitle.Width) / 2, lblReportTitle.Location.Y)
    End Sub

    Private Sub PGetReportStru()
        Select Case iReportJID
            Case 61909
                oReportDataTable.Columns.Add("JBillDate", Type.GetType("System.DateTime"))
                oReportDataTable.Columns.Add("JInputrName", Type.GetType("System.String"))
                oReportDataTable.Columns.Add("JSettlementName", Type.GetType("System.String"))
                oReportDataTable.Columns.Add("JBillAmt", Type.GetType("System.Decimal"))
            Case 61820
                oReportDataTable.Columns.Add("JGoodsCode", Type.GetType("System.String"))
                oReportDataTable.Columns.Add("JGoodsName", Type.GetType("System.String"))
                oReportDataTable.Columns.Add("JModel", Type.GetType("System.String"))
                oReportDataTable.Columns.Add("JUnit", Type.GetType("System.String"))
                ' The attribute name column exists only under version 6, matching the lookups in
                ' PGetReport.
                If iTradeVer = 6 Then oReportDataTable.Columns.Add("JAuxAttName1", Type.GetType("System.String"))
                oReportDataTable.Columns.Add("JStockQty", Type.GetType("System.Decimal"))
        End Select
    End Sub

    Private Sub PDispEspecialCaption()
        Select Case iReportJID
            Case 61909  '累计上传收款
                ' Grid rows 0 and 1 are the two header rows, so both get the same caption.
                grdList.Rows(0).Item("JBillAmt") = "收款金额"
                grdList.Rows(1).Item("JBillAmt") = "收款金额"
                grdList.Rows(0).Item("JInputrName") = "收款人"
                grdList.Rows(1).Item("JInputrName") = "收款人"
            Case 61820  '库存查询
                grdList.Rows(0).Item("JStockQty") = "数量"
                grdList.Rows(1).Item("JStockQty") = "数量"
                Dim iColNameLen, iColNameIndex As Integer
                For Each oCol As Column In grdList.Cols
                    ' Like "*_*" matches any column name containing an underscore, which here
                    ' means the per-attribute quantity columns.
                    If oCol.Name Like "*_*" Then
                        iColNameLen = oCol.Name.Length
                        iColNameIndex = oCol.Name.IndexOf("_")
                        If ClientDataManage.ClientPara.bAutoAuxCode = True Then
                            ' "JStockQty_" is 10 characters, so Mid from position 11 takes the
                            ' attribute ID: "JStockQty_15" gives "15". It is looked up with
                            ' function 30040.
                            oSeleDR = ClientDataManage.ClientPara.oPosDataDS.Tables("VAuxRelation").Select("JFunctionID = 30040 and JAuxAttID = " & Mid(oCol.Name, 11, oCol.Name.Length - 10))
                        Else '==录入名称==,取得基本档案属性关联视图,数据源:虚拟属性
                            oSeleDR = ClientDataManage.ClientPara.oPosDataDS.Tables("VAuxRelation1").Select("JFunctionID = 30040 and JAuxAttID = " & Mid(oCol.Name, 11, oCol.Name.Length - 10))
                        End If
                        If oSeleDR.Length > 0 Then
                            grdList.Rows(0).Item(oCol.Name) = oSeleDR(0)("JAuxAttName")
                            grdList.Rows(1).Item(oCol.Name) = oSeleDR(0)("JAuxAttName")
                        End If
                        oCol.Width = 50
                    End If
                Next
        End Select
    End Sub

    Protected Overrides Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
        ' Buttons are told apart by their Tag string rather than by the button object.
        Select Case e.Button.Tag.ToString
            Case "PPrint"
                oPosOperate.PPrintLocalCollectedData(oReportDataSet.Tables(0), iReportJID)
            Case "PExit"
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Turns each bill into one row per collection record, tagged with that collection's settlement
    ''' code and name, so later grouping can total amounts by settlement.
    ''' </summary>
    Private Function PGetPosCollectReport(ByRef oBillDataTable As DataTable, ByRef oCollectDataTable As DataTable, ByRef oSettlementDataTable As DataTable) As DataTable
        Dim oAddRow, oBillRow, oSeleRow As DataRow
        Dim oSeleDR() As DataRow
        Dim oAddDt As New DataTable
        oAddDt.Columns.Add("JBillDate", Type.GetType("System.DateTime"))
        oAddDt.Columns.Add("JUserCode", Type.GetType("System.String"))
        oAddDt.Columns.Add("JUserName", Type.GetType("System.String"))
        oAddDt.Columns.Add("JSettlementCode", Type.GetType("System.String"))
        oAddDt.Columns.Add("JSettlementName", Type.GetType("System.String"))
        oAddDt.Columns.Add("JBillAmt", Type.GetType("System.Decimal"))
        For Each oBillRow In oBillDataTable.Rows
            Dim i As Integer = oAddDt.Rows.Count
            Dim oRealAmt As Decimal = oBillRow("JBillAmt")
            ' Collection rows are linked to the bill through JBillID equal to the bill's JID.
            oSeleDR = oCollectDataTable.Select("JBillID = " & oBillRow("JID"))
            If oSeleDR.Length > 0 Then
                For Each oSeleRow In oSeleDR
                    oAddRow = oAddDt.NewRow
                    oRowColumn.PRowToRow(oBillRow, oAddRow, 0)
                    ' Each JSettlementID needs a matching row in the settlement table, since
                    ' element (0) of the Select result is read directly.
                    oAddRow("JSettlementCode") = oSettlementDataTable.Select("JID = " & CStr(oSeleRow("JSettlementID")))(0)("JClassCode")
                    oAddRow("JSettlementName") = oSettlementDataTable.Select("JID = " & CStr(oSeleRow("JSettlementID")))(0)("JClassName")
                    oAddRow("JBillAmt") = oSeleRow("JCollectAmt")
                    ' oRealAmt counts down from the bill amount; for a bill of 100 with
                    ' collections of 60 and 30 it ends at 10.
                    oRealAmt = oRealAmt - oSeleRow("JCollectAmt")
                    oAddDt.Rows.Add(oAddRow)
                Next
                ' Any remainder, including a negative one when collections exceed the bill,
                ' becomes an extra row under settlement JID 1.
                If oRealAmt <> 0 Then
                    oAddRow = oAddDt.NewRow
                    oRowColumn.PRowToRow(oBillRow, oAddRow, 0)
                    oAddRow("JSettlementCode") = oSettlementDataTable.Select("JID = 1")(0)("JClassCode")
                    oAddRow("JSettlementName") = oSettlementDataTable.Select("JID = 1")(0)("JClassName")
                    oAddRow("JBillAmt") = oRealAmt
                    oAddDt.Rows.Add(oAddRow)
                End If
            Else
                ' Bills with no collection rows get a single row under settlement JID 1, with the
                ' other fields copied from the bill by PRowToRow.
                oAddRow = oAddDt.NewRow
                oRowColumn.PRowToRow(oBillRow, oAddRow, 0)
                oAddRow("JSettlementCode") = oSettlementDataTable.Select("JID = 1")(0)("JClassCode")
                oAddRow("JSettlementName") = oSettlementDataTable.Select("JID = 1")(0)("JClassName")
                oAddDt.Rows.Add(oAddRow)
            End If
        Next
        Return oAddDt
    End Function

End Class
