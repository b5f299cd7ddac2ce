' Opens MDI child windows for a numeric function ID chosen in the main form. Each method gates the
' request, builds one bill, browse, setup or report form, copies the ID onto it and hands it to
' PShowChildForm. Most bill entry points check in a fixed order: a negative ClientPara.iJStateID
' is rejected first with message 60132, then objClientData.PChkPower must grant query rights or
' message 60091 is shown, and a False result from UISupportForm.GetInstance ends the call
' silently. A form is constructed only after these checks pass, so a refused request creates
' nothing. The form's Name, the GetInstance key and iFunctionID usually share the ID, while
' several methods substitute fixed IDs.
Imports SystemShare.ImeForm
Imports SystemShare.CommonFun
Imports SystemShare.PubMethodForImeForm
Imports SystemShare.StructManageForImeForm
Imports C1.Win.C1FlexGrid
Imports DevExpress.Data
Imports DevExpress.XtraBars
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Partial Public Class MDIForm3
    Inherits SystemShare.ImeForm

#Region " 单据处理检查 "

#Region " 进销存期初 "

    ''' <summary>
    ''' 供应商期初
    ''' </summary>
    Private Sub PUseSupplyClientForm(ByVal iFunID As Integer)
        ' No period or rights check runs here. Only GetInstance gates the open, and a False result
        ' returns before any form is built.
        If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
        Dim SupCLBrowForm As New ClientShare.SupClientBrowseForm

        ' Name is a String, so the integer ID is stored as its decimal text (1201 becomes "1201").
        ' It is the same value used as the GetInstance key above.
        SupCLBrowForm.Name = iFunID
        Dim BoSup As New BasicEdit.SuppplyForm
        ' The browse form and the supplier edit form get references to each other, and both links
        ' are set before the window is shown.
        SupCLBrowForm.oSupClientForm = BoSup
        BoSup.oSupCliEditForm = SupCLBrowForm
        SupCLBrowForm.iFunctionID = iFunID
        PShowChildForm(SupCLBrowForm, iFunID)
    End Sub


    ''' <summary>
    ''' Pairs a ConstructionBrowForm with a new ConstructionForm. The link runs one way only, from
    ''' the browse form to the edit form, and no period or rights check is made.
    ''' </summary>
    Private Sub PConstructionRelatetion(ByVal iFunID As Integer)
        If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
        Dim BasConFrom As BasicEdit.ConstructionForm
        Dim BrowseForm As New ClientShare.ConstructionBrowForm
        BrowseForm.Name = iFunID
        BasConFrom = New BasicEdit.ConstructionForm
        BrowseForm.oConstructionForm = BasConFrom
        BrowseForm.iFunctionID = iFunID
        PShowChildForm(BrowseForm, iFunID)
    End Sub

    ''' <summary>
    ''' Builds the same ConstructionBrowForm and ConstructionForm pair as PConstructionRelatetion.
    ''' Only the incoming iFunID tells the two windows apart.
    ''' </summary>
    Private Sub PGoodsRelatetion(ByVal iFunID As Integer)
        If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
        Dim BasConFrom As BasicEdit.ConstructionForm
        Dim BrowseForm As New ClientShare.ConstructionBrowForm
        BrowseForm.Name = iFunID
        BasConFrom = New BasicEdit.ConstructionForm
        BrowseForm.oConstructionForm = BasConFrom
        BrowseForm.iFunctionID = iFunID
        PShowChildForm(BrowseForm, iFunID)
    End Sub
#End Region

#Region " 结算 "

    ''' <summary>
    ''' Rights are checked before GetInstance, so a user without query rights gets message 60091 and
    ''' GetInstance is never consulted. No accounting-period check applies to this form.
    ''' </summary>
    Private Sub POpenSetIntegralRuleForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            Dim IntReag As New BasicEdit.SetIntegralRuleForm
            IntReag.Name = iFunID
            IntReag.iFunctionID = iFunID
            PShowChildForm(IntReag, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub

    ''' <summary>
    ''' 资金调整
    ''' </summary>
    Private Sub PPayCollectAcc(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            Dim PayColl As New BasicEdit.PayCollectAccForm
            PayColl.Name = iFunID
            PayColl.iFunctionID = iFunID
            PayColl.bStandard = True
            PShowChildForm(PayColl, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same rights-then-instance gate as POpenSetIntegralRuleForm, but opens AccIniForm
    ''' and also sets bStandard to True.
    ''' </summary>
    Private Sub POpenIniForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            Dim IntReag As New BasicEdit.AccIniForm
            IntReag.Name = iFunID
            IntReag.iFunctionID = iFunID
            IntReag.bStandard = True
            PShowChildForm(IntReag, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub POpenOrderForm(ByVal iFunID As Integer)
        ' A negative iJStateID stops bill entry before any rights check and shows message 60132.
        ' Zero and positive values continue.
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Return
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            Dim OrderFrom As BasicEdit.OrderBillForm

            ' ID 1314 is remapped to 1303 only after GetInstance has been asked about 1314. The
            ' Name, iFunctionID and the PShowChildForm argument therefore all use 1303, while the
            ' instance check used 1314. For example, iFunID 1314 leads to GetInstance(1314) but
            ' Name "1303".
            If iFunID = 1314 Then iFunID = 1303
            OrderFrom = New BasicEdit.OrderBillForm
            OrderFrom.Name = iFunID
            OrderFrom.iFunctionID = iFunID
            ' Bill forms opened from this file start with iOperationID set to iQuery. Only
            ' PInventTableCompare opens a form in iUpdate mode.
            OrderFrom.iOperationID = CommonMethod.EnumOprNo.iQuery
            PShowChildForm(OrderFrom, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Applies the same period, rights and instance gates as POpenOrderForm, without the 1314
    ''' remapping, and opens ProductOrderBill.
    ''' </summary>
    Private Sub POpenProductOrderBillForm(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Return
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            Dim OrderFrom As BasicEdit.ProductOrderBill
            OrderFrom = New BasicEdit.ProductOrderBill
            OrderFrom.Name = iFunID
            OrderFrom.iFunctionID = iFunID
            OrderFrom.iOperationID = CommonMethod.EnumOprNo.iQuery
            PShowChildForm(OrderFrom, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub POpenOrderForm1(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Return
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            ' No Name is assigned to this AutoRepairBill. Every other form handed to
            ' PShowChildForm in this file gets its Name set from an ID.
            Dim BasAutorepair As New BasicEdit.AutoRepairBill

            BasAutorepair.iFunctionID = iFunID
            BasAutorepair.iOperationID = CommonMethod.EnumOprNo.iQuery
            PShowChildForm(BasAutorepair, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub


    ''' <summary>
    ''' Public, so code outside this class can open PurchSaleBillForm. It follows the same period,
    ''' rights and instance order as the other bill methods.
    ''' </summary>
    Public Sub POpenPurchSaleForm(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Return
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            Dim BasPurchasefrm As New BasicEdit.PurchSaleBillForm
            BasPurchasefrm.Name = iFunID
            BasPurchasefrm.iOperationID = CommonMethod.EnumOprNo.iQuery
            BasPurchasefrm.iFunctionID = iFunID
            PShowChildForm(BasPurchasefrm, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Works like POpenPurchSaleForm, but also stores iMethod unchanged in iPurchSaleMethod, so its
    ''' valid range is whatever PurchSaleBillForm accepts.
    ''' </summary>
    Public Sub POpenPurchSaleFormByMethod(ByVal iFunID As Integer, ByVal iMethod As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Return
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            Dim BasPurchasefrm As New BasicEdit.PurchSaleBillForm
            BasPurchasefrm.Name = iFunID
            BasPurchasefrm.iOperationID = CommonMethod.EnumOprNo.iQuery
            BasPurchasefrm.iFunctionID = iFunID
            BasPurchasefrm.Name = iFunID
            BasPurchasefrm.iPurchSaleMethod = iMethod
            PShowChildForm(BasPurchasefrm, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Opens CostAdjBill in query mode behind the usual period, rights and instance checks.
    ''' </summary>
    Private Sub PCostAdjbillForm(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Return
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            Dim InveSheetFrm As New BasicEdit.CostAdjBill
            InveSheetFrm.Name = iFunID
            InveSheetFrm.iFunctionID = iFunID
            InveSheetFrm.iOperationID = CommonMethod.EnumOprNo.iQuery
            PShowChildForm(InveSheetFrm, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub


    Private Sub POpenAdjbillForm(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Return
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            Dim InveSheetFrm As New BasicEdit.AdjBillForm
            InveSheetFrm.Name = iFunID
            InveSheetFrm.iFunctionID = iFunID
            InveSheetFrm.iOperationID = CommonMethod.EnumOprNo.iQuery
            PShowChildForm(InveSheetFrm, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub

    Private Sub POpenShareBillForm(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Return
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            Dim InveSheetFrm As New BasicEdit.ShareBill
            InveSheetFrm.Name = iFunID
            InveSheetFrm.iFunctionID = iFunID
            InveSheetFrm.iOperationID = CommonMethod.EnumOprNo.iQuery
            PShowChildForm(InveSheetFrm, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub

    Private Sub POpenMoveBill(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Return
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            Dim InveSheetFrm As New BasicEdit.MoveBillForm
            InveSheetFrm.Name = iFunID
            InveSheetFrm.iFunctionID = iFunID
            InveSheetFrm.iOperationID = CommonMethod.EnumOprNo.iQuery
            PShowChildForm(InveSheetFrm, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' The parameter is named iFuncID, but it is handled exactly as iFunID is in the neighbouring
    ''' bill methods.
    ''' </summary>
    Private Sub POpenInOutBill(ByVal iFuncID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Return
        End If
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(iFuncID) = False Then Return
            Dim MoveOutInBillFrm As New BasicEdit.MoveOutInBillForm
            MoveOutInBillFrm.Name = iFuncID
            MoveOutInBillFrm.iFunctionID = iFuncID
            MoveOutInBillFrm.iOperationID = CommonMethod.EnumOprNo.iQuery
            PShowChildForm(MoveOutInBillFrm, iFuncID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Two IDs are in play here. Rights are checked for iFunID, but GetInstance and the window Name
    ''' use the fixed 1104, while iFunctionID and PShowChildForm receive iFunID. For example, iFunID
    ''' 1105 gives PChkPower(1105), GetInstance(1104), Name "1104" and iFunctionID 1105.
    ''' </summary>
    Private Sub PLongBill(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Return
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(1104) = False Then Return
            Dim InveSheetFrm As New BasicEdit.InventBillForm
            InveSheetFrm.Name = 1104
            InveSheetFrm.iFunctionID = iFunID
            InveSheetFrm.iOperationID = CommonMethod.EnumOprNo.iQuery
            PShowChildForm(InveSheetFrm, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Opens the same InventBillForm type as PLongBill, but keys everything on iFunID. The two
    ''' methods therefore differ in the GetInstance key and the window Name.
    ''' </summary>
    Private Sub PShortBill(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Return
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            Dim InveSheetFrm As New BasicEdit.InventBillForm
            InveSheetFrm.Name = iFunID
            InveSheetFrm.iFunctionID = iFunID
            InveSheetFrm.iOperationID = CommonMethod.EnumOprNo.iQuery
            PShowChildForm(InveSheetFrm, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub POpenConstructionBill(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Return
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            Dim ConstructionFrom As New BasicEdit.ConstructionBillForm

            ConstructionFrom.Name = iFunID
            ConstructionFrom.iFunctionID = iFunID
            ConstructionFrom.iOperationID = CommonMethod.EnumOprNo.iQuery
            PShowChildForm(ConstructionFrom, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' The argument only reaches PShowChildForm. Rights, GetInstance, Name and iFunctionID are all
    ''' fixed to 1403, so any iFunID opens the same form.
    ''' </summary>
    Public Sub PInventTable(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Return
        End If
        If objClientData.PChkPower(1403, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(1403) = False Then Return
            Dim AdjFrm As New BasicEdit.InventTableForm
            AdjFrm.Name = 1403
            AdjFrm.iFunctionID = 1403
            AdjFrm.iOperationID = CommonMethod.EnumOprNo.iQuery
            PShowChildForm(AdjFrm, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Rights are checked against 1408, then a modal BillBrowseForm lists records for function
    ''' 1403. ShowDialog blocks until the picker closes, and only a chosen row leads to an edit
    ''' window.
    ''' </summary>
    Private Sub PInventTableCompare(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Return
        End If
        If objClientData.PChkPower(1408, CommonMethod.EnumOprNo.iQuery) Then
            Dim BrowseForm As New BasicEdit.BillBrowseForm
            BrowseForm.iFunctionID = 1403
            BrowseForm.iSeleType = 6
            BrowseForm.iDoubleClickID = 1
            BrowseForm.ShowDialog()
            Dim dr As DataRow '选择的行
            ' oReturnRow is read after the dialog closes. Nothing means no row was chosen, and the
            ' method then ends without opening a window or showing a message.
            dr = BrowseForm.oReturnRow
            If dr Is Nothing = False Then
                ' GetInstance is asked only after a row is picked, so the picker still appears
                ' even when the edit window would then be refused.
                If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
                Dim AdjFrm As New BasicEdit.InventTableForm
                AdjFrm.Name = iFunID
                AdjFrm.iFunctionID = iFunID
                AdjFrm.iOperationID = CommonMethod.EnumOprNo.iUpdate
                ' The chosen row's JID column is converted with CInt into iJVID for the form
                ' opened in iUpdate mode. A DBNull JID would make CInt throw InvalidCastException.
                AdjFrm.iJVID = CInt(dr("JID"))
                PShowChildForm(AdjFrm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#End Region

#Region " 单据浏览 "

    ''' <summary>
    ''' Name and the GetInstance key keep the full ID. Only iFunctionID may be shortened, as shown
    ''' below.
    ''' </summary>
    Private Sub POpenBillBrowseForm(ByVal iFunID As Integer)
        If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
        Dim BrowseForm As New BasicEdit.BillBrowseForm
        BrowseForm.Name = iFunID
        BrowseForm.iChooseID = 0
        BrowseForm.bStandard = True
        If iFunID = 121799 Or iFunID = 121899 Or iFunID = 121999 Then
            BrowseForm.iFunctionID = iFunID
        Else
            ' Left works on the ID's decimal text, so 120199 becomes "1201" and then 1201. An ID
            ' of four or fewer digits is kept whole because Left returns the entire string.
            ' 121799, 121899 and 121999 skip this step and keep their full value.
            BrowseForm.iFunctionID = CInt(Microsoft.VisualBasic.Left(iFunID, 4))
        End If
        PShowChildForm(BrowseForm, iFunID)
    End Sub

    ''' <summary>
    ''' Opens TSBillQueryConditionForm modally with no period, rights or instance gate. iFunctionID
    ''' and iBillFunctionID both receive iFunID, and the call returns only after the dialog closes.
    ''' </summary>
    Private Sub POpenBillQueryConditionForm(ByVal iFunID As Integer)
        Dim objbillform As New ClientShare.TSBillQueryConditionForm
        objbillform.iFunctionID = iFunID
        objbillform.iBillFunctionID = iFunID
        objbillform.ShowDialog()
    End Sub

    ''' <summary>
    ''' iSendFuncID is used for GetInstance, Name and iSendFunctionID, while iFunID sets iFunctionID
    ''' and goes to PShowChildForm. iChooseID is 8 here, rather than the 0 used by the bill browse
    ''' forms.
    ''' </summary>
    Private Sub POpenInvoiceBillBrowseForm(ByVal iFunID As Integer, ByVal iSendFuncID As Integer)
        If ClientShare.UISupportForm.GetInstance(iSendFuncID) = False Then Return
        Dim BrowseForm As New BasicEdit.InvoiceBillBrowse
        BrowseForm.Name = iSendFuncID
        BrowseForm.iFunctionID = iFunID
        BrowseForm.iSendFunctionID = iSendFuncID
        BrowseForm.iChooseID = 8
        BrowseForm.bStandard = True
        PShowChildForm(BrowseForm, iFunID)
    End Sub

    ''' <summary>
    ''' Passing a Boolean selects the two-argument POpenBillBrowseForm overload, which keys the
    ''' browse window on the ID with "99" appended.
    ''' </summary>
    Private Sub PSurePurchOrderBillQty(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            POpenBillBrowseForm(iFuncID, True)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub
    ''' <summary>
    ''' Takes the same path as PSurePurchOrderBillQty: a rights check, then the two-argument browse
    ''' overload.
    ''' </summary>
    Private Sub PChkFillUpBill(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            POpenBillBrowseForm(iFuncID, True)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub
    ''' <summary>
    ''' The key is built by text concatenation, so 1217 &amp; "99" gives "121799". That string is
    ''' passed to GetInstance, and CInt turns it back into a number for Name, while iFunctionID
    ''' keeps the unsuffixed 1217. A suffixed value above Integer.MaxValue would make CInt throw
    ''' OverflowException.
    ''' </summary>
    Private Sub POpenBillBrowseForm(ByVal iFunID As Integer, ByVal bLimited As Boolean)
        If ClientShare.UISupportForm.GetInstance(iFunID & "99") = False Then Return
        Dim BrowseForm As New BasicEdit.BillBrowseForm
        BrowseForm.Name = CInt(iFunID & "99")
        BrowseForm.iChooseID = 0
        BrowseForm.iFunctionID = iFunID
        BrowseForm.bStandard = True
        PShowChildForm(BrowseForm, iFunID)
    End Sub

    ''' <summary>
    ''' With either value of iUseAccClrBillID, PayCollectBillBrowseForm opens with bStandard True,
    ''' Name set to the full ID and iFunctionID cut to the first four digits, as in
    ''' POpenBillBrowseForm.
    ''' </summary>
    Private Sub POpenPaycollectBillBrow(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iUseAccClrBillID = 0 Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            Dim BrowseForm As New BasicEdit.PayCollectBillBrowseForm
            BrowseForm.Name = iFunID
            BrowseForm.bStandard = True
            BrowseForm.iFunctionID = CInt(Microsoft.VisualBasic.Left(iFunID, 4))
            PShowChildForm(BrowseForm, iFunID)
        Else
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            Dim BrowseForm As New BasicEdit.PayCollectBillBrowseForm
            BrowseForm.Name = iFunID
            BrowseForm.iFunctionID = CInt(Microsoft.VisualBasic.Left(iFunID, 4))
            BrowseForm.bStandard = True
            PShowChildForm(BrowseForm, iFunID)
        End If
    End Sub

    ''' <summary>
    ''' iUseAccClrBillID chooses the form. A value of 0 opens PayCollectBillForm with bStandard
    ''' True, and any other value opens PayCollectBillByAccForm without setting bStandard. Both
    ''' branches share the period, rights and instance gates.
    ''' </summary>
    Private Sub POpenPayCollectBill(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Return
        End If
        If ClientDataManage.ClientPara.iUseAccClrBillID = 0 Then
            If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
                If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
                Dim PayColl As New BasicEdit.PayCollectBillForm
                PayColl.Name = iFunID
                PayColl.iOperationID = CommonMethod.EnumOprNo.iQuery
                PayColl.iFunctionID = iFunID
                PayColl.bStandard = True
                PShowChildForm(PayColl, iFunID)
            Else
                objmsg.PMsgIDFromXml(60091)
            End If
        Else
            If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
                If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
                Dim PayColl As New BasicEdit.PayCollectBillByAccForm
                PayColl.Name = iFunID
                PayColl.iOperationID = CommonMethod.EnumOprNo.iQuery
                PayColl.iFunctionID = iFunID
                PShowChildForm(PayColl, iFunID)
            Else
                objmsg.PMsgIDFromXml(60091)
            End If
        End If
    End Sub
#End Region

#Region " 报表处理检查 "

    ''' <summary>
    ''' Rights are checked with the literal operation code 35060 rather than EnumOprNo.iQuery, and
    ''' no period check applies. The function ID also becomes iReportJID.
    ''' </summary>
    Public Sub PUseReportOutputForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, 35060) Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            Dim ReportOutput As New QueryClient.TSReportOutputForm
            ReportOutput.Name = iFunID
            ReportOutput.iReportJID = iFunID
            ReportOutput.Name = iFunID
            ReportOutput.bStandard = True
            PShowChildForm(ReportOutput, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#End Region

#Region " 采购退货 "
    ''' <summary>
    ''' Gated by rights and GetInstance only, with no period check. Opens AutoPurchOrderForm in
    ''' query mode.
    ''' </summary>
    Private Sub PAutoPurchOrderByTime(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            Dim PurchOrderForm As New BasicEdit.AutoPurchOrderForm
            PurchOrderForm.Name = iFunID
            PurchOrderForm.iOperationID = CommonMethod.EnumOprNo.iQuery
            PurchOrderForm.iFunctionID = iFunID
            PShowChildForm(PurchOrderForm, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

#End Region

#Region " 定金合同 "


    ''' <summary>
    ''' Opens ContractBillForm in query mode behind the usual period, rights and instance checks.
    ''' </summary>
    Private Sub POpenContractBill(ByVal iFunID As Integer)
        If ClientDataManage.ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Return
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(iFunID) = False Then Return
            Dim ContractBill As New BasicEdit.ContractBillForm
            ContractBill.Name = iFunID
            ContractBill.iFunctionID = iFunID
            ContractBill.iOperationID = CommonMethod.EnumOprNo.iQuery
            PShowChildForm(ContractBill, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#End Region

#Region " 统一定价"
    ''' <summary>
    ''' Every check and property uses the fixed ID 20021. The incoming iFunID only reaches
    ''' PShowChildForm.
    ''' </summary>
    Private Sub PSupClientGoodsPrice(ByVal iFunID As Integer)
        If objClientData.PChkPower(20021, CommonMethod.EnumOprNo.iQuery) Then
            If ClientShare.UISupportForm.GetInstance(20021) = False Then Return
            Dim PrintBillSet As New BasicEdit.SetSupClientPriceForm
            PrintBillSet.Name = 20021
            PrintBillSet.bStandard = True
            PrintBillSet.iFunctionID = 20021
            PShowChildForm(PrintBillSet, iFunID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#End Region


#End Region


#Region " 数据维护 "

#Region " 本期滚转到下一期 "

    ''' <summary>
    ''' 本期滚转到下一期
    ''' </summary>
    Private Sub PToNextMonth(ByVal iFuncID As Integer)
        ' Rights are checked against 80004 whatever iFuncID is. PCarryOverToNextMonth returns a
        ' Boolean, and only a True result leads to the caption being rebuilt.
        If objClientData.PChkPower(80004, CommonMethod.EnumOprNo.iQuery) Then
            If objClientData.PCarryOverToNextMonth Then
                ' The caption is built from ClientPara.iCurYear and iCurMonth as read after the
                ' carry-over call returns. It uses plain concatenation, so the month is not
                ' zero-padded: month 3 shows as "3月".
                btiTime.Caption = "进销存期间：" & ClientDataManage.ClientPara.iCurYear & "年" & ClientDataManage.ClientPara.iCurMonth & "月"
                If ClientDataManage.ClientPara.iCurMonth = 1 Then

                End If
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
#End Region


#End Region

End Class
