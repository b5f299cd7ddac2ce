' Opens the child and dialog windows of the main MDI form, one method per menu function, each
' keyed by a numeric function ID. Most launchers follow the same path. objClientData.PChkPower
' checks the ID against the query operation, and ClientShare.UISupportForm.GetInstance must return
' True before a new form is built. The form then gets its Name, iFunctionID and iOperationID, and
' PShowChildForm hosts it. A failed power check shows message 60091 through objmsg, bill-style
' forms first require ClientPara.iJStateID to be non-negative, and setup screens open modally with
' ShowDialog instead. A few browse forms are wired to a companion edit form in both directions
' before showing, and the database backup runs on the bgwBackUp background worker.
Imports SystemShare.MsgBox
Imports SystemShare.CommonMethod

Partial Public Class MDIForm3
    Inherits SystemShare.ImeForm

    ''' <summary>
    ''' Opens the member integral form modelessly with Show rather than through PShowChildForm. A
    ''' failed power check returns silently, without the 60091 message most launchers here show.
    ''' </summary>
    Private Sub PShowMemberIntegral(ByVal iFuncID As Integer)
        Dim iOprID As Int32
        iOprID = EnumOprNo.iQuery
        If objClientData.PChkPower(iFuncID, iOprID) = True Then
            If ClientShare.UISupportForm.GetInstance(iFuncID) Then
                Dim oMemberIntegralForm As New BasicEdit.MemberIntegralChangeForm
                oMemberIntegralForm.iOperationID = EnumOprNo.iQuery
                oMemberIntegralForm.iFunctionID = iFuncID
                oMemberIntegralForm.Show()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Has no GetInstance gate: ShowDialog blocks this method until the dialog closes. iFuncID is
    ''' used only for the power check and is never passed to the form. A failed check shows nothing.
    ''' </summary>
    Private Sub PShowReCalPosIntegral(ByVal iFuncID As Integer)
        Dim iOprID As Int32
        iOprID = EnumOprNo.iQuery
        If objClientData.PChkPower(iFuncID, iOprID) = True Then
            Dim oReCalPOSBillIntegralForm As New ClientShare.ReCalPOSBillIntegral
            oReCalPOSBillIntegralForm.iOperationID = EnumOprNo.iQuery
            oReCalPOSBillIntegralForm.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' AddOwnedForm makes the PDA collect window owned by this form, so WinForms keeps it above the
    ''' main window and closes it along with it. It is shown with Show, not handed to
    ''' PShowChildForm, so it is not an MDI child.
    ''' </summary>
    Private Sub PShowPDACollect(ByVal iOperID As Integer)
        If objClientData.PChkPower(iOperID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iOperID) Then
                Dim oPDACollect As New BasicEdit.PDACollect
                Me.AddOwnedForm(oPDACollect)
                oPDACollect.Show()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same owned, modeless pattern as PShowPDACollect, here for ClientShare.GoodsInfo; a failed
    ''' power check is silent.
    ''' </summary>
    Private Sub PShowGoodsInfo(ByVal iOperID As Integer)
        If objClientData.PChkPower(iOperID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iOperID) Then
                Dim oGoodsInfo As New ClientShare.GoodsInfo
                Me.AddOwnedForm(oGoodsInfo)
                oGoodsInfo.Show()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs no power check and no GetInstance gate, so each call builds another window. The
    ''' operation and business type come from the caller, but iFunctionID is fixed at 1217 whatever
    ''' the caller's context.
    ''' </summary>
    Private Sub PShowRepairBill(ByVal iOprID As Integer, ByVal iBillType As Integer)
        Dim oRepairBill As New BasicEdit.RepairBill
        Me.AddOwnedForm(oRepairBill)
        oRepairBill.iOperationID = iOprID
        oRepairBill.iFunctionID = 1217
        oRepairBill.iType = 1 '现收
        oRepairBill.iUseTypeID = iBillType '业务类型
        oRepairBill.Show()
    End Sub

    '导出设置
    Private Sub PSetIncomeExcelBill(ByVal iFuncID As Integer)

        ' Shown modally and hidden from the taskbar, so the settings window gets no taskbar button
        ' of its own and blocks this method until it closes. When the power check fails, message
        ' 60091 is shown instead.
        If objClientData.PChkPower(iFuncID, EnumOprNo.iQuery) = True Then
            Dim oImportOrder As New BasicEdit.TInComeExcelBillSet

            oImportOrder.iFunctionID = iFuncID
            oImportOrder.ShowInTaskbar = False
            oImportOrder.ShowDialog()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub
    ''' <summary>
    ''' Opens the Excel report as an MDI child through PShowChildForm, after the query power check
    ''' and the GetInstance gate on the same function ID.
    ''' </summary>
    Private Sub PSetExcelReport(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, EnumOprNo.iQuery) = True Then
            '如果该窗体已显示则退出
            If ClientShare.UISupportForm.GetInstance(iFuncID) Then
                Dim ofrm As New BasicEdit.ExcelReport
                ofrm.iFunctionID = iFuncID
                PShowChildForm(ofrm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Same gate as PSetExcelReport, but opens the general bill browse form with bStandard set to
    ''' True.
    ''' </summary>
    Private Sub PSetExcelRecord(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, EnumOprNo.iQuery) = True Then
            '如果该窗体已显示则退出
            If ClientShare.UISupportForm.GetInstance(iFuncID) Then
                Dim ofrm As New BasicEdit.BillBrowseForm
                ofrm.iFunctionID = iFuncID
                ofrm.bStandard = True
                PShowChildForm(ofrm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Modal dialog with the same check and failure message as PSetIncomeExcelBill. The variable
    ''' name matches the import dialogs, but it holds a frmGoodsSuitList.
    ''' </summary>
    Private Sub PSetGoodsSuitList(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, EnumOprNo.iQuery) = True Then
            Dim oImportOrder As New BasicEdit.frmGoodsSuitList

            oImportOrder.iFunctionID = iFuncID
            oImportOrder.ShowInTaskbar = False
            oImportOrder.ShowDialog()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '导出设置
    Private Sub PSetExcelBill(ByVal iFuncID As Integer)
        ' Same modal, taskbar-hidden pattern, opening the Excel style dialog.
        If objClientData.PChkPower(iFuncID, EnumOprNo.iQuery) = True Then
            Dim oImportOrder As New BasicEdit.frmExcelStyle

            oImportOrder.iFunctionID = iFuncID
            oImportOrder.ShowInTaskbar = False
            oImportOrder.ShowDialog()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''编码替换
    Private Sub PCodeReplaceBrowse(ByVal iFuncID As Integer)
        ' Hands the function ID straight to POpenBillBrowseForm; no power check or gate is made at
        ' this level.
        Me.POpenBillBrowseForm(iFuncID)
    End Sub
    Private Sub PCodeReplace(ByVal iFuncID As Integer)
        Dim oForm As New BasicEdit.CodeReplaceForm
        If objClientData.PChkPower(iFuncID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFuncID) Then
                oForm = New BasicEdit.CodeReplaceForm
                ' Assigning the Integer to the String Name property converts it to text, so
                ' function 1205 gives a form named "1205". The other launchers here rely on the
                ' same implicit conversion.
                oForm.Name = iFuncID '窗体唯一
                oForm.iOperationID = EnumOprNo.iQuery
                oForm.iFunctionID = iFuncID
                PShowChildForm(oForm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Public entry for the POS adjustment bill. A negative ClientPara.iJStateID stops it with
    ''' message 60132 before the power check runs, so that message takes priority over 60091.
    ''' </summary>
    Public Sub POpenPosAdjBillForm(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
        ElseIf objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim OAdjForm As New BasicEdit.PosAdjBill
                OAdjForm.Name = iFunID '窗体唯一
                OAdjForm.iOperationID = EnumOprNo.iQuery
                OAdjForm.iFunctionID = iFunID
                PShowChildForm(OAdjForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub PCustomFieldsName(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim OCustomFieldsName As New BasicEdit.CustomFieldsName
                ' The form's iFunctionID comes from EnumFunNo.iCustomField rather than from
                ' iFunID, while the power check, the gate and PShowChildForm all use iFunID.
                OCustomFieldsName.iFunctionID = EnumFunNo.iCustomField
                PShowChildForm(OCustomFieldsName, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' PBasicSort, PBasicSortForm and POpenBasicForm build a BasicSortForm with identical steps. A
    ''' change to how these forms open has to be repeated in all three.
    ''' </summary>
    Private Sub PBasicSort(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim OBasicSort As New BasicEdit.BasicSortForm
                OBasicSort.Name = iFunID '窗体唯一
                OBasicSort.iFunctionID = iFunID
                PShowChildForm(OBasicSort, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub PBasicSortForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim OForm As New BasicEdit.BasicSortForm
                OForm.Name = iFunID '窗体唯一
                OForm.iFunctionID = iFunID
                PShowChildForm(OForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Opens the settlement form for query. POpenSettlementForm below opens the same form type but
    ''' leaves iOperationID unset.
    ''' </summary>
    Private Sub PSettlement(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim oSettlement As New BasicEdit.SettlementForm
                oSettlement.Name = iFunID '窗体唯一
                oSettlement.iOperationID = EnumOprNo.iQuery
                oSettlement.iFunctionID = iFunID
                PShowChildForm(oSettlement, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Identical to PShowCardReplace; both open MemberCardReplace with the same gate, name and
    ''' operation.
    ''' </summary>
    Private Sub PMemberCardReplace(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim oReplace As New BasicEdit.MemberCardReplace
                oReplace.Name = iFunID '窗体唯一
                oReplace.iOperationID = EnumOprNo.iQuery
                oReplace.iFunctionID = iFunID
                PShowChildForm(oReplace, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Online backup is limited to ClientPara.iUserID equal to 1. Any other user gets message 60658
    ''' and returns before the confirmation prompt.
    ''' </summary>
    Private Sub PBackUpDataBaseByOnLine()
        If ClientDataManage.ClientPara.iUserID <> 1 Then
            objmsg.PMsgIDFromXml(60658)
            Exit Sub
        End If

        ' Only a Yes answer to prompt 60659 goes on to start the worker.
        If objmsg.PMsgAskForYesOrNo(60659) Then
            ' RunWorkerAsync throws InvalidOperationException if the worker is already running.
            ' This check makes a second request during a running backup do nothing, with no
            ' message.
            If Not (bgwBackUp.IsBusy) Then
                bgwBackUp.RunWorkerAsync()
            End If

        End If
    End Sub
    ''' <summary>
    ''' DoWork runs on a thread-pool thread, not the UI thread, so the backup call must not touch
    ''' form controls directly. An exception thrown here is captured by the BackgroundWorker instead
    ''' of reaching the UI thread.
    ''' </summary>
    Private Sub bgwBackUp_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwBackUp.DoWork
        objClientData.PBackUpDataBaseByOnLine()
    End Sub

    Private Sub PShowCardReplace(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim oReplace As New BasicEdit.MemberCardReplace
                oReplace.Name = iFunID '窗体唯一
                oReplace.iOperationID = EnumOprNo.iQuery
                oReplace.iFunctionID = iFunID
                PShowChildForm(oReplace, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Opens SettleBill for query, using the usual power check, gate and PShowChildForm path.
    ''' </summary>
    Private Sub PShowSettlementBill(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim oSettlementBill As New BasicEdit.SettleBill
                oSettlementBill.Name = iFunID '窗体唯一
                oSettlementBill.iOperationID = EnumOprNo.iQuery
                oSettlementBill.iFunctionID = iFunID
                PShowChildForm(oSettlementBill, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' MarketRecord, VerifyBillForm and ClrShiftForm get Name and iOperationID but no iFunctionID.
    ''' The function ID reaches them only through PShowChildForm.
    ''' </summary>
    Private Sub PShowMarketRecordForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim oForm As New BasicEdit.MarketRecord
                oForm.Name = iFunID '窗体唯一
                oForm.iOperationID = EnumOprNo.iQuery
                PShowChildForm(oForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub

    Private Sub PShowVerifyBillForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim oForm As New BasicEdit.VerifyBillForm
                oForm.Name = iFunID '窗体唯一
                oForm.iOperationID = EnumOprNo.iQuery
                PShowChildForm(oForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub PShowClrShiftForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim oForm As New BasicEdit.ClrShiftForm
                oForm.Name = iFunID '窗体唯一
                oForm.iOperationID = EnumOprNo.iQuery
                PShowChildForm(oForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Three bar items are matched by caption text and mapped to fixed function IDs 80057, 80058
    ''' and 80059. Every other item is routed through PEventInterface using the item ID of the
    ''' pressed link.
    ''' </summary>
    Private Sub oBtnItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim sCaption = e.Item.Caption '使用bar时，因为id没有，需要比较caption
        If sCaption = "部门资料" Then
            PEventInterface(80057)
        ElseIf sCaption = "直拨采购单" Then
            PEventInterface(80058)
        ElseIf sCaption = "直拨销售单" Then
            PEventInterface(80059)
        Else
            ' Casts sender to BarManager, so this handler must be attached to a BarManager. Any
            ' other sender type makes CType throw InvalidCastException.
            PEventInterface(CType(sender, DevExpress.XtraBars.BarManager).PressedLink.ItemId)
        End If


    End Sub

    ''' <summary>
    ''' Public user-management entry, gated by UserManage.UIUser.GetInstance instead of
    ''' ClientShare.UISupportForm.GetInstance. It also sets bStandard to True before hosting the
    ''' form.
    ''' </summary>
    Public Sub PUserMana(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            '如果该窗体已显示则退出
            If UserManage.UIUser.GetInstance(iFunID) Then
                Dim OBrowse As New UserManage.UserManageForm
                OBrowse.Name = iFunID '窗体唯一
                OBrowse.iFunctionID = iFunID
                OBrowse.bStandard = True
                PShowChildForm(OBrowse, iFunID)
            End If

        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub PUseChkBillBrowseForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            '如果该窗体已显示则退出
            If ClientShare.UISupportForm.GetInstance(iFunID & 99) Then
                Dim OSaveCardBrow As New BasicEdit.ChkBillBrowseForm
                ' CInt parses the concatenated digits, so the result must fit in Int32. Any ID of
                ' up to seven digits does, for example 9999999 becomes 999999999.
                OSaveCardBrow.Name = CInt(iFunID & 99) '窗体唯一
                OSaveCardBrow.iFunctionID = iFunID
                OSaveCardBrow.bStandard = True
                PShowChildForm(OSaveCardBrow, iFunID)
            End If

        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Follows the POpenPosAdjBillForm order: the iJStateID check first, then the power check. The
    ''' form variable is only assigned inside the gate.
    ''' </summary>
    Private Sub POpenInOneForm(ByVal iFunID As Integer)
        Dim oForm As BasicEdit.InOneAccBillForm
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)

        ElseIf objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                oForm = New BasicEdit.InOneAccBillForm
                oForm.Name = iFunID
                oForm.iOperationID = EnumOprNo.iQuery
                oForm.iFunctionID = iFunID
                PShowChildForm(oForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Runs no power check and no iJStateID check. The browse and edit forms are linked to each
    ''' other before the browser is shown. It uses the same 99-suffixed key as
    ''' PUseChkBillBrowseForm, so 3100 becomes 310099.
    ''' </summary>
    Private Sub POpenPurchPlanBrowFrom(ByVal iFunID As Integer)
        If ClientShare.UISupportForm.GetInstance(iFunID & 99) Then
            Dim oPurchSalePlanBrowForm As New ClientShare.PurchSalePlanBrowseForm
            oPurchSalePlanBrowForm.Name = CInt(iFunID & 99) '窗体唯一
            Dim oPurchSalePlanEditForm As New BasicEdit.PurchSalePlanForm
            oPurchSalePlanBrowForm.oPurchSalePlanEditForm = oPurchSalePlanEditForm
            oPurchSalePlanEditForm.oPurchSalePlanBrowForm = oPurchSalePlanBrowForm
            oPurchSalePlanBrowForm.iFunctionID = iFunID
            PShowChildForm(oPurchSalePlanBrowForm, iFunID)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same iJStateID, power check and gate order as the other bill launchers, here for
    ''' InputInventQtyForm.
    ''' </summary>
    Private Sub POpenInputInventTableForm(ByVal iFunID As Integer)
        Dim oForm As BasicEdit.InputInventQtyForm
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)

        ElseIf objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                oForm = New BasicEdit.InputInventQtyForm
                oForm.Name = iFunID
                oForm.iOperationID = EnumOprNo.iQuery
                oForm.iFunctionID = iFunID
                PShowChildForm(oForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Opens SaveCardPutOutForm directly as a child. PUseSaveCardBrowForm below also uses this
    ''' type, but as the edit half of a browse pair.
    ''' </summary>
    Private Sub POpenSaveCardPutOutForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim oForm As New BasicEdit.SaveCardPutOutForm
                oForm.Name = iFunID '窗体唯一
                oForm.iFunctionID = iFunID
                PShowChildForm(oForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Checks iJStateID first, then power. iFunctionID and iOperationID are both set before
    ''' PShowChildForm.
    ''' </summary>
    Private Sub POpenQuotationBill(ByVal iFunID As Integer)
        Dim oForm As BasicEdit.QuotationBillForm
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
        ElseIf objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                oForm = New BasicEdit.QuotationBillForm
                oForm.Name = iFunID
                oForm.iFunctionID = iFunID
                oForm.iOperationID = EnumOprNo.iQuery
                PShowChildForm(oForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Runs no power check and no gate. ShowDialog blocks until the image design window closes.
    ''' </summary>
    Private Sub PImageDeSign()
        Dim oPhoto As New BasicEdit.SoftWareImageForm
        oPhoto.ShowDialog()
    End Sub

    ''' <summary>
    ''' SMFormat, SMSend and SMAccount share one pattern: query check, gate, then Name, iFunctionID
    ''' and iOperationID before PShowChildForm.
    ''' </summary>
    Private Sub PSMFormat(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim oSMFormat As New BasicEdit.SMFormat
                oSMFormat.Name = iFunID '窗体唯一
                oSMFormat.iFunctionID = iFunID
                oSMFormat.iOperationID = EnumOprNo.iQuery
                PShowChildForm(oSMFormat, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub PSendSMMessage(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim oSMSend As New BasicEdit.SMSend
                oSMSend.Name = iFunID '窗体唯一
                oSMSend.iOperationID = EnumOprNo.iQuery
                oSMSend.iFunctionID = iFunID
                PShowChildForm(oSMSend, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub PMessageAccount(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim oSMform As New BasicEdit.SMAccount
                oSMform.Name = iFunID '窗体唯一
                oSMform.iOperationID = EnumOprNo.iQuery
                oSMform.iFunctionID = iFunID
                PShowChildForm(oSMform, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub POpenBasicForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim OBasicSort As New BasicEdit.BasicSortForm
                OBasicSort.Name = iFunID '窗体唯一
                OBasicSort.iFunctionID = iFunID
                PShowChildForm(OBasicSort, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Requires EnumOprNo.iUpdate power rather than iQuery. It is the only launcher here that
    ''' checks a different operation.
    ''' </summary>
    Private Sub POpenShopForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iUpdate) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim OBasicSort As New BasicEdit.JalnoroShopEdit
                OBasicSort.Name = iFunID '窗体唯一
                OBasicSort.iFunctionID = iFunID
                PShowChildForm(OBasicSort, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' myChooseType picks the ID. With 1, iFunID is used; with 2, iFunID + 1 is used for the gate,
    ''' the Name and iFunctionID, so 3000 gives a form named "3001" with function 3001.
    ''' PShowChildForm gets 3000 in both cases. Any other value opens nothing and shows no message,
    ''' even after the power check passes.
    ''' </summary>
    Private Sub POpenBasicFormByDept(ByVal iFunID As Integer, ByVal myChooseType As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If myChooseType = 1 Then
                If ClientShare.UISupportForm.GetInstance(iFunID) Then
                    Dim OBasicSort As New BasicEdit.BasicSortForm
                    OBasicSort.Name = iFunID '窗体唯一
                    OBasicSort.iFunctionID = iFunID
                    OBasicSort.iChooseType = myChooseType
                    PShowChildForm(OBasicSort, iFunID)
                End If
            ElseIf myChooseType = 2 Then
                If ClientShare.UISupportForm.GetInstance(iFunID + 1) Then
                    Dim OBasicSort As New BasicEdit.BasicSortForm
                    OBasicSort.Name = iFunID + 1 '窗体唯一
                    OBasicSort.iFunctionID = iFunID + 1
                    OBasicSort.iChooseType = myChooseType
                    PShowChildForm(OBasicSort, iFunID)
                End If
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Same check, gate and naming as the basic sort launchers, but builds TAuxClassForm.
    ''' </summary>
    Private Sub POpenTAuxClassForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim OBasicSort As New BasicEdit.TAuxClassForm
                OBasicSort.Name = iFunID '窗体唯一
                OBasicSort.iFunctionID = iFunID
                PShowChildForm(OBasicSort, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Public and without a power check. The edit form is created up front, and each form gets a
    ''' reference to the other before the browser is hosted.
    ''' </summary>
    Public Sub PEmployeeBrowseForm(ByVal iFunID As Integer)
        If ClientShare.UISupportForm.GetInstance(iFunID) Then
            Dim OEmployeeEditForm As BasicEdit.EmployeeForm
            Dim OBrowse As New ClientShare.EmployeeBrowseForm
            OBrowse.Name = iFunID '窗体唯一
            OEmployeeEditForm = New BasicEdit.EmployeeForm
            OEmployeeEditForm.oEmpEditForm = OBrowse
            OBrowse.oEmployeeForm = OEmployeeEditForm
            OBrowse.iFunctionID = iFunID '编辑对象
            PShowChildForm(OBrowse, iFunID)
        End If
    End Sub

    ''' <summary>
    ''' Reuses ClientShare.EmployeeBrowseForm as the browser, with a SaveCardPutOutForm placed in
    ''' its oEmployeeForm slot. iFunctionID is the only value here that sets this instance apart
    ''' from the employee browser.
    ''' </summary>
    Private Sub PUseSaveCardBrowForm(ByVal iFunID As Integer)
        If ClientShare.UISupportForm.GetInstance(iFunID) Then
            Dim OSaveCardBrow As New ClientShare.EmployeeBrowseForm
            OSaveCardBrow.Name = iFunID '窗体唯一
            Dim oSaveCardEditForm As New BasicEdit.SaveCardPutOutForm
            oSaveCardEditForm.oSaveCardBrowForm = OSaveCardBrow
            OSaveCardBrow.oEmployeeForm = oSaveCardEditForm
            OSaveCardBrow.iFunctionID = iFunID
            PShowChildForm(OSaveCardBrow, iFunID)
        End If
    End Sub

    ''' <summary>
    ''' Same browse pairing as PUseSaveCardBrowForm, with EleTicketForm as the edit half.
    ''' </summary>
    Private Sub PUseEleTiecketBrowForm(ByVal iFunID As Integer)
        If ClientShare.UISupportForm.GetInstance(iFunID) Then
            Dim OEleTicketBrow As New ClientShare.EmployeeBrowseForm
            OEleTicketBrow.Name = iFunID '窗体唯一
            Dim oEleTicketForm As New BasicEdit.EleTicketForm
            oEleTicketForm.oEleTicketBrowForm = OEleTicketBrow
            OEleTicketBrow.oEmployeeForm = oEleTicketForm
            OEleTicketBrow.iFunctionID = iFunID
            PShowChildForm(OEleTicketBrow, iFunID)
        End If
    End Sub

    ''' <summary>
    ''' Opens SettlementForm like PSettlement, but without setting iOperationID.
    ''' </summary>
    Private Sub POpenSettlementForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iFunID) Then
                Dim OSettlementForm As New BasicEdit.SettlementForm
                OSettlementForm.Name = iFunID '窗体唯一
                OSettlementForm.iFunctionID = iFunID
                PShowChildForm(OSettlementForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' The function ID also serves as the goods pool: it goes to the browser as iPoolGoods and to
    ''' the edit form as iPoolGoodsID. The two forms are cross-linked before the browser is shown.
    ''' </summary>
    Public Sub PGoodsListBrowseForm(ByVal iFunID As Integer)
        If ClientShare.UISupportForm.GetInstance(iFunID) Then
            Dim oBrowse As New ClientShare.GoodsBrowseForm
            oBrowse.Name = iFunID '窗体唯一
            oBrowse.iPoolGoods = iFunID
            Dim oGoodsEditForm As New BasicEdit.GoodsForm
            oBrowse.oGoodsEditForm = oGoodsEditForm
            oGoodsEditForm.iPoolGoodsID = iFunID
            oGoodsEditForm.oGoodsForm = oBrowse
            oBrowse.iChooseID = 0 '货品取消单选时调出商品编码设置操作
            PShowChildForm(oBrowse, iFunID)
        End If
    End Sub

End Class
