' Opens bill, report, settlement and setup windows as children of this MDI form, and runs period
' and batch actions, with one routine per menu function id. Most routines follow the same path:
' check the user's power for the id through objClientData.PChkPower, and show message 60091 if it
' is refused. If allowed, they ask UISupportForm.GetInstance about that id, and only when it
' returns True they build the form, set Name, MdiParent, iFunctionID and often iOperationID, then
' call Show. Bill routines first read the shared ClientDataManage.ClientPara.iJStateID and stop
' with message 60132 while it is below zero. PAccountSetStart sets that flag to 0 after a
' successful opening, which lifts the block for later calls.
Imports SystemShare
Imports ClientShare
Imports BasicEdit
Imports UserManage
Imports ClientDataManage
Imports QueryClient
Imports C1.Win.C1FlexGrid


Partial Public Class MDIForm
    Inherits SystemShare.ImeForm
    '**************************************************************************
    '功能：打开客户付款单
    '时间：2009-3-25
    '参数：
    '**************************************************************************
    Private Sub POpenPayCollectBill(ByVal iFunID As Integer)
        ' A negative iJStateID means the opening-balance step is not finished, so no payment bill
        ' can be opened yet. PAccountSetStart is the routine that moves this flag to 0.
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            '请进行期初完成操作
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If

        ' The account option picks which form class is built. When iUseAccClrBillID is 0 the plain
        ' PayCollectBillForm opens; any other value opens PayCollectBillByAccForm. Both branches
        ' use the same permission check and the same window setup.
        If ClientDataManage.ClientPara.iUseAccClrBillID = 0 Then
            '特殊的单据：勾稽金额不）根据期初余额结算单结算
            If objClientData.PChkPower(iFunID, AccPowerType.iChk) = True Then
                If UISupportForm.GetInstance(iFunID) = True Then

                    Dim fClientBalance As New PayCollectBillForm
                    ' Name is set to the function id, the same value handed to GetInstance above,
                    ' so the open window carries the id it was opened for.
                    fClientBalance.Name = iFunID
                    fClientBalance.MdiParent = Me
                    ' iOperationID passes the checked power type on to the form, so the form knows
                    ' which operation right was granted.
                    fClientBalance.iOperationID = AccPowerType.iChk
                    fClientBalance.iFunctionID = iFunID
                    fClientBalance.Show()
                End If
            Else
                '无此权限
                objmsg.PMsgIDFromXml(60091)
                Exit Sub
            End If
        Else
            '同时晚上勾稽金额
            If objClientData.PChkPower(iFunID, AccPowerType.iChk) = True Then
                If UISupportForm.GetInstance(iFunID) = True Then
                    Dim fClientBalance As New PayCollectBillByAccForm
                    fClientBalance.Name = iFunID
                    fClientBalance.MdiParent = Me
                    fClientBalance.iOperationID = AccPowerType.iChk
                    fClientBalance.iFunctionID = iFunID
                    fClientBalance.Show()
                End If
            Else
                '无此权限
                objmsg.PMsgIDFromXml(60091)
                Exit Sub
            End If
        End If

    End Sub
    '分析统计车牌灯等
    Public Sub PUseReportOutputForm(ByVal iRepJID As Integer)
        ' The report id doubles as the function id. It is used for the permission check, the
        ' GetInstance key, the window name and iReportJID.
        Dim iFunID As Integer
        iFunID = iRepJID

        ' Unlike most routines here, the operation type passed to PChkPower is the literal 35060
        ' rather than AccPowerType.iChk.
        If objClientData.PChkPower(iFunID, 35060) = False Then
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If

        If UISupportForm.GetInstance(iFunID) = True Then
            Dim fQueryBeginGrid As New TSReportOutputForm
            fQueryBeginGrid.Name = iFunID
            fQueryBeginGrid.iReportJID = iFunID
            fQueryBeginGrid.MdiParent = Me
            ' Name is assigned the same id a second time. The value matches the earlier
            ' assignment, so the result is the same.
            fQueryBeginGrid.Name = iFunID
            fQueryBeginGrid.Show()
        End If
    End Sub
    ''' <summary>
    ''' Opens the automatic purchase-order window for the given function id. There is no
    ''' opening-state check here, only the permission check.
    ''' </summary>
    Private Sub PAutoPurchOrderByTime(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim fAutoPurchOrder As New AutoPurchOrderForm
                fAutoPurchOrder.Name = CStr(iFuncID)
                fAutoPurchOrder.MdiParent = Me
                fAutoPurchOrder.iOperationID = AccPowerType.iChk
                fAutoPurchOrder.iFunctionID = iFuncID
                fAutoPurchOrder.Show()
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    '客户采购合同单/供应商采购合同单(被调用)
    Private Sub POpenContractBill(ByVal iFunID As Integer)
        ' Contract bills have the same opening-state gate as the other bills: they are blocked
        ' with message 60132 while iJStateID is negative.
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, AccPowerType.iChk) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim fClientBalance As New ContractBillForm
                fClientBalance.Name = iFunID
                fClientBalance.MdiParent = Me
                fClientBalance.iFunctionID = iFunID
                fClientBalance.iOperationID = AccPowerType.iChk
                fClientBalance.Show()
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    '设置供应商商品采购价
    Private Sub PSupClientGoodsPrice(ByVal iFuncID As Integer)

        ' The permission check, the GetInstance key, the window name and iFunctionID all use the
        ' fixed id 20021. Whatever iFuncID a caller passes, this routine reaches the same single
        ' price window.
        If objClientData.PChkPower(20021, AccPowerType.iChk) = True Then
            If UISupportForm.GetInstance(20021) = True Then
                Dim fredPrice As New SetSupClientPriceForm
                fredPrice.Name = 20021
                fredPrice.MdiParent = Me
                fredPrice.iFunctionID = 20021
                fredPrice.Show()
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    '进入下一月操作
    Private Sub PToNextMonth(ByVal iFuncID As Integer)
        ' The check uses the fixed function 80004 with EnumOprNo.iQuery, not the passed iFuncID
        ' with AccPowerType.iChk.
        If objClientData.PChkPower(80004, CommonMethod.EnumOprNo.iQuery) = True Then
            ' PCarryOverToNextMonth runs the month change. The status text is rebuilt only when it
            ' returns True, so a failed carry-over leaves the old period on screen.
            If objClientData.PCarryOverToNextMonth() = True Then
                ' Panel 2 of the status bar shows the period as "进销存期间：" followed by iCurYear,
                ' "年", iCurMonth and "月". Because the values are read after the call, the text
                ' reflects whatever period ClientPara holds once the carry-over returns.
                Me.stbMDI.Panels(2).Text = "进销存期间：" & ClientDataManage.ClientPara.iCurYear & "年" & ClientDataManage.ClientPara.iCurMonth & "月"

                If ClientDataManage.ClientPara.iCurMonth = 1 Then
                End If
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '返回上一月操作
    Private Sub PToLastMonth(ByVal iFuncID As Integer)
        ' Unlike PToNextMonth, reversing a period is checked against the passed function id with
        ' AccPowerType.iChk.
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            If objClientData.PBackCarryOverToLastMonth() = True Then
                ' Rebuilt in the same format as PToNextMonth, and only when
                ' PBackCarryOverToLastMonth reports success.
                Me.stbMDI.Panels(2).Text = "进销存期间：" & ClientDataManage.ClientPara.iCurYear & "年" & ClientDataManage.ClientPara.iCurMonth & "月"
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    '进销存买卖待办台帐
    Private Sub PDailyBook(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                ' The daily book form gets only Name and MdiParent; no function or operation id is
                ' passed to it.
                Dim fSupport As New ClientShare.DailyBookForm
                fSupport.Name = iFuncID
                fSupport.MdiParent = Me
                fSupport.Show()
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    '退出系统的事件
    Private Sub PExitSystem()
        ' Closing the MDI parent goes through the form's normal close path, which also closes its
        ' child windows.
        Me.Close()
    End Sub
    Public Sub PAccountSetStart()
        ' An iJStateID of exactly 0 means the opening has already been done, so running it again
        ' is refused with message 60129.
        If ClientDataManage.ClientPara.iJStateID = 0 Then
            '账套的期初结算已经做完了，系统已进入试运行中,无须再做
            objmsg.PMsgIDFromXml(60129)
            Exit Sub
        End If
        ' Only the user whose iUserID is 1 may start the account set. Any other user gets message
        ' 60092 without being asked to confirm.
        If ClientDataManage.ClientPara.iUserID = 1 Then
            ' The opening runs only after the user confirms the question box for message 60248.
            If objmsg.PMsgAskIDFromXmlBybtn2(60248) = True Then  '确定现在进行账套的期初建账操作吗？

                ' The in-memory flag is set to 0 only when PStartAccSet returns True. From then
                ' on, the negative-state gates in the bill routines stop blocking, without a
                ' reload.
                If objClientData.PStartAccSet() = True Then
                    ClientDataManage.ClientPara.iJStateID = 0  '更新完成启动标志
                End If

            End If
        Else
            '没有操作权限，请与系统管理员联系
            objmsg.PMsgIDFromXml(60092)
        End If
    End Sub
    Private Sub PHelpList()
        Try
            ' The help file is looked up next to the executable through Application.StartupPath.
            ' Any exception from starting the process is caught and dropped, so a failure shows no
            ' message.
            System.Diagnostics.Process.Start(Application.StartupPath + "\TallaZoHelp.CHM")
        Catch ex As Exception
        End Try
    End Sub
    '设置前台收款机
    Public Sub PSetPosPara(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim fSupport As New SetPosParaForm
                fSupport.Name = CStr(iFuncID)
                fSupport.MdiParent = Me
                fSupport.iFunctionID = iFuncID
                fSupport.Show()
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    '前台一日清账
    Public Sub PPosDayClear(ByVal iFuncID As Integer)
        ' The POS day clearing is blocked with message 60132 until the opening state is reached,
        ' the same as the bills.
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            ' No window is opened here; the clearing runs entirely inside
            ' objClientData.PPosDayClear.
            objClientData.PPosDayClear()
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    '会员卡管理
    Public Sub PMemberCard(ByVal iFuncID As Integer)
        ' No permission check is made before the member card windows open; the only gate is
        ' GetInstance.
        If UISupportForm.GetInstance(iFuncID) = True Then
            Dim oEmployeeBrowser As New EmployeeBrowseForm
            oEmployeeBrowser.Name = CStr(iFuncID)
            ' A browse form and an edit form are created together and each is given a reference to
            ' the other. The browser is the only one shown as an MDI child, and its Name carries
            ' the function id.
            Dim oCustClassCardForm As New MerberCardForm
            oCustClassCardForm.oMerberCardForm = oEmployeeBrowser
            oEmployeeBrowser.oEmployeeForm = oCustClassCardForm
            oEmployeeBrowser.iFunctionID = iFuncID
            oEmployeeBrowser.MdiParent = Me
            oEmployeeBrowser.Show()
        End If

    End Sub
    '会员卡积分管理
    Private Sub PMemCardIntegralManage(ByVal iFuncID As Integer)
        If UISupportForm.GetInstance(iFuncID) = True Then
            Dim oEmployeeBrowser As New EmployeeBrowseForm
            oEmployeeBrowser.Name = CStr(iFuncID)
            ' This uses the same browse-and-edit pairing as PMemberCard, but RealizePrizeForm is
            ' the editor here. Both routines share EmployeeBrowseForm as the visible browser.
            Dim oCustClassCardForm As New RealizePrizeForm
            oCustClassCardForm.oRealizePrizeForm = oEmployeeBrowser
            oEmployeeBrowser.oEmployeeForm = oCustClassCardForm
            oEmployeeBrowser.iFunctionID = iFuncID
            oEmployeeBrowser.MdiParent = Me
            oEmployeeBrowser.Show()
        End If
    End Sub
    '卖场促销方案单
    Public Sub PSalePromotionPlan(ByVal iFuncID As Integer)
        If UISupportForm.GetInstance(iFuncID) = True Then
            Dim oDiscBrowseForm As New PromoSaleBrowseForm
            oDiscBrowseForm.Name = CStr(iFuncID)
            ' The promotion browse and edit forms are cross-linked before the browse form is
            ' shown. There is no permission check, only the GetInstance gate.
            Dim oEditForm As New PromoSaleEditForm
            oDiscBrowseForm.oPromoSaleBrowseForm = oEditForm
            oEditForm.oPromoSaleEditForm = oDiscBrowseForm
            oDiscBrowseForm.iFunctionID = iFuncID
            oDiscBrowseForm.MdiParent = Me
            oDiscBrowseForm.Show()
        End If
    End Sub
    '费用收入单(打开)
    Private Sub OpenIncomeExpensesBill(ByVal iFunctionID As Integer)
        ' Income and expense bills are blocked with message 60132 while iJStateID is negative,
        ' like the other bill entry routines.
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunctionID, AccPowerType.iChk) = True Then
            If UISupportForm.GetInstance(iFunctionID) = True Then
                '打开修改单据窗口
                Dim fExpensesBill As New IncomeExpensesBillForm
                fExpensesBill.Name = CStr(iFunctionID)
                fExpensesBill.MdiParent = Me
                fExpensesBill.iOperationID = AccPowerType.iChk
                fExpensesBill.iFunctionID = iFunctionID
                fExpensesBill.Show()
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    '费用收入单(浏览)
    Private Sub PIncomeBillBrow(ByVal iFuncID As Integer)
        ' The window is keyed by the caller's id, but iFunctionID is fixed at 1504 whatever id is
        ' passed. PExpenseBillBrow uses the same browse form class with 1503 instead.
        If UISupportForm.GetInstance(iFuncID) = True Then
            Dim fBrowse As New IncomeExpensesBillBrowseForm
            fBrowse.Name = CStr(iFuncID)
            fBrowse.MdiParent = Me
            fBrowse.iFunctionID = 1504
            fBrowse.Show()
        End If
    End Sub
    '费用支出单(浏览)
    Private Sub PExpenseBillBrow(ByVal iFuncID As Integer)
        ' This differs from PIncomeBillBrow only in the fixed iFunctionID of 1503. Neither browse
        ' routine checks permission.
        If UISupportForm.GetInstance(iFuncID) = True Then
            Dim fBrowse As New IncomeExpensesBillBrowseForm
            fBrowse.Name = CStr(iFuncID)
            fBrowse.MdiParent = Me
            fBrowse.iFunctionID = 1503
            fBrowse.Show()
        End If
    End Sub
    '银行自动收付款单(打开)
    Public Sub PBankBill(ByVal iFuncID As Integer)

        ' The bank receipt and payment bill uses the same opening-state gate and permission check
        ' as the other bill routines.
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                '打开修改单据窗口
                Dim fExpensesBill As New BankIOBillForm
                fExpensesBill.Name = CStr(iFuncID)
                fExpensesBill.MdiParent = Me
                fExpensesBill.iOperationID = AccPowerType.iChk
                fExpensesBill.iFunctionID = iFuncID
                fExpensesBill.Show()
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    '银行自动收款付款单(浏览)
    Public Sub PBankBillBrow(ByVal iFuncID As Integer)
        ' The browse window is named after the passed id, while iFunctionID is fixed at 1505.
        ' There is no permission check.
        If UISupportForm.GetInstance(iFuncID) = True Then
            Dim fBrowse As New BankIOBillBrowseForm
            fBrowse.Name = CStr(iFuncID)
            fBrowse.MdiParent = Me
            fBrowse.iFunctionID = 1505
            fBrowse.Show()
        End If
    End Sub
    '银行自动
    Private Sub PBank(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                ' The bank browse and edit forms are cross-linked like the promotion pair, but
                ' here the pair opens only after the permission check passes.
                Dim oBankBrowseForm As New BankBrowseForm
                oBankBrowseForm.Name = CStr(iFuncID)
                Dim oEditForm As New BankEditForm
                oBankBrowseForm.oBankBrowseForm = oEditForm
                oEditForm.oBankEditForm = oBankBrowseForm
                oBankBrowseForm.iFunctionID = iFuncID
                oBankBrowseForm.MdiParent = Me
                oBankBrowseForm.Show()
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    '设置部门售价
    Private Sub PSetDeptPrice(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                ' The department price window opens after the permission check, named and
                ' configured with the passed id.
                Dim fSetDeptPrice As New SetDeptPriceForm
                fSetDeptPrice.Name = CStr(iFuncID)
                fSetDeptPrice.MdiParent = Me
                fSetDeptPrice.iFunctionID = iFuncID
                fSetDeptPrice.Show()
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    '固定资产管理
    Private Sub PFixedAssets(ByVal iFuncID As Integer)
        ' Fixed assets and prepaid expenses (PWaitExpenses) build the identical
        ' InOneAccItemBrowseForm and InOneAccItemForm pair. The two routines differ only through
        ' the iFuncID handed to the browser. Neither checks permission.
        If UISupportForm.GetInstance(iFuncID) = True Then
            Dim oInOneAccItemBrowseForm As New InOneAccItemBrowseForm
            oInOneAccItemBrowseForm.Name = CStr(iFuncID)
            Dim oInOneAccItemForm As New InOneAccItemForm
            oInOneAccItemBrowseForm.oInOneAccItemForm = oInOneAccItemForm
            oInOneAccItemForm.oInOneAccItemBrowFrom = oInOneAccItemBrowseForm
            oInOneAccItemBrowseForm.iFunctionID = iFuncID
            oInOneAccItemBrowseForm.MdiParent = Me
            oInOneAccItemBrowseForm.Show()
        End If
    End Sub
    '待摊费用管理
    Private Sub PWaitExpenses(ByVal iFuncID As Integer)
        If UISupportForm.GetInstance(iFuncID) = True Then
            Dim oInOneAccItemBrowseForm As New InOneAccItemBrowseForm
            oInOneAccItemBrowseForm.Name = CStr(iFuncID)
            Dim oInOneAccItemForm As New InOneAccItemForm
            oInOneAccItemBrowseForm.oInOneAccItemForm = oInOneAccItemForm
            oInOneAccItemForm.oInOneAccItemBrowFrom = oInOneAccItemBrowseForm
            oInOneAccItemBrowseForm.iFunctionID = iFuncID
            oInOneAccItemBrowseForm.MdiParent = Me
            oInOneAccItemBrowseForm.Show()
        End If
    End Sub

    '物流企业财务管理报表
    Private Sub PSampleBillBrow(ByVal iFuncID As Integer)
        ' The browse window is named after the passed id, but its iFunctionID is fixed at 1601.
        If UISupportForm.GetInstance(iFuncID) = True Then
            Dim fSampleBillBrowse As New InOneAccBillBrowseForm
            fSampleBillBrowse.Name = CStr(iFuncID)
            fSampleBillBrowse.MdiParent = Me
            fSampleBillBrowse.iFunctionID = 1601
            fSampleBillBrowse.Show()
        End If
    End Sub

    '告示单
    Private Sub PSetInformTxt(ByVal iFuncID As Integer)
        ' The Boolean from PChkPower is tested directly here, which behaves the same as comparing
        ' it with True.
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim fSetInformBasic As New SetInformBasicForm
                fSetInformBasic.Name = CStr(iFuncID)
                fSetInformBasic.MdiParent = Me
                fSetInformBasic.iFunctionID = iFuncID
                fSetInformBasic.iOperationID = AccPowerType.iChk
                fSetInformBasic.Show()
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    '关闭服务器
    Private Sub PCloseServer(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then

            ' After the permission check the shutdown request goes straight through
            ' objClientData.PCloseRalraRix; no window or confirmation is shown.
            objClientData.PCloseRalraRix()

        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    Private Sub PBackup(ByVal iFuncID As Integer)

    End Sub
    '发邮件
    Private Sub PSendMail(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            ' The mail form comes from SendMailForm.getMyInstance and is shown modally with
            ' ShowDialog, so it is not an MDI child. The routine waits until the dialog closes.
            Dim fSendMail As SendMailForm = SendMailForm.getMyInstance()
            fSendMail.ShowDialog()
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    '人员销售提成率定义
    Private Sub PPerSalePerPresent(ByVal iFuncID As Integer)
        '检查是否有操作人员设置权限
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            '打开单据窗体
            Dim fPerSalePerPresent As PerSalePerPresentForm
            ' The form variable is declared outside this test, but a form is created only when
            ' GetInstance returns True.
            If UISupportForm.GetInstance(iFuncID) = True Then
                fPerSalePerPresent = New PerSalePerPresentForm
                fPerSalePerPresent.Name = CStr(iFuncID)
                fPerSalePerPresent.iFunctionID = iFuncID
                fPerSalePerPresent.MdiParent = Me
                fPerSalePerPresent.iOperationID = AccPowerType.iChk
                fPerSalePerPresent.Show()
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    '银行转帐(银行转帐)
    Private Sub PBankTransBill(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then

                Dim fBankTrans As New BankTransBillForm
                fBankTrans.Name = CStr(iFuncID)
                fBankTrans.MdiParent = Me
                fBankTrans.iOperationID = AccPowerType.iChk
                fBankTrans.iFunctionID = iFuncID
                fBankTrans.Show()
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' The bank transfer browse window is named after the passed id, with iFunctionID fixed at
    ''' 1506. There is no permission check.
    ''' </summary>
    Private Sub PBankTransBillBrow(ByVal iFuncID As Integer)
        If UISupportForm.GetInstance(iFuncID) = True Then
            Dim fSampleBillBrowse As New BankTransBillBrowseForm
            fSampleBillBrowse.Name = CStr(iFuncID)
            fSampleBillBrowse.MdiParent = Me
            fSampleBillBrowse.iFunctionID = 1506
            fSampleBillBrowse.Show()
        End If
    End Sub
    '配货单
    Private Sub PDeptAllotOrder(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then

            ' Permission is checked against the passed iFuncID, but the GetInstance key and the
            ' window name use the fixed 30070. iFunctionID still receives the passed id.
            If UISupportForm.GetInstance(30070) = True Then
                Dim oDeptAllotOrderForm As New DeptAllotOrderForm
                oDeptAllotOrderForm.Name = CStr(30070)
                oDeptAllotOrderForm.MdiParent = Me
                oDeptAllotOrderForm.iFunctionID = iFuncID
                oDeptAllotOrderForm.iOperationID = AccPowerType.iChk
                oDeptAllotOrderForm.Show()
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Opens the supplier purchase-period window after the same permission check and window setup
    ''' as the other routines.
    ''' </summary>
    Private Sub PPurcherPeriod(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim ofrmPurcherPeriod As New SupPurcherPeriodForm
                ofrmPurcherPeriod.Name = CStr(iFuncID)
                ofrmPurcherPeriod.MdiParent = Me
                ofrmPurcherPeriod.iFunctionID = iFuncID
                ofrmPurcherPeriod.iOperationID = AccPowerType.iChk
                ofrmPurcherPeriod.Show()
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091) '无此权限
            Exit Sub
        End If
    End Sub
    '自动配货参数设置
    Private Sub PAllotPara(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim oAutoAllotPara As New AutoAllotParaForm
                oAutoAllotPara.Name = CStr(iFuncID)
                oAutoAllotPara.MdiParent = Me
                oAutoAllotPara.iFunctionID = iFuncID
                oAutoAllotPara.iOperationID = AccPowerType.iChk
                oAutoAllotPara.Show()
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    '自动生成进货单
    Private Sub PAutoRepairGoods(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            ' The bill is built entirely inside PAutobuildRepairBill. Its True or False result
            ' selects an empty block, so nothing else happens here either way.
            If objClientData.PAutobuildRepairBill() = True Then
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091) '无此权限
            Exit Sub
        End If
    End Sub
    '一键开单(一键开调拔)
    Private Sub PAutoAllotGoods(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            ' As with the repair bill, PAutobuildAllotBill does all the work, and its return value
            ' changes nothing in this routine.
            If objClientData.PAutobuildAllotBill() = True Then

            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    Private Sub PAutoSellBill(ByVal iFunctionID As Integer)
        ' There is no permission check. The form is shown modally with ShowDialog and has no
        ' MdiParent, although GetInstance and the Name still use the function id.
        If UISupportForm.GetInstance(iFunctionID) = True Then
            Dim frmCount As New AutoSellBill
            frmCount.Name = CStr(iFunctionID)
            frmCount.iOperationID = AccPowerType.iChk
            frmCount.iFunctionID = iFunctionID
            frmCount.ShowDialog()
        End If
    End Sub
    '自动生成订货单
    Private Sub PAutoBuildOrdGoods(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            ' PAutoBuildPurchOrderBill builds the order, and nothing in this routine depends on
            ' its result.
            If objClientData.PAutoBuildPurchOrderBill() = True Then

            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    '校验商品条码
    Private Sub mnuCheckProdCode(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            ' The barcode check runs as a modal dialog outside the MDI frame, with no GetInstance
            ' gate. The form is disposed as soon as the dialog closes, so each call builds a new
            ' one.
            Dim fCheckProdCode As New CheckProdCodeForm
            fCheckProdCode.ShowDialog()
            fCheckProdCode.Dispose()
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If

    End Sub
    '积分换卡
    Private Sub mnuSaveCardIni(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                ' Opens the points-for-card window after the permission check, named and
                ' configured with the passed id.
                Dim fCardIni As New SaveCardIniForm
                fCardIni.Name = CStr(iFuncID)
                fCardIni.MdiParent = Me
                fCardIni.iFunctionID = iFuncID
                fCardIni.Show()
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
    '会员积分初始化
    Private Sub mnuMemberCardIni(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, AccPowerType.iChk) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                ' Member points setup follows the same gate and setup as mnuSaveCardIni, with
                ' MemberCardIniForm as the window.
                Dim fCardIni As New MemberCardIniForm
                fCardIni.Name = CStr(iFuncID)
                fCardIni.MdiParent = Me
                fCardIni.iFunctionID = iFuncID
                fCardIni.Show()
            End If
        Else
            '无此权限
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
    End Sub
End Class
