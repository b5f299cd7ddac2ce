Imports SystemShare
Imports SystemShare.Message
Imports SystemShare.KeyWord
Imports ClientDataManage
Imports ClientDataManage.ClientData

''' <summary>
''' Edits one user record in the TUser table in one of two modes, chosen by iFunctionID. Mode 80103
''' either creates a user (iOperationID 35010) or modifies one (35020), with group, role and
''' permission flags. Mode 80002 only changes a password after checking the old one. The Load
''' handler fetches the allowed groups into cmbDS, builds or loads the TUser row in objDataSet and
''' objRow, and binds the panels to that row. The group combo handler keeps iCmbSeleID and
''' iIdentityID current, and the OK handler reads them to decide what to save. When a user's group
''' changes, the user's TUserFunc rows are replaced by the new group's permission set and saved
''' together with the user row, after which the owning oUserManage list is refreshed.
''' </summary>
Public Class UserCreateForm
    Inherits UserManage.UIUser

    '定义下拉框 用户组
    Private cmbDS As DataSet
    ''' <summary>
    ''' Permission rows (TUserFunc) that are saved in the same PUpdate2 call as the user row.
    ''' </summary>
    Private oUserFuncDS As DataSet
    ''' <summary>
    ''' JID of the user loaded in modify or password mode; users 1 and 13 get their controls locked
    ''' in Load.
    ''' </summary>
    Public iRecJID As Integer
    ''' <summary>
    ''' Group preselected for a new user when greater than zero.
    ''' </summary>
    Public iUserGroupID As Integer
    ''' <summary>
    ''' JID of the group currently chosen in the combo; set only by the combo handler and copied
    ''' into JUserGroupID on save.
    ''' </summary>
    Private iCmbSeleID As Integer
    ''' <summary>
    ''' Group the user had when loaded; compared with iCmbSeleID on save to decide whether
    ''' permissions must be rebuilt.
    ''' </summary>
    Private iModifyUGID As Integer
    Private oFindRow() As DataRow
    Private bOldPw As Boolean
    Private bNewPw As Boolean
    ''' <summary>
    ''' Late-bound owner form whose iUserGroupID is set and whose PFlashListBox is called after a
    ''' user save.
    ''' </summary>
    Public oUserManage
    ''' <summary>
    ''' Stored JPassword value as read from the row, before any change on this form.
    ''' </summary>
    Private sOldPw As String
    ''' <summary>
    ''' Membership mode: offers only groups 1 and 6 and hides the quantity and cost options.
    ''' </summary>
    Public bMemSys As Boolean

    Public Sub New()
        MyBase.New()
        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    Private Sub UserCreateForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' iFunctionID chooses the layout: 80103 shows the full user editor, and 80002 reduces the
        ' form to the old and new password panels.
        Select Case iFunctionID
            Case 80103
                pnlOldPassWord.Visible = False
                ' Which groups may be offered depends on the process name, membership mode and
                ' SystemPara.iVerID; if none of these applies, all groups are loaded with no where
                ' clause.
                Select Case ClientPara.sProcessName
                    Case "CALDETRO"
                        cmbDS = objClientData.PSelect("TUserGroup", " where JID not in (3,4,5,7,8) Order By JID")
                    Case Else
                        If bMemSys Then
                            cmbDS = objClientData.PSelect("TUserGroup", " where JID in (1,6) Order By JID")
                        Else '常规系统
                            If SystemPara.iVerID = 10 Then
                                cmbDS = objClientData.PSelect("TUserGroup", " where JID not in (3,10) Order By JID")
                            Else
                                cmbDS = objClientData.PSelect("TUserGroup", "")
                            End If
                        End If
                End Select
                ' Because the combo is bound to the table, its SelectedIndex equals the row index
                ' in cmbDS.Tables(0); the SelectedIndexChanged handler and the save path rely on
                ' this.
                cmbJUserGroupID.DataSource = cmbDS.Tables(0)
                cmbJUserGroupID.DisplayMember = "JGroupName"
                cmbJUserGroupID.ValueMember = "JID"
                ' 35010 adds a user: a fresh TUser row is inserted and cleared, then defaulted to
                ' quantity-and-amount management, with PDA price change off and credit editing on.
                If iOperationID = 35010 Then
                    objDataSet = objClientData.PBuildDataSet("TUser")
                    objRow = objSystemLogic.PInsertRows(objDataSet)
                    objSystemLogic.PClearRows(objRow, 0)
                    objRow("JQtyAmtManage") = 1
                    rdbJQtyAmtManage.Checked = True
                    chkPDAchangePrice.Checked = False
                    chkPDAchangePrice.Enabled = True
                    chkJModifyClientCredit.Checked = True
                    chkJModifyClientCredit.Enabled = True
                    '初始化
                    txtJUserCode.Enabled = True
                    txtJUserName.Enabled = True
                    cmbJUserGroupID.Enabled = True
                    chkJNoUse.Enabled = True
                    grbJOtherPower.Enabled = True
                    chkQueryCost.Enabled = True
                    chkJQueryGoodsCostID.Enabled = True
                    chkSendInform.Enabled = True
                    txtJPassword.Enabled = True
                    JPassword.Enabled = True
                    txtJPassword.Text = ""
                    JPassword.Text = ""
                    cmbJRole.SelectedIndex = 0
                    ' Setting SelectedValue fires the combo handler, so iCmbSeleID and iIdentityID
                    ' follow the preselected group.
                    If iUserGroupID > 0 Then
                        cmbJUserGroupID.SelectedValue = iUserGroupID
                    End If
                ElseIf iOperationID = 35020 Then
                    sSeleCon = " Where JID =" & iRecJID
                    objDataSet = objClientData.PSelect("TUser", sSeleCon)
                    objRow = objDataSet.Tables(0).Rows(0)
                    ' The shown password is the stored value passed through PSetPassNumber, while
                    ' sOldPw keeps the stored value itself; on save the typed text goes through
                    ' the same function and is written only if the result differs from sOldPw.
                    JPassword.Text = sysFunction.PSetPassNumber(objRow("JPassword"))
                    txtJPassword.Text = JPassword.Text
                    iModifyUGID = objRow("JUserGroupID")
                    sOldPw = objRow("JPassword")
                    If cmbDS.Tables(0).Rows.Count > 0 Then
                        ' Shows the group by name from cmbDS; oFindRow(0) is read directly, so the
                        ' user's group must be among the groups listed by the filter above.
                        oFindRow = cmbDS.Tables(0).Select(" JID = " & objRow("JUserGroupID"))
                        cmbJUserGroupID.Text = oFindRow(0).Item("JGroupName")
                    End If
                    cmbJRole.SelectedIndex = objRow("JRole")
                    ' User JID 1 is fixed: code, name, group, status, role and permissions are
                    ' locked and every permission box is forced on; its password stays editable
                    ' only when SystemPara.iNetTryID is 0.
                    If iRecJID = 1 Then
                        txtJUserCode.Enabled = False
                        txtJUserName.Enabled = False
                        cmbJUserGroupID.Enabled = False
                        chkJNoUse.Enabled = False
                        grbJOtherPower.Enabled = False
                        chkQueryCost.Enabled = False
                        chkJQueryGoodsCostID.Enabled = False
                        chkSendInform.Enabled = False
                        rdbJQtyAmtManage.Checked = True
                        chkQueryCost.Checked = True
                        chkJQueryGoodsCostID.Checked = True
                        chkSendInform.Checked = True
                        If SystemPara.iNetTryID = 0 Then
                            txtJPassword.Enabled = True
                            JPassword.Enabled = True
                        Else
                            txtJPassword.Enabled = False
                            JPassword.Enabled = False
                        End If
                        chkJQueryGoodsCostID.Checked = True
                        cmbJRole.Enabled = False
                        chkPDAchangePrice.Enabled = False
                        chkPDAchangePrice.Checked = True
                        chkJModifyClientCredit.Enabled = False
                        chkJModifyClientCredit.Checked = True
                    Else
                        '可以更改
                        txtJUserCode.Enabled = True
                        txtJUserName.Enabled = True
                        cmbJUserGroupID.Enabled = True
                        chkJNoUse.Enabled = True
                        grbJOtherPower.Enabled = True
                        chkQueryCost.Enabled = True
                        chkJQueryGoodsCostID.Enabled = True
                        chkSendInform.Enabled = True
                        txtJPassword.Enabled = True
                        JPassword.Enabled = True
                        cmbJUserGroupID.Enabled = True
                        chkJNoUse.Enabled = True
                        cmbJRole.Enabled = True
                        chkPDAchangePrice.Enabled = True
                        chkJModifyClientCredit.Enabled = True
                        'NTry
                        Select Case SystemPara.iNetTryID
                            Case 0 '标准
                            Case 3 '试用
                                If objRow("JID") = 4 Then
                                    PCtrlEnabledByNetTry(False)
                                End If
                            Case 4 '体验
                                If objRow("JID") = 30 Then
                                    PCtrlEnabledByNetTry(False)
                                End If
                            Case 6
                                If objRow("JID") = 28 Then
                                    PCtrlEnabledByNetTry(False)
                                End If
                        End Select
                        ' The radios follow JQtyAmtManage; cost query can only be changed when
                        ' amount management is on, the same rule that rdbJQtyManage_CheckedChanged
                        ' enforces.
                        If objRow("JQtyAmtManage") = True Then
                            rdbJQtyAmtManage.Checked = True
                            rdbJQtyManage.Checked = False
                            chkQueryCost.Enabled = True
                        Else
                            rdbJQtyAmtManage.Checked = False
                            rdbJQtyManage.Checked = True
                            chkQueryCost.Enabled = False
                        End If
                        If objRow("JQueryCost") = True Then
                            chkQueryCost.Checked = True
                        Else
                            chkQueryCost.Checked = False
                        End If
                        If objRow("JSendInformID") = 1 Then
                            chkSendInform.Checked = True
                        Else
                            chkSendInform.Checked = False
                        End If
                        chkJQueryGoodsCostID.Checked = objRow("JQueryGoodsCostID")
                        chkPDAchangePrice.Checked = objRow("JPDAChangePrice")
                        chkJModifyClientCredit.Checked = objRow("JModifyClientCredit")
                        ' With any non-zero iNetTryID, user 13 also has code, group, password and
                        ' status locked, and both password boxes are given a white background.
                        If SystemPara.iNetTryID > 0 And iRecJID = 13 Then
                            txtJUserCode.Enabled = False
                            cmbJUserGroupID.Enabled = False
                            txtJPassword.Enabled = False
                            JPassword.Enabled = False
                            chkJNoUse.Enabled = False
                            txtJPassword.BackColor = Color.White
                            JPassword.BackColor = Color.White
                        End If
                    End If
                End If
                ' Binds the group and permission panel to the new or loaded row; pnlUIUser is
                ' bound afterwards, in both modes.
                PAutoBind(pnlUserGroup, objDataSet)
            Case 80002
                ' Each panel is placed from the previous one's position, so old password, new
                ' password and buttons stack in this order, and the form height ends 40 pixels
                ' below the buttons.
                Me.Text = "修改密码"
                pnlUserGroup.Visible = False
                grbJOtherPower.Visible = False
                txtJUserCode.Enabled = False
                txtJUserName.Enabled = False
                pnlOldPassWord.Location = New Point(lblJUserName.Location.X - 8, lblJUserName.Location.Y + lblJUserName.Size.Height + 10)
                pnlPassWord.Location = New Point(pnlOldPassWord.Location.X, pnlOldPassWord.Location.Y + pnlOldPassWord.Size.Height + 10)
                pnlBtn.Location = New Point(pnlPassWord.Location.X + 10, pnlPassWord.Location.Y + pnlPassWord.Height + 30) '20080628 修改密码位置
                Me.Size = New Size(320, pnlBtn.Location.Y + pnlBtn.Height + 40)
                sSeleCon = " Where JID =" & iRecJID
                objDataSet = objClientData.PSelect("TUser", sSeleCon)
                If Not objDataSet Is Nothing Then
                    If objDataSet.Tables(0).Rows.Count > 0 Then
                        objRow = objDataSet.Tables(0).Rows(0)
                        ' A null stored password is treated as empty in sOldPw.
                        If objRow("JPassword") Is System.DBNull.Value Then
                            sOldPw = ""
                        Else
                            sOldPw = objRow("JPassword")
                        End If
                    End If
                End If
        End Select

        '全局绑定
        PAutoBind(pnlUIUser, objDataSet)
        ' Membership mode hides the quantity and cost options, moves chkSendInform into the place
        ' of rdbJQtyManage, and shrinks the group box to 48 so it fits that single box.
        If bMemSys Then
            rdbJQtyManage.Visible = False
            rdbJQtyAmtManage.Visible = False
            chkQueryCost.Visible = False
            chkJQueryGoodsCostID.Visible = False
            'ChkSenInform权限，位置从新确定，不考虑数量，数量标识全部移至Left，Height重新设置
            chkSendInform.Location = rdbJQtyManage.Location
            grbJOtherPower.Height = 48
        End If

    End Sub

    'NTry停用
    Private Sub PCtrlEnabledByNetTry(ByVal bEnable As Boolean)
        ' Switches the identity, password and status controls together; Load calls it with False
        ' to freeze the preset users of the NetTry modes.
        txtJUserCode.Enabled = bEnable
        txtJUserName.Enabled = bEnable
        txtJPassword.Enabled = bEnable
        JPassword.Enabled = bEnable
        cmbJUserGroupID.Enabled = bEnable
        chkJNoUse.Enabled = bEnable
    End Sub

    '确定按钮
    Private Sub btnPSure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPSure.Click
        ' Moving focus to the button makes the control being edited lose focus before the fields
        ' are read.
        btnPSure.Focus()
        Select Case iFunctionID
            Case 80002 '修改密码
                ' The old password must match first (PChkOldPw shows its own message and clears
                ' the entry), then both new entries must agree; only then is the row saved with
                ' PUpdateNotChk and the form closed.
                bOldPw = PChkOldPw(objRow)
                If bOldPw Then
                    If JPassword.Text <> txtJPassword.Text Then
                        objMsg.PMsgIDFromXml(60084)
                        JPassword.Text = ""
                        JPassword.Focus()
                    Else
                        Dim sNew As String = sysFunction.PSetPassNumber(JPassword.Text)
                        objRow("JPassword") = sNew
                        If objClientData.PUpdateNotChk(objDataSet, 0) Then
                            objMsg.PMsgIDFromXml(60086) '密码修改成功！
                            Me.Close()
                        End If
                    End If
                End If
            Case 80103 '设置用户

                '确认一次密码 60084
                If JPassword.Text <> txtJPassword.Text Then
                    objMsg.PMsgIDFromXml(60084)
                    JPassword.Text = ""
                    JPassword.Focus()
                    Exit Sub
                End If

                Dim sNew As String = sysFunction.PSetPassNumber(JPassword.Text)
                ' Writing JPassword only when the encoded entry differs from sOldPw leaves the
                ' column unmodified if the password was not changed.
                If sNew <> sOldPw Then
                    objRow("JPassword") = sNew
                End If

                '设置用户组
                '新增、修改用户时。保存前需检查密码是否已更改。
                objRow("JUserGroupID") = iCmbSeleID
                objRow("JQueryCost") = chkQueryCost.Checked
                objRow("JSendInformID") = chkSendInform.Checked
                '20080702 连同客户档案查看打折价增加项目编码和成本权限。
                objRow("JQueryGoodsCostID") = chkJQueryGoodsCostID.Checked
                objRow("JRole") = cmbJRole.SelectedIndex
                ' When the PDA price box is hidden (group identity other than 1 or 3), the flag is
                ' saved as False whatever its checked state.
                objRow("JPDAChangePrice") = IIf(chkPDAchangePrice.Visible, chkPDAchangePrice.Checked, False)
                objRow("JModifyClientCredit") = chkJModifyClientCredit.Checked
                '新增用户
                If iOperationID = 35010 Then
                    '新增 保存 管理员不挂权限
                    If iIdentityID = 7 Then
                        If objClientData.PUpdate(objDataSet) Then
                            objMsg.PMsgIDFromXml(60020) '保存成功！
                        Else
                            Exit Sub
                        End If
                    Else
                        oUserFuncDS = PSetUserPower(iCmbSeleID, "TUserFunc", 0)
                        If objClientData.PUpdate2(objDataSet, oUserFuncDS) = False Then
                            Exit Sub
                        End If
                    End If

                    '如果保存后 继续新增
                    objSystemLogic.PClearRows(objRow, 0)
                    objRow("JUserGroupID") = cmbDS.Tables(0).Rows(cmbJUserGroupID.SelectedIndex).Item("JID")
                    objRow("JQtyAmtManage") = 1
                    objRow("JQueryCost") = 1
                    objRow("JSendInformID") = 1
                    If objRow("JQtyAmtManage") = True Then
                        rdbJQtyAmtManage.Checked = True
                        rdbJQtyManage.Checked = False
                    Else
                        rdbJQtyAmtManage.Checked = False
                        rdbJQtyManage.Checked = True
                    End If
                    If objRow("JQueryCost") = True Then
                        chkQueryCost.Checked = True
                    Else
                        chkQueryCost.Checked = False
                    End If
                    If objRow("JSendInformID") = 1 Then
                        chkSendInform.Checked = True
                    Else
                        chkSendInform.Checked = False
                    End If
                    chkJQueryGoodsCostID.Checked = objRow("JSendInformID")
                    cmbJRole.SelectedIndex = 0
                    txtJUserCode.Focus()
                    txtJPassword.Text = ""
                    JPassword.Text = ""
                    '绑定
                    PAutoBind(pnlUIUser, objDataSet)
                    PAutoBind(pnlUserGroup, objDataSet)
                Else
                    '修改用户
                    If iCmbSeleID = iModifyUGID Then
                        If objClientData.PUpdate(objDataSet) Then '20061027
                            objMsg.PMsgIDFromXml(60020) '保存成功！
                            Me.Close() '20061027
                        End If
                    Else
                        Dim oTestFuncDS As DataSet
                        oTestFuncDS = PSetUserPower(iCmbSeleID, "TUserFunc", 0)
                        oUserFuncDS = objClientData.PSelect("TUserFunc", " Where JUserID =" & objRow("JID"))
                        Dim iDS As Integer
                        For iDS = 0 To oUserFuncDS.Tables(0).Rows.Count - 1
                            oUserFuncDS.Tables(0).Rows(iDS).Delete()
                        Next
                        oUserFuncDS.Merge(oTestFuncDS, True, MissingSchemaAction.Ignore)
                        objMsg.PMsgIDFromXml(60100)
                        If objClientData.PUpdate2(objDataSet, oUserFuncDS) Then
                            Me.Close()
                        End If
                    End If
                End If

                '控制执行管理员和普通用户的 FOpenInstance 时 不同
                If iOperationID = 35010 Then
                    ' An add passes the new user's group to the owner, while a modify passes the
                    ' group the user had when loaded; the owner list is refreshed after that.
                    oUserManage.iUserGroupID = iCmbSeleID
                ElseIf iOperationID = 35020 Then
                    oUserManage.iUserGroupID = iModifyUGID
                End If

                oUserManage.PFlashListBox()

        End Select

    End Sub

    '取消按钮
    Private Sub btnPCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPCancel.Click
        Me.Close()
    End Sub

    '用户组改变时 就加载权限
    Private Sub cmbJUserGroupID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbJUserGroupID.SelectedIndexChanged
        ' Each selection reloads iCmbSeleID and iIdentityID from the matching cmbDS row;
        ' iIdentityID decides on save whether permission rows are written (identity 7 skips them),
        ' and the PDA price box is shown only for identities 1 and 3.
        If cmbDS.Tables(0).Rows.Count > 0 Then
            iCmbSeleID = cmbDS.Tables(0).Rows(cmbJUserGroupID.SelectedIndex).Item("JID")
            iIdentityID = cmbDS.Tables(0).Rows(cmbJUserGroupID.SelectedIndex).Item("JIdentityID")
            chkPDAchangePrice.Visible = IIf(iIdentityID = 1 Or iIdentityID = 3, 1, 0)
        End If
    End Sub

    '选择权限
    Private Sub rdbJQtyManage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbJQtyManage.CheckedChanged
        ' Quantity-only management forces JQueryCost off and locks the cost box, and switching
        ' back turns both on; because objRow is written directly, a row must be loaded before
        ' either radio changes.
        If rdbJQtyManage.Checked Then
            objRow("JQtyAmtManage") = 0
            objRow("JQueryCost") = 0
            chkQueryCost.Checked = False
            chkQueryCost.Enabled = False
        Else
            objRow("JQtyAmtManage") = 1
            objRow("JQueryCost") = 1
            chkQueryCost.Checked = True
            chkQueryCost.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Compares the old-password entry with the stored password passed through PGetPassNumber; a
    ''' mismatch shows message 60085 and clears the entry. If myRow is Nothing, no branch runs and
    ''' the Boolean default False is returned. The local sOldPw hides the field of the same name,
    ''' which stays unchanged.
    ''' </summary>
    Private Function PChkOldPw(ByVal myRow As DataRow) As Boolean
        If Not myRow Is Nothing Then
            Dim sOldPw As String = sysFunction.PGetPassNumber(myRow("JPassword"))
            If txtPassWord.Text = sOldPw Then
                Return True
            Else
                objMsg.PMsgIDFromXml(60085) '密码不正确！
                txtPassWord.Text = ""
                Return False
            End If
        End If
    End Function

    '关闭
    Private Sub UserCreateForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Calls UIUser.DelInstance with this form's iFunctionID, the same key that chose the
        ' form's mode.
        UserManage.UIUser.DelInstance(iFunctionID)
    End Sub

End Class
