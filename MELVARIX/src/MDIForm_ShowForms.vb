' Opens the main MDI window's child windows and dialogs, each chosen by a numeric function ID.
' Most methods follow one path: objClientData.PChkPower checks query permission for the ID,
' UISupportForm.GetInstance must return True for a key, and then a new form is created. Its Name,
' iFunctionID and iOperationID are set, it is optionally made an MDI child of Me or an owned form,
' and it is shown modelessly or modally. Many methods report a permission denial with message
' 60091, while some return silently. Several bill forms also need a non-negative
' ClientPara.iJStateID, and a bar-item click handler routes captions or item IDs into
' PEventInterface.
Imports ClientShare
Imports ClientShare.ProcClientData
Imports ClientDataManage

Imports SystemShare
Imports SystemShare.MDIExec

Imports BasicEdit
Imports UserManage

Imports DevExpress.XtraBars
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraEditors

Partial Public Class MDIForm
    Inherits SystemShare.ImeForm

    '弹出录入单窗体

    Private Sub POpenOrderForm1(ByVal iFunID As Integer)
        ' The state check runs before the permission check. A negative iJStateID shows 60132 and
        ' returns, so no permission lookup or form creation happens.
        If ClientPara.iJStateID < 0 Then  ' 行业没有发起自动审核的单据
            objmsg.PMsgIDFromXml(60132)
            Return
        End If

        ' The form is created only when both the query permission and GetInstance succeed for the
        ' same iFunID. A denied permission shows 60091, but a False from GetInstance does nothing.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                ' No MdiParent or Name is set, so this bill form opens as a separate top-level
                ' window instead of inside the MDI client area.
                Dim frmorder As BasicEdit.AutoRepairBill
                frmorder = New BasicEdit.AutoRepairBill
                ' Both IDs are assigned before Show, so they are already in place when the form's
                ' Load event runs.
                frmorder.iFunctionID = iFunID
                frmorder.iOperationID = CommonMethod.EnumOprNo.iQuery
                frmorder.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '重新计算积分
    Private Sub PShowReCalPosIntegral(ByVal iFuncID As Integer)
        ' A denied permission returns silently here. Because ShowDialog is modal and blocks the
        ' MDI window until it closes, no GetInstance check is used to stop a second copy.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            Dim mypos As New ReCalPOSBillIntegral
            mypos.iOperationID = CommonMethod.EnumOprNo.iQuery
            mypos.ShowDialog()
        End If
    End Sub

    '会员积分调整处理
    Private Sub PShowMemberIntegral(ByVal iFuncID As Integer)
        ' Silent on denial, unlike most methods in this class. The form opens modelessly as a
        ' top-level window.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim myFrom As MemberIntegralChangeForm
                myFrom = New MemberIntegralChangeForm
                myFrom.iOperationID = CommonMethod.EnumOprNo.iQuery
                myFrom.iFunctionID = iFuncID
                myFrom.Show()
            End If
        End If
    End Sub

    'PDA采集
    Private Sub PShowPDACollect(ByVal iOperID As Integer)
        ' The same ID serves as both the permission and the instance key. A denied permission
        ' shows no message, and the form gets neither a function ID nor an operation ID.
        If objClientData.PChkPower(iOperID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iOperID) Then
                Dim frmColl As BasicEdit.PDACollect = New BasicEdit.PDACollect
                ' AddOwnedForm makes the MDI window the owner, so the collector stays above it and
                ' is minimized and closed together with it.
                Me.AddOwnedForm(frmColl)
                frmColl.Show()
            End If
        End If
    End Sub

    Private Sub PSMFormat(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim mynewForm As New BasicEdit.SMFormat
                ' Name is a String, so VB converts the integer implicitly. For example, 30186
                ' becomes "30186"; the same conversion occurs in every Name assignment below.
                mynewForm.Name = iFunID
                mynewForm.iFunctionID = iFunID
                mynewForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                mynewForm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same permission, instance and property sequence as PSMFormat, applied to the
    ''' electronic-weight form.
    ''' </summary>
    Private Sub PRlEect(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim mynewForm As New BasicEdit.RlElectWeight
                mynewForm.Name = iFunID
                mynewForm.iFunctionID = iFunID
                mynewForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                mynewForm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same pattern again, for SetMemberLevel.
    ''' </summary>
    Private Sub PSetMemberAuto(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim mynewForm As New SetMemberLevel
                mynewForm.Name = iFunID
                mynewForm.iFunctionID = iFunID
                mynewForm.iOperationID = CommonMethod.EnumOprNo.iQuery
                mynewForm.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '货品价格查看 ，做到MDI窗体
    Private Sub PShowGoodsInfo(ByVal iOperID As Integer)
        ' Owned by the MDI window like the PDA collector, and silent on denial.
        If objClientData.PChkPower(iOperID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iOperID) Then
                Dim frmcoll As ClientShare.GoodsInfo = New ClientShare.GoodsInfo
                Me.AddOwnedForm(frmcoll)
                frmcoll.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs no permission or GetInstance check, so each call opens another RepairBill. The
    ''' operation ID comes from the caller, but the function ID is always 1217.
    ''' </summary>
    Private Sub PShowRepairBill(ByVal iOprID As Integer, ByVal iBillType As Integer)
        'iBillType 1,进货 2，销售
        Dim frmColl As BasicEdit.RepairBill = New BasicEdit.RepairBill
        Me.AddOwnedForm(frmColl)

        frmColl.iOperationID = iOprID
        frmColl.iFunctionID = 1217

        ' iType 1 selects the review mode, and iUseTypeID passes the caller's bill type straight
        ' through.
        frmColl.iType = 1 '审核

        frmColl.iUseTypeID = iBillType
        frmColl.Show()
    End Sub

    ''' <summary>
    ''' Opens modally with ShowInTaskbar False, so no extra taskbar button appears while the dialog
    ''' blocks the main window.
    ''' </summary>
    Private Sub PSetIncomeExcelBill(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            Dim myfrmBill As New TInComeExcelBillSet
            myfrmBill.iFunctionID = iFuncID
            myfrmBill.ShowInTaskbar = False
            myfrmBill.ShowDialog()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Opens modally, and only iFunctionID is set, with no operation ID.
    ''' </summary>
    Private Sub PSetExcelBill(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            Dim myfrmbill As New BasicEdit.frmExcelStyle
            myfrmbill.iFunctionID = iFuncID
            myfrmbill.ShowDialog()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Opens modelessly as a top-level window after the instance check, and no operation ID is
    ''' assigned.
    ''' </summary>
    Private Sub PSetExcelReport(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim myfrmbill As New BasicEdit.ExcelReport
                myfrmbill.iFunctionID = iFuncID
                myfrmbill.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Sets bStandard to True before Show, so the browse form starts with that flag already set.
    ''' </summary>
    Private Sub PSetExcelRecord(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim myfrmbill As New BasicEdit.BillBrowseForm
                myfrmbill.iFunctionID = iFuncID
                myfrmbill.bStandard = True
                myfrmbill.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same modal, taskbar-hidden pattern as PSetIncomeExcelBill.
    ''' </summary>
    Private Sub PSetGoodsSuitList(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            Dim myfrmBill As New BasicEdit.frmGoodsSuitList
            myfrmBill.iFunctionID = iFuncID
            myfrmBill.ShowInTaskbar = False
            myfrmBill.ShowDialog()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '重新创建桌面
    Private Sub PShowNewDesk()
        ' The parameter file is read from the application's startup folder, so the result depends
        ' on where the executable runs.
        Dim filename As String = System.Windows.Forms.Application.StartupPath + "\AStationPara.dat"
        Dim i As Integer

        Try
            Dim FileReader As New System.IO.StreamReader(filename)
            ' AccPara(3) declares an upper bound of 3 in VB, so the array holds four lines,
            ' indices 0 to 3.
            Dim AccPara(3) As String
            For i = 0 To AccPara.Length - 1
                ' At end of file ReadLine returns Nothing. A file with only two lines therefore
                ' leaves AccPara(2) and AccPara(3) as Nothing.
                AccPara(i) = FileReader.ReadLine
            Next
            FileReader.Close()

            ' VB string comparison treats Nothing as equal to "", so a missing fourth line skips
            ' the rewrite and the file stays untouched.
            If AccPara(3) <> "" Then
                ' StreamWriter overwrites the whole file with only four lines. For example,
                ' "a","b","c","d" becomes "a","b","c","", and anything after the fourth line is
                ' not written back.
                Dim FileWriter As New System.IO.StreamWriter(filename)
                AccPara(3) = ""
                For i = 0 To AccPara.Length - 1
                    FileWriter.WriteLine(AccPara(i))
                Next
                FileWriter.Close()
            End If
            ' The question is asked whether or not a rewrite happened. bStart is set before Close,
            ' so it already holds True when the closing sequence runs.
            If objmsg.PMsgAskForYesOrNo(60677) = True Then
                bStart = True
                Me.Close()
            End If
        Catch ex As Exception
            ' Any exception in reading, writing or the question dialog ends up here and shows
            ' 60678.
            objmsg.PMsgIDFromXml(60678)
        End Try

    End Sub

    Private Sub PCodeReplaceBrowse(ByVal iFuncID As Integer)
        ' Passes the ID straight to POpenBillBrowseForm without any checks of its own.
        POpenBillBrowseForm(iFuncID)
    End Sub

    Private Sub PCodeReplace(ByVal iFuncID As Integer)
        Dim frmCodeRep As New CodeReplaceForm

        ' The CodeReplaceForm that is actually configured and shown is the one assigned inside
        ' this block.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                frmCodeRep = New CodeReplaceForm
                frmCodeRep.Name = iFuncID
                frmCodeRep.iOperationID = CommonMethod.EnumOprNo.iQuery
                frmCodeRep.iFunctionID = iFuncID
                ' MdiParent = Me makes this form an MDI child, shown inside the main window's
                ' client area, unlike the top-level forms above.
                frmCodeRep.MdiParent = Me
                frmCodeRep.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '部门，单位，单位类别，一级类别，二级类别，一般品质，等基本资料的维护窗体
    Private Sub PBasicSort(ByVal iFunID As Integer)
        ' Standard MDI-child pattern for the basic data form, which gets no operation ID.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim frmTest As New BasicEdit.BasicSortForm
                frmTest.Name = iFunID
                frmTest.MdiParent = Me
                frmTest.iFunctionID = iFunID
                frmTest.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Same steps as PBasicSort, using the unqualified BasicSortForm name.
    ''' </summary>
    Private Sub PBasicSortForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim myform As New BasicSortForm
                myform.Name = iFunID
                myform.MdiParent = Me
                myform.iFunctionID = iFunID
                myform.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Sets both IDs and makes the settlement form an MDI child.
    ''' </summary>
    Private Sub PSettlement(ByVal ifuncid As Integer)
        If objClientData.PChkPower(ifuncid, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(ifuncid) Then
                Dim frmSettle As New SettlementForm

                frmSettle.Name = ifuncid
                frmSettle.iOperationID = CommonMethod.EnumOprNo.iQuery
                frmSettle.iFunctionID = ifuncid
                frmSettle.MdiParent = Me
                frmSettle.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub PBackUpDataBaseByOnLine()
        ' Only user ID 1 may run an online backup; every other user gets 60658 and the method
        ' exits.
        If ClientPara.iUserID <> 1 Then
            objmsg.PMsgIDFromXml(60658) '只有系统管理员才能使用该功能
            Exit Sub
        End If

        ' Answering No leaves the database untouched. Answering Yes hands the backup to
        ' objClientData, with no exception handling here.
        If objmsg.PMsgAskForYesOrNo(60659) = True Then '进行在线备份，后台数据备份路径务必选择有效路径，以免备份失败，请确定是否进行备份？
            objClientData.PBackUpDataBaseByOnLine()
        End If
    End Sub

    Private Sub PCustomFieldsName()
        ' The permission check, the instance key and Name all use the literal 30186, while
        ' iFunctionID comes from EnumFunNo.iCustomField. Any change to one value has to be kept in
        ' step with the others.
        If objClientData.PChkPower(30186, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(30186) Then
                Dim mytest As New BasicEdit.CustomFieldsName

                mytest.Name = 30186
                mytest.iOperationID = CommonMethod.EnumOprNo.iQuery
                mytest.iFunctionID = CommonMethod.EnumFunNo.iCustomField
                mytest.MdiParent = Me
                mytest.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Standard MDI-child pattern for member card replacement, with both IDs set.
    ''' </summary>
    Private Sub PMemberCardReplace(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim frmCodeRep As New MemberCardReplace

                frmCodeRep.Name = iFuncID
                frmCodeRep.iOperationID = CommonMethod.EnumOprNo.iQuery
                frmCodeRep.iFunctionID = iFuncID
                frmCodeRep.MdiParent = Me
                frmCodeRep.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Standard MDI-child pattern for settlement bills.
    ''' </summary>
    Private Sub PShowSettlementBill(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim frmbill As New BasicEdit.SettleBill
                frmbill.Name = iFuncID
                frmbill.iOperationID = CommonMethod.EnumOprNo.iQuery
                frmbill.iFunctionID = iFuncID
                frmbill.MdiParent = Me
                frmbill.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Only Name and the operation ID are set; iFunctionID is left as the form's own default.
    ''' </summary>
    Private Sub PShowMarketRecordForm(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim myform As New BasicEdit.MarketRecord
                myform.Name = iFuncID
                myform.iOperationID = CommonMethod.EnumOprNo.iQuery
                myform.MdiParent = Me
                myform.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Same as the market record form: no iFunctionID is assigned.
    ''' </summary>
    Private Sub PShowVerifyBillForm(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim myform As New BasicEdit.VerifyBillForm
                myform.Name = iFuncID
                myform.iOperationID = CommonMethod.EnumOprNo.iQuery
                myform.MdiParent = Me
                myform.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Same as the two methods above, with no iFunctionID assigned.
    ''' </summary>
    Private Sub PShowClrShiftForm(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim myform As New BasicEdit.ClrShiftForm
                myform.Name = iFuncID
                myform.iOperationID = CommonMethod.EnumOprNo.iQuery
                myform.MdiParent = Me
                myform.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' The three captions map to the fixed IDs 80057, 80058 and 80059. Any other item passes the
    ''' pressed link's ItemId instead.
    ''' </summary>
    Private Sub oBtnItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Dim stmp As String = e.Item.Caption

        If stmp = "部门资料" Then
            Me.PEventInterface(80057)
        ElseIf stmp = "直拨采购单" Then
            Me.PEventInterface(80058)
        ElseIf stmp = "直拨销售单" Then
            Me.PEventInterface(80059)
        Else
            ' DirectCast needs sender to be a BarManager, or it throws InvalidCastException.
            ' PressedLink must also be set at the moment of the click.
            Me.PEventInterface(DirectCast(sender, BarManager).PressedLink.ItemId)
        End If
    End Sub

    '弹出用户权限管理窗体
    Public Sub PUserMana(ByVal iFuncID As Integer)
        ' The iFuncID argument is ignored. Permission, instance key, Name and function ID all use
        ' 80105, and the instance check goes through UIUser rather than UISupportForm.
        If objClientData.PChkPower(80105, CommonMethod.EnumOprNo.iQuery) Then
            If UIUser.GetInstance(80105) Then
                Dim frmTest = New UserManageForm
                frmTest.Name = 80105
                frmTest.iFunctionID = 80105
                frmTest.MdiParent = Me
                frmTest.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '弹出单据浏览窗体
    Private Sub PUseChkBillBrowseForm(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            ' iFuncID & 99 concatenates digits, so 1203 becomes "120399" and then 120399, which
            ' keeps the browse form's key separate from an edit form keyed 1203. Large IDs
            ' overflow CInt; for example, 30000000 gives 3000000099 and throws OverflowException.
            If UISupportForm.GetInstance(CInt(iFuncID & 99)) Then
                Dim myf As New BasicEdit.ChkBillBrowseForm
                myf.Name = CInt(iFuncID & 99)
                myf.MdiParent = Me
                ' The form's function ID stays the original iFuncID, not the suffixed key.
                myf.iFunctionID = iFuncID
                myf.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub POpenInOneForm(ByVal iFunID As Integer)
        ' Same iJStateID precondition as POpenOrderForm1, checked before the permission check.
        If ClientPara.iJStateID < 0 Then  ' 行业没有发起自动审核的单据
            objmsg.PMsgIDFromXml(60132)
            Return
        End If

        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim frmorder As BasicEdit.InOneAccBillForm
                frmorder = New BasicEdit.InOneAccBillForm
                frmorder.Name = iFunID
                frmorder.MdiParent = Me
                frmorder.iOperationID = CommonMethod.EnumOprNo.iQuery
                frmorder.iFunctionID = iFunID
                frmorder.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub


    ''' <summary>
    ''' Only the instance check with the 99-suffixed key guards this window; no permission is
    ''' checked.
    ''' </summary>
    Private Sub POpenPurchPlanBrowFrom(ByVal iFuncID As Integer)
        '判断窗体是否已经打开
        If UISupportForm.GetInstance(CInt(iFuncID & 99)) Then
            '采购需求计划浏览窗体
            Dim oBrowForm As New ClientShare.PurchSalePlanBrowseForm
            oBrowForm.Name = CInt(iFuncID & 99)
            '采购需求计划录入窗体
            Dim oEditForm As New BasicEdit.PurchSalePlanForm
            '两个窗体相互关联
            oBrowForm.oPurchSalePlanEditForm = oEditForm
            ' The two forms reference each other before Show. Only the browse form is shown here,
            ' and the edit form is created without being displayed.
            oEditForm.oPurchSalePlanBrowForm = oBrowForm

            oBrowForm.MdiParent = Me
            oBrowForm.iFunctionID = iFuncID
            oBrowForm.Show()

        End If

    End Sub

    Private Sub POpenInputInventTableForm(ByVal iFunID As Integer)
        ' Same iJStateID precondition, shown as message 60132 before the permission check.
        If ClientPara.iJStateID < 0 Then  ' 行业没有发起自动审核的单据
            objmsg.PMsgIDFromXml(60132)
            Return
        End If

        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim frmorder As BasicEdit.InputInventQtyForm
                frmorder = New BasicEdit.InputInventQtyForm
                frmorder.Name = iFunID
                frmorder.MdiParent = Me
                frmorder.iOperationID = CommonMethod.EnumOprNo.iQuery
                frmorder.iFunctionID = iFunID
                frmorder.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub POpenSaveCardPutOutForm(ByVal iFuncID As Integer)

        '判断窗体是否已经打开
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                '卡业务办理
                Dim myform As New BasicEdit.SaveCardPutOutForm
                myform.Name = iFuncID
                myform.MdiParent = Me
                myform.iFunctionID = iFuncID
                myform.Show()

            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub

    Private Sub POpenQuotationBill(ByVal iFunID As Integer)
        ' Same iJStateID precondition as the other bill forms.
        If ClientPara.iJStateID < 0 Then  ' 行业没有发起自动审核的单据
            objmsg.PMsgIDFromXml(60132)
            Return
        End If

        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim frmorder As BasicEdit.QuotationBillForm
                frmorder = New BasicEdit.QuotationBillForm
                frmorder.Name = iFunID
                frmorder.MdiParent = Me
                frmorder.iFunctionID = iFunID
                ' The operation ID is set after iFunctionID here; both are assigned before Show.
                frmorder.iOperationID = CommonMethod.EnumOprNo.iQuery
                frmorder.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub

    Private Sub PImageDeSign()
        ' Runs without any permission check. The form is disposed right after ShowDialog returns,
        ' because closing a modal form does not dispose it.
        Dim frmImage As New BasicEdit.SoftWareImageForm
        frmImage.ShowDialog()
        frmImage.Dispose()
    End Sub

    ''' <summary>
    ''' Standard MDI-child pattern for sending short messages.
    ''' </summary>
    Private Sub PSendSMMessage(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim frmSM As New BasicEdit.SMSend
                frmSM.Name = iFuncID
                frmSM.MdiParent = Me
                frmSM.iOperationID = CommonMethod.EnumOprNo.iQuery
                frmSM.iFunctionID = iFuncID
                frmSM.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Standard MDI-child pattern for the message account form.
    ''' </summary>
    Private Sub PMessageAccount(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim frmSM As New BasicEdit.SMAccount
                frmSM.Name = iFuncID
                frmSM.MdiParent = Me
                frmSM.iOperationID = CommonMethod.EnumOprNo.iQuery
                frmSM.iFunctionID = iFuncID
                frmSM.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Identical steps to PBasicSort.
    ''' </summary>
    Private Sub POpenBasicForm(ByVal iFunID As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            If UISupportForm.GetInstance(iFunID) Then
                Dim myform As New BasicEdit.BasicSortForm
                myform.Name = iFunID
                myform.MdiParent = Me
                myform.iFunctionID = iFunID
                myform.Show()
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub POpenBasicFormByDept(ByVal iFunID As Integer, ByVal myChooseType As Integer)
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) Then
            ' Permission is checked against iFunID only, even though type 2 opens under iFunID +
            ' 1. Any value other than 1 or 2 passes the check and then does nothing, with no
            ' message.
            If myChooseType = 1 Then
                '部门类别
                If UISupportForm.GetInstance(iFunID) Then
                    Dim myform As New BasicEdit.BasicSortForm
                    myform.Name = iFunID
                    myform.MdiParent = Me
                    myform.iFunctionID = iFunID
                    myform.iChooseType = myChooseType
                    myform.Show()
                End If
            ElseIf myChooseType = 2 Then
                '部门资料
                If UISupportForm.GetInstance(iFunID + 1) Then
                    Dim myform As New BasicEdit.BasicSortForm
                    myform.Name = iFunID + 1
                    myform.MdiParent = Me
                    myform.iFunctionID = iFunID + 1
                    myform.iChooseType = myChooseType
                    myform.Show()
                End If
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub


End Class
