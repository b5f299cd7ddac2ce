' Holds the main MDI form's menu handlers and its built-in message panel. Most handlers take a
' function id and call objClientData.PChkPower with it. They then either build a child form and
' pass it to PShowChildForm, guarded by UISupportForm.GetInstance, or run one objClientData
' operation directly; a refused check shows message 60091. The message panel works in a set order:
' PLoadByInform builds oUpInfoDS and oUserDS, the cmbJUserID handlers resolve the recipient into
' iUserID and sUserID, and PUpMsgTxt (run by the send button or Ctrl+S) fills oUpInfoDS from those
' fields and saves it. The file also handles shift change, which reloads the whole form, and an
' admin-only batch delete of the current period's bills.
Imports SystemShare
Imports UserManage
Imports ClientShare
Imports BasicEdit


Partial Public Class MDIForm4
    Inherits SystemShare.ImeForm

    '进入设置通知公告
    Private Sub PSetInformTxt(ByVal iFuncID As Integer)
        ' The child form is built only when both gates pass: PChkPower for query rights on this
        ' function id, then GetInstance for the same id. The form's Name is set to the id as text,
        ' and PShowChildForm receives that id too.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim InformSet As New SetInformBasicForm
                InformSet.Name = CType(iFuncID, String)
                InformSet.iFunctionID = iFuncID
                InformSet.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(InformSet, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub


    '关闭收银服务器
    Private Sub PCloseServer(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            ' No form is involved here, so only the permission check stands before the
            ' PCloseRalraRix call.
            objClientData.PCloseRalraRix()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '数据备份
    Private Sub PBackup(ByVal iFuncID As Integer)
    End Sub


    '客户资料模拟发送邮件
    Private Sub PSendMail(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            ' The dialog comes from getMyInstance rather than New and is shown modally, so there
            ' is no GetInstance check here.
            Dim objFrm As BasicEdit.SendMailForm
            objFrm = BasicEdit.SendMailForm.getMyInstance
            objFrm.ShowDialog()
        Else
            objmsg.PMsgIDFromXml(60091) '通过安全设置指定范围授权编辑
        End If
    End Sub


    '销售提成与提点方案设置
    Private Sub PPerSalePerPresent(ByVal iFuncID As Integer)

        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim objFrm As New BasicEdit.PerSalePerPresentForm
                objFrm.Name = CType(iFuncID, String)
                objFrm.iFunctionID = iFuncID '销售提成与提点方案设置
                objFrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(objFrm, iFuncID)

            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub


    '银行往来单据
    Private Sub PBankTransBill(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim objFrm As New BasicEdit.BankTransBillForm

                objFrm.Name = CType(iFuncID, String)
                objFrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                objFrm.iFunctionID = iFuncID '银行往来单据
                PShowChildForm(objFrm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Opens without a PChkPower call, so only GetInstance gates it. iFunctionID is fixed at 1506
    ''' whatever iFuncID is passed, while Name and PShowChildForm still use iFuncID.
    ''' </summary>
    Private Sub PBankTransBillBrow(ByVal iFuncID As Integer)

        If UISupportForm.GetInstance(iFuncID) = True Then
            Dim objFrm As New BasicEdit.BankTransBillBrowseForm

            objFrm.Name = CType(iFuncID, String)
            objFrm.iFunctionID = 1506 '银行往来单据浏览
            PShowChildForm(objFrm, iFuncID)
        End If

    End Sub

    '部门调拨单
    Private Sub PDeptAllotOrder(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            ' The instance check and the form Name use the fixed id 30070. PChkPower, iFunctionID
            ' and PShowChildForm use iFuncID, so a caller passing another id is checked against
            ' that id but keyed under 30070.
            If UISupportForm.GetInstance(30070) = True Then
                Dim objFrm As New BasicEdit.DeptAllotOrderForm

                objFrm.Name = CType(30070, String)
                objFrm.iFunctionID = iFuncID
                objFrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(objFrm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    Private Sub PPurcherPeriod(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim objFrm As New BasicEdit.SupPurcherPeriodForm
                objFrm.Name = CType(iFuncID, String)
                objFrm.iFunctionID = iFuncID
                objFrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(objFrm, iFuncID)

            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub PAllotPara(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                ' AutoAllotParaForm is used without a namespace prefix, unlike the other forms,
                ' and follows the same permission and instance gates.
                Dim objFrm As New AutoAllotParaForm
                objFrm.Name = CType(iFuncID, String)
                objFrm.iFunctionID = iFuncID
                objFrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(objFrm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '自动生成要货单,
    Private Sub PAutoRepairGoods(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            ' These three auto-build handlers run one objClientData call each after the permission
            ' check, with no form or confirmation in between.
            objClientData.PAutobuildRepairBill()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '自动生成部门调拨单
    Private Sub PAutoAllotGoods(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            objClientData.PAutobuildAllotBill()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    '自动生成进货单
    Private Sub PAutoBuildOrdGoods(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            objClientData.PAutoBuildPurchOrderBill()
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub mnuCheckProdCode(ByVal iFuncID As Integer)
        '校验物品编码
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            ' A new modal dialog is built on every call with no GetInstance check, so nothing here
            ' limits it to one copy.
            Dim objFrm As New BasicEdit.CheckProdCodeForm
            objFrm.ShowDialog()
        Else
            objmsg.PMsgIDFromXml(60091) '通过安全设置指定范围授权编辑
        End If

    End Sub

    '新设置储值
    '注意对于手工保存期初余额写回去标识
    Private Sub mnuSaveCardIni(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                ' Unlike most forms here, iOperationID is not set, so the form keeps whatever
                ' default it has.
                Dim objCard As New BasicEdit.SaveCardIniForm
                objCard.Name = CType(iFuncID, String)
                objCard.iFunctionID = iFuncID
                PShowChildForm(objCard, iFuncID)

            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '选择储值卡
    Private Sub mnuSaveCardFillValue(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim objFrm As New BasicEdit.FillSaveCardValueForm
                objFrm.Name = CType(iFuncID, String)
                objFrm.iFunctionID = iFuncID
                objFrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(objFrm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '预警信息
    Private Sub mnuWarningInform(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim objFrm As New BasicEdit.WarningInform
                objFrm.Name = CType(iFuncID, String)
                ' bMemSys is set to True before the form is shown, so the warning form starts with
                ' that flag on.
                objFrm.bMemSys = True
                objFrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                objFrm.iFunctionID = iFuncID
                PShowChildForm(objFrm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '按分类设置折扣
    Private Sub mnuGoodsSortDisc(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim objFrm As New BasicEdit.GoodsClassDiscForm
                objFrm.Name = CType(iFuncID, String)
                objFrm.iFunctionID = iFuncID
                PShowChildForm(objFrm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '密码更改
    Private Sub PReplacePassWord(ByVal iFuncID As Integer)

        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            ' UIUser.GetInstance is used here instead of UISupportForm, so this dialog counts
            ' toward UIUser.PFindInstance, which shift change checks. iRecJID is set to the
            ' logged-in user's id, and the form is shown modally instead of through
            ' PShowChildForm.
            If UIUser.GetInstance(iFuncID) = True Then
                Dim objCUser As New UserManage.UserCreateForm
                objCUser.Name = CType(iFuncID, String)
                objCUser.iFunctionID = iFuncID
                objCUser.iRecJID = ClientPara.iUserID    '用户编号
                objCUser.ShowDialog()
            End If
        Else
            objmsg.PMsgIDFromXml(60091) '通过安全设置指定范围授权编辑
        End If
    End Sub

    '软件信息
    Private Sub PAboutSoft()
        ' Opens without any permission check, as a modal dialog hidden from the taskbar, with
        ' iSeleID 0.
        Dim objAbout As New AboutSoftWare
        objAbout.ShowInTaskbar = False
        objAbout.iSeleID = 0
        objAbout.ShowDialog()
    End Sub
    '消息流程


    Public Sub PMsgInfrom()

        ' Takes the message form from getMyInstance and stores it in oMsgExchangeForm. Input, send
        ' button and recipient combo are enabled only when ClientPara.iSendInformID is nonzero; at
        ' 0 the form can display messages but not send them.
        oMsgExchangeForm = ClientShare.MsgExchangeForm.getMyInstance
        Dim x, y As Integer

        If ClientPara.iSendInformID = 0 Then
            oMsgExchangeForm.rtxInput.Enabled = False
            oMsgExchangeForm.btnPSend.Enabled = False
            oMsgExchangeForm.cmbJUserID.Enabled = False
        Else
            oMsgExchangeForm.rtxInput.Enabled = True
            oMsgExchangeForm.btnPSend.Enabled = True
            oMsgExchangeForm.cmbJUserID.Enabled = True

        End If

        ' PLoad runs after the enabled states are set, so it loads into controls that are already
        ' locked or unlocked.
        oMsgExchangeForm.PLoad()
        x = Screen.PrimaryScreen.Bounds.Width
        y = Screen.PrimaryScreen.Bounds.Height

        If x > 800 And y > 600 Then
        Else
        End If

        '只加载一次
        If iAddMsgPnl < 1 Then
            oMsgExchangeForm.rtxDisplay.Clear()
            iAddMsgPnl = iAddMsgPnl + 1
        Else
        End If

    End Sub

    '查询物品信息
    Private Sub PQueryProductCode(ByVal iFuncID As Integer)
        ' Permission is checked with operation code 35060 rather than EnumOprNo.iQuery, so this
        ' function needs that specific right.
        If objClientData.PChkPower(iFuncID, 35060) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then

                Dim objFrm As New BasicEdit.ProductCodeQueryForm
                objFrm.Name = CType(iFuncID, String)
                objFrm.iFunctionID = iFuncID '物品信息查询
                PShowChildForm(objFrm, iFuncID)

            End If
        Else
            objmsg.PMsgIDFromXml(60091) '通过安全设置指定范围授权编辑
        End If
    End Sub

    '换班
    Private Sub PReplaceInput(ByVal iFuncID As Integer)

        Dim oBoxItem As Control

        ' Shift change needs three steps in order: pass the permission check, find no open
        ' UISupportForm or UIUser instances, then detach the label handlers. Only after that is
        ' the journal entry written and the form reloaded.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            Dim oUser As New UIUser

            ' Label click handlers are detached only after the open-form check passes, so they
            ' stay attached when the shift change is refused.
            '检测是否有窗体实例化了
            If UISupportForm.PFindInstance > 0 Or UIUser.PFindInstance > 0 Then
                objmsg.PMsgIDFromXml(60128)  '还有相关窗体未关闭，不能换班！
                Exit Sub
            End If
            For Each oBoxItem In oStartLsvForm.pnlMemFacture.Controls
                ' Only controls in pnlMemFacture whose names start with "lbl" lose their lbl_Click
                ' handler. The reload that follows can then attach them again without a second
                ' handler on the same label.
                If Mid(oBoxItem.Name, 1, 3) = "lbl" Then
                    RemoveHandler oBoxItem.Click, AddressOf lbl_Click
                End If
            Next

            '记日记帐
            objClientData.PWriteDailyBook(ClientDataManage.EnumDailyAction.ReplaceUser, ClientPara.iDeptID, ClientPara.iUserID) '换班

            ' bFirstEnter is cleared before MDIForm4_Load runs with no sender or event args, so
            ' the load treats this as a repeat entry and not a first login.
            bFirstEnter = False '是否首次登陆系统
            MDIForm4_Load(Nothing, Nothing)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '会员等级制度设置
    Private Sub PMemberGradeSystem()

        ' Function id 30052 is fixed for the permission check, the instance check, the Name and
        ' PShowChildForm, and iFunctionID is never set on the form.
        If objClientData.PChkPower(30052, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(30052) = True Then

                Dim objFrm As New BasicEdit.IntegralGradeForm
                objFrm.Name = CType(30052, String)
                PShowChildForm(objFrm, 30052)

            End If
        Else
            objmsg.PMsgIDFromXml(60091) '通过安全设置指定范围授权编辑
        End If

    End Sub

    Private Sub PBarCodePrint()
        '条码打印工具
        If objClientData.PChkPower(20040, CommonMethod.EnumOprNo.iQuery) = True Then

            If UISupportForm.GetInstance(20040) = True Then

                Dim objFrm As New BasicEdit.BarCodePrintForm
                objFrm.Name = CType(20040, String)
                PShowChildForm(objFrm, 20040)
            End If
        Else
            objmsg.PMsgIDFromXml(60091) '通过安全设置指定范围授权编辑
        End If

    End Sub

    '会员卡管理
    Private Sub mnuMemberCardIni(ByVal iFuncID As Integer)

        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim objCard As New BasicEdit.MemberCardIniForm
                objCard.Name = CType(iFuncID, String)
                objCard.iFunctionID = iFuncID '会员卡管理
                PShowChildForm(objCard, iFuncID)

            End If
        Else
            objmsg.PMsgIDFromXml(60091) '通过安全设置指定范围授权编辑
        End If
    End Sub

    Private Sub mnuMemCardInOut(ByVal iFuncID As Integer)
        '会员卡出入库
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                ' Sets both iFunctionID and iOperationID before showing, like the bill forms, so
                ' the form opens in query mode.
                Dim objFrm As New BasicEdit.MemCardInOut
                objFrm.Name = CType(iFuncID, String)
                objFrm.iFunctionID = iFuncID
                objFrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(objFrm, iFuncID)

            End If
        Else
            objmsg.PMsgIDFromXml(60091) '通过安全设置指定范围授权编辑
        End If
    End Sub

    '发票归集单
    Private Sub PShowInvoiceRegForm(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFuncID) = True Then
                Dim objFrm As New BasicEdit.InvoiceRegBillform
                objFrm.Name = CType(iFuncID, String)
                objFrm.iFunctionID = iFuncID
                objFrm.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(objFrm, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    '删除当月以后的数据
    Private Sub PDeleteNowMonth()
        Dim strSql, strSql1, strSql2 As String

        Try

            ' Only the user whose id is 1 may run the delete, and only after confirming message
            ' 60620; every other user gets message 60621.
            If ClientPara.iUserID = 1 Then
                If objmsg.PMsgAskIDFromXmlBybtn2(60620) = True Then

                    ' Selects the bill ids for iCurYear whose month is iCurMonth or later. With
                    ' iCurMonth 5, months 5 to 12 match, and bills from another year never match
                    ' because the year must equal iCurYear.
                    strSql = "select JID from TPosBill where year(JBillDate)=" & ClientPara.iCurYear & "  and  " & _
                             "month(JBillDate)>= " & ClientPara.iCurMonth   '当月数据
                    ' The history subquery matches the current month and later, like the history
                    ' bill delete at the end of the batch.
                    strSql1 = " select JBillID from TPosBillHist where year(JBillDate)= " & ClientPara.iCurYear & _
                             " and month(JBillDate)>=" & ClientPara.iCurMonth
                    ' The six deletes run as one batch, and the order matters. Grid and
                    ' collect-grid rows are removed through a subquery on the bill table, so they
                    ' must go before the bill rows that subquery reads; the history tables follow
                    ' the same child-then-header order.
                    strSql2 = " delete from TPosGrid where JBillID in   ( " & strSql & " ) " & _
                                " delete from TPosCollectGrid where JBillID in   ( " & strSql & " ) " & _
                                " delete  from TPosBill where year(JBillDate)=  " & ClientPara.iCurYear & " and  month(JBillDate)>=" & ClientPara.iCurMonth & _
                                " delete from TPosCollectGridHist where JBillID in  ( " & strSql1 & " ) " & _
                                " delete from TPosGridHist where JBillID in  ( " & strSql1 & " ) " & _
                                " delete from TPosBillHist where year(JBillDate)=  " & ClientPara.iCurYear & " and  month(JBillDate)>=" & ClientPara.iCurMonth
                    ' The batch goes out in one PRunSelectCmdNoReturn call. Any exception from
                    ' building or running it is caught below and shown as message 60025, and
                    ' success shows 60023.
                    objClientData.PRunSelectCmdNoReturn(strSql2) '执行更新
                    objmsg.PMsgIDFromXml(60023)

                End If
            Else
                objmsg.PMsgIDFromXml(60621) '当月及以后的数据不能删除
            End If
        Catch oException As Exception
            objmsg.PMsgIDFromXml(60025) '数据删除不成功
        End Try

    End Sub

#Region "ToolBar"

    Private Sub bbtnFull_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnFull.ItemClick
        ' Works as a toggle driven by Bar2 and Bar3. When both bars are hidden, the function dock
        ' is shown and the bars, status bar and link panel come back; otherwise all of them are
        ' hidden. The bill, message and info docks are set to auto-hide in both branches.
        If Bar3.Visible = False And Bar2.Visible = False Then
            dopfunction.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
            dopBill.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
            dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
            dopInfo.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
            pnlLinkLabel.Visible = True
            bStatus.Visible = True
            Bar3.Visible = True
            Bar2.Visible = True
            ' The caption is switched in each branch so the button always names what the next
            ' click will do.
            bbtnFull.Caption = "全屏"
        Else
            dopfunction.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
            dopBill.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
            dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
            dopInfo.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
            bStatus.Visible = False
            Bar3.Visible = False
            Bar2.Visible = False
            pnlLinkLabel.Visible = False
            bbtnFull.Caption = "还原"
        End If
    End Sub

#End Region

#Region "ToolBar"

    '选择登陆员工
    Private Sub cmbJUserID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbJUserID.SelectedIndexChanged
        Dim oRow() As DataRow
        ' sTmp keeps the last text handled, so the body runs only when the text really changes.
        ' Without it, writing cmbJUserID.Text below could run the lookup again on the same name.
        If sTmp <> cmbJUserID.Text.Trim Then
            sTmp = cmbJUserID.Text.Trim
            sUserID = Nothing
            ' Matches the typed text against either user code or user name, doubling single quotes
            ' so a name such as O'Neil stays a valid filter literal.
            oRow = oUserDS.Tables(0).Select("JUserCode = '" & Replace(Trim(cmbJUserID.Text), "'", "''") + "'" + " " + "or JUserName = '" & Replace(Trim(cmbJUserID.Text), "'", "''") + "'")
            If oRow Is Nothing Then

                iUserID = oUserDS.Tables(0).Rows(0)("JID")
                cmbJUserID.Text = oUserDS.Tables(0).Rows(0)("JUserName")
            Else
                If oRow.Length > 0 Then
                    iUserID = oRow(0).Item("JID")
                    cmbJUserID.Text = oRow(0).Item("JUserName")
                    ' Id 900 opens the group-send picker, and the chosen ids are kept in sUserID
                    ' for PUpMsgTxt. If the picker returns Nothing, the recipient falls back to
                    ' the first user row, as it does when nothing matches.
                    If iUserID = 900 Then
                        oFrmGroupSend = New ClientShare.frmGroupSend
                        oFrmGroupSend.ShowDialog()
                        sUserID = oFrmGroupSend.UserID
                        oFrmGroupSend.Dispose()
                        If sUserID Is Nothing Then

                            iUserID = oUserDS.Tables(0).Rows(0)("JID")
                            cmbJUserID.Text = oUserDS.Tables(0).Rows(0)("JUserName")
                        End If
                    End If
                Else

                    ' When no user matches the text, the first row of oUserDS becomes the
                    ' recipient. This assumes oUserDS has at least one row.
                    iUserID = oUserDS.Tables(0).Rows(0)("JID")
                    cmbJUserID.Text = oUserDS.Tables(0).Rows(0)("JUserName")
                End If
            End If
        End If

    End Sub
    Private Sub cmbJUserID_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbJUserID.Leave

        ' Runs the same lookup when the combo loses focus, so text typed without picking from the
        ' list is still resolved to a user.
        cmbJUserID_SelectedIndexChanged(sender, e)

    End Sub
#End Region


    Public Sub btnPSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPSend.Click
        PUpMsgTxt()
    End Sub

    '构建信息内容的数据集
    Private Sub PBiuldDS()
        ' oUpInfoDS receives the message dataset from PBiuldDS, and PUpMsgTxt clears and refills
        ' it on each send.
        oUpInfoDS = objSystemLogic.PBiuldInformTextDS
    End Sub

    '取得所有用户信息
    Private Sub PGetUserDSData()
        Dim oListRow() As DataRow, i As Integer
        Dim oListTmpRow As DataRow
        ' Every in-use user except the logged-in one is copied. Clone gives oUserDS the same
        ' schema with no rows, and Merge adds the filtered rows, so ClientPara.oAllInUseUserDS
        ' itself is not changed.
        oListRow = ClientPara.oAllInUseUserDS.Tables(0).Select("JID <> " & ClientPara.iUserID)
        oUserDS = ClientPara.oAllInUseUserDS.Clone
        oUserDS.Merge(oListRow)
        cmbJUserID.DataSource = oUserDS.Tables(0)
        cmbJUserID.DisplayMember = "JUserName"
    End Sub

    '发送消息
    Private Sub PDisplayRecMsg(ByVal bChangeUser As Boolean)
        ' Appends whatever sText currently holds; bChangeUser is not read here.
        rtxDisplay.AppendText(sText)

        '聚焦 
        rtxDisplay.Focus()
        rtxInput.Focus()

    End Sub

    '加载信息
    Private Sub PLoadByInform()

        rtxDisplay.Clear()

        ' The user list is read from TUser only when it has not been loaded yet, and later calls
        ' reuse ClientPara.oAllInUseUserDS.
        If ClientPara.oAllInUseUserDS Is Nothing Then
            ClientPara.oAllInUseUserDS = objClientData.PSelect("TUser", " Where JNoUse =0")
        End If
        If ClientPara.iSendInformID = 0 Then
            rtxInput.Enabled = False
            btnPSend.Enabled = False
            cmbJUserID.Enabled = False

        Else
            rtxInput.Enabled = True
            btnPSend.Enabled = True
            cmbJUserID.Enabled = True

        End If
        ' The order is needed: the message dataset and the filtered user list must both exist
        ' before messages are fetched or PUpMsgTxt can send.
        PBiuldDS()
        PGetUserDSData()
        PPGetMsg()

    End Sub


    '回车更新
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Every key except a sent Ctrl+S goes to the base handling, so Enter still reaches the
        ' focused box as a newline.
        Select Case keyData
            'CASE enter,改变成发送键+CTRL可正常
            Case Keys.Enter
                'ENTER时自动换行
            Case Keys.Control Or Keys.S
                ' Ctrl+S sends only when ClientPara.iSendInformID is nonzero. At 0 the Exit Select
                ' passes the key on to the base class, like any other key.
                If ClientPara.iSendInformID = 0 Then
                    Exit Select
                Else
                    ' The send handler is invoked by name through PInvokeMethod. Returning True
                    ' marks the key as handled so the base class does not process it again.
                    PInvokeMethod(Me, "btnPSend_Click")
                    Return True
                End If
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function


#Region "消息通讯事件"

    '发送消息
    Private Sub PUpMsgTxt()

        Dim oRowTmp As DataRow
        Dim oRowNew As DataRow
        Dim sID As String
        Dim i As Integer

        ' Blank or whitespace-only input is ignored before anything is built. Nothing is sent
        ' either when oUpInfoDS was never built.
        If Trim(rtxInput.Text) = "" Then Exit Sub

        If Not oUpInfoDS Is Nothing Then
            If oUpInfoDS.Tables(0).Rows.Count > 0 Then
                oUpInfoDS.Clear()
            End If
            ' Recipient id 10000 means everyone. One row is added for each user in oUserDS except
            ' ids 10000 and 900, and the sender is already absent because PGetUserDSData filtered
            ' them out. With users 5, 7, 900 and 10000 in oUserDS, two rows are built, for 5 and
            ' 7.
            If iUserID = 10000 Then
                For Each oRowTmp In oUserDS.Tables(0).Rows
                    '把自己清除掉
                    If Not oRowTmp("JID") = 10000 And Not oRowTmp("JID") = 900 Then
                        oRowNew = objSystemLogic.PInsertRows(oUpInfoDS)
                        objSystemLogic.PClearRows(oRowNew, 0)
                        oRowNew.Item("JUserID") = oRowTmp("JID")
                        oRowNew.Item("JSenderID") = ClientPara.iUserID
                        oRowNew.Item("JText") = rtxInput.Text
                        oRowNew.Item("JSenderDate") = Format(Now, "yyyy-MM-dd HH:mm:ss")
                    End If
                Next
            ElseIf iUserID = 900 Then
                If Not sUserID Is Nothing Then
                    ' For group send, one row is written for each id in sUserID chosen in the
                    ' picker. If the picker was cancelled, sUserID is Nothing and no rows are
                    ' added.
                    For Each sID In sUserID
                        oRowNew = objSystemLogic.PInsertRows(oUpInfoDS)
                        objSystemLogic.PClearRows(oRowNew, 0)
                        oRowNew.Item("JUserID") = sID
                        oRowNew.Item("JSenderID") = ClientPara.iUserID
                        oRowNew.Item("JText") = rtxInput.Text
                        oRowNew.Item("JsenderDate") = Format(Now, "yyyy-MM-dd HH:mm:ss")
                    Next
                End If
            Else
                ' Any other recipient id gets exactly one row addressed to iUserID.
                oRowNew = objSystemLogic.PInsertRows(oUpInfoDS)
                objSystemLogic.PClearRows(oRowNew, 0)
                oRowNew.Item("JUserID") = iUserID
                oRowNew.Item("JSenderID") = ClientPara.iUserID
                oRowNew.Item("JText") = rtxInput.Text
                oRowNew.Item("JSenderDate") = Format(Now, "yyyy-MM-dd HH:mm:ss")
            End If
            ' The typed text is echoed to the display and the input cleared only when the save
            ' succeeds. On failure the text stays in the input box, so it can be sent again.
            If objClientData.PUpdateNotChk(oUpInfoDS, 0) Then
                rtxDisplay.AppendText(vbCrLf & ClientPara.sUserName & " " & Now & vbCrLf & rtxInput.Text & vbCrLf)
                '聚焦 
                rtxDisplay.Focus()
                rtxInput.Text = ""
                rtxInput.Focus()

            End If
        End If
    End Sub

#End Region

End Class
