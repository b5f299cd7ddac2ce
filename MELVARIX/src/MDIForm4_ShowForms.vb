Imports System.Windows.Forms

Imports DevExpress.XtraBars
Imports SystemShare
Imports UserManage
Imports ClientShare

Imports BasicEdit

Partial Public Class MDIForm4
    Inherits SystemShare.ImeForm

    Private Sub PShowGoodsInfo(ByVal iOperID As System.Int32)

        If objClientData.PChkPower(iOperID, CommonMethod.EnumOprNo.iQuery) = True Then
            If ClientShare.UISupportForm.GetInstance(iOperID) = True Then
                Dim uGoodsInfo As New ClientShare.GoodsInfo()
                Me.AddOwnedForm(uGoodsInfo)
                uGoodsInfo.Show()
            End If

        End If
    End Sub

    Private Sub PShowReal(ByVal iFuncID As Int32)

        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            Dim objRealizePrizeForm As New BasicEdit.RealizePrizeForm
            objRealizePrizeForm.iFunctionID = iFuncID
            objRealizePrizeForm.ShowDialog()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub PSetExcelBill(ByVal iFuncID As Int32)

        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            Dim uExcelStyleForm As New BasicEdit.frmExcelStyle
            uExcelStyleForm.iFunctionID = iFuncID
            uExcelStyleForm.ShowDialog()
            uExcelStyleForm.Dispose()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub PCustomFieldsName(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            Dim uCustomFieldsNameForm As New BasicEdit.CustomFieldsName

            uCustomFieldsNameForm.iFunctionID = CommonMethod.EnumFunNo.iCustomField
            uCustomFieldsNameForm.ShowDialog()
            uCustomFieldsNameForm.Dispose()

        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub PBasicSort(ByVal iFunID As Integer)

        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then

            If UISupportForm.GetInstance(iFunID) = True Then

                Dim uBasicSort As New BasicSortForm
                uBasicSort.Name = iFunID
                uBasicSort.iFunctionID = iFunID
                PShowChildForm(uBasicSort, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub
    Private Sub PBasicSortForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then

                Dim uBasicSort As New BasicSortForm
                uBasicSort.Name = iFunID
                uBasicSort.iFunctionID = iFunID
                PShowChildForm(uBasicSort, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub PSettlement(ByVal ifuncid As Integer)
        If objClientData.PChkPower(ifuncid, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(ifuncid) = True Then
                Dim uSetmentForm As New SettlementForm
                uSetmentForm.Name = ifuncid
                uSetmentForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                uSetmentForm.iFunctionID = ifuncid
                PShowChildForm(uSetmentForm, ifuncid)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub

    Private Sub PMemberCardReplace(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim uFrm As New MemberCardReplace
                uFrm.Name = iFuncID
                uFrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                uFrm.iFunctionID = iFuncID
                PShowChildForm(uFrm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub

    Private Sub PBackUpDataBaseByOnLine()
        If ClientDataManage.ClientPara.iUserID <> 1 Then
            '提示报错
            objmsg.PMsgIDFromXml(60658)
            Exit Sub
        End If

        If objmsg.PMsgAskForYesOrNo(60659) = True Then
            '调用客户端数据控件的数据库备份功能
            objClientData.PBackUpDataBaseByOnLine()
        End If

    End Sub
    Private Sub PShowCardReplace(ByVal iFuncID As Int32)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) Then
                '会员卡遗失
                Dim frmObj As New MemberCardReplace
                frmObj.Name = iFuncID
                frmObj.iOperationID = CommonMethod.EnumOprNo.iQuery

                frmObj.iFunctionID = iFuncID
                PShowChildForm(frmObj, iFuncID)
            End If

        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub PShowSettlementBill(ByVal iFuncID As Int32)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim frmObj As New SettleBill
                frmObj.Name = iFuncID
                frmObj.iOperationID = CommonMethod.EnumOprNo.iQuery

                frmObj.iFunctionID = iFuncID
                PShowChildForm(frmObj, iFuncID)
            End If

        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub PShowMarketRecordForm(ByVal iFuncID As Int32)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim frmObj As New MarketRecord
                frmObj.Name = iFuncID
                frmObj.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(frmObj, iFuncID)
            End If

        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub PShowVerifyBillForm(ByVal iFuncID As Int32)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim frmObj As New VerifyBillForm
                frmObj.Name = iFuncID
                frmObj.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(frmObj, iFuncID)
            End If

        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub PShowClrShiftForm(ByVal iFuncID As Int32)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim frmObj As New ClrShiftForm
                frmObj.Name = iFuncID
                frmObj.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(frmObj, iFuncID)
            End If

        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub oBtnItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Select Case e.Item.Caption
            Case "部门资料"
                PEventInterface(80057)
            Case "直拨采购单"
                PEventInterface(80058)
            Case "直拨销售单"
                PEventInterface(80059)
            Case Else
                PEventInterface(CType(sender, BarManager).PressedLink.ItemId)
        End Select

    End Sub

    Public Sub PUserMana(ByVal iFuncID As Int32)
        If objClientData.PChkPower(80105, CommonMethod.EnumOprNo.iQuery) = True Then
            If UserManage.UIUser.GetInstance(80105) = True Then
                '用户权限
                Dim objCata As New UserManage.UserManageForm
                objCata.Name = 80105
                objCata.bMemSys = True
                objCata.iFunctionID = 80105
                PShowChildForm(objCata, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub PUseChkBillBrowseForm(ByVal iFuncID As System.Int32)

        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then

            If UISupportForm.GetInstance(CType(CType(iFuncID, String) & 99, Integer)) = True Then

                Dim frmChkBillBrowse As New ChkBillBrowseForm
                frmChkBillBrowse.Name = CType(CType(iFuncID, String) & 99, Integer)
                frmChkBillBrowse.iFunctionID = iFuncID
                frmChkBillBrowse.bMemSys = True
                PShowChildForm(frmChkBillBrowse, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub

    Private Sub POpenInOneForm(ByVal iFunID As Int32)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If

        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim frmAcc As InOneAccBillForm = New InOneAccBillForm
                frmAcc.Name = iFunID
                frmAcc.iOperationID = CommonMethod.EnumOprNo.iQuery
                frmAcc.iFunctionID = iFunID
                PShowChildForm(frmAcc, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub POpenPurchPlanBrowFrom(ByVal iFuncID As Integer)
        If UISupportForm.GetInstance(CType(CType(iFuncID, String) & 99, Integer)) = True Then

            Dim frmBrowForm As New PurchSalePlanBrowseForm
            frmBrowForm.Name = CType(CType(iFuncID, String) & 99, Integer)

            Dim frmEditForm As New PurchSalePlanForm
            frmBrowForm.oPurchSalePlanEditForm = frmEditForm
            frmEditForm.oPurchSalePlanBrowForm = frmBrowForm

            frmBrowForm.iFunctionID = iFuncID
            PShowChildForm(frmBrowForm, iFuncID)
        End If
    End Sub
    Private Sub POpenInputInventTableForm(ByVal iFunID As Int32)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim fmInputInventory As InputInventQtyForm = New InputInventQtyForm
                fmInputInventory.Name = iFunID
                fmInputInventory.iOperationID = CommonMethod.EnumOprNo.iQuery
                fmInputInventory.iFunctionID = iFunID
                PShowChildForm(fmInputInventory, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub POpenSaveCardPutOutForm(ByVal iFuncID As Int32)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim fmObj As New SaveCardPutOutForm
                fmObj.Name = iFuncID

                fmObj.iFunctionID = iFuncID
                PShowChildForm(fmObj, iFuncID)
            End If

        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub POpenQuotationBill(ByVal iFunID As Int32)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If

        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim objQuotation As QuotationBillForm = New QuotationBillForm
                objQuotation.Name = iFunID
                objQuotation.iFunctionID = iFunID
                objQuotation.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(objQuotation, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub PImageDeSign()
        Dim SoftmageForm As New SoftWareImageForm
        SoftmageForm.ShowDialog()
        SoftmageForm.Dispose()
    End Sub

    Private Sub PSendSMMessage(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim fmSMSend As SMSend = New SMSend
                fmSMSend.Name = iFuncID
                fmSMSend.iOperationID = CommonMethod.EnumOprNo.iQuery
                fmSMSend.iFunctionID = iFuncID
                PShowChildForm(fmSMSend, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub PMessageAccount(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim fmSMAccount As SMAccount = New SMAccount
                fmSMAccount.Name = iFuncID
                fmSMAccount.iOperationID = CommonMethod.EnumOprNo.iQuery
                fmSMAccount.iFunctionID = iFuncID
                PShowChildForm(fmSMAccount, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub POpenBasicForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then

            If UISupportForm.GetInstance(iFunID) = True Then

                Dim uBasicSort As BasicSortForm = New BasicSortForm
                uBasicSort.Name = iFunID
                uBasicSort.iFunctionID = iFunID
                PShowChildForm(uBasicSort, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub POpenBasicFormByDept(ByVal iFunID As Integer, ByVal myChooseType As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then

            If myChooseType = 1 Then

                If UISupportForm.GetInstance(iFunID) = True Then

                    Dim uBasicSort As New BasicSortForm
                    uBasicSort.Name = iFunID
                    uBasicSort.iFunctionID = iFunID
                    uBasicSort.iChooseType = myChooseType
                    PShowChildForm(uBasicSort, iFunID)

                End If
            ElseIf myChooseType = 2 Then
                If UISupportForm.GetInstance(iFunID + 1) = True Then

                    Dim uBasicSort As New BasicSortForm
                    uBasicSort.Name = iFunID + 1
                    uBasicSort.iFunctionID = iFunID + 1
                    uBasicSort.iChooseType = myChooseType
                    PShowChildForm(uBasicSort, iFunID)

                End If
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub POpenTAuxClassForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then

            If UISupportForm.GetInstance(iFunID) = True Then

                Dim uTAuxClassForm As TAuxClassForm = New TAuxClassForm
                uTAuxClassForm.Name = iFunID
                uTAuxClassForm.iFunctionID = iFunID
                PShowChildForm(uTAuxClassForm, iFunID)

            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Public Sub PEmployeeBrowseForm(ByVal iFuncID As Int32)
        If UISupportForm.GetInstance(iFuncID) = True Then
            Dim oEmployeeBrowseForm As New EmployeeBrowseForm
            oEmployeeBrowseForm.Name = iFuncID

            Dim oEmployeeForm As New EmployeeForm
            oEmployeeForm.oEmpEditForm = oEmployeeBrowseForm
            oEmployeeBrowseForm.oEmployeeForm = oEmployeeForm

            oEmployeeBrowseForm.iFunctionID = iFuncID
            PShowChildForm(oEmployeeBrowseForm, iFuncID)
        End If
    End Sub
    Private Sub PUseSaveCardBrowForm(ByVal iFuncID As Integer)
        If UISupportForm.GetInstance(iFuncID) = True Then
            Dim oSaveCardBrowseForm As New EmployeeBrowseForm
            oSaveCardBrowseForm.Name = iFuncID

            Dim oEmployeeForm As New SaveCardPutOutForm
            oEmployeeForm.oSaveCardBrowForm = oSaveCardBrowseForm
            oSaveCardBrowseForm.oEmployeeForm = oEmployeeForm

            oSaveCardBrowseForm.iFunctionID = iFuncID
            PShowChildForm(oSaveCardBrowseForm, iFuncID)
        End If
    End Sub
    Private Sub PUseEleTiecketBrowForm(ByVal iFuncID As Integer)
        If UISupportForm.GetInstance(iFuncID) = True Then
            Dim oEleTicketBrowseForm As New EmployeeBrowseForm
            oEleTicketBrowseForm.Name = iFuncID

            Dim oEmployeeForm As New EleTicketForm
            oEmployeeForm.oEleTicketBrowForm = oEleTicketBrowseForm
            oEleTicketBrowseForm.oEmployeeForm = oEmployeeForm

            oEleTicketBrowseForm.iFunctionID = iFuncID
            PShowChildForm(oEleTicketBrowseForm, iFuncID)
        End If
    End Sub
    Private Sub POpenSettlementForm(ByVal iFuncID As Int32)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim fmSettlement As New SettlementForm
                fmSettlement.Name = iFuncID
                fmSettlement.iFunctionID = iFuncID
                PShowChildForm(fmSettlement, iFuncID)
            End If

        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Public Sub PGoodsListBrowseForm(ByVal iFuncID As Int32)
        If UISupportForm.GetInstance(iFuncID) = True Then
            Dim uGoodsBrowseForm As New GoodsBrowseForm
            uGoodsBrowseForm.Name = iFuncID

            Dim oGoodsEditForm As New GoodsForm
            uGoodsBrowseForm.oGoodsEditForm = oGoodsEditForm
            oGoodsEditForm.oGoodsForm = uGoodsBrowseForm

            uGoodsBrowseForm.iChooseID = 0
            PShowChildForm(uGoodsBrowseForm, iFuncID)
        End If
    End Sub

    Private Sub PUseSupplyClientForm(ByVal iFuncID As Integer)
        If UISupportForm.GetInstance(iFuncID) = True Then
            Dim uSupClientBrowseForm As New SupClientBrowseForm
            uSupClientBrowseForm.Name = iFuncID

            Dim uSupplyForm As New SuppplyForm
            uSupClientBrowseForm.oSupClientForm = uSupplyForm
            uSupplyForm.oSupCliEditForm = uSupClientBrowseForm

            uSupClientBrowseForm.iFunctionID = iFuncID
            PShowChildForm(uSupClientBrowseForm, iFuncID)
        End If
    End Sub
    Private Sub PConstructionRelatetion(ByVal iFuncID As Integer)
        If UISupportForm.GetInstance(iFuncID) = True Then
            Dim uConstructionBrowForm As New ClientShare.ConstructionBrowForm
            uConstructionBrowForm.Name = iFuncID

            Dim uConstructionEditForm As New ConstructionForm
            uConstructionBrowForm.oConstructionForm = uConstructionEditForm

            uConstructionBrowForm.iFunctionID = iFuncID
            PShowChildForm(uConstructionBrowForm, iFuncID)
        End If
    End Sub

    Private Sub POpenSetIntegralRuleForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then

            If UISupportForm.GetInstance(iFunID) = True Then

                Dim uIntegralRuleForm As New SetIntegralRuleForm
                uIntegralRuleForm.Name = iFunID
                uIntegralRuleForm.iFunctionID = iFunID
                PShowChildForm(uIntegralRuleForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub PPayCollectAcc(ByVal iFuncID As Int32)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim fmObj As New PayCollectAccForm
                fmObj.Name = iFuncID

                fmObj.iFunctionID = iFuncID
                PShowChildForm(fmObj, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub POpenIniForm(ByVal iFunID As Int32)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim fmAccIni As AccIniForm = New AccIniForm
                fmAccIni.Name = iFunID
                fmAccIni.iFunctionID = iFunID
                PShowChildForm(fmAccIni, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub POpenOrderForm(ByVal iFunID As Int32)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If

        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim objForm As OrderBillForm = New OrderBillForm
                objForm.Name = iFunID
                objForm.iFunctionID = iFunID
                objForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(objForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub

    Public Sub POpenPurchSaleForm(ByVal iFunID As Int32)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If

        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim objForm As PurchSaleBillForm = New PurchSaleBillForm
                objForm.Name = iFunID
                objForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                objForm.iFunctionID = iFunID
                PShowChildForm(objForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Public Sub POpenPurchSaleFormByMethod(ByVal iFunID As Int32, ByVal iMethod As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If

        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim objForm As PurchSaleBillForm = New PurchSaleBillForm
                objForm.Name = iFunID
                objForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                objForm.iFunctionID = iFunID
                objForm.Name = iFunID
                objForm.iPurchSaleMethod = iMethod
                PShowChildForm(objForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub POpenAdjbillForm(ByVal iFunID As Int32)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If

        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim objForm As AdjBillForm = New AdjBillForm
                objForm.Name = iFunID
                objForm.iFunctionID = iFunID
                objForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(objForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

End Class
