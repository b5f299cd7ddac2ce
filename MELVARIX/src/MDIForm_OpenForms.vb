' Opens the MDI child windows of the main form, each for a function identified by an integer ID.
' Most openers follow one path: bill openers first require ClientPara.iJStateID to be non-negative
' (else message 60132), many then require query permission from objClientData.PChkPower (else
' message 60091), and all create a form only when UISupportForm.GetInstance returns True for the
' ID. The new form is named after the ID as a string, parented to this form and given iFunctionID
' before Show. Browse windows are wired to their edit forms through cross-references before
' display. PD finds a child again by that Name.
Imports System
Imports System.Windows.Forms
Imports SystemShare
Imports ClientShare
Imports ClientDataManage
Imports UserManage
Imports QueryClient
Imports DevExpress.XtraBars
Imports System.Data.SqlClient
Imports System.Data
Imports BasicEdit
Imports DevExpress.XtraEditors

Partial Public Class MDIForm
    Inherits SystemShare.ImeForm
    ''' <summary>
    ''' The permission check comes before the GetInstance gate, so a user without query rights gets
    ''' message 60091 and no form is created.
    ''' </summary>
    Private Sub POpenTAuxClassForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim ofrm As New BasicEdit.TAuxClassForm
                ofrm.Name = CStr(iFunID)
                ofrm.MdiParent = Me
                ofrm.iFunctionID = iFunID
                ofrm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' No permission check is made here. The browse form and its edit form hold references to each
    ''' other, and only the browse form is shown; the edit form is reached only through
    ''' oEmployeeForm.
    ''' </summary>
    Public Sub PEmployeeBrowseForm(ByVal iFuncID As Int32)
        If UISupportForm.GetInstance(iFuncID) Then
            Dim ofrmbrow As New EmployeeBrowseForm
            ofrmbrow.Name = CStr(iFuncID)
            Dim ofrmedit As New BasicEdit.EmployeeForm
            ofrmedit.oEmpEditForm = ofrmbrow
            ofrmbrow.oEmployeeForm = ofrmedit
            ofrmbrow.iFunctionID = iFuncID
            ofrmbrow.MdiParent = Me
            ofrmbrow.Show()
        End If
    End Sub
    ''' <summary>
    ''' Reuses EmployeeBrowseForm with a SaveCardPutOutForm as its edit form, so oEmployeeForm must
    ''' accept this type as well as EmployeeForm.
    ''' </summary>
    Private Sub PUseSaveCardBrowForm(ByVal iFuncID As Integer)
        If UISupportForm.GetInstance(iFuncID) Then
            Dim ofrmBrow As New EmployeeBrowseForm
            ofrmBrow.Name = CStr(iFuncID)
            Dim oEditFrom As New BasicEdit.SaveCardPutOutForm
            oEditFrom.oSaveCardBrowForm = ofrmBrow
            ofrmBrow.oEmployeeForm = oEditFrom
            ofrmBrow.iFunctionID = iFuncID
            ofrmBrow.MdiParent = Me
            ofrmBrow.Show()
        End If
    End Sub
    ''' <summary>
    ''' Same browse form again, this time paired with an EleTicketForm. The back-reference goes into
    ''' oEleTicketBrowForm on the edit side.
    ''' </summary>
    Private Sub PUseEleTiecketBrowForm(ByVal iFuncID As Integer)
        If UISupportForm.GetInstance(iFuncID) Then
            Dim ofrmBrow As New EmployeeBrowseForm
            ofrmBrow.Name = CStr(iFuncID)
            Dim oSupCliEditFrom As New BasicEdit.EleTicketForm
            oSupCliEditFrom.oEleTicketBrowForm = ofrmBrow
            ofrmBrow.oEmployeeForm = oSupCliEditFrom
            ofrmBrow.iFunctionID = iFuncID
            ofrmBrow.MdiParent = Me
            ofrmBrow.Show()
        End If
    End Sub
    ''' <summary>
    ''' Same permission, gate and naming steps as the other single-form openers, for SettlementForm.
    ''' </summary>
    Private Sub POpenSettlementForm(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim ofrm As New BasicEdit.SettlementForm
                ofrm.Name = CStr(iFuncID)
                ofrm.MdiParent = Me
                ofrm.iFunctionID = iFuncID
                ofrm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' The function ID is also stored as the pool value on both forms (iPoolGoods on the browse
    ''' form, iPoolGoodsID on the edit form), so they work on the same pool. iChooseID is 0, as in
    ''' the other browse openers.
    ''' </summary>
    Public Sub PGoodsListBrowseForm(ByVal iFunID As Integer)
        If UISupportForm.GetInstance(iFunID) Then
            Dim ofrmbrow As New GoodsBrowseForm
            ofrmbrow.Name = CStr(iFunID)
            ofrmbrow.iPoolGoods = iFunID
            Dim ofrmedit As New BasicEdit.GoodsForm
            ofrmbrow.oGoodsEditForm = ofrmedit
            ofrmedit.iPoolGoodsID = iFunID
            ofrmedit.oGoodsForm = ofrmbrow
            ofrmbrow.iChooseID = 0
            ofrmbrow.MdiParent = Me
            ofrmbrow.Show()
        End If
    End Sub
    ''' <summary>
    ''' The browse and edit forms are linked both ways before Show, so either side can reach the
    ''' other from its first event.
    ''' </summary>
    Private Sub PUseSupplyClientForm(ByVal iFuncID As Integer)
        If UISupportForm.GetInstance(iFuncID) Then
            Dim ofrmBrow As New SupClientBrowseForm
            ofrmBrow.Name = CStr(iFuncID)
            Dim oSupCliEditFrom As New BasicEdit.SuppplyForm
            ofrmBrow.oSupClientForm = oSupCliEditFrom
            oSupCliEditFrom.oSupCliEditForm = ofrmBrow
            ofrmBrow.MdiParent = Me
            ofrmBrow.iFunctionID = iFuncID
            ofrmBrow.Show()
        End If
    End Sub
    ''' <summary>
    ''' Only the browse-to-edit link is set here. ConstructionForm gets no back-reference from this
    ''' method.
    ''' </summary>
    Private Sub PConstructionRelatetion(ByVal iFuncID As Integer)
        If UISupportForm.GetInstance(iFuncID) Then
            Dim ofrmbrow As New ClientShare.ConstructionBrowForm
            ofrmbrow.Name = CStr(iFuncID)
            Dim oConstructForm As New BasicEdit.ConstructionForm
            ofrmbrow.oConstructionForm = oConstructForm
            ofrmbrow.MdiParent = Me
            ofrmbrow.iFunctionID = iFuncID
            ofrmbrow.Show()
        End If
    End Sub
    ''' <summary>
    ''' Query permission comes first, then the GetInstance gate, then the form is opened as an MDI
    ''' child.
    ''' </summary>
    Private Sub POpenSetIntegralRuleForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim ofrm As New BasicEdit.SetIntegralRuleForm
                ofrm.Name = CStr(iFunID)
                ofrm.MdiParent = Me
                ofrm.iFunctionID = iFunID
                ofrm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Same steps as the other permission-checked single-form openers, for PayCollectAccForm.
    ''' </summary>
    Private Sub PPayCollectAcc(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim oform As New BasicEdit.PayCollectAccForm
                oform.Name = CStr(iFuncID)
                oform.MdiParent = Me
                oform.iFunctionID = iFuncID
                oform.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Same steps again. AccIniForm is not qualified with a namespace, so it comes from one of the
    ''' imported ones.
    ''' </summary>
    Private Sub POpenIniForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim ofrm As New AccIniForm

                ofrm.Name = CStr(iFunID)
                ofrm.MdiParent = Me
                ofrm.iFunctionID = iFunID
                ofrm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Bill openers check iJStateID before permission. A negative value shows message 60132 and
    ''' returns, so no permission message follows.
    ''' </summary>
    Private Sub POpenOrderForm(ByVal iFunID As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If

        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim ofrm As New OrderBillForm
                ofrm.Name = CStr(iFunID)
                ofrm.MdiParent = Me
                ofrm.iFunctionID = iFunID
                ' The bill form is opened in query mode. Editing modes are set by other callers,
                ' as in PInventTableCompare.
                ofrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                ofrm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Same as POpenOrderForm, for PurchSaleBillForm, which is also opened in query mode.
    ''' </summary>
    Public Sub POpenPurchSaleForm(ByVal iFunID As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim ofrm As New PurchSaleBillForm
                ofrm.Name = CStr(iFunID)
                ofrm.MdiParent = Me
                ofrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                ofrm.iFunctionID = iFunID
                ofrm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Walks every MDI child and restores and activates each one whose Name equals sFuncID. Openers
    ''' name forms with CStr of the ID, so PD("1104") brings forward a window opened by PLongBill.
    ''' With no match nothing happens. With several matches, each is activated in turn and the last
    ''' one stays in front.
    ''' </summary>
    Private Sub PD(ByVal sFuncID As String)
        Dim i As Integer

        For i = 0 To Me.MdiChildren.Length - 1
            If Me.MdiChildren(i).Name = sFuncID Then
                Me.MdiChildren(i).WindowState = FormWindowState.Normal
                Me.MdiChildren(i).Activate()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same as POpenPurchSaleForm, plus iPurchSaleMethod, which is set before Show so the form sees
    ''' it when it loads.
    ''' </summary>
    Public Sub POpenPurchSaleFormByMethod(ByVal iFunID As Integer, ByVal iMethod As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim ofrm As New PurchSaleBillForm
                ofrm.Name = CStr(iFunID)
                ofrm.MdiParent = Me
                ofrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                ofrm.iFunctionID = iFunID
                ofrm.Name = CStr(iFunID)
                ofrm.iPurchSaleMethod = iMethod
                ofrm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Cost adjustment bill opener. It applies the state and permission checks and then opens in
    ''' query mode.
    ''' </summary>
    Private Sub PCostAdjbillForm(ByVal iFunID As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If

        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim ofrm As New CostAdjBill
                ofrm.Name = CStr(iFunID)
                ofrm.iFunctionID = iFunID
                ofrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                ofrm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Same state, permission and gate sequence as the other bill openers, for AdjBillForm.
    ''' </summary>
    Private Sub POpenAdjbillForm(ByVal iFunID As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim ofrm As New AdjBillForm
                ofrm.Name = CStr(iFunID)
                ofrm.MdiParent = Me
                ofrm.iFunctionID = iFunID
                ofrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                ofrm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Same sequence, for ShareBill.
    ''' </summary>
    Private Sub POpenShareBillForm(ByVal iFunID As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim ofrm As New ShareBill
                ofrm.Name = CStr(iFunID)
                ofrm.MdiParent = Me
                ofrm.iFunctionID = iFunID
                ofrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                ofrm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Same sequence, for MoveBillForm.
    ''' </summary>
    Private Sub POpenMoveBill(ByVal iFunID As Integer)
        '------------------移仓单
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim ofrm As New MoveBillForm
                ofrm.Name = CStr(iFunID)
                ofrm.MdiParent = Me
                ofrm.iFunctionID = iFunID
                ofrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                ofrm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Same sequence, for MoveOutInBillForm.
    ''' </summary>
    Private Sub POpenInOutBill(ByVal iFuncID As Integer)

        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim ofrm As New MoveOutInBillForm
                ofrm.Name = CStr(iFuncID)
                ofrm.MdiParent = Me
                ofrm.iFunctionID = iFuncID
                ofrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                ofrm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Permission is checked against the caller's ID, but the gate and the window Name use the
    ''' fixed 1104. So a call with any iFuncID produces a window named "1104" whose iFunctionID is
    ''' still the caller's ID.
    ''' </summary>
    Private Sub PLongBill(ByVal iFuncID As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(1104) Then
                Dim ofrm As New InventBillForm
                ofrm.Name = CStr(1104)
                ofrm.MdiParent = Me
                ofrm.iFunctionID = iFuncID
                ofrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                ofrm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Uses iFuncID for the gate, Name and iFunctionID alike. It differs from PLongBill in that
    ''' respect, though both open InventBillForm.
    ''' </summary>
    Private Sub PShortBill(ByVal iFuncID As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim ofrm As New InventBillForm
                ofrm.Name = CStr(iFuncID)
                ofrm.MdiParent = Me
                ofrm.iFunctionID = iFuncID
                ofrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                ofrm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub POpenConstructionBill(ByVal iFuncID As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim ofrm As New ConstructionBillForm
                ofrm.Name = CStr(iFuncID)
                ofrm.MdiParent = Me
                ofrm.iFunctionID = iFuncID
                ofrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                ofrm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' The parameter is not used. Permission, the gate, the Name and iFunctionID all use 1403.
    ''' </summary>
    Public Sub PInventTable(ByVal iFuncID As Integer)
        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(1403, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(1403) Then
                Dim ofrm As New InventTableForm
                ofrm.Name = CStr(1403)
                ofrm.MdiParent = Me
                ofrm.iFunctionID = 1403
                ofrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                ofrm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Requires permission 1408 rather than iFuncID. It shows a modal bill picker over function
    ''' 1403 (iSeleType 6, iDoubleClickID 1), and ShowDialog blocks until the picker closes.
    ''' </summary>
    Private Sub PInventTableCompare(ByVal iFuncID As Integer)
        '---------- 资产盘点单

        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If
        If objClientData.PChkPower(1408, CommonMethod.EnumOprNo.iQuery) Then
            Dim ofrmBrow As New BillBrowseForm
            ofrmBrow.iFunctionID = 1403
            ofrmBrow.iSeleType = 6
            ofrmBrow.iDoubleClickID = 1
            ofrmBrow.ShowDialog()
            Dim orw As DataRow
            orw = ofrmBrow.oReturnRow
            ' If oReturnRow is Nothing, no row was returned and nothing opens. The GetInstance
            ' gate is only consulted after the picker has been shown.
            If Not orw Is Nothing Then
                If UISupportForm.GetInstance(iFuncID) Then
                    Dim ofrm As New InventTableForm
                    ofrm.Name = CStr(iFuncID)
                    ofrm.MdiParent = Me
                    ofrm.iFunctionID = iFuncID
                    ' The chosen record is opened in update mode, with iJVID taken from the row's
                    ' JID column. A row without that column would throw here.
                    ofrm.iOperationID = CommonMethod.EnumOprNo.iUpdate
                    ofrm.iJVID = orw.Item("JID")
                    ofrm.Show()
                End If
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' The window Name keeps the full ID, while iFunctionID is usually shortened below.
    ''' </summary>
    Private Sub POpenBillBrowseForm(ByVal iFunID As Integer)
        If UISupportForm.GetInstance(iFunID) Then
            Dim ofrm As New BillBrowseForm
            ofrm.Name = CStr(iFunID)
            ofrm.MdiParent = Me
            ofrm.iChooseID = 0

            ' Only these three IDs keep their full value. They have the shape the two-argument
            ' overload builds, e.g. 1217 plus "99" gives 121799.
            If iFunID = 121799 Or iFunID = 121899 Or iFunID = 121999 Then
                ofrm.iFunctionID = iFunID
            Else
                ' Takes the first four characters of the ID and converts them implicitly back to a
                ' number. For example, 110201 gives "1102" and then 1102, and an ID with fewer
                ' than four digits stays whole.
                ofrm.iFunctionID = Microsoft.VisualBasic.Left(CStr(iFunID), 4)
            End If
            ofrm.Show()
        End If
    End Sub
    ''' <summary>
    ''' The gate and the window Name use iSendFuncID, while iFunctionID takes iFunID. Both IDs are
    ''' passed to the form, and iChooseID is set to 8 instead of 0.
    ''' </summary>
    Private Sub POpenInvoiceBillBrowseForm(ByVal iFunID As Integer, ByVal iSendFuncID As Integer)
        If UISupportForm.GetInstance(iSendFuncID) Then
            Dim ofrm As New InvoiceBillBrowse
            ofrm.Name = CStr(iSendFuncID)
            ofrm.iFunctionID = iFunID
            ofrm.iSendFunctionID = iSendFuncID
            ofrm.MdiParent = Me
            ofrm.iChooseID = 8
            ofrm.Show()
        End If

    End Sub
    ''' <summary>
    ''' Checks query permission and then delegates to the two-argument POpenBillBrowseForm, so the
    ''' browse window is named with the "99" suffix.
    ''' </summary>
    Private Sub PSurePurchOrderBillQty(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            POpenBillBrowseForm(iFuncID, True)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Same permission-then-delegate sequence as PSurePurchOrderBillQty.
    ''' </summary>
    Private Sub PChkFillUpBill(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            POpenBillBrowseForm(iFuncID, True)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' Builds the gate ID and Name by appending "99" to the ID's digits: 1105 gives "110599" and
    ''' then 110599. iFunctionID keeps the unsuffixed 1105, so this window never shares a name with
    ''' one opened under plain 1105.
    ''' </summary>
    Private Sub POpenBillBrowseForm(ByVal iFunID As Integer, ByVal bLimited As Boolean)
        If UISupportForm.GetInstance(CInt(CStr(iFunID) & CStr(99))) Then
            Dim ofrm As New BillBrowseForm
            ' The integer is converted implicitly to a string, giving the same text PD would look
            ' for, e.g. "110599".
            ofrm.Name = CInt(CStr(iFunID) & CStr(99))
            ofrm.MdiParent = Me
            ofrm.iChooseID = 0
            ofrm.iFunctionID = iFunID
            ofrm.Show()
        End If
    End Sub
    ''' <summary>
    ''' 付款收款单浏览窗体
    ''' </summary>
    ''' <param name="iFunID">窗体ID</param>
    Private Sub POpenPaycollectBillBrow(ByVal iFunID As Integer)
        ' Whether iUseAccClrBillID is zero or not, the steps below are the same. The form is named
        ' with the full ID, and iFunctionID gets its first four characters, e.g. 220101 gives
        ' 2201.
        If ClientPara.iUseAccClrBillID = 0 Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim ofrm As New PayCollectBillBrowseForm
                ofrm.Name = CStr(iFunID)
                ofrm.MdiParent = Me
                ofrm.iFunctionID = Microsoft.VisualBasic.Left(CStr(iFunID), 4)
                ofrm.Show()
            End If
        Else
            If UISupportForm.GetInstance(iFunID) Then
                Dim ofrm As New PayCollectBillBrowseForm
                ofrm.Name = CStr(iFunID)
                ofrm.MdiParent = Me
                ofrm.iFunctionID = Microsoft.VisualBasic.Left(CStr(iFunID), 4)
                ofrm.Show()
            End If
        End If


    End Sub

End Class
