' Adds the main MDI window's menu handlers: each opens a child form, shows a modal dialog or runs
' a data-layer operation. Most follow one chain: objClientData.PChkPower checks the function ID
' for query rights, UISupportForm.GetInstance decides whether a new form is built, the form gets
' its Name and usually iFunctionID/iOperationID, and PShowChildForm places it. A failed permission
' check always falls to objmsg.PMsgIDFromXml(60091). Several handlers first refuse to run while
' ClientPara.iJStateID is negative, and they share objClientData, objmsg and ClientPara with the
' rest of the class.
Imports ClientDataManage
Imports SystemShare
Imports ClientShare
Imports UserManage
Imports DevExpress.XtraBars
Imports DevExpress.XtraNavBar
Imports BasicEdit.BasicForm
Imports QueryClient
Imports System.Data.SqlClient
Imports System.Timers
Imports System.Drawing.Printing

Imports BasicEdit
Imports C1.Win.C1FlexGrid
Imports DevExpress.XtraBars.Docking

Partial Public Class MDIForm3
    Inherits SystemShare.ImeForm


    ''' <summary>
    ''' Only a True result from PBackCarryOverToLastMonth refreshes the caption. The caption reads
    ''' ClientPara.iCurYear and iCurMonth after the call, so it shows whatever period ClientPara
    ''' holds then; on False the caption is left unchanged.
    ''' </summary>
    Private Sub PToLastMonth(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If objClientData.PBackCarryOverToLastMonth() = True Then
                btiTime.Caption = "进销存期间：" & ClientPara.iCurYear & "年" & ClientPara.iCurMonth & "月"
            End If
        Else
            ' 60091 is the message every handler in this file shows when PChkPower returns False.
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '显示日记帐 
    Private Sub PDailyBook(ByVal iFunID As Integer)

        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            ' A new form is built only when GetInstance returns True; on False the handler does
            ' nothing more.
            If UISupportForm.GetInstance(iFunID) Then '是否有子控件存在
                Dim frmdb As New DailyBookForm()
                ' The Integer function ID is converted implicitly to the Name string; the other
                ' handlers do the same.
                frmdb.Name = iFunID
                PShowChildForm(frmdb, iFunID) '显示子控件 
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '退出系统
    Private Sub PExitSystem()
        ' Close raises the form's normal closing events, so any FormClosing handler on the main
        ' window still runs before exit.
        Me.Close()
    End Sub
    '期初建账
    Public Sub PAccountSetStart()
        ' Refused with 60129 while iJStateID is 0. Because a successful start sets it to 0, a
        ' second run in the same session stops here.
        If ClientPara.iJStateID = 0 Then
            objmsg.PMsgIDFromXml(60129)
            Exit Sub
        End If


        ' Only user ID 1 may start accounts, and only after confirming the two-button prompt
        ' 60248. The state changes only if PStartAccSet returns True.
        If ClientPara.iUserID = 1 Then
            If objmsg.PMsgAskIDFromXmlBybtn2(60248) = True Then
                If objClientData.PStartAccSet() = True Then
                    ' Marks the session as started, which is the value the guard above tests for.
                    ClientPara.iJStateID = 0
                End If
            End If
        Else
            '只有系统管理员才能进行初始建账
            objmsg.PMsgIDFromXml(60092)
        End If
    End Sub


    'g 帮助菜单
    Private Sub PHelpList()
        ' Any exception from Process.Start is caught and ignored, so a missing help file gives the
        ' user no message.
        Try
            Dim strPath As String
            strPath = Application.StartupPath 'TallaZo帮助
            ' The file path is appended to the startup folder with a backslash; Process.Start
            ' opens it with the program the shell associates with .CHM files.
            Call System.Diagnostics.Process.Start(strPath + "\TallaZoHelp.CHM")
        Catch ex As Exception
        End Try
    End Sub

    '设置柜台信息：显示名称、设置快捷方式名 
    Public Sub PSetPosPara(ByVal iFunID As Integer)
        ' Besides Name, this form also receives iFunctionID; it gets no iOperationID.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then '是否有子控件存在
                Dim oSetPosParaForm As New BasicEdit.SetPosParaForm
                oSetPosParaForm.Name = iFunID
                oSetPosParaForm.iFunctionID = iFunID
                PShowChildForm(oSetPosParaForm, iFunID) '显示子控件 
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '重设成本价
    Public Sub PReSetCostPrice(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then '是否有子控件存在
                ' Same chain as PSetPosPara, only with the ReSetCostPrice form class.
                Dim oSetPosParaForm As New BasicEdit.ReSetCostPrice
                oSetPosParaForm.Name = iFunID
                oSetPosParaForm.iFunctionID = iFunID
                PShowChildForm(oSetPosParaForm, iFunID) '显示子控件 
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '日清处理
    Public Sub PPosDayClear(ByVal iFuncID As Integer)

        ' The negative-state guard runs before the permission check, so a user without rights
        ' still sees 60132 first during day-clear.
        If ClientPara.iJStateID < 0 Then '日清处理
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If

        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            ' PPosDayClear runs only after a Yes to prompt 60930; its result is not checked here.
            If objmsg.PMsgAskForYesOrNo(60930) Then
                objClientData.PPosDayClear()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub

    '会员卡
    Public Sub PMemberCard(ByVal iFunID As Integer)
        ' This handler has no PChkPower call, only the instance gate. The browse form and the card
        ' form get references to each other, and only the browse form is shown.
        If UISupportForm.GetInstance(iFunID) Then
            Dim oBrowsLookupForm As New EmployeeBrowseForm
            oBrowsLookupForm.Name = iFunID
            Dim oEmployeeForm As New MerberCardForm
            ' The browse form's oEmployeeForm holds the card form, and the card form's
            ' oMerberCardForm points back to the browse form.
            oEmployeeForm.oMerberCardForm = oBrowsLookupForm
            oBrowsLookupForm.oEmployeeForm = oEmployeeForm
            oBrowsLookupForm.iFunctionID = iFunID
            PShowChildForm(oBrowsLookupForm, iFunID) '显示子控件 
        End If

    End Sub

    '会员卡积分管理
    Private Sub PMemCardIntegralManage(ByVal iFunID As Integer)
        ' Uses the same EmployeeBrowseForm class as PMemberCard. Only the form plugged into
        ' oEmployeeForm differs (RealizePrizeForm here), and again no permission check is made.
        If UISupportForm.GetInstance(iFunID) Then
            Dim oBrowsLookupForm As New EmployeeBrowseForm
            oBrowsLookupForm.Name = iFunID
            Dim oRealizePrizeForm As New RealizePrizeForm
            oRealizePrizeForm.oRealizePrizeForm = oBrowsLookupForm
            oBrowsLookupForm.oEmployeeForm = oRealizePrizeForm
            oBrowsLookupForm.iFunctionID = iFunID
            PShowChildForm(oBrowsLookupForm, iFunID) '显示子控件 
        End If
    End Sub

    '促销计划
    Public Sub PSalePromotionPlan(ByVal iFunID As Integer)
        ' Both promotion forms are created together and linked both ways before the browse form is
        ' shown. No PChkPower check precedes this.
        If UISupportForm.GetInstance(iFunID) Then
            '基本信息浏览窗口
            Dim oPromoSaleBrowseForm As New PromoSaleBrowseForm
            oPromoSaleBrowseForm.Name = iFunID
            '基本信息编辑窗口
            Dim oPromoSaleEditForm As New PromoSaleEditForm
            oPromoSaleBrowseForm.oPromoSaleBrowseForm = oPromoSaleEditForm '编辑窗口引用浏览窗口
            oPromoSaleEditForm.oPromoSaleEditForm = oPromoSaleBrowseForm '在浏览窗口中引用编辑窗口
            oPromoSaleBrowseForm.iFunctionID = iFunID '设置浏览窗口的功能r窗帘
            PShowChildForm(oPromoSaleBrowseForm, iFunID) '显示子控件  
        End If
    End Sub

    '收入支出单据
    Private Sub OpenIncomeExpensesBill(ByVal iFunID As Integer)


        ' Bill entry is blocked with 60132 while iJStateID is negative, before any rights check.
        ' The form opens in query mode.
        If ClientPara.iJStateID < 0 Then '系统日清处理
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If


        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim frmColourBill As New IncomeExpensesBillForm
                frmColourBill.Name = iFunID
                frmColourBill.iOperationID = CommonMethod.EnumOprNo.iQuery
                frmColourBill.iFunctionID = iFunID
                PShowChildForm(frmColourBill, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub
    '收入单据浏览
    Private Sub PIncomeBillBrow(ByVal iFunID As Integer)
        ' No permission check here. Name comes from the caller, but iFunctionID is always 1504
        ' whatever iFunID is passed.
        If UISupportForm.GetInstance(iFunID) Then
            Dim oBill As New IncomeExpensesBillBrowseForm
            oBill.Name = iFunID
            oBill.iFunctionID = 1504 '收入单据的功能号
            oBill.bStandard = True
            PShowChildForm(oBill, iFunID)
        End If
    End Sub
    '支出单据
    Private Sub PExpenseBillBrow(ByVal iFunID As Integer)
        If UISupportForm.GetInstance(iFunID) Then
            ' Same browse class as PIncomeBillBrow; only the fixed iFunctionID differs (1503 here
            ' against 1504 there).
            Dim oBill As New IncomeExpensesBillBrowseForm
            oBill.Name = iFunID
            oBill.iFunctionID = 1503
            oBill.bStandard = True
            PShowChildForm(oBill, iFunID)
        End If
    End Sub
    '银行收支单
    Public Sub PBankBill(ByVal iFunID As Integer)


        ' Same guard order as OpenIncomeExpensesBill: day-clear state first, then rights, then the
        ' instance gate.
        If ClientPara.iJStateID < 0 Then '系统日清处理
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If

        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim frmColourBill As New BankIOBillForm
                frmColourBill.Name = iFunID
                frmColourBill.iOperationID = CommonMethod.EnumOprNo.iQuery
                frmColourBill.iFunctionID = iFunID
                PShowChildForm(frmColourBill, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Public Sub PBankBillBrow(ByVal iFunID As Integer)
        ' Like the other bill-list handlers: no rights check, and a fixed iFunctionID of 1505 with
        ' bStandard set.
        If UISupportForm.GetInstance(iFunID) Then
            Dim oBill As New BankIOBillBrowseForm
            oBill.Name = iFunID
            oBill.iFunctionID = 1505
            oBill.bStandard = True
            PShowChildForm(oBill, iFunID)
        End If
    End Sub
    '银行设置
    Private Sub PBank(ByVal iFunID As Integer)

        ' Bank browse and edit forms are linked both ways, the browse form's oBankBrowseForm
        ' holding the editor, before the browse form is shown.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then '是否有子控件存在
                Dim oBrowsLookupForm As New BankBrowseForm
                oBrowsLookupForm.Name = iFunID
                Dim oBankEditForm As New BankEditForm
                oBrowsLookupForm.oBankBrowseForm = oBankEditForm
                oBankEditForm.oBankEditForm = oBrowsLookupForm
                oBrowsLookupForm.iFunctionID = iFunID
                PShowChildForm(oBrowsLookupForm, iFunID) '显示子控件 
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub
    '设置部门价
    Private Sub PSetDeptPrice(ByVal iFunID As Integer)
        ' bStandard is set to True here as well as iFunctionID; PSetBusCommission and the other
        ' edit forms do not set it.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then '是否有子控件存在
                Dim oSetDeptPriceForm As New SetDeptPriceForm
                oSetDeptPriceForm.Name = iFunID
                oSetDeptPriceForm.iFunctionID = iFunID
                oSetDeptPriceForm.bStandard = True
                PShowChildForm(oSetDeptPriceForm, iFunID) '显示子控件 
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '固定资产

    Private Sub PFixedAssets(ByVal iFunID As Integer)
        ' PFixedAssets and PWaitExpenses have identical bodies. Only the caller's iFunID, carried
        ' into Name and iFunctionID, tells the shared InOneAcc forms which list they serve.
        If UISupportForm.GetInstance(iFunID) Then
            '基本信息浏览窗口
            Dim oInOneAccItemBrowFrom As New InOneAccItemBrowseForm
            oInOneAccItemBrowFrom.Name = iFunID
            '基本信息编辑窗口
            Dim oInOneAccItemForm As New InOneAccItemForm
            oInOneAccItemBrowFrom.oInOneAccItemForm = oInOneAccItemForm  '编辑窗口引用浏览窗口
            oInOneAccItemForm.oInOneAccItemBrowFrom = oInOneAccItemBrowFrom  '在浏览窗口中引用编辑窗口
            oInOneAccItemBrowFrom.iFunctionID = iFunID '设置浏览窗口的功能r窗帘
            PShowChildForm(oInOneAccItemBrowFrom, iFunID) '显示子控件
        End If
    End Sub
    '待摊费用
    Private Sub PWaitExpenses(ByVal iFunID As Integer)
        ' Same construction as PFixedAssets; see there.
        If UISupportForm.GetInstance(iFunID) Then
            '基本信息浏览窗口
            Dim oInOneAccItemBrowFrom As New InOneAccItemBrowseForm
            oInOneAccItemBrowFrom.Name = iFunID
            '基本信息编辑窗口
            Dim oInOneAccItemForm As New InOneAccItemForm
            oInOneAccItemBrowFrom.oInOneAccItemForm = oInOneAccItemForm  '编辑窗口引用浏览窗口
            oInOneAccItemForm.oInOneAccItemBrowFrom = oInOneAccItemBrowFrom  '在浏览窗口中引用编辑窗口
            oInOneAccItemBrowFrom.iFunctionID = iFunID '设置浏览窗口的功能r窗帘
            PShowChildForm(oInOneAccItemBrowFrom, iFunID) '显示子控件
        End If
    End Sub
    '一次性摊销费
    Private Sub PSampleBillBrow(ByVal iFunID As Integer)
        ' No rights check; the list always gets iFunctionID 1601, whatever ID the caller passes.
        If UISupportForm.GetInstance(iFunID) Then
            Dim oBill As New InOneAccBillBrowseForm
            oBill.Name = iFunID
            oBill.iFunctionID = 1601
            oBill.bStandard = True
            PShowChildForm(oBill, iFunID)
        End If
    End Sub
    '设置进销存告警阀值
    Private Sub PSetInformTxt(ByVal iFunID As Integer)
        ' The threshold settings form opens in query mode with the caller's function ID.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim oSetInformBasicForm As New SetInformBasicForm
                oSetInformBasicForm.Name = iFunID
                oSetInformBasicForm.iFunctionID = iFunID
                oSetInformBasicForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(oSetInformBasicForm, iFunID) '显示子控件  
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '关闭进销存服务
    Private Sub PCloseServer(ByVal iFuncID As Integer)
        ' With rights granted, PCloseRalraRix runs at once, with no confirmation prompt.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            objClientData.PCloseRalraRix()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub PBackup(ByVal iFuncID As Integer)
    End Sub
    '发送电子邮件
    Private Sub PSendMail(ByVal iFuncID As Integer)
        ' The form comes from SendMailForm.getMyInstance rather than New and is shown with
        ' ShowDialog, so this call blocks until the mail window closes. ShowInTaskbar False keeps
        ' it off the taskbar.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            Dim oSendMail As SendMailForm
            oSendMail = SendMailForm.getMyInstance
            oSendMail.ShowInTaskbar = False
            oSendMail.ShowDialog()
            '通过单例模式实现
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '每天每人销售与提成
    Private Sub PPerSalePerPresent(ByVal iFunID As Integer)
        ' Opens the per-person sales and commission form in query mode with bStandard True.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim oPerSalePerPresentForm As New PerSalePerPresentForm
                oPerSalePerPresentForm.Name = iFunID
                oPerSalePerPresentForm.iFunctionID = iFunID  '功能编号
                oPerSalePerPresentForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                oPerSalePerPresentForm.bStandard = True
                PShowChildForm(oPerSalePerPresentForm, iFunID) '显示子控件 
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '银行转账
    Private Sub PBankTransBill(ByVal iFunID As Integer)
        ' Unlike PBankBill, no iJStateID check comes before the rights check.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim frmColourBill As New BankTransBillForm
                frmColourBill.Name = iFunID
                frmColourBill.iOperationID = CommonMethod.EnumOprNo.iQuery
                frmColourBill.iFunctionID = iFunID
                PShowChildForm(frmColourBill, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '银行转款单浏览

    Private Sub PBankTransBillBrow(ByVal iFunID As Integer)
        ' No rights check; iFunctionID is always 1506.
        If UISupportForm.GetInstance(iFunID) Then
            Dim oBill As New BankTransBillBrowseForm
            oBill.Name = iFunID
            oBill.iFunctionID = 1506
            oBill.bStandard = True
            PShowChildForm(oBill, iFunID)
        End If
    End Sub
    '往部门分配单
    Private Sub PDeptAllotOrder(ByVal iFunID As Integer)

        ' Rights are checked and PShowChildForm is called with the caller's iFunID, but the
        ' instance gate and Name use the literal 30070. A caller passing another ID therefore
        ' still shares 30070's instance check.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(30070) Then
                Dim frmColourBill As New DeptAllotOrderForm
                frmColourBill.Name = 30070
                frmColourBill.iFunctionID = iFunID
                frmColourBill.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(frmColourBill, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '供应商代销期初
    Private Sub PPurcherPeriod(ByVal iFunID As Integer)
        ' Same chain as the other bill forms: rights, instance gate, then a query-mode form.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim frmColourBill As New SupPurcherPeriodForm
                frmColourBill.Name = iFunID
                frmColourBill.iFunctionID = iFunID
                frmColourBill.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(frmColourBill, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '提成自动分摊
    Private Sub PAllotPara(ByVal iFunID As Integer)
        ' Opens the automatic commission allocation settings in query mode.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim oAutoAllot As New AutoAllotParaForm
                oAutoAllot.Name = iFunID
                oAutoAllot.iFunctionID = iFunID
                oAutoAllot.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(oAutoAllot, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '自动补货份数
    '自动生成退货单
    Private Sub PAutoRepairGoods(ByVal iFuncID As Integer)
        ' Runs PAutobuildRepairBill directly once rights are granted; no prompt, and its result is
        ' not examined.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            objClientData.PAutobuildRepairBill()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '自动生成调拨单数据
    Private Sub PAutoAllotGoods(ByVal iFuncID As Integer)
        ' Same direct pattern for the allotment bill generator.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            objClientData.PAutobuildAllotBill()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '自动生成采购订单
    Private Sub PAutoBuildOrdGoods(ByVal iFuncID As Integer)
        ' Same direct pattern for the purchase order generator.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            objClientData.PAutoBuildPurchOrderBill()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '--检查导入商品条码
    Private Sub mnuCheckProdCode(ByVal iFuncID As Integer)
        ' A fresh modal dialog with no instance gate. Forms shown with ShowDialog are not disposed
        ' on close, so it is disposed once ShowDialog returns.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            Dim ofrm As New CheckProdCodeForm
            ofrm.ShowDialog()
            ofrm.Dispose()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub
    '--售卡前的初始信息
    Private Sub mnuSaveCardIni(ByVal iFunID As Integer)
        ' Same rights, instance and show chain; only iFunctionID is set, no operation mode.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim oSaveCardIniForm As New SaveCardIniForm
                oSaveCardIniForm.Name = iFunID
                oSaveCardIniForm.iFunctionID = iFunID
                PShowChildForm(oSaveCardIniForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '定制卡售卡设置
    Private Sub mnuSaveCardFillValue(ByVal iFunID As Integer)
        ' Value-fill settings for cards open in query mode.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim oFillSaveCardValue As New FillSaveCardValueForm
                oFillSaveCardValue.Name = iFunID
                oFillSaveCardValue.iFunctionID = iFunID
                oFillSaveCardValue.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(oFillSaveCardValue, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '进销存告警窗体
    Private Sub mnuWarningInform(ByVal iFunID As Integer)
        ' Warning window opens in query mode under the caller's function ID.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim oWarningInformForm As New WarningInform
                oWarningInformForm.Name = iFunID
                oWarningInformForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                oWarningInformForm.iFunctionID = iFunID
                PShowChildForm(oWarningInformForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '商品类别折扣
    Private Sub mnuGoodsSortDisc(ByVal iFunID As Integer)
        ' Class discount form gets Name and iFunctionID only.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim oGoodsClassDiscForm As New GoodsClassDiscForm
                oGoodsClassDiscForm.Name = iFunID
                oGoodsClassDiscForm.iFunctionID = iFunID
                PShowChildForm(oGoodsClassDiscForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub PReplacePassWord(ByVal iFuncID As Integer)
        ' Uses UIUser.GetInstance instead of UISupportForm, and shows the form modally rather than
        ' through PShowChildForm. iRecJID is set to the logged-in user's ID.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UIUser.GetInstance(iFuncID) Then
                Dim ofrm As New UserCreateForm
                ofrm.Name = iFuncID
                ofrm.iFunctionID = iFuncID
                ofrm.iRecJID = ClientPara.iUserID
                ofrm.ShowDialog()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub PAboutSoft()
        ' The About box is built new on each call and shown modally, off the taskbar, with iSeleID
        ' 0.
        Dim oAbout As New AboutSoftWare()
        oAbout.ShowInTaskbar = False
        oAbout.iSeleID = 0
        oAbout.ShowDialog()
    End Sub

    Public Sub PMsgInfrom()
        ' Only changes the visibility of the dopMsg dock panel; its contents are untouched.
        dopMsg.Visibility = DockVisibility.Visible
    End Sub

    '商品条码查询
    Private Sub PQueryProductCode(ByVal iFunID As Integer)
        ' The literal 35060 is passed as the operation argument to PChkPower, where the other
        ' handlers pass EnumOprNo.iQuery.
        If objClientData.PChkPower(iFunID, 35060) Then
            If UISupportForm.GetInstance(iFunID) Then '是否有子控件存在
                Dim odb As New ProductCodeQueryForm
                odb.Name = iFunID
                odb.iFunctionID = iFunID
                PShowChildForm(odb, iFunID) '显示子控件  
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '更换录入员
    Private Sub PReplaceInput(ByVal iFuncID As Integer)
        ' The switch is refused with 60128 while either PFindInstance count is above zero, so open
        ' child windows must be closed first. Or evaluates both counts.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            Dim oUser As New UIUser
            If UISupportForm.PFindInstance > 0 Or UIUser.PFindInstance > 0 Then
                objmsg.PMsgIDFromXml(60128)
                Exit Sub
            End If
            ' The daily-book entry (code 2) is written before the reload, so it records the
            ' department and user IDs still in ClientPara.
            objClientData.PWriteDailyBook(2, ClientPara.iDeptID, ClientPara.iUserID)
            bFirstEnter = False
            ' bFirstEnter is cleared before the load handler is re-run with Nothing arguments, so
            ' the load can tell this is a re-entry rather than the first start.
            MDIForm3_Load(Nothing, Nothing)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '会员等级制度
    Private Sub PMemberGradeSystem()
        ' Takes no parameter; the literal 30052 is used for the rights check, instance gate, Name,
        ' iFunctionID and PShowChildForm alike.
        If objClientData.PChkPower(30052, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(30052) Then
                Dim frmIntegralGradeForm As New IntegralGradeForm
                frmIntegralGradeForm.Name = 30052
                frmIntegralGradeForm.iFunctionID = 30052
                PShowChildForm(frmIntegralGradeForm, 30052)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '条码打印
    Private Sub PBarCodePrint()
        ' Fixed ID 20040 throughout, as in PMemberGradeSystem; this form gets no iFunctionID.
        If objClientData.PChkPower(20040, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(20040) Then
                Dim ofrm As New BarCodePrintForm()
                ofrm.Name = 20040
                PShowChildForm(ofrm, 20040)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '会员卡初始信息设置
    Private Sub mnuMemberCardIni(ByVal iFunID As Integer)
        ' Opens the member-card initial settings under the caller's function ID.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim ofrm As New BasicEdit.MemberCardIniForm
                ofrm.Name = iFunID
                ofrm.iFunctionID = iFunID
                PShowChildForm(ofrm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '会员卡充值
    Private Sub mnuMemCardInOut(ByVal iFunID As Integer)
        ' The card top-up form opens in query mode.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim ofrm As New BasicEdit.MemCardInOut
                ofrm.Name = iFunID
                ofrm.iFunctionID = iFunID
                ofrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(ofrm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '进销存入库登记
    Private Sub PShowInvoiceRegForm(ByVal iFunID As Integer)
        ' The registration bill form opens in query mode with the caller's function ID.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim ofrm As New InvoiceRegBillform
                ofrm.Name = iFunID
                ofrm.iFunctionID = iFunID
                ofrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(ofrm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '业务员提成设置

    Private Sub PSetBusCommission(ByVal iFunID As Integer)
        ' The commission settings form opens in query mode; unlike PSetDeptPrice, bStandard is not
        ' set.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim ofrm As New BasicEdit.SetBusCommission
                ofrm.Name = iFunID
                ofrm.iFunctionID = iFunID
                ofrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(ofrm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
End Class
