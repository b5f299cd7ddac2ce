' Menu handlers of the main MDI window open child forms, run bookkeeping commands and drive a
' polled message panel. Most openers follow one pattern. PShowHider first looks for an open MDI
' child whose Name equals the function ID as text and brings it forward. Otherwise
' objClientData.PChkPower gates the action, a UISupportForm instance check must pass, and a new
' form named with that ID goes to PShowChildForm; PMax is called at the end either way.
' Separately, a timer starts a background worker that polls for messages and hands the result back
' to the UI thread for display.
Imports ClientDataManage
Imports SystemShare
Imports DevExpress.XtraBars.Docking

Partial Public Class MDIForm
    Inherits SystemShare.ImeForm

#Region "基本资料 OpenBasicForm"
    ''' <summary>
    ''' Opens the shared BasicSortForm for one function ID. If a child with that name is already
    ''' open, it is restored and activated instead. Without permission, message 60091 is shown. PMax
    ''' runs in every branch, including the already-open and denied ones.
    ''' </summary>
    Private Sub POpenBasicForm(ByVal iFunID As Integer)
        If Not PShowHider(iFunID) Then
            If objClientData.PChkPower(iFunID, 35010) Then
                If ClientShare.UISupportForm.GetInstance(iFunID) Then
                    Dim oUIChe As BasicEdit.BasicSortForm
                    oUIChe = New BasicEdit.BasicSortForm
                    oUIChe.iFunctionID = iFunID
                    ' Name must equal CStr(iFunID), because PShowHider finds open children by this
                    ' string. A new opener that skips this would open a duplicate on every click.
                    oUIChe.Name = CStr(iFunID)
                    PShowChildForm(oUIChe, iFunID)
                End If
            Else
                objmsg.PMsgIDFromXml(60091)
            End If
        End If

        PMax(iFunID)
    End Sub
    ''' <summary>
    ''' Works like POpenBasicForm but also sets iChooseType, so one function ID can open with
    ''' different choose types. For example, 30100 is opened with 1 by mnuAgency and with 2 by
    ''' mnuDept. Both children are named "30100", so once either is open, picking the other menu
    ''' reactivates the open one rather than creating a second form.
    ''' </summary>
    Private Sub POpenBasicFormByDept(ByVal iFunID As Integer, ByVal myChooseType As Integer)
        If Not PShowHider(iFunID) Then
            If objClientData.PChkPower(iFunID, 35010) Then
                If ClientShare.UISupportForm.GetInstance(iFunID) Then
                    Dim oUIChe As BasicEdit.BasicSortForm
                    oUIChe = New BasicEdit.BasicSortForm
                    oUIChe.Name = CStr(iFunID)
                    oUIChe.iFunctionID = iFunID
                    oUIChe.iChooseType = myChooseType
                    PShowChildForm(oUIChe, iFunID)
                End If
            Else
                objmsg.PMsgIDFromXml(60091)
            End If
        End If
        PMax(iFunID)
    End Sub

#End Region

    ''' <summary>
    ''' All the bill menus here pass bill type 1701 and differ only in the second code: 35010 here,
    ''' 35045, 35040 and 35060 for the browse forms, and 35050 for batch print.
    ''' </summary>
    Public Sub mnuAccAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccAdd.Click
        PShowAccBillForm(1701, 35010)
    End Sub

    Public Sub mnuAccSign_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccSign.Click
        PShowAccBillBrowseFrom(1701, 35045)
    End Sub

    Public Sub mnuAccChk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccChk.Click
        PShowAccBillBrowseFrom(1701, 35040)
    End Sub

    Public Sub mnuAccBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccBrowse.Click
        PShowAccBillBrowseFrom(1701, 35060)
    End Sub

    Private Sub mnuAccBillPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccBillPrint.Click
        PAccBatchPrint(1701, 35050)
    End Sub
    Public Sub mnuAccount_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccount.Click
        PShowAccountForm(30770)
    End Sub

    Private Sub mnuAccBillClass_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccBillClass.Click
        PShowAccBillClassForm(33520)
    End Sub

    Public Sub mnuAccMemo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccMemo.Click
        PShowAccMemoForm(31120)
    End Sub

    ''' <summary>
    ''' Same call as mnuClientList_Click, so both menu entries lead to the one function ID 30700;
    ''' the supplier list uses 30800.
    ''' </summary>
    Private Sub mnuClient_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClient.Click
        PUseSupplyClientForm(30700)
    End Sub

    Private Sub mnuAccountAcc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccountAcc.Click
        PShowAccountAccForm(33510)
    End Sub

    Private Sub mnuFinancePara_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFinancePara.Click
        PShowFinancePara(80120)
    End Sub

    ''' <summary>
    ''' Switches the logged-in user without restarting the program. The switch is refused with
    ''' message 60128 while PFindInstance reports any open UISupportForm or UIUser instance, so
    ''' other work must be closed first.
    ''' </summary>
    Private Sub mnuReplaceInput_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuReplaceInput.Click
        If objClientData.PChkPower(80001, 35010) Then
            Dim oUIUser As New UserManage.UIUser
            If ClientShare.UISupportForm.PFindInstance() > 0 Or UserManage.UIUser.PFindInstance() > 0 Then
                objmsg.PMsgIDFromXml(60128)
                Exit Sub
            Else
                ' Runs before the login dialogs, so it is called with the outgoing user's
                ' department and user IDs.
                objClientData.PWriteDailyBook(2, ClientPara.iDeptID, ClientPara.iUserID)
                Dim iOldUID As Integer
                Dim sOldUName As String
                Dim bOldAmtPower As Boolean
                Dim bOldQueryCost As Boolean
                Dim iOldSendInformID As Integer
                Dim iOldParentGroupID As Integer
                ' Snapshot of the six ClientPara fields the login dialogs can overwrite. They are
                ' restored only when the user login passes and the department login then fails.
                iOldUID = ClientPara.iUserID
                sOldUName = ClientPara.sUserName
                bOldAmtPower = ClientPara.bAmtPower
                bOldQueryCost = ClientPara.bQueryCost
                iOldSendInformID = ClientPara.iSendInformID
                iOldParentGroupID = ClientPara.iParentGroupID
                Dim oNewUserLogin As New UserManage.UserLoginForm
                oNewUserLogin.iFunctionID = 80001
                oNewUserLogin.ShowInTaskbar = False
                oNewUserLogin.ShowDialog()
                If oNewUserLogin.bPass Then
                    Dim oDeptLogin As UserManage.DeptLoginForm
                    oDeptLogin = New UserManage.DeptLoginForm
                    ' The department dialog inherits the function ID from the user dialog, which
                    ' was set to 80001 above.
                    oDeptLogin.iFunctionID = oNewUserLogin.iFunctionID
                    oDeptLogin.ShowDialog()
                    If oDeptLogin.bPass Then
                        ' After both logins pass, the window is reloaded for the new user and user
                        ' data is refetched. bChangeUser is set so that the next polled message
                        ' display passes True to PDisplayRecMsg.
                        PSetMDILoadValue()
                        Dim oLoginSoft As New UserManage.LoginSoftWare
                        oLoginSoft.PGetDataForAllUserDS()
                        bChangeUser = True
                    Else
                        ClientPara.iUserID = iOldUID
                        ClientPara.sUserName = sOldUName
                        ClientPara.bAmtPower = bOldAmtPower
                        ClientPara.bQueryCost = bOldQueryCost
                        ClientPara.iSendInformID = iOldSendInformID
                        ClientPara.iParentGroupID = iOldParentGroupID
                    End If
                End If
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub mnuReplacePassWord_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuReplacePassWord.Click
        If objClientData.PChkPower(80002, 35010) Then
            ' Opens the user editor modally on the current user's own record via iRecJID, under
            ' function 80002.
            Dim oUIPwd As New UserManage.UserCreateForm
            oUIPwd.iFunctionID = 80002
            oUIPwd.iRecJID = ClientPara.iUserID
            oUIPwd.ShowDialog()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub mnuExitSystem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExitSystem.Click
        Me.Close()
    End Sub

    Public Sub mnuClientList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClientList.Click
        PUseSupplyClientForm(30700)
    End Sub

#Region "隐藏其他菜单"
    ''' <summary>
    ''' All four entries in this region go through POpenBasicFormByDept. Agency and department share
    ''' ID 30100 but differ in choose type (1 and 2).
    ''' </summary>
    Private Sub mnuAgency_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAgency.Click
        POpenBasicFormByDept(30100, 1)
    End Sub

    Private Sub mnuLeagueSaler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLeagueSaler.Click
        POpenBasicFormByDept(30130, 1)
    End Sub

    Private Sub mnuLeagueSupply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLeagueSupply.Click
        POpenBasicFormByDept(30135, 1)
    End Sub

    Private Sub mnuDept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDept.Click
        POpenBasicFormByDept(30100, 2)
    End Sub
#End Region

    Private Sub mnuSupplyList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSupplyList.Click
        PUseSupplyClientForm(30800)
    End Sub

    Private Sub mnuClientSort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClientSort.Click
        POpenBasicForm(30400)
    End Sub

    Private Sub mnuSupplySort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSupplySort.Click
        POpenBasicForm(30500)
    End Sub

    Private Sub mnuExpenses_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExpenses.Click
        POpenBasicForm(30610)
    End Sub

    Private Sub mnuEmployee_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEmployee.Click
        ' No PChkPower gate applies here. The browse form and the edit form are cross-linked
        ' through oEmployeeForm and oEmpEditForm before display. Only the browse form becomes an
        ' MDI child, and both carry the Name "31200".
        If Not PShowHider(31200) Then
            If ClientShare.UISupportForm.GetInstance(31200) Then
                Dim oUIEmp As ClientShare.EmployeeBrowseForm
                oUIEmp = New ClientShare.EmployeeBrowseForm
                oUIEmp.Name = CStr(31200)

                Dim oUIEmpAddForm As BasicEdit.EmployeeForm
                oUIEmpAddForm = New BasicEdit.EmployeeForm
                oUIEmpAddForm.Name = CStr(31200)

                oUIEmpAddForm.oEmpEditForm = oUIEmp
                oUIEmp.oEmployeeForm = oUIEmpAddForm

                oUIEmp.iFunctionID = 31200
                PShowChildForm(oUIEmp, 31200)
            End If
        End If
        PMax(31200)

    End Sub

    Private Sub mnuUserMana_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUserMana.Click
        If Not PShowHider(80115) Then
            If objClientData.PChkPower(80115, 35010) Then
                ' The single-instance check for this form comes from UserManage.UIUser.GetInstance
                ' rather than ClientShare.UISupportForm.
                If UserManage.UIUser.GetInstance(80115) Then
                    Dim oUIUser As UserManage.UserManageForm
                    oUIUser = New UserManage.UserManageForm
                    oUIUser.iFunctionID = 80115
                    oUIUser.Name = CStr(80115)
                    PShowChildForm(oUIUser, 80115)
                End If
            Else
                objmsg.PMsgIDFromXml(60091)
            End If
        End If
        PMax(80115)
    End Sub

    Private Sub mnuCloseServer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCloseServer.Click
        ' Gated by function 80012; the call takes no arguments.
        If objClientData.PChkPower(80012, 35010) Then
            objClientData.PCloseRalraRix()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub MnuHelpList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuHelpList.Click
        ' Looks for the help file in the program's startup folder. Any failure, such as a missing
        ' file or no program to open it, is swallowed with no message.
        Try
            Dim sHelpFile As String
            sHelpFile = Application.StartupPath & "\TallaZoHelp.CHM"
            System.Diagnostics.Process.Start(sHelpFile)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MnuAboutSoft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuAboutSoft.Click

        Dim oUIAbout As New SystemShare.AboutSoftWare

        oUIAbout.ShowInTaskbar = False
        ' Shown modally and kept off the taskbar. iSeleID is set to 2 before display.
        oUIAbout.iSeleID = 2
        oUIAbout.ShowDialog()
    End Sub

    Public Sub mnuAccMark_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccMark.Click
        ' This handler and mnuBackAccMark_Click check the same function 80119. They differ only in
        ' the Boolean passed to PChargeAccount: True here, False there.
        If objClientData.PChkPower(80119, 35010) Then
            Call oAccData.PChargeAccount(True)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub mnuBackAccMark_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuBackAccMark.Click
        If objClientData.PChkPower(80119, 35010) Then
            Call oAccData.PChargeAccount(False)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub mnuCarryOverEndProfit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCarryOverEndProfit.Click
        ' AccCarryLoss gets no Name, so PShowHider could never match it. Reuse depends only on
        ' UISupportForm.GetInstance(80121).
        If objClientData.PChkPower(80121, 35010) Then
            If ClientShare.UISupportForm.GetInstance(80121) Then
                Dim oUIChe As New AccEdit.AccCarryLoss
                PShowChildForm(oUIChe, 80121)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
        PMax(80121)
    End Sub

    Private Sub mnuToNextMonth_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToNextMonth.Click
        If objClientData.PChkPower(80116, 35010) Then
            ' The status panel is refreshed only when PCloseBooks returns True. It reads
            ' ClientPara.iCurYear and iCurMonth after the call, so it shows whatever period the
            ' call left there.
            If oAccData.PCloseBooks Then
                stbMDI.Panels(2).Text = "进销存期间：" & ClientPara.iCurYear & "年" & ClientPara.iCurMonth & "月"
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub mnuToLastMonth_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToLastMonth.Click
        If objClientData.PChkPower(80117, 35010) Then
            ' Mirrors mnuToNextMonth_Click with PBackCloseBooks and function 80117. It updates the
            ' same status panel text on success.
            If oAccData.PBackCloseBooks Then
                stbMDI.Panels(2).Text = "进销存期间：" & ClientPara.iCurYear & "年" & ClientPara.iCurMonth & "月"
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Each report menu below passes its own report ID in the 6175x–6177x range to
    ''' PUseReportOutputForm.
    ''' </summary>
    Private Sub mnuAccBalance_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccBalance.Click
        PUseReportOutputForm(61751)
    End Sub

    Private Sub mnuGeneralLedger_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGeneralLedger.Click
        PUseReportOutputForm(61752)
    End Sub

    Private Sub mnuAccList_Click_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccList_Click.Click
        PUseReportOutputForm(61753)
    End Sub

    Private Sub mnuAccDayList_Click_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccDayList_Click.Click
        PUseReportOutputForm(61763)
    End Sub

    ''' <summary>
    ''' Opens a TSReportOutputForm for one report ID. Permission uses operation code 35060 rather
    ''' than the 35010 used by the editing forms. GetInstance2 is tried only when GetInstance
    ''' returns False, and either success opens the form.
    ''' </summary>
    Public Sub PUseReportOutputForm(ByVal iRepJID As Integer)
        If Not PShowHider(iRepJID) Then
            If objClientData.PChkPower(iRepJID, 35060) Then
                Dim iControlFlag As Integer

                If ClientShare.UISupportForm.GetInstance(iRepJID) = True Then
                    iControlFlag = 1
                ElseIf ClientShare.UISupportForm.GetInstance2(iRepJID) = True Then
                    iControlFlag = 1
                Else
                    iControlFlag = 0
                End If

                ' iControlFlag is an Integer, and VB treats any nonzero value as True here, so 1
                ' opens the form and 0 does not.
                If iControlFlag Then
                    Dim oUIRep As New QueryClient.TSReportOutputForm
                    oUIRep.iReportJID = iRepJID
                    ' bMemSys is set True for every report opened through this path.
                    oUIRep.bMemSys = True
                    oUIRep.Name = CStr(iRepJID)
                    PShowChildForm(oUIRep, iRepJID)
                End If
            Else
                objmsg.PMsgIDFromXml(60091)
            End If
        End If
        PMax(iRepJID)
    End Sub


    Private Sub mnuUserReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUserReport.Click
        ' Each click creates a new AccReportForm shown with ID 0 and no Name. PShowHider never
        ' finds it, so repeated clicks open more copies.
        Dim oUserReport As New QueryClient.AccReportForm
        ' oUserReport was just created, so this test is always true.
        If Not (oUserReport Is Nothing) Then
            oUserReport.Activate()
        End If
        PShowChildForm(oUserReport, 0)
    End Sub

    Private Sub mnuSettlement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSettlement.Click
        POpenSettlementForm(31100)
    End Sub

    ''' <summary>
    ''' Follows the standard opener pattern for SettlementForm. The child is named with iFuncID so
    ''' PShowHider can reuse it.
    ''' </summary>
    Private Sub POpenSettlementForm(ByVal iFuncID As Integer)
        If Not PShowHider(iFuncID) Then
            If objClientData.PChkPower(iFuncID, 35010) Then
                If ClientShare.UISupportForm.GetInstance(iFuncID) Then
                    Dim oUIChe As BasicEdit.SettlementForm
                    oUIChe = New BasicEdit.SettlementForm
                    oUIChe.Name = CStr(iFuncID)
                    oUIChe.iFunctionID = iFuncID
                    PShowChildForm(oUIChe, iFuncID)
                End If
            Else
                objmsg.PMsgIDFromXml(60091)
            End If
        End If
        PMax(iFuncID)
    End Sub

    ''' <summary>
    ''' PShowHider, GetInstance and the form Name use the caller's iFuncID. The permission check and
    ''' PMax use 80122 for every caller. For example, mnuAccForBank passes 307100: access is gated
    ''' by 80122, and the form is named "307100", separate from the other mappings.
    ''' </summary>
    Private Sub PShowAccForBillForm(ByVal iFuncID As Integer)
        If Not PShowHider(iFuncID) Then
            If objClientData.PChkPower(80122, 35010) Then
                If ClientShare.UISupportForm.GetInstance(iFuncID) Then
                    Dim oUIForm As AccEdit.AccForBillFrom
                    oUIForm = New AccEdit.AccForBillFrom
                    oUIForm.Name = CStr(iFuncID)
                    oUIForm.iFunctionID = iFuncID
                    PShowChildForm(oUIForm, iFuncID)
                End If
            Else
                objmsg.PMsgIDFromXml(60091)
            End If
        End If
        PMax(80122)
    End Sub

    Private Sub mnuAccForGoodsClass_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccForGoodsClass.Click
        ' Each mapping menu below passes its own ID to PShowAccForBillForm, giving one
        ' AccForBillFrom child per ID.
        PShowAccForBillForm(306000)
    End Sub

    Private Sub mnuAccForBank_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccForBank.Click
        PShowAccForBillForm(307100)
    End Sub

    Private Sub mnuAccForIncomeExpenses_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccForIncomeExpenses.Click
        PShowAccForBillForm(306100)
    End Sub

    Private Sub mnuAccForFixedAsset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccForFixedAsset.Click
        PShowAccForBillForm(307200)
    End Sub

    Private Sub mnuAccForDeferredCharge_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccForDeferredCharge.Click
        PShowAccForBillForm(307300)
    End Sub

    Private Sub mnuAccForOtherItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccForOtherItem.Click
        PShowAccForBillForm(217100)
    End Sub

    Private Sub mnuAccForInOutType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAccForInOutType.Click
        PShowAccForBillForm(301600)
    End Sub

    '对帐 生成凭证
    Private Sub PShowCreateAccBillForm(ByVal iFuncID As Integer)
        ' Shared by functions 80123, 80124, 80126 and 80127. Each gets its own child because the
        ' Name differs.
        If Not PShowHider(iFuncID) Then
            If objClientData.PChkPower(iFuncID, 35010) Then
                If ClientShare.UISupportForm.GetInstance(iFuncID) Then
                    Dim oUIChe As AccEdit.CreateAccBillForm
                    oUIChe = New AccEdit.CreateAccBillForm
                    oUIChe.iFunctionID = iFuncID
                    oUIChe.Name = CStr(iFuncID)
                    ' WindowState is set to Normal before PShowChildForm, so the form opens
                    ' restored rather than in any state it was designed with.
                    oUIChe.WindowState = FormWindowState.Normal
                    PShowChildForm(oUIChe, iFuncID)
                End If
            Else
                objmsg.PMsgIDFromXml(60091)
            End If
        End If
        PMax(iFuncID)
    End Sub

    Private Sub mnuCreateAccForBill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCreateAccForBill.Click
        Call PShowCreateAccBillForm(80123)
    End Sub

    Private Sub mnuCreateBillForCost_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCreateBillForCost.Click
        Call PShowCreateAccBillForm(80124)
    End Sub

    Private Sub mnuReOrderBillCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuReOrderBillCode.Click
        If Not PShowHider(80125) Then
            If objClientData.PChkPower(80125, 35010) Then
                If ClientShare.UISupportForm.GetInstance(80125) Then
                    Dim oUIChe As AccEdit.ReOrderBillCode
                    oUIChe = New AccEdit.ReOrderBillCode
                    oUIChe.iFunctionID = 80125
                    ' The literal "80125" equals CStr(80125), so PShowHider matches this child
                    ' like the others.
                    oUIChe.Name = "80125"
                    PShowChildForm(oUIChe, 80125)
                End If
            Else
                objmsg.PMsgIDFromXml(60091)
            End If
        End If
        PMax(80125)
    End Sub

    Private Sub mnuCreateUFAcc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCreateUFAcc.Click
        Call PShowCreateAccBillForm(80126)
    End Sub

#Region "新菜单 核算部分"
    Private Sub mnuAcc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAcc.Click
        PUseReportOutputForm(61755)
    End Sub
#End Region

    Public Sub PMsgInfrom()
        ' Shows the docked message panel and gets the message form from getMyInstance.
        dopMsg.Visibility = DockVisibility.Visible
        oMsgExchangeForm = ClientShare.MsgExchangeForm.getMyInstance()
        ' The input box, send button and recipient combo are enabled only when
        ' ClientPara.iSendInformID is nonzero.
        If ClientPara.iSendInformID = 0 Then
            oMsgExchangeForm.rtxInput.Enabled = False
            oMsgExchangeForm.btnPSend.Enabled = False
            oMsgExchangeForm.cmbJUserID.Enabled = False
        Else
            oMsgExchangeForm.rtxInput.Enabled = True
            oMsgExchangeForm.btnPSend.Enabled = True
            oMsgExchangeForm.cmbJUserID.Enabled = True
        End If
        oMsgExchangeForm.PLoad()

        ' rtxDisplay is cleared only while iAddMsgPnl is below 1, after which the counter is
        ' raised. Later calls keep the existing history.
        If iAddMsgPnl < 1 Then
            oMsgExchangeForm.rtxDisplay.Clear()
            iAddMsgPnl += 1
        End If


    End Sub

    ''' <summary>
    ''' Unlike the other openers, this neither consults PShowHider nor calls PMax. iOperationID is
    ''' fixed at 35010.
    ''' </summary>
    Public Sub PSetInformTxt(ByVal iFuncID As Integer)

        If objClientData.PChkPower(iFuncID, 35010) Then
            If ClientShare.UISupportForm.GetInstance(iFuncID) Then
                Dim oUIChe As BasicEdit.SetInformBasicForm
                oUIChe = New BasicEdit.SetInformBasicForm
                oUIChe.Name = CStr(iFuncID)
                oUIChe.iFunctionID = iFuncID
                oUIChe.iOperationID = 35010
                PShowChildForm(oUIChe, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '菜单栏 即时通讯
    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        ' MenuItem1 is one of the items PSingleVersionMenuFalse hides.
        PMsgInfrom()
    End Sub
    '判断InnerMdi窗体中是否已经打开新窗口，如果已打开则激活之
    Private Function PShowHider(ByVal iFuncID As Integer) As Boolean
        ' Scans MdiChildren in order, comparing each Name with CStr(iFuncID). The first match is
        ' set to Normal, activated, and reported as True. With no children, the loop from 0 to -1
        ' runs zero times and the result is False.
        Dim iIndex As Integer = 0
        For iIndex = 0 To Me.MdiChildren.Length - 1
            If Me.MdiChildren(iIndex).Name = CStr(iFuncID) Then
                Me.MdiChildren(iIndex).WindowState = FormWindowState.Normal
                Me.MdiChildren(iIndex).Activate()
                Return True
            End If
        Next
        Return False
    End Function

    '人员账资产负债表
    Private Sub mnuPerson_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPerson.Click
        PUseReportOutputForm(61757)
    End Sub

    Private Sub mnuDeptAcc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDeptAcc.Click
        PUseReportOutputForm(61759)
    End Sub

    Private Sub CloseChild(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Runs PSetMDILoadValue only while firstActivate is True and then clears it. Repeated
        ' events reload once until the flag is set again.
        If firstActivate Then
            PSetMDILoadValue()
            firstActivate = False
        End If
    End Sub

    Private Sub mnuCreateCostUFAcc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCreateCostUFAcc.Click
        PShowCreateAccBillForm(80127)
    End Sub

    Private Sub AccForPosSettlement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AccForPosSettlement.Click
        PShowAccForBillForm(120701)
    End Sub

    Private Sub mnuDeptDeptAcc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDeptDeptAcc.Click
        PUseReportOutputForm(61760)
    End Sub

    Private Sub mnuClientAcc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClientAcc.Click
        PUseReportOutputForm(61765)
    End Sub

    Private Sub mnuClientClientAcc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClientClientAcc.Click
        PUseReportOutputForm(61766)
    End Sub

    Private Sub mnuSupplierAcc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSupplierAcc.Click
        PUseReportOutputForm(61767)
    End Sub

    Private Sub mnuSpuSuplierAcc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSpuSuplierAcc.Click
        PUseReportOutputForm(61768)
    End Sub

    Private Sub mnuStock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuStock.Click
        POpenBasicForm(30200)
    End Sub

    Private Sub mnuGoodsSort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGoodsSort.Click
        POpenBasicForm(30600)
    End Sub

    Private Sub mnuGoodsDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGoodsDetails.Click
        PGoodsListBrowseForm(30900)
    End Sub

    Public Sub PGoodsListBrowseForm(ByVal iFuncID As Integer)
        ' No PShowHider or permission check applies here. The browse and edit forms are
        ' cross-linked through oGoodsEditForm and oGoodsForm, and iChooseID is 0 before the browse
        ' form is shown.
        If ClientShare.UISupportForm.GetInstance(iFuncID) Then
            Dim oUIGoods As ClientShare.GoodsBrowseForm = New ClientShare.GoodsBrowseForm()
            oUIGoods.Name = CStr(iFuncID)
            Dim oGoodsEditForm As BasicEdit.GoodsForm = New BasicEdit.GoodsForm()
            oUIGoods.oGoodsEditForm = oGoodsEditForm
            oGoodsEditForm.oGoodsForm = oUIGoods
            oUIGoods.iChooseID = 0
            PShowChildForm(oUIGoods, iFuncID)
        End If
        PMax(iFuncID)
    End Sub

    Private Sub mnuPersonDetial_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPersonDetial.Click
        PUseReportOutputForm(61770)
    End Sub

    Private Sub mnuDeptDetial_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDeptDetial.Click
        PUseReportOutputForm(61761)
    End Sub

    Private Sub PSingleVersionMenuFalse()
        ' Hides exactly five items: the voucher-creation menu, the mapping menu, the messaging
        ' menu, the close-server menu and a separator.
        mnuCreateAccBill.Visible = False
        mnuAccForBill.Visible = False
        MenuItem1.Visible = False
        mnuCloseServer.Visible = False
        mnuSeparator4.Visible = False
    End Sub

    Private Sub mnuBalanceGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuBalanceGroup.Click
        PUseReportOutputForm(61754)

    End Sub

    Private Sub mnuTransferDefine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTransferDefine.Click
        PShowTransferDefineForm()
    End Sub

    Private Sub PShowTransferDefineForm()
        ' No permission check applies. Only the Name lookup and GetInstance decide whether
        ' TransferDefine is opened or reused.
        If Not PShowHider(30775) Then
            If ClientShare.UISupportForm.GetInstance(30775) Then
                Dim oUIChe As AccEdit.TransferDefine
                oUIChe = New AccEdit.TransferDefine
                oUIChe.Name = CStr(30775)
                oUIChe.iFunctionID = 30775
                PShowChildForm(oUIChe, 30775)
            End If
        End If
        PMax(30775)
    End Sub

    Private Sub mnuAutoTransfer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAutoTransfer.Click
        ' The permission check comes before PShowHider here. A user without 80128 gets message
        ' 60091 even if the form is already open.
        If (objClientData.PChkPower(80128, 35010)) Then
            If Not PShowHider(80128) Then
                If ClientShare.UISupportForm.GetInstance(80128) Then
                    Dim oUITransfer As New AccEdit.TransferAccBill
                    oUITransfer.Name = CStr(80128)
                    oUITransfer.iFunctionID = 80128
                    PShowChildForm(oUITransfer, 80128)
                End If
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
        PMax(80128)

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' The link is marked visited before the launch is attempted. If the launch throws, a
            ' message box reports it.
            LinkLabel1.LinkVisited = True
            System.Diagnostics.Process.Start("http://www.vendor.example")
        Catch ex As Exception
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub

    Private Sub cmbJUserID_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbJUserID.Leave
        ' Reruns the selection logic when focus leaves the combo, so typed text is resolved too.
        ' The sTmp guard makes this a no-op when the text hasn't changed.
        cmbJUserID_SelectedIndexChanged(sender, e)
    End Sub

    Private Sub cmbJUserID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbJUserID.SelectedIndexChanged
        ' sTmp holds the last trimmed text processed, and work happens only when the text differs.
        ' sUserID is reset on every change, so an earlier group choice doesn't carry over.
        If sTmp <> cmbJUserID.Text.Trim Then
            sTmp = cmbJUserID.Text.Trim
            sUserID = Nothing
            Dim dr() As DataRow
            ' Single quotes are doubled to keep the text literal inside the DataTable.Select
            ' filter. For example, a'b becomes 'a''b'. A row matches on either JUserCode or
            ' JUserName.
            dr = oUserDS.Tables(0).Select("JUserCode = '" & Replace(Trim(cmbJUserID.Text), "'", "''") & "' or JUserName = '" & Replace(Trim(cmbJUserID.Text), "'", "''") & "'")
            If dr Is Nothing Then
                iUserID = CInt(oUserDS.Tables(0).Rows(0)("JID"))
                cmbJUserID.Text = CType(oUserDS.Tables(0).Rows(0)("JUserName"), String)
            Else
                ' A match is used only when the table has more than two rows. Otherwise, or when
                ' nothing matches, the first row of the table becomes the recipient. For example,
                ' with three rows and a code match in row 2, iUserID takes row 2's JID.
                If dr.Length > 0 AndAlso oUserDS.Tables(0).Rows.Count > 2 Then
                    iUserID = CInt(dr(0)("JID"))
                    cmbJUserID.Text = CType(dr(0)("JUserName"), String)
                    ' When the matched JID is 900, frmGroupSend is shown modally and its UserID
                    ' becomes sUserID. If it returns Nothing, the selection falls back to the
                    ' table's first row.
                    If iUserID = 900 Then

                        oFrmGroupSend = New ClientShare.frmGroupSend
                        oFrmGroupSend.ShowDialog()
                        sUserID = oFrmGroupSend.UserID
                        If sUserID Is Nothing Then
                            iUserID = CInt(oUserDS.Tables(0).Rows(0)("JID"))
                            cmbJUserID.Text = CType(oUserDS.Tables(0).Rows(0)("JUserName"), String)
                        End If

                    End If
                Else
                    iUserID = CInt(oUserDS.Tables(0).Rows(0)("JID"))
                    cmbJUserID.Text = CType(oUserDS.Tables(0).Rows(0)("JUserName"), String)
                End If
            End If
        End If
    End Sub

    Private Sub btnPSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPSend.Click
        PUpMsgTxt()
    End Sub

    Private Sub rtxDisplay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtxDisplay.TextChanged
        ' Any change to the display text hides pnlMsg.
        pnlMsg.Visible = False
    End Sub

    Private Sub btnQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQuery.Click

        Dim oUI As ClientShare.QueryMsg = New ClientShare.QueryMsg()
        oUI.ShowDialog()

    End Sub

    Private Sub lsvBill_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvBill.DoubleClick
        PDoubleClickByLsv(lsvBill)
    End Sub

    Private Sub tmeWarning_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmeWarning.Tick
        ' Once SystemPara.iNetTryID is above zero, the timer is stopped here.
        If SystemPara.iNetTryID > 0 Then
            tmeWarning.Stop()
        Else
            ' Polling also needs bStartChkMsg to be True. A run starts only when the worker is
            ' idle, so ticks during a slow poll are skipped rather than queued.
            If bStartChkMsg = False Then Exit Sub
            If bwSendMes.IsBusy = False Then
                bwSendMes.RunWorkerAsync()
            End If
        End If
    End Sub


    Private Sub bwSendMes_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwSendMes.DoWork
        ' Runs on a background thread. Polling happens only for a logged-in user (iUserID above
        ' zero), and an empty result means there is nothing to show.
        Dim sTerm As String = ""
        If ClientPara.iUserID > 0 Then
            sTerm = objClientData.PClientChkMsg(ClientPara.iUserID)

            ' This turns the framework's cross-thread check off; it is a process-wide
            ' switch, not one limited to this form.
            System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False

            If sTerm <> "" Then
                ' The control updates and the display run on the UI thread.
                Me.Invoke(New Action(Of String)(AddressOf PShowPolledMsg), sTerm)

                ' The bell file from the startup folder is played twice. The flags lack SND_ASYNC,
                ' so each play finishes before the next starts and the worker stays busy
                ' meanwhile, which also keeps tmeWarning from starting a new poll. Any error is
                ' ignored.
                Try
                    Dim fullsoundpath As String = Application.StartupPath & "\BELL.WAV"
                    Dim index As Integer = 0
                    For index = 0 To 1
                        PlaySound(fullsoundpath, 0, SND_FILENAME)
                    Next
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Receives the polled text on the UI thread and refreshes the enabled state of the input
    ''' controls from iSendInformID. The text is stored in sText for PDisplayRecMsg to read.
    ''' </summary>
    Private Sub PShowPolledMsg(ByVal sTerm As String)
        If ClientPara.iSendInformID = 0 Then
            rtxInput.Enabled = False
            btnPSend.Enabled = False
            cmbJUserID.Enabled = False
        Else
            rtxInput.Enabled = True
            btnPSend.Enabled = True
            cmbJUserID.Enabled = True
        End If

        sText = sTerm

        ' bChangeUser is passed and then cleared, so only the first display after a user switch
        ' sees True.
        PDisplayRecMsg(bChangeUser)
        bChangeUser = False
    End Sub

End Class
