' Code for the main MDI window covering shutdown, the data load after login, the warning windows
' opened for the current user, and helpers that open child forms and a replenishment context menu.
' On closing, the form asks for confirmation and writes a log record through objClientData, resets
' ClientPara.iStartStep and exits. PSetMDILoadValue fills the status captions, starts PWriteDaily
' on a separate thread and loads the menu datasets. The menus built in PShowCMenu dispatch clicks
' by item text to PEventInterface, and bIsShow records whether that menu is open.
Imports ClientDataManage
Imports SystemShare
Imports QueryClient
Imports BasicEdit
Imports ClientShare


Partial Public Class MDIForm3
    Inherits ImeForm

#Region "窗体变量定义"
    Private oReplenishCMenu As System.Windows.Forms.ContextMenuStrip
#End Region

    ''' <summary>
    ''' Builds an edition key from the integer part of iVerID/10 followed by the last digit of
    ''' iUserRegCode, then appends the matching industry name. For example, iVerID 45 with code 1238
    ''' gives Int(4.5)=4 and "8", so the key is "48" and the general-industry suffix is used. A key
    ''' with no matching case returns Nothing, not the bare title.
    ''' </summary>
    Private Function PDispTitleNameByVer(ByVal iUserRegCode As Integer, ByVal sTitleName As String) As String
        Dim sEdition As String
        Dim sPDispTitleNameByVer As String = Nothing

        sEdition = Int(SystemPara.iVerID / 10) & Strings.Right(iUserRegCode, 1)
        Select Case sEdition
            Case "33", "35", "38"
                sPDispTitleNameByVer = sTitleName & "电子行业"
            Case "43", "45", "48"
                sPDispTitleNameByVer = sTitleName & "通用行业"
            Case "63", "65", "68"
                sPDispTitleNameByVer = sTitleName & "服装鞋帽行业"
            Case "53", "55", "58"
                sPDispTitleNameByVer = sTitleName & "食品及化妆品行业"
            Case "73", "75", "78"
                sPDispTitleNameByVer = sTitleName & "超市便利店行业"
            Case "83", "85", "88"
                sPDispTitleNameByVer = sTitleName & "饰品及工艺品行业"
            Case "93", "95", "98"
                sPDispTitleNameByVer = sTitleName & "手机通讯行业"
        End Select
        Return sPDispTitleNameByVer
    End Function

    Private Sub MDIForm3_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Below startup step 100 the window closes with no prompt, no log record and no
        ' Application.Exit.
        If ClientPara.iStartStep < 100 Then Exit Sub
        ' From step 150 the user must confirm, unless a restart is pending in bStart. Steps 100 to
        ' 149 skip the question.
        If ClientPara.iStartStep >= 150 Then
            If bStart = False Then
                If Not objmsg.PMsgAskIDFromXmlBybtn2(60256) Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If

        Try
            ' Type 2 is the closing record; PWriteDaily writes type 1 at load. Any exception in
            ' this block is swallowed, and e.Cancel stays False.
            objClientData.PWriteDailyBook(2, ClientPara.iDeptID, ClientPara.iUserID)
            ' Application.Exit raises this Closing again: below step 100 it closes without asking
            ClientPara.iStartStep = 0
            ' Mono 的 Application.Exit 关闭本窗体时不引发 Closed：切换界面的重新启动（MDIForm3_Closed）在此先做
            If bStart Then bStart = False : Process.Start(sFileName)
            Application.Exit()
        Catch ex As Exception
        End Try

        ' Runs whether or not the logging and exit above succeeded.
        If Not objClientData Is Nothing Then
            objClientData.PDescUser()
        End If
    End Sub

    Private Sub PSetMDILoadValue()
        Dim iAdmin As Integer
        Dim dsAdmin As DataSet
        Dim sAdminSql As String      '2009-6-11 11:11
        Dim oThreadDaily As System.Threading.Thread
        Dim SF As StatusForm = Nothing

        Try
            SF = New StatusForm
            SF.Show("正在获取数据......", Nothing)
            Cursor.Current = Cursors.WaitCursor

            btiStatus.Caption = ClientPara.sStatus
            btiAccID.Caption = "账套号：" & ClientPara.iAccID
            btiTime.Caption = "业务期间：" & ClientPara.iCurYear & "年" & ClientPara.iCurMonth & "月"
            btiDept.Caption = "机构：" & ClientPara.sDeptName
            btiUserName.Caption = "操作员：" & ClientPara.sUserName

            ' Selects the current user's TUserFunc rows for functions 80004, 80005 and 80006 with
            ' operation 35010, ordered by function. The result is kept in the form-level
            ' oToNextDS.
            sAdminSql = " Where (JUserID =" & ClientPara.iUserID & " and JFunctionID =80004 and JOperationID =35010" & _
            ") or (JUserID = " & ClientPara.iUserID & " and JFunctionID = 80005 and JOperationID = 35010" & _
            ") Or (JUserID =" & ClientPara.iUserID & " and JFunctionID =80006  and JOperationID =35010" & _
            ") order by JFunctionID"

            oToNextDS = objClientData.PSelect("TUserFunc", sAdminSql)

            ' The load-time log record is written on its own thread, so the queries below do not
            ' wait for it. PWriteDaily is Shared because the thread starts from a plain AddressOf.
            oThreadDaily = New System.Threading.Thread(AddressOf MDIForm3.PWriteDaily)
            oThreadDaily.Start()
            dsAdmin = objClientData.PSelect("VUserAndGroup", " Where JID =" & ClientPara.iUserID)
            If Not dsAdmin Is Nothing AndAlso dsAdmin.Tables(0).Rows.Count > 0 Then
                ' With no user row, the admin level is left unset and the menu loads below still
                ' run.
                iAdmin = dsAdmin.Tables(0).Rows(0)("JParentGroupID")
                ' Membership in the 店长组 group overrides the parent-group value with 6.
                If dsAdmin.Tables(0).Rows(0)("JGroupName") = "店长组" Then
                    iAdmin = 6
                End If
            End If

            ' The menu datasets load in this order. Any exception stops the remaining loads and
            ' shows its message, and the Finally still closes the status form and restores the
            ' cursor.
            PAddLsvMenu()
            PLoadReportDS()
            PLoadDataDS()
            PFindTopMenuDS()

            PLoadMenuDS(iTrvFunID)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            SF.Close()
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Uses only the shared objClientData and ClientPara, so it can run off the UI thread.
    ''' </summary>
    Public Shared Sub PWriteDaily()
        objClientData.PWriteDailyBook(1, ClientPara.iDeptID, ClientPara.iUserID)
    End Sub

    Private Sub tmeWarning_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmeWarning.Tick
        ' A positive iNetTryID stops the timer for good rather than skipping one tick.
        If SystemPara.iNetTryID > 0 Then tmeWarning.Stop() : Exit Sub

        If bStartChkMsg = False Then Exit Sub
        ' The worker starts only when idle, so a slow run is never overlapped by the next tick.
        If bwSendMes.IsBusy = False Then
            bwSendMes.RunWorkerAsync()
        End If
    End Sub

    Private Sub PAutoWarningByCurUser()
        ' Each TWarningInform row of the user opens one warning window and adds a list item tagged
        ' with its function ID. JPreDays and JRefreshInterval mean different things for each
        ' function ID. Duplicate rows add duplicate items and windows.
        oWarningDS = objClientData.PSelectByFields("TWarningInform", "JFunctionID, JPreDays, JRefreshInterval", _
            " Where JUserID =" & ClientPara.iUserID)
        If oWarningDS Is Nothing Then Exit Sub
        If oWarningDS.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim oDR As DataRow
        Dim lstAccount As System.Windows.Forms.ListViewItem
        Dim lstOrder As System.Windows.Forms.ListViewItem
        Dim lstDealer As System.Windows.Forms.ListViewItem
        Dim lstLow As System.Windows.Forms.ListViewItem
        Dim lstRemove As System.Windows.Forms.ListViewItem
        Dim lstMove As System.Windows.Forms.ListViewItem
        Dim lstDay As System.Windows.Forms.ListViewItem
        Dim lstOut As System.Windows.Forms.ListViewItem
        ' oWarnBirth and oReportForm are reassigned on every matching row, so afterwards they
        ' refer only to the last window of their kind.
        For Each oDR In oWarningDS.Tables(0).Rows
            Select Case oDR("JFunctionID")
                Case 31201
                    ' The birthday warning opens only when UISupportForm.GetInstance(31201)
                    ' returns True, and its item is added only then. The other cases do not check.
                    If UISupportForm.GetInstance(31201) Then
                        lstDealer = New System.Windows.Forms.ListViewItem("会员生日", 0)
                        lstDealer.Tag = 31201
                        lsvWarning.Items.Add(lstDealer)
                        oWarnBirth = New EmployeeBrowseForm
                        oWarnBirth.Name = 31201
                        oWarnBirth.iFunctionID = 31201
                        oWarnBirth.DayForNotice = oDR("JPreDays")
                        oWarnBirth.iChooseID = 1
                        oWarnBirth.Show(Me)
                    End If
                Case 1309, 1311, 1312
                    lstLow = New System.Windows.Forms.ListViewItem("到期合同", 0)
                    ' One item text covers three function IDs, so the tag keeps the ID actually
                    ' read from the row.
                    lstLow.Tag = oDR("JFunctionID")
                    lsvWarning.Items.Add(lstLow)
                    oContractForm = New WarnContractBill
                    oContractForm.ShowInTaskbar = False

                    oContractForm.Show(Me)
                Case 1302
                    lstRemove = New System.Windows.Forms.ListViewItem("到期销售订单", 0)
                    lstRemove.Tag = 1302
                    lsvWarning.Items.Add(lstRemove)
                    oWarnOutdate = New WarningBillForm
                    oWarnOutdate.Show(Me)
                Case 61807
                    lstMove = New System.Windows.Forms.ListViewItem("库存上下限报表", 0)
                    lstMove.Tag = 61807
                    lsvWarning.Items.Add(lstMove)
                    oReportForm = New TSReportOutputForm
                    oReportForm.Name = 61807
                    oReportForm.iReportJID = 61807
                    oReportForm.bStandard = True
                    oReportForm.bThreadWaning = True
                    oReportForm.ShowInTaskbar = False
                    ' JRefreshInterval is in minutes and is converted to milliseconds, so 5 gives
                    ' 300000. The value is also left in the form-level iInterval.
                    iInterval = oDR("JRefreshInterval") * 1000 * 60
                    oReportForm.iInterval = iInterval
                    oReportForm.Show(Me)
                Case 61607
                    lstOrder = New System.Windows.Forms.ListViewItem("超期应收款", 0)
                    lstOrder.Tag = 61607
                    lsvWarning.Items.Add(lstOrder)
                    oReportForm = New TSReportOutputForm
                    oReportForm.Name = 61607
                    oReportForm.iReportJID = 61607
                    oReportForm.bStandard = True
                    oReportForm.ShowInTaskbar = False
                    oReportForm.bThreadWaning = True
                    ' The overdue-receivables report receives no refresh interval, unlike the
                    ' 61807 and 61835 reports.
                    oReportForm.Show(Me)
                Case 61835 '2007-08-26
                    lstAccount = New System.Windows.Forms.ListViewItem("每日发货量汇总表", 0)
                    lstAccount.Tag = 61835
                    lsvWarning.Items.Add(lstAccount)
                    oReportForm = New TSReportOutputForm
                    oReportForm.Name = 61835
                    oReportForm.iReportJID = 61835
                    oReportForm.bStandard = True
                    oReportForm.bThreadWaning = True
                    oReportForm.ShowInTaskbar = False
                    iInterval = oDR("JRefreshInterval") * 60000
                    oReportForm.iInterval = iInterval
                    oReportForm.Show(Me)
                Case 30631
                    lstDay = New System.Windows.Forms.ListViewItem("积分清零", 0)
                    lstDay.Tag = 30631
                    lsvWarning.Items.Add(lstDay)
                    oWarnBirth = New EmployeeBrowseForm
                    ' The points-reset warning opens the browse form under name and function ID
                    ' 31201, with choose mode 4 selecting the reset view.
                    oWarnBirth.Name = 31201
                    oWarnBirth.iFunctionID = 31201
                    oWarnBirth.iChooseID = 4
                    oWarnBirth.DayBeforeInvalidation = oDR("JRefreshInterval")
                    oWarnBirth.YearOfDidntUsed = oDR("JPreDays")
                    oWarnBirth.Show(Me)
                Case 30632
                    lstOut = New System.Windows.Forms.ListViewItem("积分上下限", 0)
                    lstOut.Tag = 30632
                    lsvWarning.Items.Add(lstOut)
                    oWarnBirth = New EmployeeBrowseForm
                    oWarnBirth.Name = 31203
                    oWarnBirth.iFunctionID = 31203
                    oWarnBirth.iChooseID = 3
                    ' Here JPreDays and JRefreshInterval carry the upper and lower points limits,
                    ' not days.
                    oWarnBirth.Upper = oDR("JPreDays")
                    oWarnBirth.Lower = oDR("JRefreshInterval")
                    oWarnBirth.Show(Me)
            End Select
        Next
    End Sub

    Private Sub PResize(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Minimizing hides the window instead of leaving it minimized inside the MDI parent.
        If CType(sender, Form).WindowState = FormWindowState.Minimized Then sender.Hide()
    End Sub

    Private Sub PCancelClose(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' Cancelling the close and hiding keeps the form instance alive so it can be shown again.
        e.Cancel = True
        sender.Hide()
    End Sub

    Private Sub PMainItemEnableFalseByNetTry(ByVal myBtnItem As DevExpress.XtraBars.BarButtonItem)
        ' Under the same iNetTryID condition that stops the warning timer, these six bar buttons
        ' are disabled. All other IDs are left unchanged.
        If SystemPara.iNetTryID > 0 Then
            Select Case myBtnItem.Id
                Case 80004, 20015, 80012, 80007, 80006, 80002
                    myBtnItem.Enabled = False
            End Select
        End If
    End Sub

    Private Function PShowHider(ByVal iFuncID As Integer) As Boolean
        Dim iAdd As Integer
        ' Maps a menu ID to the name its child form is registered under. The three home-page IDs
        ' map to other function IDs, and the listed IDs get "99" appended as text. For example,
        ' 1000 becomes "100099", which converts back to 100099.
        Select Case iFuncID
            Case 80057
                iFuncID = 30101 '主页权限
            Case 80058
                iFuncID = 1101 '主页权限
            Case 80059
                iFuncID = 1201 '主页权限
            Case 1000, 20016, 20017, 20018, 20019, 31210, 31215
                iFuncID = iFuncID & 99
        End Select


        ' Child forms are named by function ID, as in PSalePromotion. The first match is restored
        ' and activated, and False tells the caller to create a new form.
        For iAdd = 0 To MdiChildren.Length - 1
            If MdiChildren(iAdd).Name = CStr(iFuncID) Then
                MdiChildren(iAdd).WindowState = FormWindowState.Normal
                MdiChildren(iAdd).Activate()
                Return True
            End If
        Next

        Return False

    End Function


    Private Const EDITION_VER_FRZX2 As Integer = 60

    Private Sub PShowCMenu()
        Dim myMenu As System.Windows.Forms.ContextMenuStrip
        Dim myItem As System.Windows.Forms.ToolStripItem

        Dim myPoint As System.Drawing.Point
        ' Disposing the previous menu keeps a single live instance in oReplenishCMenu.
        If Not oReplenishCMenu Is Nothing Then oReplenishCMenu.Dispose()
        myMenu = New System.Windows.Forms.ContextMenuStrip
        oReplenishCMenu = myMenu
        ' The aggregate and merge replenishment options are left out of the EDITION_VER_FRZX2
        ' edition (iVerID 60, the edition PShowLsvDeskTop hides gathering for).
        If SystemPara.iVerID <> EDITION_VER_FRZX2 Then
            myMenu.Items.Add("汇总下级补货单(&U)")
            myMenu.Items.Add("合并本级补货单(&D)")
        End If
        myMenu.Items.Add("生成采购订单(&P)")

        ' Each item added above, including the conditional ones, gets the click handler.
        For Each myItem In myMenu.Items
            AddHandler myItem.Click, AddressOf PCMenuClick
        Next

        AddHandler myMenu.Closed, AddressOf PCollapse
        ' Stays True until the menu's Closed event runs PCollapse.
        bIsShow = True
        ' Places the menu 8 pixels in from the left edge of lblGether, just below the label.
        myPoint = New System.Drawing.Point(8, oStartLsvForm.lblGether.Height)
        myMenu.Show(oStartLsvForm.lblGether, myPoint)
    End Sub

    Private Sub PCollapse(ByVal sender As Object, ByVal e As System.EventArgs)
        bIsShow = False
    End Sub

    Private Sub PCMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sText As String
        ' Dispatches on the item text, so these strings must match the ones added in PShowCMenu
        ' exactly, including the & accelerator. Any other text does nothing.
        sText = CType(sender, ToolStripItem).Text
        If sText = "汇总下级补货单(&U)" Then
            PEventInterface(20043)
        ElseIf sText = "生成采购订单(&P)" Then
            PEventInterface(20016)
        ElseIf sText = "合并本级补货单(&D)" Then
            PEventInterface(20045)
        End If

    End Sub

    Private Sub PSalePromotion(ByVal iFunctionID As Integer)
        Dim ofrmUnion As SalePromotionBill
        ' Opens the form only when GetInstance allows it. The form starts in query mode and is
        ' named by its function ID so PShowHider can find it later.
        If UISupportForm.GetInstance(iFunctionID) Then

            ofrmUnion = New SalePromotionBill
            ofrmUnion.Name = iFunctionID
            ofrmUnion.iOperationID = CommonMethod.EnumOprNo.iQuery

            ofrmUnion.iFunctionID = iFunctionID
            PShowChildForm(ofrmUnion, iFunctionID)
        End If
    End Sub

    Private Sub PAutoSellBill(ByVal iFunctionID As Integer)
        Dim ofrmUnion As AutoSellBill
        ' Follows the same pattern as PSalePromotion: gated by GetInstance, opened in query mode
        ' and named by its function ID.
        If UISupportForm.GetInstance(iFunctionID) Then

            ofrmUnion = New AutoSellBill
            ofrmUnion.Name = iFunctionID
            ofrmUnion.iOperationID = CommonMethod.EnumOprNo.iQuery

            ofrmUnion.iFunctionID = iFunctionID
            PShowChildForm(ofrmUnion, iFunctionID)
        End If
    End Sub

End Class
