' Menu handlers of the main MDI window that open business forms, each chosen by a numeric function
' ID. Most follow one sequence: objClientData.PChkPower checks query permission for the ID, a
' GetInstance call must return True, and then a new form gets the ID as its Name and iFunctionID
' and is passed to PShowChildForm. When the permission check fails, message 60091 is shown through
' the shared objmsg field. Some bill forms also require ClientPara.iJStateID to be non-negative
' first, some browse forms are linked to an editor form in both directions, and a few open as
' modal dialogs that are disposed after they close. oBtnItem_ItemClick sends bar-item clicks to
' PEventInterface, either by caption or by item ID.
Imports DevExpress.XtraBars

Imports SystemShare

Imports UserManage

Imports QueryClient

Imports ClientDataManage

Partial Public Class MDIForm5
    Inherits SystemShare.ImeForm
    ''' <summary>
    ''' Shared message helper for this partial class. Every handler here shows its message IDs
    ''' (60091, 60132, 60658, 60659) through this one instance.
    ''' </summary>
    Dim objmsg As New SystemShare.MsgShow


#Region "联销单据处理"
    ''' <summary>
    ''' Unlike most handlers here, this one does not use PShowChildForm. It shows the form
    ''' modelessly as a form owned by the MDI window, and shows no message when permission is
    ''' denied.
    ''' </summary>
    Private Sub PShowPDACollect(ByVal iOperID As Integer)
        If objClientData.PChkPower(iOperID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iOperID) = True Then
                Dim oChildForm As New BasicEdit.PDACollect

                ' As an owned form, it stays above this window and is minimized and closed
                ' together with it, by standard WinForms owner behaviour.
                Me.AddOwnedForm(oChildForm)
                oChildForm.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as PShowPDACollect: an owned modeless window, no Name or iFunctionID set, and
    ''' no message on denial.
    ''' </summary>
    Private Sub PShowGoodsInfo(ByVal iOperID As Integer)
        If objClientData.PChkPower(iOperID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iOperID) = True Then
                Dim oChildForm As New ClientShare.GoodsInfo

                Me.AddOwnedForm(oChildForm)
                oChildForm.Show()
            End If
        End If
    End Sub
#End Region

#Region "EXCEL单据格式设置"
    ''' <summary>
    ''' Opens the Excel format dialog modally for the given function. It skips the GetInstance
    ''' check, so opening it again does not go through the instance test the child forms use.
    ''' </summary>
    Private Sub PSetExcelBill(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            Dim frmExcelSet As New BasicEdit.frmExcelStyle
            Dim Frm As System.Windows.Forms.Form

            ' The dialog receives the function ID before it is shown, so the style it edits
            ' belongs to the caller's function.
            frmExcelSet.iFunctionID = iFuncID

            Frm = frmExcelSet
            Frm.ShowDialog()
            ' ShowDialog does not dispose the form when it closes, so the explicit Dispose
            ' releases its resources.
            Frm.Dispose()
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#End Region

#Region "服务项目与商品关联"
    Private Sub PServiceAndRelation(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildCForm As New BasicEdit.ServiceProduct
                ' Name is a String, so the Integer converts implicitly; for example, function 2001
                ' gives the Name "2001".
                oChildCForm.Name = iFunID
                oChildCForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                oChildCForm.iFunctionID = iFunID
                Call PShowChildForm(oChildCForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

#End Region

#Region "基础资料直接维护"

    Private Sub POpenBasicSort(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildCForm As New BasicEdit.BasicSortForm
                oChildCForm.Name = iFunID
                oChildCForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                oChildCForm.iFunctionID = iFunID

                Call PShowChildForm(oChildCForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#End Region

#Region "基础资料直接维护"
    ''' <summary>
    ''' The browse form and a ServiceItem editor are created together and each keeps a reference to
    ''' the other. Both links must be set before PShowChildForm, because neither form is shown
    ''' separately.
    ''' </summary>
    Private Sub POpenEmployeeBrowse(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildCForm As New ClientShare.EmployeeBrowseForm

                Dim oChildCliForm As New BasicEdit.ServiceItem
                ' The browse form's editor slot is typed for an employee form but receives the
                ' ServiceItem instance here.
                oChildCForm.oEmployeeForm = oChildCliForm
                oChildCliForm.oServiceItem = oChildCForm
                oChildCForm.Name = iFunID
                oChildCForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                oChildCForm.iFunctionID = iFunID

                Call PShowChildForm(oChildCForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#End Region


#Region "条码代换"
    Private Sub PCodeReplaceBrowse(ByVal iFuncID As Integer)
        ' Delegates entirely to POpenBillBrowseForm, so any permission handling for the browse
        ' view happens there.
        Call POpenBillBrowseForm(iFuncID)
    End Sub

    Private Sub PCodeReplace(ByVal iFuncID As Integer)
        Dim objForm As New BasicEdit.CodeReplaceForm

        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFuncID) = True Then

                ' The form shown is the instance created here, after both checks have passed.
                objForm = New BasicEdit.CodeReplaceForm
                objForm.Name = iFuncID
                objForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                objForm.iFunctionID = iFuncID

                Call PShowChildForm(objForm, iFuncID)

            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

#End Region

#Region "POS 单打开"
    ''' <summary>
    ''' This bill form, like the single income/expense, stock-count and quotation forms, first
    ''' requires ClientPara.iJStateID to be zero or greater.
    ''' </summary>
    Public Sub POpenPosAdjBillForm(ByVal iFunID As Integer)
        ' A negative iJStateID shows message 60132 and returns before the permission check, so a
        ' user without permission gets 60132 instead of 60091.
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oForm As New BasicEdit.PosAdjBill

                oForm.Name = iFunID
                oForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                oForm.iFunctionID = iFunID
                Call PShowChildForm(oForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#End Region

#Region "自定义成分设置"
    ''' <summary>
    ''' Only the permission check uses iFunID. The dialog is always opened modally and then
    ''' disposed.
    ''' </summary>
    Private Sub PCustomFieldsName(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            Dim frmCustomFieldsName As New BasicEdit.CustomFieldsName
            ' The dialog's function ID is fixed to EnumFunNo.iCustomField, whatever ID the caller
            ' passed.
            frmCustomFieldsName.iFunctionID = CommonMethod.EnumFunNo.iCustomField
            frmCustomFieldsName.ShowDialog()
            frmCustomFieldsName.Dispose()
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#End Region

#Region "添加费率项目"
    ''' <summary>
    ''' PBasicSort and PBasicSortForm have the same body. Neither sets iOperationID, so
    ''' BasicSortForm keeps whatever value it starts with.
    ''' </summary>
    Private Sub PBasicSort(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildCForm As New BasicEdit.BasicSortForm
                oChildCForm.Name = iFunID
                oChildCForm.iFunctionID = iFunID
                Call PShowChildForm(oChildCForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub PBasicSortForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildCForm As New BasicEdit.BasicSortForm
                oChildCForm.Name = iFunID
                oChildCForm.iFunctionID = iFunID
                Call PShowChildForm(oChildCForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub


#End Region
#Region "费用调帐"
    ''' <summary>
    ''' Sets iOperationID to query. POpenSettlementForm opens the same SettlementForm without
    ''' setting it.
    ''' </summary>
    Private Sub PSettlement(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.SettlementForm
                oChildForm.Name = iFunID
                oChildForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                oChildForm.iFunctionID = iFunID
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#End Region
#Region "会员卡置换"
    ''' <summary>
    ''' PShowCardReplace has the same body and opens the same MemberCardReplace form.
    ''' </summary>
    Private Sub PMemberCardReplace(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.MemberCardReplace
                oChildForm.Name = iFunID
                oChildForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                oChildForm.iFunctionID = iFunID
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If

    End Sub

#End Region


#Region "1.数据备份"
    ''' <summary>
    ''' Takes no function ID and calls neither PChkPower nor GetInstance. The check is on the
    ''' logged-in user ID alone.
    ''' </summary>
    Private Sub PBackUpDataBaseByOnLine()
        '只有收款账户的所有者才有权备份帐套
        If ClientDataManage.ClientPara.iUserID <> 1 Then
            ' Any user other than ID 1 gets message 60658 and nothing is backed up.
            Call objmsg.PMsgIDFromXml(60658)
            Exit Sub
        End If
        ' The backup runs only when the user answers Yes to confirmation 60659.
        If objmsg.PMsgAskForYesOrNo(60659) Then
            objClientData.PBackUpDataBaseByOnLine()
        End If
    End Sub
#End Region

#Region "会员卡置换"
    Private Sub PShowCardReplace(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.MemberCardReplace
                oChildForm.Name = iFunID
                oChildForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                oChildForm.iFunctionID = iFunID
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

#End Region
#Region "结算单"
    Private Sub PShowSettlementBill(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.SettleBill
                oChildForm.Name = iFunID
                oChildForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                oChildForm.iFunctionID = iFunID
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub


    ''' <summary>
    ''' Sets only Name and iOperationID. iFunctionID is not assigned here, and PShowChildForm still
    ''' receives iFunID. The verify-bill and stock-shift handlers below do the same.
    ''' </summary>
    Private Sub PShowMarketRecordForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.MarketRecord
                oChildForm.Name = iFunID
                oChildForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub


    Private Sub PShowVerifyBillForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.VerifyBillForm
                oChildForm.Name = iFunID
                oChildForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

#End Region

#Region "库存移位单"

    Private Sub PShowClrShiftForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.ClrShiftForm
                oChildForm.Name = iFunID
                oChildForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#End Region




    ''' <summary>
    ''' Dispatches on the exact caption text of the clicked item. Three captions map to fixed
    ''' function IDs (80057, 80058, 80059), and every other item is routed by its bar item ID.
    ''' </summary>
    Private Sub oBtnItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Select Case e.Item.Caption

            Case "部门资料"
                Call PEventInterface(80057)
            Case "直拨采购单"
                Call PEventInterface(80058)
            Case "直拨销售单"
                Call PEventInterface(80059)
            Case Else
                ' Assumes sender is a BarManager. Any other sender type raises
                ' InvalidCastException, and the ID comes from the link the manager reports as
                ' pressed.
                PEventInterface(CType(sender, DevExpress.XtraBars.BarManager).PressedLink.ItemId)

        End Select
    End Sub

#Region "用户管理"
    ''' <summary>
    ''' Public, and uses UserManage.UIUser.GetInstance in place of the ClientShare check. bStandard
    ''' is set to True before the form is shown.
    ''' </summary>
    Public Sub PUserMana(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then

            If UserManage.UIUser.GetInstance(iFunID) = True Then
                Dim oChildForm As New UserManage.UserManageForm
                oChildForm.Name = iFunID
                oChildForm.iFunctionID = iFunID
                oChildForm.bStandard = True
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If

    End Sub
#End Region


#Region "验货单"
    ''' <summary>
    ''' The instance check and the form Name use a key built from iFunID, while iFunctionID and the
    ''' PShowChildForm argument keep the plain ID. So this browse form does not clash with a form
    ''' opened under iFunID itself.
    ''' </summary>
    Private Sub PUseChkBillBrowseForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            ' The & operator concatenates text, it does not add: iFunID 2001 gives "200199".
            ' GetInstance receives that text, and CInt turns it into 200199 for the Name.
            If ClientShare.UISupportForm.GetInstance(iFunID & 99) = True Then
                Dim oChildForm As New BasicEdit.ChkBillBrowseForm
                ' If iFunID is large enough, the concatenated number exceeds Integer.MaxValue and
                ' CInt throws OverflowException. For example, 30000000 gives "3000000099".
                oChildForm.Name = CInt(iFunID & 99)
                oChildForm.iFunctionID = iFunID
                oChildForm.bStandard = True
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If

    End Sub
#End Region

#Region "单收支"
    ''' <summary>
    ''' Same iJStateID gate as POpenPosAdjBillForm. Message 60132 is shown and the method returns
    ''' before the permission check.
    ''' </summary>
    Private Sub POpenInOneForm(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.InOneAccBillForm
                oChildForm.Name = iFunID
                oChildForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                oChildForm.iFunctionID = iFunID
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#End Region

#Region "采购、销售制定计划"
    ''' <summary>
    ''' No PChkPower call, so only the instance check controls opening. It uses the same iFunID
    ''' &amp; 99 key as PUseChkBillBrowseForm, so 3001 becomes 300199.
    ''' </summary>
    Private Sub POpenPurchPlanBrowFrom(ByVal iFunID As Integer)
        If ClientShare.UISupportForm.GetInstance(iFunID & 99) = True Then
            Dim oChildForm As New ClientShare.PurchSalePlanBrowseForm
            oChildForm.Name = CInt(iFunID & 99)
            Dim frmPurchSaleEdit3 As New BasicEdit.PurchSalePlanForm
            ' The browse form and the plan editor reference each other. Both links are set before
            ' the browse form is shown.
            oChildForm.oPurchSalePlanEditForm = frmPurchSaleEdit3
            frmPurchSaleEdit3.oPurchSalePlanBrowForm = oChildForm
            oChildForm.iFunctionID = iFunID

            Call PShowChildForm(oChildForm, iFunID)
        End If
    End Sub
#End Region

#Region "库存盘点单"
    ''' <summary>
    ''' Requires a non-negative iJStateID before anything else, exactly as the other bill forms do.
    ''' </summary>
    Private Sub POpenInputInventTableForm(ByVal iFunID As Integer)

        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.InputInventQtyForm
                oChildForm.Name = iFunID
                oChildForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                oChildForm.iFunctionID = iFunID
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If

    End Sub
#End Region

#Region "储值卡发卡单"
    ''' <summary>
    ''' Sets no iOperationID, unlike most bill handlers in this file.
    ''' </summary>
    Private Sub POpenSaveCardPutOutForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.SaveCardPutOutForm
                oChildForm.Name = iFunID
                oChildForm.iFunctionID = iFunID
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If

    End Sub
#End Region

#Region "打开报价单"
    ''' <summary>
    ''' Same iJStateID gate first, then the usual permission and instance checks.
    ''' </summary>
    Private Sub POpenQuotationBill(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            Call objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.QuotationBillForm
                oChildForm.Name = iFunID
                oChildForm.iFunctionID = iFunID
                oChildForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Opens the image design dialog modally with no permission or instance check, and disposes it
    ''' once it closes.
    ''' </summary>
    Private Sub PImageDeSign()
        Dim frmImageDesign As New BasicEdit.SoftWareImageForm

        frmImageDesign.ShowDialog()
        frmImageDesign.Dispose()
    End Sub
#Region "发送短信"
    ''' <summary>
    ''' Standard sequence: permission, then instance check, then Name, iOperationID and iFunctionID,
    ''' then PShowChildForm.
    ''' </summary>
    Private Sub PSendSMMessage(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.SMSend
                oChildForm.Name = iFunID
                oChildForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                oChildForm.iFunctionID = iFunID
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#End Region

#Region "短信查询"
    Private Sub PMessageAccount(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.SMAccount
                oChildForm.Name = iFunID
                oChildForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                oChildForm.iFunctionID = iFunID
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#End Region
#Region "部门资料"
    Private Sub POpenBasicForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.BasicSortForm
                oChildForm.Name = iFunID
                oChildForm.iFunctionID = iFunID
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' myChooseType picks the instance key: 1 uses iFunID and 2 uses iFunID + 1. Any other value
    ''' passes the permission check and then does nothing, with no message.
    ''' </summary>
    Private Sub POpenBasicFormByDept(ByVal iFunID As Integer, ByVal myChooseType As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            ' Permission is checked against iFunID even when the second variant opens under the
            ' next ID.
            If myChooseType = 1 Then
                If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                    Dim oChildForm As New BasicEdit.BasicSortForm
                    oChildForm.Name = iFunID
                    oChildForm.iFunctionID = iFunID
                    oChildForm.iChooseType = myChooseType
                    Call PShowChildForm(oChildForm, iFunID)
                End If
            ElseIf myChooseType = 2 Then
                ' For example, iFunID 500 with type 2 checks instance 501 and sets Name and
                ' iFunctionID to 501, but PShowChildForm still receives 500.
                If ClientShare.UISupportForm.GetInstance(iFunID + 1) = True Then
                    Dim oChildForm As New BasicEdit.BasicSortForm
                    oChildForm.Name = iFunID + 1
                    oChildForm.iFunctionID = iFunID + 1
                    oChildForm.iChooseType = myChooseType
                    Call PShowChildForm(oChildForm, iFunID)
                End If
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

#End Region

#Region "辅助资料维护"
    ''' <summary>
    ''' Standard permission, then instance check, then show. No iOperationID is set.
    ''' </summary>
    Private Sub POpenTAuxClassForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.TAuxClassForm
                oChildForm.Name = iFunID
                oChildForm.iFunctionID = iFunID
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

#End Region


#Region "收银员列表"
    ''' <summary>
    ''' Public and without a PChkPower call. The browse form and employee editor reference each
    ''' other before the browse form is shown.
    ''' </summary>
    Public Sub PEmployeeBrowseForm(ByVal iFunID As Integer)
        If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
            Dim oChildCForm As New ClientShare.EmployeeBrowseForm
            oChildCForm.Name = iFunID
            Dim oChildCliForm As New BasicEdit.EmployeeForm
            oChildCliForm.oEmpEditForm = oChildCForm
            oChildCForm.oEmployeeForm = oChildCliForm
            oChildCForm.iFunctionID = iFunID
            Call PShowChildForm(oChildCForm, iFunID)
        End If
    End Sub
#End Region

#Region "储值卡发卡列表"
    ''' <summary>
    ''' Reuses EmployeeBrowseForm as the list form. Its editor slot gets a SaveCardPutOutForm, and
    ''' that form points back to the list.
    ''' </summary>
    Private Sub PUseSaveCardBrowForm(ByVal iFunID As Integer)
        If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
            Dim oChildCForm As New ClientShare.EmployeeBrowseForm
            oChildCForm.Name = iFunID
            Dim oChildCliForm As New BasicEdit.SaveCardPutOutForm
            oChildCliForm.oSaveCardBrowForm = oChildCForm
            oChildCForm.oEmployeeForm = oChildCliForm
            oChildCForm.iFunctionID = iFunID
            Call PShowChildForm(oChildCForm, iFunID)
        End If
    End Sub
#End Region

#Region "礼券业务员列表"
    ''' <summary>
    ''' Same reuse of EmployeeBrowseForm, this time paired with EleTicketForm. There is no
    ''' permission check.
    ''' </summary>
    Private Sub PUseEleTiecketBrowForm(ByVal iFunID As Integer)
        If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
            Dim oChildCForm As New ClientShare.EmployeeBrowseForm
            oChildCForm.Name = iFunID
            Dim oChildCliForm As New BasicEdit.EleTicketForm
            oChildCliForm.oEleTicketBrowForm = oChildCForm
            oChildCForm.oEmployeeForm = oChildCliForm
            oChildCForm.iFunctionID = iFunID
            Call PShowChildForm(oChildCForm, iFunID)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Opens SettlementForm without setting iOperationID, unlike PSettlement.
    ''' </summary>
    Private Sub POpenSettlementForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.SettlementForm
                oChildForm.Name = iFunID
                oChildForm.iFunctionID = iFunID
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#Region "商品列表"
    ''' <summary>
    ''' The goods browse form gets iChooseID 0 and no iFunctionID. It is linked both ways to a
    ''' GoodsForm editor.
    ''' </summary>
    Public Sub PGoodsListBrowseForm(ByVal iFunID As Integer)
        If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
            Dim oChildCForm As New ClientShare.GoodsBrowseForm
            oChildCForm.Name = iFunID
            Dim oChildCliForm As New BasicEdit.GoodsForm
            oChildCForm.oGoodsEditForm = oChildCliForm
            oChildCliForm.oGoodsForm = oChildCForm
            oChildCForm.iChooseID = 0
            Call PShowChildForm(oChildCForm, iFunID)
        End If
    End Sub
#End Region

#Region "往来单位关联"

    ''' <summary>
    ''' No permission check. The supplier/client browse form and its editor reference each other
    ''' before showing.
    ''' </summary>
    Private Sub PUseSupplyClientForm(ByVal iFunID As Integer)
        If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
            Dim oChildCForm As New ClientShare.SupClientBrowseForm
            oChildCForm.Name = iFunID
            Dim oChildCliForm As New BasicEdit.SuppplyForm
            oChildCForm.oSupClientForm = oChildCliForm
            oChildCliForm.oSupCliEditForm = oChildCForm
            oChildCForm.iFunctionID = iFunID
            Call PShowChildForm(oChildCForm, iFunID)
        End If
    End Sub
#End Region

#Region "工程单据关联"
    ''' <summary>
    ''' Only the browse form is given a reference to ConstructionForm. The editor receives no
    ''' reference back, unlike the other paired browse forms.
    ''' </summary>
    Private Sub PConstructionRelatetion(ByVal iFunID As Integer)
        If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
            Dim oChildCForm As New ClientShare.ConstructionBrowForm

            oChildCForm.Name = iFunID

            Dim oChildCliForm As New BasicEdit.ConstructionForm

            oChildCForm.oConstructionForm = oChildCliForm

            oChildCForm.iFunctionID = iFunID


            Call PShowChildForm(oChildCForm, iFunID)
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Standard permission and instance checks. Only Name and iFunctionID are set.
    ''' </summary>
    Private Sub POpenSetIntegralRuleForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.SetIntegralRuleForm
                oChildForm.Name = iFunID
                oChildForm.iFunctionID = iFunID
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Sets bStandard to True, like PUserMana and the check-bill browse form, before the form is
    ''' shown.
    ''' </summary>
    Private Sub PPayCollectAcc(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.PayCollectAccForm
                oChildForm.Name = iFunID
                oChildForm.iFunctionID = iFunID
                oChildForm.bStandard = True
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Same sequence as PPayCollectAcc, with bStandard True, for AccIniForm.
    ''' </summary>
    Private Sub POpenIniForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = True Then
                Dim oChildForm As New BasicEdit.AccIniForm
                oChildForm.Name = iFunID
                oChildForm.iFunctionID = iFunID
                oChildForm.bStandard = True
                Call PShowChildForm(oChildForm, iFunID)
            End If
        Else
            Call objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

End Class
