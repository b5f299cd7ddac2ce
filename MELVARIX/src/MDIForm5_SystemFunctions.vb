' Menu handlers for the main MDI window. Most of them check the user's right for a function id
' through objClientData.PChkPower, ask UISupportForm.GetInstance whether to go on, and then build
' the matching child form. That form gets the id as its Name and iFunctionID and is passed to
' PShowChildForm. When the right check fails, message 60091 is shown. Some handlers skip the right
' check, show a modal dialog, or run a single objClientData action instead of opening a form. The
' desktop report list is built in three steps: PGetShowDesktopPopedom picks a fixed id array,
' PPopedomControl1 filters it through oPopedomForm into iCurrentArray and sCurrentArray, and
' PLoadReportDS queries TCustomDesksTop with that list and names each row from oDS.
Imports ClientDataManage
Imports ClientDataManage.ClientData
Imports ClientDataManage.ClientPara
Imports ClientShare
Imports ClientShare.ModShareFun
Imports SystemShare
Imports SystemShare.MsgShow
Imports BasicEdit
Imports UserManage.UIUser
Imports UserManage.PopedomControl
Imports UserManage

Partial Public Class MDIForm5
    Inherits SystemShare.ImeForm

#Region "定义变量"
    ''' <summary>
    ''' Table 0 is searched by JID in PLoadReportDS to get each function's JClassName, so it must be
    ''' filled before that method runs.
    ''' </summary>
    Private oDS As DataSet
    ''' <summary>
    ''' Holds the user's TCustomDesksTop rows of custom type 3; PLoadReportDS replaces it on every
    ''' call.
    ''' </summary>
    Private oDeskTopReportDS As DataSet

    ''' <summary>
    ''' PReplaceInput sets this to False just before it re-runs MDIForm5_Load.
    ''' </summary>
    Private bFirstEnter As Boolean = True

    ''' <summary>
    ''' PPopedomControl1 calls PPassByPopedom on this object, so it must be assigned before any
    ''' desktop list is built.
    ''' </summary>
    Private oPopedomForm As PopedomControl

    ''' <summary>
    ''' PGetShowDesktopPopedom fills this with function ids and PPopedomControl1 then narrows it to
    ''' the ids that pass. When no id passes, it becomes a single-element array holding 0, because
    ''' ReDim tArray(0) makes one zero element.
    ''' </summary>
    Private iCurrentArray() As Integer
    ''' <summary>
    ''' Comma-separated text of the ids that passed, e.g. "61507,61601". It stays Nothing when none
    ''' pass, which makes PLoadReportDS stop early.
    ''' </summary>
    Private sCurrentArray As String

    ''' <summary>
    ''' Bar2, Bar3, bStatus and the docking panels below are the pieces that bbtnFull_ItemClick
    ''' shows or hides together.
    ''' </summary>
    Private WithEvents Bar2 As DevExpress.XtraBars.Bar
    Private WithEvents Bar3 As DevExpress.XtraBars.Bar

    Friend WithEvents lsvReport As System.Windows.Forms.ListView
    Private WithEvents dopMsg As DevExpress.XtraBars.Docking.DockPanel
    Friend WithEvents pnlLinkLabel As System.Windows.Forms.Panel
    Private WithEvents bStatus As DevExpress.XtraBars.Bar
    Private WithEvents bbtnFull As DevExpress.XtraBars.BarButtonItem
    Private WithEvents dopFunction As DevExpress.XtraBars.Docking.DockPanel
    Private WithEvents pctInfoAndReport As DevExpress.XtraBars.Docking.DockPanel
#End Region

#Region "菜单功能处理 "
    ''' <summary>
    ''' Refuses with message 60132 when ClientPara.iJStateID is negative, before any right check.
    ''' Otherwise it opens BankIOBillForm in query mode.
    ''' </summary>
    Public Sub PBankBill(ByVal iFunID As Integer)
        Dim FromBankBill As BankIOBillForm

        If ClientPara.iJStateID < 0 Then
            objmsg.PMsgIDFromXml(60132)
            Exit Sub
        End If

        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                FromBankBill = New BankIOBillForm
                ' Assigning the Integer to Name converts the function id to text.
                FromBankBill.Name = iFunID
                FromBankBill.iOperationID = CommonMethod.EnumOprNo.iQuery
                FromBankBill.iFunctionID = iFunID
                PShowChildForm(FromBankBill, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Opens without a right check. iFunctionID is fixed at 1505 whatever iFunID is passed, while
    ''' Name still takes iFunID.
    ''' </summary>
    Public Sub PBankBillBrow(ByVal iFunID As Integer)
        If UISupportForm.GetInstance(iFunID) = True Then
            Dim BrowseForm As New BankIOBillBrowseForm
            BrowseForm.Name = iFunID
            BrowseForm.iFunctionID = 1505
            BrowseForm.bStandard = True
            PShowChildForm(BrowseForm, iFunID)
        End If
    End Sub

    ' 记录银行账户
    Private Sub PBank(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                ' The browse and edit forms get references to each other before showing, so either
                ' can reach the other. Only the browse form is handed to PShowChildForm.
                Dim BrowseForm As New BankBrowseForm
                BrowseForm.Name = iFunID
                Dim EditForm As New BankEditForm
                BrowseForm.oBankBrowseForm = EditForm
                EditForm.oBankEditForm = BrowseForm
                BrowseForm.iFunctionID = iFunID
                PShowChildForm(BrowseForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the others, with bStandard set True on the form.
    ''' </summary>
    Private Sub PSetDeptPrice(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim FromSetDeptPriceForm As New SetDeptPriceForm
                FromSetDeptPriceForm.Name = iFunID
                FromSetDeptPriceForm.iFunctionID = iFunID
                FromSetDeptPriceForm.bStandard = True
                PShowChildForm(FromSetDeptPriceForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '资产
    Private Sub PFixedAssets(ByVal iFunID As Integer)
        ' Builds the same InOneAccItem browse/edit pair as PWaitExpenses, with no right check. The
        ' two handlers differ only in the iFunID they receive.
        If UISupportForm.GetInstance(iFunID) = True Then
            Dim BrowseForm As New InOneAccItemBrowseForm
            BrowseForm.Name = iFunID
            Dim EditForm As New InOneAccItemForm
            BrowseForm.oInOneAccItemForm = EditForm
            EditForm.oInOneAccItemBrowFrom = BrowseForm
            BrowseForm.iFunctionID = iFunID
            PShowChildForm(BrowseForm, iFunID)
        End If
    End Sub

    Private Sub PWaitExpenses(ByVal iFunID As Integer)
        If UISupportForm.GetInstance(iFunID) = True Then
            Dim BrowseForm As New InOneAccItemBrowseForm
            BrowseForm.Name = iFunID
            Dim EditForm As New InOneAccItemForm
            BrowseForm.oInOneAccItemForm = EditForm
            EditForm.oInOneAccItemBrowFrom = BrowseForm
            BrowseForm.iFunctionID = iFunID
            PShowChildForm(BrowseForm, iFunID)
        End If
    End Sub

    ''' <summary>
    ''' Opens without a right check. iFunctionID is fixed at 1601, while Name uses the passed id.
    ''' </summary>
    Private Sub PSampleBillBrow(ByVal iFunID As Integer)
        If UISupportForm.GetInstance(iFunID) = True Then
            Dim BrowseForm As New InOneAccBillBrowseForm
            BrowseForm.Name = iFunID


            BrowseForm.iFunctionID = 1601

            BrowseForm.bStandard = True
            PShowChildForm(BrowseForm, iFunID)
        End If
    End Sub

    Private Sub PSetInformTxt(ByVal iFunID As Integer)
        ' Opens the form in query mode after both checks pass.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim BrowseForm As New SetInformBasicForm
                BrowseForm.Name = iFunID
                BrowseForm.iFunctionID = iFunID
                BrowseForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(BrowseForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '关闭系统服务
    Private Sub PCloseServer(ByVal iFuncID As Integer)
        ' Runs objClientData.PCloseRalraRix directly once the query right passes. No form and no
        ' confirmation step come first.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            objClientData.PCloseRalraRix()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '数据备份
    Private Sub PBackup(ByVal iFuncID As Integer)

    End Sub

    Private Sub PSendMail(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            Dim FromSendMail As SendMailForm
            ' Takes the shared instance from getMyInstance and shows it modally rather than as an
            ' MDI child, so this call waits until the dialog closes.
            FromSendMail = SendMailForm.getMyInstance

            FromSendMail.ShowDialog()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub PPerSalePerPresent(ByVal iFunID As Integer)
        ' Sets both iOperationID and bStandard before showing.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim FromPerSalePerPresentForm As New PerSalePerPresentForm
                FromPerSalePerPresentForm.Name = iFunID
                FromPerSalePerPresentForm.iFunctionID = iFunID
                FromPerSalePerPresentForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                FromPerSalePerPresentForm.bStandard = True
                PShowChildForm(FromPerSalePerPresentForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Same shape as PBankBill but without the iJStateID test.
    ''' </summary>
    Private Sub PBankTransBill(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim FromBankTransBill As New BankTransBillForm
                FromBankTransBill.Name = iFunID
                FromBankTransBill.iOperationID = CommonMethod.EnumOprNo.iQuery
                FromBankTransBill.iFunctionID = iFunID
                PShowChildForm(FromBankTransBill, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' No right check. iFunctionID is fixed at 1506 while Name uses iFunID.
    ''' </summary>
    Private Sub PBankTransBillBrow(ByVal iFunID As Integer)
        If UISupportForm.GetInstance(iFunID) = True Then
            Dim BrowseForm As New BankTransBillBrowseForm
            BrowseForm.Name = iFunID
            BrowseForm.iFunctionID = 1506
            BrowseForm.bStandard = True
            PShowChildForm(BrowseForm, iFunID)
        End If
    End Sub

    '部门分配
    Private Sub PDeptAllotOrder(ByVal iFunID As Integer)
        ' The right is checked against iFunID, but the instance check and the form Name use the
        ' fixed id 30070. iFunctionID and PShowChildForm still receive iFunID.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(30070) = True Then
                Dim BrowseForm As New DeptAllotOrderForm
                BrowseForm.Name = 30070
                BrowseForm.iFunctionID = iFunID
                BrowseForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(BrowseForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Opens SupPurcherPeriodForm in query mode after both checks.
    ''' </summary>
    Private Sub PPurcherPeriod(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim BrowseForm As New SupPurcherPeriodForm
                BrowseForm.Name = iFunID
                BrowseForm.iFunctionID = iFunID
                BrowseForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(BrowseForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '自动分配控制
    Private Sub PAllotPara(ByVal iFunID As Integer)
        ' Opens AutoAllotParaForm in query mode after both checks.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim BrowseForm As New AutoAllotParaForm
                BrowseForm.Name = iFunID
                BrowseForm.iFunctionID = iFunID
                BrowseForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(BrowseForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '送货建议单
    Private Sub PAutoRepairGoods(ByVal iFuncID As Integer)
        ' This handler and the next two run a single objClientData build call after the right
        ' check. Any result or feedback comes from that call.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            objClientData.PAutobuildRepairBill()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub PAutoAllotGoods(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            ' Same as above, but it calls PAutobuildAllotBill.
            objClientData.PAutobuildAllotBill()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '自动生成采购单
    Private Sub PAutoBuildOrdGoods(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            ' Same as above, but it calls PAutoBuildPurchOrderBill.
            objClientData.PAutoBuildPurchOrderBill()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '货号核查
    Private Sub mnuCheckProdCode(ByVal iFuncID As Integer)
        ' Creates a new modal CheckProdCodeForm on each call, with no GetInstance check.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            Dim oCheckPCForm As CheckProdCodeForm
            oCheckPCForm = New CheckProdCodeForm
            oCheckPCForm.ShowDialog()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '零售卡初始化
    Private Sub mnuSaveCardIni(ByVal iFunID As Integer)
        ' Opens SaveCardIniForm without setting an operation id.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim BrowseForm As New SaveCardIniForm
                BrowseForm.Name = iFunID
                BrowseForm.iFunctionID = iFunID
                PShowChildForm(BrowseForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '零售卡期初录入
    Private Sub mnuSaveCardFillValue(ByVal iFunID As Integer)
        ' Opens FillSaveCardValueForm in query mode.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim BrowseForm As New FillSaveCardValueForm
                BrowseForm.Name = iFunID
                BrowseForm.iFunctionID = iFunID
                BrowseForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(BrowseForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '预警事项设定
    Private Sub mnuWarningInform(ByVal iFunID As Integer)
        ' Opens WarningInform in query mode after both checks.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim BrowseForm As New WarningInform
                BrowseForm.Name = iFunID
                BrowseForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                BrowseForm.iFunctionID = iFunID
                PShowChildForm(BrowseForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '商品分类折扣
    Private Sub mnuGoodsSortDisc(ByVal iFunID As Integer)
        ' Opens GoodsClassDiscForm with only Name and iFunctionID set.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim BrowseForm As New GoodsClassDiscForm
                BrowseForm.Name = iFunID
                BrowseForm.iFunctionID = iFunID
                PShowChildForm(BrowseForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '权限设置即更改密码
    Private Sub PReplacePassWord(ByVal iFuncID As Integer)
        ' Uses UIUser.GetInstance instead of UISupportForm. It passes the logged-in user's id as
        ' iRecJID and shows the form modally.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UIUser.GetInstance(iFuncID) = True Then
                Dim frmCreateUser As New UserCreateForm
                frmCreateUser.Name = iFuncID
                frmCreateUser.iFunctionID = iFuncID
                frmCreateUser.iRecJID = ClientPara.iUserID
                frmCreateUser.ShowDialog()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '关于版本
    Private Sub PAboutSoft()
        ' iSeleID is set to 0 and the window is kept off the taskbar while it is shown modally.
        Dim frm As New AboutSoftWare
        frm.ShowInTaskbar = False
        frm.iSeleID = 0
        frm.ShowDialog()
    End Sub

    '显示消息浏览窗口
    Public Sub PMsgInfrom()
        ' Only makes the message dock panel visible. It is Public so other code can call it.
        dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
    End Sub

    '货号查询
    Private Sub PQueryProductCode(ByVal iFunID As Integer)
        ' Passes the literal 35060 as the operation argument of PChkPower instead of
        ' EnumOprNo.iQuery.
        If objClientData.PChkPower(iFunID, 35060) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim FormProdCodeForm As New ProductCodeQueryForm
                FormProdCodeForm.Name = iFunID
                FormProdCodeForm.iFunctionID = iFunID
                PShowChildForm(FormProdCodeForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub PReplaceInput(ByVal iFuncID As Integer)
        ' Switches the user in place. While UISupportForm.PFindInstance or UIUser.PFindInstance
        ' reports more than zero, it shows 60128 and stops.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            Dim frmInputUser As New UIUser
            If UISupportForm.PFindInstance > 0 Or UIUser.PFindInstance > 0 Then
                objmsg.PMsgIDFromXml(60128)
                Exit Sub
            End If
            ' Writes a daily-book entry with code 2 for the current department and user. It then
            ' clears bFirstEnter and calls the Load handler with Nothing arguments to rebuild the
            ' window.
            objClientData.PWriteDailyBook(2, ClientPara.iDeptID, ClientPara.iUserID)
            bFirstEnter = False
            MDIForm5_Load(Nothing, Nothing)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub

    Private Sub PMemberGradeSystem()
        ' Uses the fixed id 30052 for the right check, the instance check, the Name and
        ' PShowChildForm; no parameter is taken.
        If objClientData.PChkPower(30052, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(30052) = True Then
                Dim frmGrade As New IntegralGradeForm
                frmGrade.Name = 30052
                PShowChildForm(frmGrade, 30052)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '条码打印
    Private Sub PBarCodePrint()
        ' Same fixed-id pattern as PMemberGradeSystem, using 20040.
        If objClientData.PChkPower(20040, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(20040) = True Then
                Dim frmPrint As New BarCodePrintForm
                frmPrint.Name = 20040
                PShowChildForm(frmPrint, 20040)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '会员卡初始化
    Private Sub mnuMemberCardIni(ByVal iFunID As Integer)
        ' Opens MemberCardIniForm after both checks, with no operation id.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim BrowseForm As New MemberCardIniForm
                BrowseForm.Name = iFunID
                BrowseForm.iFunctionID = iFunID
                PShowChildForm(BrowseForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '会员卡录入充值
    Private Sub mnuMemCardInOut(ByVal iFunID As Integer)
        ' Opens MemCardInOut in query mode.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim BrowseForm As New MemCardInOut
                BrowseForm.Name = iFunID
                BrowseForm.iFunctionID = iFunID
                BrowseForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(BrowseForm, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '分配发货 显示
    Private Sub PShowInvoiceRegForm(ByVal iFunID As Integer)
        ' Opens InvoiceRegBillform in query mode; the local variable name is reused from the bank
        ' transfer handler.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim FromBankTransBill As New InvoiceRegBillform
                FromBankTransBill.Name = iFunID
                FromBankTransBill.iFunctionID = iFunID
                FromBankTransBill.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(FromBankTransBill, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

#End Region

#Region "私有函数"


    '删除当前月所有数据
    Private Sub PDeleteNowMonth()
        Dim sDel As String
        Dim StrSel1, StrSel2 As String
        Try
            ' Only the user whose ClientPara.iUserID is 1 may run this; everyone else gets 60621.
            ' The delete runs only after the user confirms 60620.
            If ClientPara.iUserID = 1 Then
                If objmsg.PMsgAskIDFromXmlBybtn2(60620) = True Then
                    ' The filter is the current year with month at or above the current month.
                    ' With iCurMonth 9, bills from months 9 to 12 of iCurYear are removed.
                    StrSel1 = "select JID from TPosBill where year(JBillDate)=" + ClientPara.iCurYear.ToString + "  and  month(JBillDate)>= " + ClientPara.iCurMonth.ToString
                    StrSel2 = " select JBillID from TPosBillHist where year(JBillDate)= " + ClientPara.iCurYear.ToString + " and month(JBillDate)>=" + ClientPara.iCurMonth.ToString
                    ' Grid rows are deleted before their bill rows, in both the live and the
                    ' history tables. The subqueries read bill ids from TPosBill and TPosBillHist,
                    ' so deleting the bills first would leave the grid rows unmatched.
                    sDel = " delete from TPosGrid where JBillID in   ( " + StrSel1 + " )  delete from TPosCollectGrid where JBillID in   ( " + StrSel1 + " )  delete " + _
                            " from TPosBill where year(JBillDate)=  " + ClientPara.iCurYear.ToString + " and  month(JBillDate)>=" + ClientPara.iCurMonth.ToString + " " + _
                             "delete from TPosCollectGridHist where JBillID in  ( " + StrSel2 + " )  delete from TPosGridHist where JBillID in  ( " + StrSel2 + " ) " + _
                             " delete from TPosBillHist where year(JBillDate)=  " + ClientPara.iCurYear.ToString + " and  month(JBillDate)>=" + ClientPara.iCurMonth.ToString
                    ' The whole batch goes to the server in one call. On success message 60023 is
                    ' shown, and any exception shows 60025.
                    objClientData.PRunSelectCmdNoReturn(sDel)
                    objmsg.PMsgIDFromXml(60023)
                End If
            Else
                objmsg.PMsgIDFromXml(60621)
            End If
        Catch ex As Exception
            objmsg.PMsgIDFromXml(60025)
        End Try
    End Sub

    Private Sub PLoadReportDS()
        Dim itmX As ListViewItem
        Dim oTempRs() As DataRow
        Dim oTemprow As DataRow
        Dim iRecordNum As Integer
        ' Type 3 selects the third id array and leaves the filtered ids in iCurrentArray and
        ' sCurrentArray.
        PGetShowDesktopPopedom(3)

        oDeskTopReportDS = New DataSet
        lsvReport.Items.Clear()
        ' When no id passed the right filter, the list is left empty.
        If sCurrentArray Is Nothing Or sCurrentArray = "" Then Exit Sub
        '加载常用功能列表 
        oDeskTopReportDS = objClientData.PSelectByOrderFields("TCustomDesksTop", "convert(varchar,'') as JClassName,JFunctionID,JOrderID", " where JUserID =" & ClientPara.iUserID & "and JCustomType = 3 and JFunctionID in (" & sCurrentArray, ") order by JOrderID")
        lsvReport.Items.Clear()
        If oDeskTopReportDS Is Nothing Then Exit Sub
        If oDeskTopReportDS.Tables(0).Rows.Count = 0 Then Exit Sub
        For Each oTemprow In oDeskTopReportDS.Tables(0).Rows
            ' Each stored function id is looked up in oDS. Rows with no match add nothing to the
            ' list, so the ListView can hold fewer items than the query returned.
            oTempRs = oDS.Tables(0).Select("JID=" & oTemprow("JFunctionID"))
            itmX = New ListViewItem
            If oTempRs.Length > 0 Then
                itmX.Text = oTempRs(0)("JClassName")
                itmX.Tag = oTempRs(0)("JID")
                ' Every report item shows image 17 from the ListView's image list.
                itmX.ImageIndex = 17
                lsvReport.Items.Add(itmX)
            End If
        Next oTemprow

    End Sub

    ''' <summary>
    ''' Rebuilds iCurrentArray with only the ids that PPassByPopedom accepts, and builds
    ''' sCurrentArray from the same ids. For example, with {30100, 31200, 30200} where only 30100
    ''' and 30200 pass, it gives {30100, 30200} and "30100,30200".
    ''' </summary>
    Private Sub PPopedomControl1()
        Dim i As Integer
        Dim iCount As Integer
        Dim tArray() As Integer
        tArray = Nothing
        sCurrentArray = Nothing
        ' iCurrentArray must already be assigned here, since its Length is read.
        For i = 0 To iCurrentArray.Length - 1
            If oPopedomForm.PPassByPopedom(iCurrentArray(i)) Then
                If tArray Is Nothing Then
                    ReDim Preserve tArray(0)
                Else
                    ' Grows the array by one element each time an id passes; Preserve keeps the
                    ' earlier entries.
                    ReDim Preserve tArray(tArray.Length)
                End If

                tArray(tArray.Length - 1) = iCurrentArray(i)
                If sCurrentArray Is Nothing Then
                    ' The first passing id starts the string through implicit Integer-to-String
                    ' conversion, and later ids are appended after a comma.
                    sCurrentArray = iCurrentArray(i)
                Else
                    sCurrentArray = sCurrentArray & "," & iCurrentArray(i)
                End If

            End If
        Next i
        ' When nothing passed, the result is still a one-element array holding 0 rather than
        ' Nothing.
        If tArray Is Nothing Then
            ReDim Preserve tArray(0)
        End If
        iCurrentArray = tArray
    End Sub

    Private Sub PGetShowDesktopPopedom(ByVal iThisCustomType As Integer)
        ' Types 1, 2 and 3 each map to a fixed list of function ids. 31201 appears in both the
        ' first and second lists.
        Dim iArrayXYZB() As Integer = {1301, 1101, 1299, 1404, 1501, 1205 _
            , 1102, 1202, 1104, 1204, 1110, 1210, 1401, 1403, 1407, 1503, 1504, 1505 _
            , 1506, 1601, 20001, 1901, 1311, 1106, 1408 _
             , 31202, 85045, 31204, 30061, 1509, 31201, 61901, 1201, 1302, 1199, 1402, 1310, 1309}
        Dim iArrayJXC() As Integer = {30100, 31200, 30200, 30900, 30700, 30800 _
            , 30710, 30300, 30610, 31201}
        Dim iArrayZYBOBA() As Integer = {61507, 61601, 61506, 61103, 61104 _
            , 61503, 61501, 61821, 61803, 61801, 61902, 61903, 61701, 61702 _
             , 61517, 61519, 61516, 61211, 61208, 61206}

        ' Any other type leaves iCurrentArray as it was before, so the previous filtered result is
        ' filtered again.
        Select Case iThisCustomType
            Case 1
                iCurrentArray = iArrayXYZB
            Case 2
                iCurrentArray = iArrayJXC
            Case 3
                iCurrentArray = iArrayZYBOBA
        End Select
        PPopedomControl1()
    End Sub

#End Region

#Region "Windows 窗体设计器生成的代码 "


    Private Sub bbtnFull_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnFull.ItemClick
        ' The state is read from Bar2 and Bar3. When both are hidden, the normal layout is
        ' restored and the caption switches to the full-screen label. Otherwise the bars and link
        ' panel are hidden and the docks set to auto-hide. dopMsg ends up auto-hidden either way.
        If Bar3.Visible = False And Bar2.Visible = False Then
            dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
            pctInfoAndReport.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible

            dopFunction.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible

            pnlLinkLabel.Visible = True
            bStatus.Visible = True
            Bar3.Visible = True
            Bar2.Visible = True
            bbtnFull.Caption = "全屏"
        Else
            dopFunction.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
            dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
            pctInfoAndReport.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
            bStatus.Visible = False
            Bar3.Visible = False
            Bar2.Visible = False
            pnlLinkLabel.Visible = False
            bbtnFull.Caption = "还原"
        End If
    End Sub


    ''' <summary>
    ''' Delegates to PSetReport.
    ''' </summary>
    Private Sub MeuSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MeuSet.Click
        PSetReport()
    End Sub
#End Region

End Class
