' These routines belong to the MDI main form's partial class. They open its child windows from
' function IDs and run a few period and account-set actions. Most openers follow one chain: refuse
' with message 60132 when ClientPara.iJStateID is negative, check query rights through
' objClientData.PChkPower and show message 60091 when they are denied, and ask
' UISupportForm.GetInstance whether to build a form. The form then gets a Name, a function ID and
' usually query mode before PShowChildForm displays it. Browse and edit forms are wired to each
' other before showing. A few routines call objClientData directly and then update ClientPara
' state or the period caption.
Imports ClientShare
Imports UserManage
Imports SystemShare
Imports QueryClient
Imports BasicEdit
Imports ClientDataManage

Partial Public Class MDIForm4
    Inherits SystemShare.ImeForm

#Region "声明和定义"

#End Region

#Region "一般业务处理"

#Region "买卖单据、库存单据、结算单据"
    ''' <summary>
    ''' Opens MoveBillForm in query mode. The same iFunID serves as permission key, instance key,
    ''' form Name, function ID and PShowChildForm argument.
    ''' </summary>
    Private Sub POpenMoveBill(ByVal iFunID As Integer)
        ' A negative iJStateID blocks bill entry, and zero or positive values pass. Because this
        ' gate runs first, no permission lookup happens while it blocks.
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        ' Rights are checked for the query operation only, even though the form opened next may
        ' later edit data.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            ' A form is built only when GetInstance returns True for this key. The key matches the
            ' Name set below, so the two must change together.
            If UISupportForm.GetInstance(iFunID) Then
                Dim objMoveBillForm As New MoveBillForm
                objMoveBillForm.Name = iFunID
                objMoveBillForm.iFunctionID = iFunID
                objMoveBillForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Me.PShowChildForm(objMoveBillForm, iFunID)
            End If
        Else
            ' Shown only when the permission check fails. A False from GetInstance ends the
            ' routine silently.
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Same flow as POpenMoveBill, but it builds MoveOutInBillForm.
    ''' </summary>
    Private Sub POpenInOutBill(ByVal iFuncID As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim objMoveBillForm As New MoveOutInBillForm
                objMoveBillForm.Name = iFuncID
                objMoveBillForm.iFunctionID = iFuncID
                objMoveBillForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Me.PShowChildForm(objMoveBillForm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '--------------------------------------------------------
    Private Sub PLongBill(ByVal iFuncID As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            ' Unlike the other openers, the instance key and form Name are fixed at 1104, while
            ' permission, function ID and PShowChildForm use iFuncID. For example, iFuncID 1105
            ' checks rights on 1105 but is keyed and named 1104.
            If UISupportForm.GetInstance(1104) Then
                Dim objLongBillForm As New InventBillForm
                objLongBillForm.Name = 1104
                objLongBillForm.iFunctionID = iFuncID
                objLongBillForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Me.PShowChildForm(objLongBillForm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '-----------------------------------------------
    Private Sub PShortBill(ByVal iFuncID As Integer)
        ' Builds the same InventBillForm as PLongBill, but keys and names it by iFuncID itself.
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim objLongBillForm As New InventBillForm
                objLongBillForm.Name = iFuncID
                objLongBillForm.iFunctionID = iFuncID
                objLongBillForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Me.PShowChildForm(objLongBillForm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Same gate chain, building ConstructionBillForm in query mode.
    ''' </summary>
    Private Sub POpenConstructionBill(ByVal iFuncID As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132) '系统未完成，然后科目初始化，不能使用单据输入及以上功能；
            Exit Sub
        End If
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim objConstructionBillForm As New ConstructionBillForm
                objConstructionBillForm.Name = iFuncID
                objConstructionBillForm.iFunctionID = iFuncID
                objConstructionBillForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Me.PShowChildForm(objConstructionBillForm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#End Region

#Region "期初录入"
    '录入期初余额
    Public Sub PInventTable(ByVal iFuncID As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132) '系统未完成，然后科目初始化，不能使用单据输入及以上功能；
            Exit Sub
        End If
        ' Permission, instance key, Name and function ID are all fixed at 1403. The iFuncID
        ' argument reaches only PShowChildForm.
        If objClientData.PChkPower(1403, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(1403) Then
                Dim objInvntTableForm As New InventTableForm
                objInvntTableForm.Name = 1403
                objInvntTableForm.iFunctionID = 1403
                objInvntTableForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Me.PShowChildForm(objInvntTableForm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '期初盘点盘盈
    Private Sub PInventTableCompare(ByVal iFuncID As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132) '系统未完成，然后科目初始化，不能使用单据输入及以上功能；
            Exit Sub
        End If
        ' Rights are checked on 1408, while the picker below is opened with function 1403 and
        ' selection type 6.
        If objClientData.PChkPower(1408, CommonMethod.EnumOprNo.iQuery) Then
            Dim objInvntBill As New BillBrowseForm
            objInvntBill.iFunctionID = 1403
            objInvntBill.iSeleType = 6
            objInvntBill.iDoubleClickID = 1
            ' ShowDialog blocks until the picker closes, so oReturnRow is read only after the user
            ' has chosen a row or cancelled.
            objInvntBill.ShowDialog()
            Dim aiBillRow As DataRow

            aiBillRow = objInvntBill.oReturnRow
            ' Nothing means no row came back. The edit form then stays closed, but the picker is
            ' still disposed.
            If Not (aiBillRow Is Nothing) Then
                If UISupportForm.GetInstance(iFuncID) Then
                    Dim objInvntTableForm As New InventTableForm
                    objInvntTableForm.Name = iFuncID
                    objInvntTableForm.iFunctionID = iFuncID
                    ' Opens in update mode on the chosen record, with iJVID taken from the row's
                    ' JID column.
                    objInvntTableForm.iOperationID = CommonMethod.EnumOprNo.iUpdate
                    objInvntTableForm.iJVID = aiBillRow("JID")
                    Me.PShowChildForm(objInvntTableForm, iFuncID)
                End If
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is released here
            ' whether or not a row was picked.
            objInvntBill.Dispose()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub
#End Region

#Region "采购预付、采购收货、销售发货、采购付款、结算单据、其他单据"
    ''' <summary>
    ''' This browse opener has no state or permission gate. The function ID is the first four digits
    ''' of iFunID, because Left turns the integer into text: 150401 gives "1504" and then 1504,
    ''' while a three-digit ID such as 123 stays 123. The full iFunID remains the instance key and
    ''' Name.
    ''' </summary>
    Private Sub POpenBillBrowseForm(ByVal iFunID As Integer)
        If UISupportForm.GetInstance(iFunID) Then
            Dim objBillBrowse As New BillBrowseForm
            objBillBrowse.Name = iFunID
            objBillBrowse.iChooseID = 0
            objBillBrowse.bMemSys = True
            objBillBrowse.iFunctionID = CInt(Microsoft.VisualBasic.Left(iFunID, 4))
            Me.PShowChildForm(objBillBrowse, iFunID)
        End If
    End Sub
#End Region

#Region "新加一种单据录入形式"
    ''' <summary>
    ''' The form is keyed and named by iSendFuncID but carries both IDs, and PShowChildForm receives
    ''' iFunID. iChooseID is 8 here, against 0 in the bill browse openers.
    ''' </summary>
    Private Sub POpenInvoiceBillBrowseForm(ByVal iFunID As Integer, ByVal iSendFuncID As Integer)
        If UISupportForm.GetInstance(iSendFuncID) Then
            Dim objInvoiceBillBrowse As New InvoiceBillBrowse
            objInvoiceBillBrowse.Name = iSendFuncID
            objInvoiceBillBrowse.iFunctionID = iFunID
            objInvoiceBillBrowse.iSendFunctionID = iSendFuncID
            objInvoiceBillBrowse.iChooseID = 8
            Me.PShowChildForm(objInvoiceBillBrowse, iFunID)
        End If
    End Sub
#End Region

#Region "采购订单、销售订单、报价单、补货单、组装单，只能录入数量"
    ''' <summary>
    ''' This routine and PChkFillUpBill both check query rights and then defer to the two-argument
    ''' POpenBillBrowseForm overload.
    ''' </summary>
    Private Sub PSurePurchOrderBillQty(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            Me.POpenBillBrowseForm(iFuncID, True)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub PChkFillUpBill(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            Me.POpenBillBrowseForm(iFuncID, True)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' The instance key and Name append the digits 99 to iFunID as text, so 1201 becomes 120199 and
    ''' this window is keyed apart from a form opened on 1201 itself. IDs large enough to push the
    ''' text past Integer range, such as 30000000 giving 3000000099, make CInt throw
    ''' OverflowException.
    ''' </summary>
    Private Sub POpenBillBrowseForm(ByVal iFunID As Integer, ByVal bLimited As Boolean)
        If UISupportForm.GetInstance(CInt(iFunID & 99)) Then
            Dim objBillBrowse As BillBrowseForm
            objBillBrowse = New BillBrowseForm
            objBillBrowse.Name = CInt(iFunID & 99)
            objBillBrowse.iChooseID = 0
            objBillBrowse.iFunctionID = iFunID
            ' PShowChildForm gets the plain iFunID, not the 99-suffixed key.
            Me.PShowChildForm(objBillBrowse, iFunID)
        End If
    End Sub
#End Region

#Region "收款、付款单"
    ''' <summary>
    ''' Either value of iUseAccClrBillID leads to the same browse form, with its function ID cut to
    ''' four digits as in POpenBillBrowseForm.
    ''' </summary>
    Private Sub POpenPaycollectBillBrow(ByVal iFunID As Integer) '收付款单浏览
        If ClientDataManage.ClientPara.iUseAccClrBillID = 0 Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim objBrow As New PayCollectBillBrowseForm
                objBrow.Name = iFunID
                objBrow.iFunctionID = CInt(Microsoft.VisualBasic.Left(iFunID, 4))
                Me.PShowChildForm(objBrow, iFunID)
            End If
        Else
            If UISupportForm.GetInstance(iFunID) Then
                Dim objBrow As New PayCollectBillBrowseForm
                objBrow.Name = iFunID
                objBrow.iFunctionID = CInt(Microsoft.VisualBasic.Left(iFunID, 4))
                Me.PShowChildForm(objBrow, iFunID)
            End If
        End If
    End Sub
    Private Sub POpenPayCollectBill(ByVal iFunID As Integer)


        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        ' iUseAccClrBillID chooses the edit form: zero gives PayCollectBillForm and any other
        ' value gives PayCollectBillByAccForm. Gating, key, Name and query mode are the same for
        ' both.
        If ClientDataManage.ClientPara.iUseAccClrBillID = 0 Then
            If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
                If UISupportForm.GetInstance(iFunID) Then
                    Dim objPayCollectBill As New PayCollectBillForm
                    objPayCollectBill.Name = iFunID
                    objPayCollectBill.iOperationID = CommonMethod.EnumOprNo.iQuery
                    objPayCollectBill.iFunctionID = iFunID
                    Me.PShowChildForm(objPayCollectBill, iFunID)
                End If
            Else
                objmsg.PMsgIDFromXml(60091)
            End If
        Else
            If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
                If UISupportForm.GetInstance(iFunID) Then
                    Dim objPayCollectBill As New PayCollectBillByAccForm
                    objPayCollectBill.Name = iFunID
                    objPayCollectBill.iOperationID = CommonMethod.EnumOprNo.iQuery
                    objPayCollectBill.iFunctionID = iFunID
                    Me.PShowChildForm(objPayCollectBill, iFunID)
                End If
            Else
                objmsg.PMsgIDFromXml(60091)
            End If
        End If

    End Sub

#End Region


#Region "记账、结账、查询业务以外的业务"
    '查询输出
    Public Sub PUseReportOutputForm(ByVal iRepJID As Integer)
        Dim objReportOutputForm As QueryClient.TSReportOutputForm
        ' The permission check here uses operation code 35060 rather than a value from EnumOprNo,
        ' with the report ID as the function ID.
        If objClientData.PChkPower(iRepJID, 35060) Then
            If UISupportForm.GetInstance(iRepJID) Then
                objReportOutputForm = New QueryClient.TSReportOutputForm
                objReportOutputForm.Name = iRepJID
                objReportOutputForm.iReportJID = iRepJID
                ' Name is assigned a second time with the same value, so the earlier assignment
                ' has no separate effect.
                objReportOutputForm.Name = iRepJID
                objReportOutputForm.bMemSys = True
                Me.PShowChildForm(objReportOutputForm, iRepJID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

#Region "自动生成采购订单"
    ''根据时间自动生成采购订单
    Private Sub PAutoPurchOrderByTime(ByVal iFuncID As Integer)
        ' Needs query rights but, unlike the bill-entry openers, does not require a non-negative
        ' iJStateID.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim objAutoOrderForm As New AutoPurchOrderForm
                objAutoOrderForm.Name = iFuncID
                objAutoOrderForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                objAutoOrderForm.iFunctionID = iFuncID
                Me.PShowChildForm(objAutoOrderForm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

#End Region

#Region "月末处理"
    '合同打开
    Private Sub POpenContractBill(ByVal iFunID As Integer)
        ' Same gate chain as the other bill openers, building ContractBillForm in query mode.
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132) '系统未完成，然后科目初始化，不能使用单据输入及以上功能；
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then '具有权限
            If UISupportForm.GetInstance(iFunID) Then
                Dim objPORD As New ContractBillForm
                objPORD.Name = iFunID
                objPORD.iFunctionID = iFunID
                objPORD.iOperationID = CommonMethod.EnumOprNo.iQuery
                Me.PShowChildForm(objPORD, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '供应商客户专属价
    Private Sub PSupClientGoodsPrice(ByVal iFuncID As Integer)
        ' Every ID here is fixed at 20021, and the iFuncID argument is not consulted.
        If objClientData.PChkPower(20021, CommonMethod.EnumOprNo.iQuery) Then '具有权限
            If UISupportForm.GetInstance(20021) Then
                Dim objForm As New SetSupClientPriceForm
                objForm.Name = 20021
                objForm.iFunctionID = 20021
                Me.PShowChildForm(objForm, 20021)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#Region "期末结账"
    Private Sub PToNextMonth(ByVal iFuncID As Integer)
        ' Rights are checked on the fixed ID 80004, whereas PToLastMonth checks iFuncID.
        If objClientData.PChkPower(80004, CommonMethod.EnumOprNo.iQuery) Then '具有权限
            ' The caption is rebuilt only when PCarryOverToNextMonth reports success. It reads
            ' iCurYear and iCurMonth from ClientPara afterwards, so it shows whatever period they
            ' hold once the carry-over returns, followed by the year and month markers.
            If objClientData.PCarryOverToNextMonth Then
                Me.btiTime.Caption = "进销存期间：" & ClientPara.iCurYear & "年" & ClientPara.iCurMonth & "月"
                If ClientPara.iCurMonth = 1 Then

                End If
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub PToLastMonth(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then '具有权限
            ' Steps back through PBackCarryOverToLastMonth. The caption is refreshed the same way
            ' on success and left unchanged on failure.
            If objClientData.PBackCarryOverToLastMonth Then
                Me.btiTime.Caption = "进销存期间：" & ClientPara.iCurYear & "年" & ClientPara.iCurMonth & "月"
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

#End Region
#End Region

    Private Sub PDailyBook(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then '具有权限
            If UISupportForm.GetInstance(iFuncID) Then
                ' The daily book form gets only a Name. No function or operation ID is set on it
                ' here.
                Dim ofrm As New ClientShare.DailyBookForm
                ofrm.Name = iFuncID
                Me.PShowChildForm(ofrm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub PExitSystem()
        ' Closing the MDI parent also closes its open child forms.
        Me.Close()
    End Sub
    Public Sub PAccountSetStart()
        ' Starting the account set is refused with message 60129 when iJStateID is already 0.
        If ClientPara.iJStateID = 0 Then
            objmsg.PMsgIDFromXml(60129)
            Exit Sub
        End If

        ' Only user ID 1 may go on; any other user gets message 60092.
        If ClientPara.iUserID = 1 Then
            ' The start runs only after the confirmation prompt returns True.
            If objmsg.PMsgAskIDFromXmlBybtn2(60248) Then
                If objClientData.PStartAccSet Then
                    ' State changes only if PStartAccSet reports success. Setting it to 0
                    ' satisfies the iJStateID < 0 gate that the entry openers check.
                    ClientPara.iJStateID = 0
                End If
            End If
        Else
            objmsg.PMsgIDFromXml(60092)
        End If

    End Sub
    Private Sub PHelpList()
        Try
            Dim strname As String
            ' The help file is looked for in the executable's startup folder, and Process.Start
            ' opens it with its associated viewer.
            strname = Application.StartupPath & "\TallaZoHelp.CHM"
            System.Diagnostics.Process.Start(strname)
        Catch ex As Exception

        End Try
    End Sub

    Public Sub PSetPosPara(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then '具有权限
            ' Same rights check and instance key as the other simple openers, building
            ' SetPosParaForm.
            If UISupportForm.GetInstance(iFuncID) Then
                Dim ofrm As New SetPosParaForm
                ofrm.Name = iFuncID
                ofrm.iFunctionID = iFuncID
                Me.PShowChildForm(ofrm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Public Sub PPosDayClear(ByVal iFuncID As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132) '系统未完成，然后科目初始化，不能使用单据输入及以上功能；
            Exit Sub
        End If
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then '具有权限
            ' Runs the POS day clear directly on objClientData after the state and permission
            ' gates, without opening any window.
            objClientData.PPosDayClear()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Public Sub PMemberCard(ByVal iFuncID As Integer)
        ' Builds a browse form and an edit form that reference each other: the browse form holds
        ' the edit form in oEmployeeForm, and the edit form points back through oMerberCardForm.
        ' Only the browse form is shown, and this opener checks no permission.
        If UISupportForm.GetInstance(iFuncID) Then
            Dim objEmployeeBrowseForm As New EmployeeBrowseForm
            objEmployeeBrowseForm.Name = iFuncID
            Dim objMerberCardForm As New MerberCardForm
            objMerberCardForm.oMerberCardForm = objEmployeeBrowseForm
            objEmployeeBrowseForm.oEmployeeForm = objMerberCardForm
            objEmployeeBrowseForm.iFunctionID = iFuncID
            Me.PShowChildForm(objEmployeeBrowseForm, iFuncID)

        End If
    End Sub
    Public Sub PMemCardIntegralManage(ByVal iFuncID As Integer)
        ' Same browse/edit pairing as PMemberCard, using RealizePrizeForm, but gated by query
        ' rights.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then '具有权限
            If UISupportForm.GetInstance(iFuncID) Then
                Dim objEmployeeBrowseForm As New EmployeeBrowseForm
                objEmployeeBrowseForm.Name = iFuncID
                Dim objForm As New RealizePrizeForm
                objForm.oRealizePrizeForm = objEmployeeBrowseForm
                objEmployeeBrowseForm.oEmployeeForm = objForm
                objEmployeeBrowseForm.iFunctionID = iFuncID
                Me.PShowChildForm(objEmployeeBrowseForm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Public Sub PSalePromotionPlan(ByVal iFuncID As Integer)
        ' Pairs the promotion browse and edit forms through oPromoSaleBrowseForm and
        ' oPromoSaleEditForm before showing only the browse form. This opener has no permission
        ' gate.
        If UISupportForm.GetInstance(iFuncID) Then
            Dim objPromoSaleBrowseForm As New PromoSaleBrowseForm
            objPromoSaleBrowseForm.Name = iFuncID
            Dim objForm As New PromoSaleEditForm
            objPromoSaleBrowseForm.oPromoSaleBrowseForm = objForm
            objForm.oPromoSaleEditForm = objPromoSaleBrowseForm
            objPromoSaleBrowseForm.iFunctionID = iFuncID
            Me.PShowChildForm(objPromoSaleBrowseForm, iFuncID)

        End If
    End Sub
#End Region

    '财务业务输入
    Private Sub OpenIncomeExpensesBill(ByVal iFunctionID As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132) '系统未完成，然后科目初始化，不能使用单据输入及以上功能；
            Exit Sub
        End If
        ' Same state and permission chain as the other entry openers, building
        ' IncomeExpensesBillForm in query mode.
        If objClientData.PChkPower(iFunctionID, CommonMethod.EnumOprNo.iQuery) Then '具有权限
            If UISupportForm.GetInstance(iFunctionID) Then
                Dim objIncomeExpensesBillForm As IncomeExpensesBillForm
                objIncomeExpensesBillForm = New IncomeExpensesBillForm
                objIncomeExpensesBillForm.Name = iFunctionID
                objIncomeExpensesBillForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                objIncomeExpensesBillForm.iFunctionID = iFunctionID
                Me.PShowChildForm(objIncomeExpensesBillForm, iFunctionID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub PIncomeBillBrow(ByVal iFuncID As Integer)
        ' The income and expense browses share IncomeExpensesBillBrowseForm and differ only in the
        ' fixed function ID: 1504 here and 1503 in PExpenseBillBrow. The caller's iFuncID serves
        ' only as instance key and Name.
        If UISupportForm.GetInstance(iFuncID) Then
            Dim objBill As IncomeExpensesBillBrowseForm
            objBill = New IncomeExpensesBillBrowseForm
            objBill.Name = iFuncID
            objBill.iFunctionID = 1504 '收入单
            Me.PShowChildForm(objBill, iFuncID)
        End If

    End Sub
    Private Sub PExpenseBillBrow(ByVal iFuncID As Integer)
        If UISupportForm.GetInstance(iFuncID) Then
            Dim objBill As IncomeExpensesBillBrowseForm
            objBill = New IncomeExpensesBillBrowseForm
            objBill.Name = iFuncID
            objBill.iFunctionID = 1503
            Me.PShowChildForm(objBill, iFuncID)
        End If

    End Sub

    '银行单据
    Public Sub PBankBill(ByVal iFuncID As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132) '系统未完成，然后科目初始化，不能使用单据输入及以上功能；
            Exit Sub
        End If
        ' Same chain as the other bill-entry openers, building BankIOBillForm in query mode.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then '具有权限
            If UISupportForm.GetInstance(iFuncID) Then
                Dim objBankIOBillForm As BankIOBillForm
                objBankIOBillForm = New BankIOBillForm
                objBankIOBillForm.Name = iFuncID
                objBankIOBillForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                objBankIOBillForm.iFunctionID = iFuncID
                Me.PShowChildForm(objBankIOBillForm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Public Sub PBankBillBrow(ByVal iFuncID As Integer)
        ' The bank bill browse is fixed to function 1505 with bStandard set, and has no state or
        ' permission gate.
        If UISupportForm.GetInstance(iFuncID) Then
            Dim objBankBillBrowse As New BankIOBillBrowseForm
            objBankBillBrowse.Name = iFuncID
            objBankBillBrowse.iFunctionID = 1505
            objBankBillBrowse.bStandard = True
            Me.PShowChildForm(objBankBillBrowse, iFuncID)
        End If
    End Sub
    Private Sub PBank(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then '具有权限

            ' The edit form is created and linked both ways before the browse form is shown, so
            ' the browse form already holds it on display.
            If UISupportForm.GetInstance(iFuncID) Then
                Dim objBankBrowseForm As New BankBrowseForm
                objBankBrowseForm.Name = iFuncID
                Dim objBankEditForm As New BankEditForm
                objBankBrowseForm.oBankBrowseForm = objBankEditForm
                objBankEditForm.oBankEditForm = objBankBrowseForm
                objBankBrowseForm.iFunctionID = iFuncID
                Me.PShowChildForm(objBankBrowseForm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub PSetDeptPrice(ByVal iFuncID As Integer)
        ' Same rights check and instance key as the other simple openers, building
        ' SetDeptPriceForm.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then '具有权限
            If UISupportForm.GetInstance(iFuncID) Then
                Dim ofrm As New SetDeptPriceForm
                ofrm.Name = iFuncID
                ofrm.iFunctionID = iFuncID
                Me.PShowChildForm(ofrm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '固定资产
    Private Sub PFixedAssets(ByVal iFuncID As Integer)
        ' PFixedAssets and PWaitExpenses build identical browse/edit pairs. The iFuncID passed in,
        ' used as function ID, Name and instance key, is the only thing telling the two apart.
        If UISupportForm.GetInstance(iFuncID) Then
            Dim objInOneAccItemBrowseForm As New InOneAccItemBrowseForm
            objInOneAccItemBrowseForm.Name = iFuncID
            Dim objInOneAccItemForm As New InOneAccItemForm
            objInOneAccItemBrowseForm.oInOneAccItemForm = objInOneAccItemForm
            objInOneAccItemForm.oInOneAccItemBrowFrom = objInOneAccItemBrowseForm
            objInOneAccItemBrowseForm.iFunctionID = iFuncID
            Me.PShowChildForm(objInOneAccItemBrowseForm, iFuncID)
        End If
    End Sub
    '预付 待摊及待提费用等
    Private Sub PWaitExpenses(ByVal iFuncID As Integer)
        If UISupportForm.GetInstance(iFuncID) Then
            Dim objInOneAccItemBrowseForm As New InOneAccItemBrowseForm
            objInOneAccItemBrowseForm.Name = iFuncID
            Dim objInOneAccItemForm As New InOneAccItemForm
            objInOneAccItemBrowseForm.oInOneAccItemForm = objInOneAccItemForm
            objInOneAccItemForm.oInOneAccItemBrowFrom = objInOneAccItemBrowseForm
            objInOneAccItemBrowseForm.iFunctionID = iFuncID
            Me.PShowChildForm(objInOneAccItemBrowseForm, iFuncID)
        End If
    End Sub
    Private Sub PSampleBillBrow(ByVal iFuncID As Integer)
        ' The sample bill browse is fixed to function 1601, with iFuncID used only as instance key
        ' and Name.
        If UISupportForm.GetInstance(iFuncID) Then
            Dim objBill As InOneAccBillBrowseForm
            objBill = New InOneAccBillBrowseForm
            objBill.Name = iFuncID
            objBill.iFunctionID = 1601
            Me.PShowChildForm(objBill, iFuncID)
        End If
    End Sub

#End Region


End Class
