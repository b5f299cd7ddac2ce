' Opens the main window's child forms for stock, purchase, sales, payment and retail work, and
' runs a few period-end and setup actions. Most entry points take a function ID and follow the
' same sequence: refuse while ClientDataManage.ClientPara.iJStateID is negative, check query
' permission through objClientData.PChkPower, ask UISupportForm.GetInstance whether a new child
' may open, build the form, copy the ID into Name and iFunctionID, then hand it to PShowChildForm.
' Failures are reported only through objmsg message IDs. The carry-over routines also rewrite the
' btiTime status caption from the shared current year and month.
Imports DevExpress.XtraBars
Imports System.Windows.Forms
Imports System.Drawing
Imports SystemShare
Imports ClientShare
Imports BasicEdit

Partial Public Class MDIForm5
    Inherits ImeForm
    ''' <summary>
    ''' Status-bar item that shows the current accounting period; PToNextMonth and PToLastMonth
    ''' rebuild its caption after a successful carry-over.
    ''' </summary>
    Private WithEvents btiTime As DevExpress.XtraBars.BarStaticItem
#Region "进销存表单控件"


    ''' <summary>
    ''' The state check runs before the permission check, so a negative iJStateID reports message
    ''' 60132 and returns without consulting PChkPower. A failed permission check reports 60091
    ''' instead. When GetInstance returns False, nothing opens and no message is shown.
    ''' </summary>
    Private Sub POpenOrderForm(ByVal iFunID As Integer) '打开订单
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim Frm As New OrderBillForm()
                ' Name is a String, so the integer ID is stored as its decimal text. For example,
                ' 1201 becomes "1201", the same ID that GetInstance was just asked about.
                Frm.Name = iFunID
                Frm.iFunctionID = iFunID
                Frm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Call PShowChildForm(Frm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Public Sub POpenPurchSaleForm(ByVal iFunID As Integer) '打开采购/销售单
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim Frm As New PurchSaleBillForm()
                Frm.Name = iFunID
                Frm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Frm.iFunctionID = iFunID
                Call PShowChildForm(Frm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Same as POpenPurchSaleForm, but it also passes iMethod through iPurchSaleMethod. The ID
    ''' alone picks permission, instance and function, and iMethod only changes how the opened form
    ''' behaves.
    ''' </summary>
    Public Sub POpenPurchSaleFormByMethod(ByVal iFunID As Integer, ByVal iMethod As Integer) '打开采购/销售单
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim Frm As New PurchSaleBillForm()
                Frm.Name = iFunID
                Frm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Frm.iFunctionID = iFunID
                Frm.Name = iFunID
                Frm.iPurchSaleMethod = iMethod
                Call PShowChildForm(Frm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Opens the cost adjustment bill in query mode, with the same state, permission and instance
    ''' gates as the other bill openers.
    ''' </summary>
    Private Sub PCostAdjbillForm(ByVal iFunID As Integer) ' 打开成本调整单
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim Frm As New CostAdjBill()
                Frm.Name = iFunID
                Frm.iFunctionID = iFunID
                Frm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Call PShowChildForm(Frm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub POpenAdjbillForm(ByVal iFunID As Integer) '打开调整单
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim Frm As New AdjBillForm()
                Frm.Name = iFunID
                Frm.iFunctionID = iFunID
                Frm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Call PShowChildForm(Frm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Opens the stock transfer bill, keyed entirely by iFunID.
    ''' </summary>
    Private Sub POpenMoveBill(ByVal iFunID As Integer) '打开库存调拨单
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim Frm As New MoveBillForm()
                Frm.Name = iFunID
                Frm.iFunctionID = iFunID
                Frm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Call PShowChildForm(Frm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Opens the move-out/in bill; the parameter is named iFuncID but is used exactly as iFunID is
    ''' elsewhere.
    ''' </summary>
    Private Sub POpenInOutBill(ByVal iFuncID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim Frm As New MoveOutInBillForm()
                Frm.Name = iFuncID
                Frm.iFunctionID = iFuncID
                Frm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Call PShowChildForm(Frm, iFuncID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' The instance check and the form Name use the fixed ID 1104, which the comment marks as the
    ''' overflow bill. iFunctionID and PShowChildForm receive the caller's iFunID, while permission
    ''' is also checked against iFunID.
    ''' </summary>
    Private Sub PLongBill(ByVal iFunID As Integer) '打开溢出单
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(CInt(1104)) = True Then
                Dim Frm2 As New InventBillForm()
                Frm2.Name = 1104 '溢出单
                Frm2.iFunctionID = iFunID
                Frm2.iOperationID = CommonMethod.EnumOprNo.iQuery
                Call PShowChildForm(Frm2, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub


    ''' <summary>
    ''' Opens InventBillForm the same way as PLongBill, but keys the instance and Name by iFunID
    ''' instead of 1104.
    ''' </summary>
    Private Sub PShortBill(ByVal iFunID As Integer) '打开短溢单
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim Frm As New InventBillForm
                Frm.Name = iFunID

                Frm.iFunctionID = iFunID
                Frm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Call PShowChildForm(Frm, iFunID)
            End If
        Else

            Call objmsg.PMsgIDFromXml(60091)

        End If
    End Sub
    ''' <summary>
    ''' Opens the construction bill with the standard state, permission and instance gates.
    ''' </summary>
    Private Sub POpenConstructionBill(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim Frm As New ConstructionBillForm
                Frm.Name = iFunID
                Frm.iFunctionID = iFunID
                Frm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Call PShowChildForm(Frm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Permission, instance, Name and iFunctionID all use the fixed ID 1403. The caller's iFunID
    ''' reaches only PShowChildForm, so any caller opens the same stock-count editor.
    ''' </summary>
    Sub PInventTable(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(1403, CommonMethod.EnumOprNo.iQuery) = True Then '盘存编辑审核权限(盘存单的草稿重新编辑时，只需修改权限，在查看单据时修改)
            If UISupportForm.GetInstance(1403) = True Then '盘存单编辑打开
                Dim Frm14 As New BasicEdit.InventTableForm
                Frm14.Name = 1403
                Frm14.iFunctionID = 1403
                Frm14.iOperationID = CommonMethod.EnumOprNo.iQuery
                Call PShowChildForm(Frm14, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Works in two stages. After a permission check on the fixed ID 1408, a modal BillBrowseForm
    ''' lists bills of function 1403 with selection type 6. ShowDialog blocks until that picker
    ''' closes.
    ''' </summary>
    Private Sub PInventTableCompare(ByVal iFunID As Integer) '盘存比较
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(1408, CommonMethod.EnumOprNo.iQuery) = True Then '盘存单复制到盘存比较功能
            Dim objProperty2 As New BasicEdit.BillBrowseForm()
            objProperty2.iFunctionID = 1403
            objProperty2.iSeleType = 6
            objProperty2.iDoubleClickID = 1
            objProperty2.ShowDialog()
            Dim dr As DataRow
            ' oReturnRow has to be read before Dispose, because the picker is released on the next
            ' line.
            dr = objProperty2.oReturnRow
            objProperty2.Dispose()
            ' If the picker hands back no row, the method ends silently and no editor opens.
            If Not dr Is Nothing Then
                If UISupportForm.GetInstance(iFunID) = True Then
                    Dim Frm14 As New BasicEdit.InventTableForm
                    Frm14.Name = iFunID
                    Frm14.iFunctionID = iFunID
                    ' Unlike the other openers, this editor starts in update mode. It is bound to
                    ' the chosen bill through iJVID, which is taken from the row's JID column with
                    ' CInt.
                    Frm14.iOperationID = CommonMethod.EnumOprNo.iUpdate
                    Frm14.iJVID = CInt(dr.Item("JID"))
                    Call PShowChildForm(Frm14, iFunID)
                End If
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Takes no state or permission check; only the instance gate applies. Name keeps the full ID,
    ''' while iFunctionID keeps only its first four digits.
    ''' </summary>
    Private Sub POpenBillBrowseForm(ByVal iFunID As Integer)
        '单据浏览1
        If UISupportForm.GetInstance(iFunID) = True Then
            Dim Frm As New BasicEdit.BillBrowseForm()
            Frm.Name = iFunID
            Frm.iChooseID = 0
            Frm.bStandard = True
            ' Worked example: 120399 becomes "120399", then "1203", then 1203. An ID shorter than
            ' four digits is kept whole, because Strings.Left returns the entire string.
            Frm.iFunctionID = CInt(Strings.Left(CStr(iFunID), 4))
            Call PShowChildForm(Frm, iFunID)
        End If
    End Sub


    ''' <summary>
    ''' The invoice browser is keyed by iSendFuncID for the instance check and Name, but receives
    ''' iFunID as its function. Both IDs are stored on the form, and iChooseID is 8 where the
    ''' generic browser uses 0.
    ''' </summary>
    Private Sub POpenInvoiceBillBrowseForm(ByVal iFunID As Integer, ByVal iSendFuncID As Integer)
        '单据浏览发票
        If UISupportForm.GetInstance(iSendFuncID) = True Then
            Dim Frm As New BasicEdit.InvoiceBillBrowse()
            Frm.Name = iSendFuncID
            Frm.iFunctionID = iFunID
            Frm.iSendFunctionID = iSendFuncID
            Frm.iChooseID = 8
            Frm.bStandard = True
            Call PShowChildForm(Frm, iFunID)
        End If
    End Sub

    ''' <summary>
    ''' Checks query permission on iFuncID, then opens the two-argument browser overload rather than
    ''' the one-argument version.
    ''' </summary>
    Private Sub PSurePurchOrderBillQty(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            Call POpenBillBrowseForm(iFuncID, True)
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same route as PSurePurchOrderBillQty: a permission check, then the two-argument
    ''' browser overload.
    ''' </summary>
    Private Sub PChkFillUpBill(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            Call POpenBillBrowseForm(iFuncID, True)
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' The instance key and Name are built by appending "99" to the ID's digits, so 1203 gives
    ''' 120399. iFunctionID keeps the plain 1203, which keeps this browser distinct from the bill
    ''' form opened under 1203 itself.
    ''' </summary>
    Private Sub POpenBillBrowseForm(ByVal iFunID As Integer, ByVal bLimited As Boolean)
        ' CInt throws OverflowException when the joined text exceeds Integer.MaxValue, which
        ' happens for IDs from 21474837 upward.
        If UISupportForm.GetInstance(CInt(CStr(iFunID) + "99")) = True Then
            Dim Frm As New BasicEdit.BillBrowseForm()
            Frm.Name = CInt(CStr(iFunID) + "99")
            Frm.iChooseID = 0
            Frm.iFunctionID = iFunID
            Frm.bStandard = True
            Call PShowChildForm(Frm, iFunID)
        End If
    End Sub

    ''' <summary>
    ''' Both values of iUseAccClrBillID lead to a PayCollectBillBrowseForm with the same settings.
    ''' The function ID is cut to four digits as in POpenBillBrowseForm, and no state or permission
    ''' check is made.
    ''' </summary>
    Private Sub POpenPaycollectBillBrow(ByVal iFunID As Integer)
        '收款/付款单浏览
        If ClientDataManage.ClientPara.iUseAccClrBillID = 0 Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim Frm As New PayCollectBillBrowseForm()
                Frm.Name = iFunID
                Frm.bStandard = True
                Frm.iFunctionID = CInt(Strings.Left(CStr(iFunID), 4))
                Call PShowChildForm(Frm, iFunID)
            End If
        Else
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim Frm As New PayCollectBillBrowseForm()
                Frm.Name = iFunID
                Frm.iFunctionID = CInt(Strings.Left(CStr(iFunID), 4))
                Frm.bStandard = True
                Call PShowChildForm(Frm, iFunID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' After the state check, iUseAccClrBillID chooses the form. A value of 0 opens
    ''' PayCollectBillForm with bStandard set, and any other value opens PayCollectBillByAccForm
    ''' without it. Both branches check permission on iFunID first.
    ''' </summary>
    Private Sub POpenPayCollectBill(ByVal iFunID As Integer)
        '收款/付款单
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If ClientDataManage.ClientPara.iUseAccClrBillID = 0 Then
            If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
                If UISupportForm.GetInstance(iFunID) = True Then
                    Dim Frm As New PayCollectBillForm()
                    Frm.Name = iFunID
                    Frm.iOperationID = CommonMethod.EnumOprNo.iQuery
                    Frm.iFunctionID = iFunID
                    Frm.bStandard = True
                    Call PShowChildForm(Frm, iFunID)
                End If
            Else
                Call objmsg.PMsgIDFromXml(60091)
            End If
        Else
            If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
                If UISupportForm.GetInstance(iFunID) = True Then
                    Dim Frm As New PayCollectBillByAccForm()
                    Frm.Name = iFunID
                    Frm.iOperationID = CommonMethod.EnumOprNo.iQuery
                    Frm.iFunctionID = iFunID
                    Call PShowChildForm(Frm, iFunID)
                End If
            Else
                Call objmsg.PMsgIDFromXml(60091)
            End If
        End If
    End Sub

    ''' <summary>
    ''' This permission check passes the literal operation code 35060 instead of an EnumOprNo
    ''' member. The ID doubles as the report's iReportJID, and no accounting-state check is made.
    ''' </summary>
    Sub PUseReportOutputForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, 35060) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim Frm10 As New QueryClient.TSReportOutputForm
                Frm10.Name = iFunID
                Frm10.iReportJID = iFunID
                Frm10.Name = iFunID
                Frm10.bStandard = True
                Call PShowChildForm(Frm10, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Opens the automatic purchase-order form after a permission check; it skips the
    ''' accounting-state check.
    ''' </summary>
    Private Sub PAutoPurchOrderByTime(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim Frm As New BasicEdit.AutoPurchOrderForm()
                Frm.Name = iFunID
                Frm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Frm.iFunctionID = iFunID
                Call PShowChildForm(Frm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub


    ''' <summary>
    ''' Opens the contract bill with the standard state, permission and instance gates.
    ''' </summary>
    Private Sub POpenContractBill(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim Frm As New ContractBillForm
                Frm.Name = iFunID
                Frm.iFunctionID = iFunID
                Frm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Call PShowChildForm(Frm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Permission, instance, Name and iFunctionID are all fixed at 20021. The caller's ID only
    ''' reaches PShowChildForm.
    ''' </summary>
    Private Sub PSupClientGoodsPrice(ByVal iFunID As Integer) '供应商对商品的最低报价
        If objClientData.PChkPower(20021, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(20021) = True Then
                Dim Frm As New SetSupClientPriceForm
                Frm.Name = 20021
                Frm.bStandard = True
                Frm.iFunctionID = 20021
                Call PShowChildForm(Frm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

#End Region

#Region "进销存数结转处理"
    ''' <summary>
    ''' Permission is checked against the fixed ID 80004, whatever iFuncID is passed. The caption is
    ''' rebuilt only when PCarryOverToNextMonth returns True, from the iCurYear and iCurMonth values
    ''' current at that point. The month is appended unpadded.
    ''' </summary>
    Private Sub PToNextMonth(ByVal iFuncID As Integer)
        If objClientData.PChkPower(80004, CommonMethod.EnumOprNo.iQuery) = True Then
            If objClientData.PCarryOverToNextMonth() = True Then '结转下一月
                btiTime.Caption = "进销存期间：" & ClientDataManage.ClientPara.iCurYear & "年" & ClientDataManage.ClientPara.iCurMonth & "月"
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If

    End Sub
    ''' <summary>
    ''' Unlike PToNextMonth, this checks permission on the caller's iFuncID. It refreshes the
    ''' caption the same way after PBackCarryOverToLastMonth succeeds.
    ''' </summary>
    Private Sub PToLastMonth(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If objClientData.PBackCarryOverToLastMonth() = True Then
                btiTime.Caption = "进销存期间：" & ClientDataManage.ClientPara.iCurYear & "年" & ClientDataManage.ClientPara.iCurMonth & "月"
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

#End Region

#Region "进销存日结处理"

    ''' <summary>
    ''' Opens the daily closing form. Only Name is set here, so the form receives no iFunctionID or
    ''' iOperationID.
    ''' </summary>
    Private Sub PDailyBook(ByVal iFunID As Integer)
        '进销存日结
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim frmPos As New DailyBookForm
                frmPos.Name = iFunID
                Call PShowChildForm(frmPos, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub


    ''' <summary>
    ''' Me.Close runs the main form's normal closing sequence, including any FormClosing handlers
    ''' elsewhere in the class.
    ''' </summary>
    Private Sub PExitSystem()
        Me.Close()
    End Sub

#End Region

#Region "进销存帐套初始化"

    ''' <summary>
    ''' Branch order matters. A state of exactly 0 reports 60129 before the user is considered.
    ''' Otherwise only the user with iUserID 1 is asked to confirm (60248), and every other user
    ''' gets 60092.
    ''' </summary>
    Public Sub PAccountSetStart()
        If ClientDataManage.ClientPara.iJStateID = 0 Then
            Call objmsg.PMsgIDFromXml(60129)
        ElseIf ClientDataManage.ClientPara.iUserID = 1 Then
            If objmsg.PMsgAskIDFromXmlBybtn2(60248) = True Then
                If objClientData.PStartAccSet() = True Then
                    ' After PStartAccSet succeeds, the shared state is set to 0. Bill openers then
                    ' pass their negative-state check, and a second call to this method takes the
                    ' first branch.
                    ClientDataManage.ClientPara.iJStateID = 0
                End If
            End If
        Else
            Call objmsg.PMsgIDFromXml(60092)
        End If
    End Sub

#End Region


#Region "帮助"

    ''' <summary>
    ''' Launches the help file from the application's startup folder. Any exception, such as a
    ''' missing file, is swallowed, so failure shows no message.
    ''' </summary>
    Private Sub PHelpList()
        Try
            Process.Start(Application.StartupPath & "\TallaZoHelp.CHM")
        Catch ex As Exception
        End Try

    End Sub

#End Region


#Region "调用POS收银台"


#Region "商场管理"
    ''' <summary>设置POS机参数</summary>
    Public Sub PSetPosPara(ByVal iFunID As Integer)
        ' Opens the POS parameter form after a permission check; it skips the accounting-state
        ' check.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim frmEmp As New SetPosParaForm
                frmEmp.Name = iFunID
                frmEmp.iFunctionID = iFunID
                Call PShowChildForm(frmEmp, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub


    ''' <summary>穿调POS机传值清空</summary>
    Public Sub PPosDayClear(ByVal iFuncID As Integer)
        ' Guarded like a bill opener. On success it calls objClientData.PPosDayClear directly,
        ' with no confirmation and no child form.
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            objClientData.PPosDayClear()
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Builds a browse form and an edit form and gives each a reference to the other. Only the
    ''' browse form is shown, so it owns access to the edit form. This entry point checks neither
    ''' state nor permission.
    ''' </summary>
    Public Sub PMemberCard(ByVal iFunID As Integer)
        If UISupportForm.GetInstance(iFunID) = True Then
            Dim frmEmp As New EmployeeBrowseForm
            frmEmp.Name = iFunID
            Dim frm As New MerberCardForm()
            frm.oMerberCardForm = frmEmp
            frmEmp.oEmployeeForm = frm
            frmEmp.iFunctionID = iFunID
            Call PShowChildForm(frmEmp, iFunID)
        End If

    End Sub

    ''' <summary>
    ''' Pairs EmployeeBrowseForm with RealizePrizeForm, using the same cross-linking as PMemberCard.
    ''' </summary>
    Private Sub PMemCardIntegralManage(ByVal iFunID As Integer)
        '会员卡积分管理
        If UISupportForm.GetInstance(iFunID) = True Then
            Dim frmEmp As New EmployeeBrowseForm
            frmEmp.Name = iFunID
            Dim frm As New RealizePrizeForm()
            frm.oRealizePrizeForm = frmEmp
            frmEmp.oEmployeeForm = frm
            frmEmp.iFunctionID = iFunID
            Call PShowChildForm(frmEmp, iFunID)
        End If
    End Sub

    ''' <summary>
    ''' Links the promotion browse and edit forms to each other, then shows only the browse form.
    ''' Only the instance gate applies.
    ''' </summary>
    Public Sub PSalePromotionPlan(ByVal iFunID As Integer)
        '促销计划
        If UISupportForm.GetInstance(iFunID) = True Then
            Dim objPromoSaleBrowse As New PromoSaleBrowseForm
            objPromoSaleBrowse.Name = iFunID
            Dim objPromoSaleEdit As New PromoSaleEditForm
            objPromoSaleBrowse.oPromoSaleBrowseForm = objPromoSaleEdit
            objPromoSaleEdit.oPromoSaleEditForm = objPromoSaleBrowse
            objPromoSaleBrowse.iFunctionID = iFunID
            Call PShowChildForm(objPromoSaleBrowse, iFunID)
        End If
    End Sub
#End Region

#End Region
#Region "进销存收入费用单据"
    ''' <summary>
    ''' Opens the income/expense bill in query mode with the standard state, permission and instance
    ''' gates.
    ''' </summary>
    Private Sub OpenIncomeExpensesBill(ByVal iFunID As Integer)
        '打开收入费用单
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If

        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim Frm As New BasicEdit.IncomeExpensesBillForm()
                Frm.Name = iFunID
                Frm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Frm.iFunctionID = iFunID
                Call PShowChildForm(Frm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' The instance key and Name follow iFunID, but the function passed to the shared browser is
    ''' fixed at 1504. PExpenseBillBrow differs only in using 1503.
    ''' </summary>
    Private Sub PIncomeBillBrow(ByVal iFunID As Integer)
        '其他业务收入单浏览
        If UISupportForm.GetInstance(iFunID) = True Then
            Dim Frm As New BasicEdit.IncomeExpensesBillBrowseForm()
            Frm.Name = iFunID
            Frm.iFunctionID = 1504
            Frm.bStandard = True
            Call PShowChildForm(Frm, iFunID)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same browser class as PIncomeBillBrow, with the fixed function 1503; no permission
    ''' check is made.
    ''' </summary>
    Private Sub PExpenseBillBrow(ByVal iFunID As Integer)
        '进销存_其他业务支出单浏览 
        If UISupportForm.GetInstance(iFunID) = True Then
            Dim Frm As New BasicEdit.IncomeExpensesBillBrowseForm()
            Frm.Name = iFunID
            Frm.iFunctionID = 1503
            Frm.bStandard = True
            Call PShowChildForm(Frm, iFunID)
        End If
    End Sub
#End Region

End Class
