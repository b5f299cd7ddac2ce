' Sets up the report output form when it loads. The report code in iReportJID, together with the
' edition values iDALPara(3) and iTradeVer, decides which toolbar buttons and panels appear and
' what they are labelled; the title, date and filter panels are then laid out above the grid.
' Unless bIsTransfer is set, PGetEmptyGridDisplay first reads the column definitions from TBodyCol
' and builds an empty, captioned grid. The data is then fetched in one of three ways: PGetReport
' is called directly, a timer drives PAutoRefresh when bThreadWaning is set, or the Seek button's
' click handler is raised. Shared fields such as thisGrid, sVSelectCondition, oReportDataSet and
' bIsTransfer carry state between these steps, so thisGrid must be assigned before any layout or
' binding call.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart
Imports Microsoft.VisualBasic.DateAndTime
Partial Public Class TSReportOutputForm
    Inherits ClientShare.UIBrowseForm

    'oReportBodyDataSet是获取BODY信息的
    'oReportDataSet是获取头信息的
    'iReportJID是报表类型
    '客户变操作机构
    '客户变操作状态
    '客户变列表
    '标准版软件
    '自动提示未对帐信息

#Region " Windows 窗体设计器生成的代码 "

    ''' <summary>
    ''' grdList is the main report grid; Load assigns it to thisGrid, and every later layout,
    ''' binding and caption call goes through thisGrid.
    ''' </summary>
    Friend WithEvents grdList, flgDetail As C1.Win.C1FlexGrid.C1FlexGrid
#End Region

    Private Sub TSReportOutputForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With this set to False, WinForms stops throwing InvalidOperationException when a control
        ' is touched from a thread other than the one that created it.
        CheckForIllegalCrossThreadCalls = False
        '这一行代码暂时加上，因为线程和主线程共同调用控件，要单独改，并且第二个线程里面不能调用主线程的declare函数。
        '改成第二个线程启动后把主线程停止,关闭就再启动第二个线程

        Select Case iReportJID
            ' For each of these report codes the otherwise hidden PBalance button is shown and
            ' relabelled 图表.
            Case 61103, 61503, 61204, 61504, 61207, _
            61902, 61905, 61906, 61211, 61105, 61216, 61227, 61228
                '前批/后批,物品出入汇总表,数量统计与查询,钢材物 前批/后批
                tlbUISupport.Buttons(tlbUISupport.Buttons.IndexOf(tbbPBalance)).Visible = True
                '将折线
                tlbUISupport.Buttons(tlbUISupport.Buttons.IndexOf(tbbPBalance)).Text = "图表"
                '将“折线”文本改成“图表”
            Case 61921
                '兑现记录
                tlbUISupport.Buttons(tlbUISupport.Buttons.IndexOf(tbbPAdding)).Visible = True
                tlbUISupport.Buttons(tlbUISupport.Buttons.IndexOf(tbbPAdding)).Text = "兑现"
            Case 61751
                tlbUISupport.Buttons(tlbUISupport.Buttons.IndexOf(tbbPSurplus)).Visible = True
                tlbUISupport.Buttons(tlbUISupport.Buttons.IndexOf(tbbPSurplus)).Text = "累计"
            ' Report 61901 reuses the PProduct button as 汇总, starting with bIsCollect cleared, and
            ' shows PModify as 修改, whose existing tooltip gets " 修改备注" appended.
            Case 61901
                '暂时将汇总按钮修改为单据汇总功能0108
                tlbUISupport.Buttons(tlbUISupport.Buttons.IndexOf(tbbPProduct)).Visible = True
                tlbUISupport.Buttons(tlbUISupport.Buttons.IndexOf(tbbPProduct)).Text = "汇总"
                '将文本改成“汇总”
                bIsCollect = False
                '将修改按钮置为可见，并将文本改为修改
                tlbUISupport.Buttons(tlbUISupport.Buttons.IndexOf(tbbPModify)).Visible = True
                tlbUISupport.Buttons(tlbUISupport.Buttons.IndexOf(tbbPModify)).Text = "修改"
                tlbUISupport.Buttons(tlbUISupport.Buttons.IndexOf(tbbPModify)).ToolTipText = tlbUISupport.Buttons(tlbUISupport.Buttons.IndexOf(tbbPModify)).ToolTipText & " 修改备注"
        End Select
        ' Preview is hidden for every report, whatever the edition; the 80008 branch below hides
        ' it again and also hides PSet.
        tlbUISupport.Buttons(tlbUISupport.Buttons.IndexOf(tbbPPreview)).Visible = False
        '将预览置为不可见
        thisGrid = grdList
        ' These offsets are set on oControlFix before PAutoDispose and the height and position
        ' calls further down run on the same object.
        oControlFix.x = 20
        oControlFix.y = 0
        oControlFix.ixRemove = 260
        oControlFix.iyRemove = 18

        Select Case ClientDataManage.BasicClientData.iDALPara(3)
            Case 80008 '一体机版 隐藏按钮 一体机版不支持预览和设置 将标准版的预览和设置删除掉
                tlbUISupport.Buttons(tlbUISupport.Buttons.IndexOf(tbbPPreview)).Visible = False
                tlbUISupport.Buttons(tlbUISupport.Buttons.IndexOf(tbbPSet)).Visible = False
                ' In this edition only reports 61901 and 61902 show the print button, captioned
                ' 小票打印.
                If iReportJID = 61901 Or iReportJID = 61902 Then
                    tlbUISupport.Buttons(tlbUISupport.Buttons.IndexOf(tbbPPrint)).Visible = True
                    tbbPPrint.Text = "小票打印"
                End If
        End Select

        PChooseReportTitle() '选择报表抬头类型
        PChooseReportDate() '选择报表当中日期的位置
        PHideControl() '选择報表的绝对位置
        PChooseReportTop() '选择报表类型

        oControlFix.PAutoDispose(pnlLittleItem, 3)

        If iReportJID = 61223 Then
            '产品明细表
            tbbPAutoGen.Text = "生成"
            tlbUISupport.Buttons(tlbUISupport.Buttons.IndexOf(tbbPAutoGen)).Visible = True
        End If

        If iReportJID = 61801 Then
            '复合资产明细表
            thisGrid.Location = New Point(thisGrid.Location.X, thisGrid.Location.Y + 22)
        End If

        ' The title panel's height is sized to fit pnlLittleItem, and the grid is then moved to
        ' sit just under the title panel.
        oControlFix.PGetHightOfContainer(pnlLittleItem, 0)
        oControlFix.PContainerHeight(pnlReportTitle, pnlLittleItem, 0)
        ' Example of the height correction below: with pnlLittleItem 60 high, a grid 400 high
        ' becomes 400 - 60 + 42 = 382.
        oControlFix.PChangeYToLastControl(thisGrid, pnlReportTitle, -1)
        '删除控件pnlLittleItem时，连带着将pnlReportTitle也删除了，故在此修正
        thisGrid.Height = thisGrid.Height - pnlLittleItem.Height + 42

        If iReportJID = 61707 Then
            '全店采购收货单
            lblJDeptID.Text = "来源机构："
            lblJSecondDeptID.Text = "去向机构："
        End If

        ' In iTradeVer 6 the format panel is shown but disabled for the listed bill reports, and
        ' the second format button appears for all of them except 61304.
        If iTradeVer = 6 Then
            '只有服装版才有格式
            Select Case iReportJID
                Case 61301, 61304, 61303, 61302, 61307, 61309, 61308, 61311, 61783, 61314
                    '增加了零售单(61314), 出货单（61783）,保存暂时不出(61311),废品单(61308),兑换单（61307）,
                    '客户退货单（61309),次品入库单(61303),采购入库单(61302),盘点单(61304),采购订单(61301)
                    pnlReportFormatID.Visible = True
                    pnlReportFormatID.Enabled = False
            End Select
            Select Case iReportJID
                Case 61301, 61302, 61308, 61307, 61311, 61309, 61303, 61783, 61314
                    tlbReportFormatID.Buttons(tlbReportFormatID.Buttons.IndexOf(tbbFormatID2)).Visible = True
            End Select
        End If

        PDispAccFormat()
        '得到账套格式

        Select Case iReportJID
            Case 61752, 61753, 61763 '资产科目
                ' The account panel's Y is 30 above the title panel's height, so a title panel 120
                ' high puts it at Y 90.
                pnlAccID.Location = New Point(pnlAccID.Location.X, pnlReportTitle.Size.Height - 30)
                pnlAccID.Visible = True
        End Select

        If bIsTransfer Then
            ' A transferred open skips building the empty grid and the automatic query below and
            ' loads data straight away.
            PGetReport()
        Else
            PGetEmptyGridDisplay() '得到oReportDataSet, oReportBodyDataSet
            PRemoveCostFields()
            Select Case iReportJID
                Case 61805
                    '三大表
                    If oReportDataSet.Tables(0).Columns.Contains("JPrice") Then
                        thisGrid.Rows(0).Item("JPrice") = "合计"
                        thisGrid.Rows(1).Item("JPrice") = "成本单价"
                    End If
                    If oReportDataSet.Tables(0).Columns.Contains("JAmt") Then
                        thisGrid.Rows(0).Item("JAmt") = "合计"
                        thisGrid.Rows(1).Item("JAmt") = "成本金额"
                    End If
                    If oReportDataSet.Tables(0).Columns.Contains("JPointSalePrice") Then
                        thisGrid.Rows(0).Item("JPointSalePrice") = "合计"
                        thisGrid.Rows(1).Item("JPointSalePrice") = "零售单价"
                    End If
                    If oReportDataSet.Tables(0).Columns.Contains("JPointSaleAmt") Then
                        thisGrid.Rows(0).Item("JPointSaleAmt") = "合计"
                        thisGrid.Rows(1).Item("JPointSaleAmt") = "零售金额"
                    End If
                Case Else
                    PChangeSpecificHeaderCaption() '改列头信息
            End Select
        End If

        Select Case iReportJID
            Case 61907 '物品修改日志
                thisGrid.AllowSorting = AllowSortingEnum.SingleColumn
                thisGrid.ShowSort = True
                sFlowTip = "单击列标题可按相应列排序!"
                tipUISupport.SetToolTip(thisGrid, sFlowTip)
        End Select

        Activate()
        ' The form is maximized only when neither bMemSys nor bStandard is set.
        If Not bMemSys And Not bStandard Then WindowState = FormWindowState.Maximized
        If Not bIsTransfer Then
            If bThreadWaning Then
                ' This replaces the column filter that PGetEmptyGridDisplay left in the shared
                ' sVSelectCondition with a filter on the client's department, which PGetReport
                ' then uses.
                sVSelectCondition = " where JDeptID =" & ClientDataManage.ClientPara.iDeptID
                Select Case iReportJID
                    Case 61607
                        ' Dates are compared as eight-digit year-month-day numbers; for example,
                        ' month 3 and day 7 add 307 to year*10000.
                        sVSelectCondition &= "  and year(jreceivedaten)*10000+month(jreceivedaten)*100+day(jreceivedaten)<=" & Now.Year * 10000 + Now.Month * 100 + Now.Day
                    Case 61807
                        sVSelectCondition &= " and JBalanceQty<>0 "
                    Case 61835
                        ' Report 61835 drops the department filter entirely and keeps only today's
                        ' bills with jfillinid 2.
                        sVSelectCondition = " where jfillinid=2 and (year(JBillDate)*10000+month(jbilldate)*100+day(jbilldate))= " & Now.Year * 10000 + Now.Month * 100 + Now.Day
                End Select
                ' A positive iInterval, in milliseconds, starts a timer that calls PAutoRefresh
                ' repeatedly; the direct call below fills the grid once right away.
                If iInterval > 0 Then
                    tAutoRefresh = New Timer
                    tAutoRefresh.Interval = CInt(iInterval)
                    AddHandler tAutoRefresh.Tick, AddressOf PAutoRefresh
                    tAutoRefresh.Enabled = True
                    tAutoRefresh.Start()
                End If
                sJDeptID = ClientDataManage.ClientPara.sDeptName
                '客户机构
                tbbPSeek.Visible = False
                '标记按钮
                iIsZeroStatus = 0
                '标记状态
                PAutoRefresh(Nothing, Nothing)
            Else
                ' Raising the Seek click handler with a synthetic event runs the same query path
                ' as pressing the button.
                Dim oToolBarButtonClickEventArgs As New ToolBarButtonClickEventArgs(tbbPSeek)
                tlbUISupport_ButtonClick(Me, oToolBarButtonClickEventArgs)
                '报表
            End If
        End If
        ' Clearing the flag here means the next load builds the empty grid again unless the caller
        ' sets bIsTransfer once more.
        bIsTransfer = False
        ' The JConsumeCount column is hidden unless the registration code ends in "6"; reports
        ' that lack the column are left unchanged.
        If Strings.Right(SystemShare.AboutSoftWare.iUserRegCode, 1) <> "6" Then
            If thisGrid.Cols.Contains("JConsumeCount") Then thisGrid.Cols("JConsumeCount").Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The status window stays up only while PGetReport runs; the signature matches a timer Tick
    ''' handler, so it is also called with Nothing arguments.
    ''' </summary>
    Public Sub PAutoRefresh(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oStatusForm As New SystemShare.StatusForm
        oStatusForm.Show("正在获取数据, 请稍候。。。", Nothing)

        PGetReport()

        oStatusForm.Dispose()
    End Sub

    Private Sub PGetEmptyGridDisplay()
        Dim oDataTable As New DataTable

        ' The empty table added here becomes Tables(0), which the header builder fills and the
        ' grid binds to.
        oReportDataSet.Tables.Add(oDataTable)

        Dim sCondition As String
        ' For iTradeVer 4, 5, 7, 8 and 11 all printable fields are kept; every other version also
        ' excludes JMultiUnit and JAuxStockText.
        Select Case iTradeVer
            Case 4, 5, 7, 8, 11
                sCondition = ""
            Case Else
                sCondition = " and not JFieldName in ('JMultiUnit','JAuxStockText')"
        End Select '处理成本价格收发字段隐藏问题

        If iReportJID = 61804 Then
            ' Report 61804 additionally drops the current in and out quantity columns; in both
            ' branches the fields come back ordered by JNameNumber.
            sVSelectCondition = " Where JFunctionID = " & iReportJID & " and JIsPrint = 1 and not JFieldName in ('JCurInQty','JCurOutQty') " & sCondition & " order by JNameNumber "
        Else
            sVSelectCondition = " Where JFunctionID = " & iReportJID & " and JIsPrint = 1 " & sCondition & " order by JNameNumber "
        End If

        '获取BODY数据，并返回oReportBodyDataSet
        oReportBodyDataSet = objClientData.PSelect("TBodyCol", sVSelectCondition)
        '由oReportBodyDataSet得到了oReportDataSet
        oHeader.PGetHeaderFromBody(oReportBodyDataSet, oReportDataSet)
        thisGrid.SetDataBinding(oReportDataSet, oReportDataSet.Tables(0).TableName)
        ' Reports 61406 and 61827 pass 3 here instead of 2, along with the bound table's column
        ' count.
        oHeader.PHeaderCenterEtoC(thisGrid, IIf(iReportJID = 61406 Or iReportJID = 61827, 3, 2), oReportDataSet.Tables(0).Columns.Count)
        '把列头重新写入Grid
        oRowColumn.PCorrectColumnWidth(oReportBodyDataSet, thisGrid)
    End Sub

End Class
