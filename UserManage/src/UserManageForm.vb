' Manages user groups and their users in a two-pane window. Load fills the inherited listDataSet
' with TUserGroup rows, filtered by iFunctionID, bMemSys and SystemPara.iVerID, and PTreeViewFlash
' turns them into one tree child per group under a single root. Choosing a group looks up its row
' by node text, stores its JID and JIdentityID in fields, and has PFlashListBox load that group's
' users from VUserAndGroup into LsvUser; choosing a user then reads that user's row from listBoxDS
' by list index. The menu handlers read those selection fields rather than the controls: a group
' choice clears iUserID and a user choice clears iUserGroupID, so actions follow whichever was
' picked last. After a dialog that can change groups closes, the group query is rerun and the tree
' is rebuilt.
Imports ClientDataManage
Imports SystemShare
Imports ClientShare
Public Class UserManageForm : Inherits UIUser
    ''' <summary>
    ''' Created once in Load and reused for both adding and editing, so every caller sets
    ''' iFunctionID, iOperationID and the record fields it needs before each ShowDialog.
    ''' </summary>
    Dim oUserCreateForm As UserCreateForm

    ''' <summary>
    ''' Rows are added to LsvUser in table order, so list item j is row j of this table;
    ''' LsvUser_SelectedIndexChanged depends on that match.
    ''' </summary>
    Public listBoxDS As DataSet
    Dim listBoxRow As DataRow
    ''' <summary>
    ''' Text of the last selected tree node, which is the group name; mnuDelUser reuses it as the
    ''' group column when it refills the list.
    ''' </summary>
    Dim sNodeText As String
    ''' <summary>
    ''' Set to the group name on a tree selection and to JUserName on a list selection, then passed
    ''' to the permission dialogs and the batch prompts.
    ''' </summary>
    Public sUserOrGroupName As String 'Group's name,describe at this form
    Dim oNode As TreeNode
    ''' <summary>
    ''' iUserID is the JID of the selected user and 0 while none is picked; iSendGroupID is that
    ''' user's JUserGroupID and is only set by a list selection.
    ''' </summary>
    Dim iUserID, iSendGroupID As Integer
    ''' <summary>
    ''' JID of the selected group; any list selection and mnuDelUser reset it to 0, so group actions
    ''' then show message 60062 until a group is chosen again.
    ''' </summary>
    Public iUserGroupID As Integer
    Dim bUserExist As Boolean
    ''' <summary>
    ''' Public and read from Load onward: limits the groups to JID 1 and 6 and hides the POS and
    ''' query-permission menus.
    ''' </summary>
    Public bMemSys As Boolean
    ''' <summary>
    ''' Only read in Load, where it keeps the window from being maximized.
    ''' </summary>
    Public bStandard As Boolean
    ''' <summary>
    ''' Holds the group's JIdentityID, not its JID; compared with 6 and 7 for the POS menus and with
    ''' 7 to refuse group permissions.
    ''' </summary>
    Dim iGroupPID As Integer
    ''' <summary>
    ''' Copy of the selected group's JID that, unlike iUserGroupID, is not cleared by a user
    ''' selection; only the delete guard reads it.
    ''' </summary>
    Dim iJID As Integer

    '/// <Summary>
    'Function:PUserManageFormLoad
    'Purpose:窗体加载
    'Composed Method
    'Date:2002-7-13
    '/// </Summary>
    Private Sub UserManageForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Picks the group query: iFunctionID 80115 drops JID 3, 4, 5, 7 and 8; otherwise bMemSys
        ' keeps only 1 and 6, and iVerID 10 drops 3 and 10. Every branch orders by JID, which
        ' fixes the order of the tree nodes.
        Select Case iFunctionID
            Case 80115
                listDataSet = objClientData.PSelect("TUserGroup", " where JID not in (3,4,5,7,8) Order By JID")
                mnuUserSupClient.Visible = False
                mnuOpQueryPopedom.Visible = False
                mnuUserSupClient.Visible = False
                mnuOpQueryPopedom.Visible = False
            Case Else
                If bMemSys Then
                    listDataSet = objClientData.PSelect("TUserGroup", " where JID in (1,6) Order By JID")
                    mnuPOSPower.Visible = False
                    mnuOpQueryPopedom.Visible = False
                ElseIf SystemPara.iVerID = 10 Then
                    '贵族版暂时不拆分收款员 20100829
                    listDataSet = objClientData.PSelect("TUserGroup", " where JID not in (3,10) Order By JID")
                Else
                    listDataSet = objClientData.PSelect("TUserGroup", " Order By JID")
                End If
        End Select

        ' Must follow the query, because PTreeViewFlash builds the nodes from listDataSet.
        PTreeViewFlash()
        ' The window is maximized only when both flags are False.
        If Not bMemSys And Not bStandard Then
            Me.WindowState = FormWindowState.Maximized
        End If
        tipUIUser.SetToolTip(Me.LsvUser, "双击查看或修改用户属性")
        ' The back-reference is set before any dialog opens, and this single instance serves every
        ' add and edit that follows.
        oUserCreateForm = New UserCreateForm
        oUserCreateForm.oUserManage = Me
        If bMemSys Then
            oUserCreateForm.bMemSys = True
        End If
        ' Tree and list share one context menu, so MenuVisible and the two MouseDown handlers must
        ' reset its items to match whichever control was clicked.
        trvUserGroup.ContextMenu = cmuTreeView
        LsvUser.ContextMenu = cmuTreeView

        '礼品版暂时没有批量设置的功能
        If CDbl(Strings.Right(AboutSoftWare.iUserRegCode, 1)) = 6 Then
            ' Strings.Right takes the last character of the registration code, so a code ending in
            ' "6" gives 6.0 here; a non-numeric last character makes CDbl throw.
            mnuBatchUserGroupPower.Visible = False
            mnuTreeBatchUserGroupPOSPower.Visible = False
        End If
    End Sub

    '/// <Summary>
    'Function:mnuAddingUser_Click
    'Purpose:新增用户
    'Composed Method
    'Date:2003-11-28
    '/// </Summary>
    Private Sub mnuAddingUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddingUser.Click
        ' Operation 35010 opens the dialog for a new record, while LsvUser_DoubleClick sends 35020
        ' with iRecJID for an edit.
        oUserCreateForm.iFunctionID = 80103
        oUserCreateForm.iOperationID = 35010
        ' Holds 0 when a user was picked last, so the new user is pre-assigned to a group only
        ' right after a group selection.
        oUserCreateForm.iUserGroupID = iUserGroupID
        ' Only ever set to True, never cleared, so the flag already copied in Load stays in
        ' effect.
        If bMemSys Then
            oUserCreateForm.bMemSys = True
        End If
        oUserCreateForm.ShowDialog()
    End Sub

    Private Sub mnuDelUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelUser.Click
        '删除用户
        iUserGroupID = 0
        If iUserID = 0 Then
            objMsg.PMsgIDFromXml(60062)
            Exit Sub
        End If
        ' When SystemPara.iNetTryID is positive, user JID 13 is refused with a message and JIDs
        ' 28, 30 and 4 are refused silently.
        If SystemPara.iNetTryID > 0 And iUserID = 13 Then
            objMsg.PMsgIDFromXml(60663)
            Exit Sub
        End If
        If SystemPara.iNetTryID > 0 Then
            If iUserID = 28 Or iUserID = 30 Or iUserID = 4 Then
                Exit Sub
            End If
        End If
        ' On success the list is refilled from TUser filtered by iSendGroupID, the deleted user's
        ' group, instead of through PFlashListBox; listBoxDS is replaced so list indexes still
        ' match rows.
        If objClientData.PDelete(80103, "JID", "TUser", iUserID) Then
            LsvUser.Items.Clear()
            sSeleCon = " Where JUserGroupID = " & iSendGroupID
            listBoxDS = objClientData.PSelect("TUser", sSeleCon)
            If listBoxDS.Tables(0).Rows.Count > 0 Then
                bUserExist = True
                Dim j As Integer
                For j = 0 To listBoxDS.Tables(0).Rows.Count - 1
                    listBoxRow = listBoxDS.Tables(0).Rows(j)
                    LsvUser.Items.Add(listBoxRow("JUserCode"))
                    LsvUser.Items(j).SubItems.Add(listBoxRow("JUserName"))
                    LsvUser.Items(j).SubItems.Add(sNodeText)
                    ' Only rows with JNoUse = 1 get a fourth "disabled" column; other rows keep
                    ' three columns.
                    If listBoxRow("JNoUse") = 1 Then
                        LsvUser.Items(j).SubItems.Add("禁用")
                    End If
                Next j
            End If
        End If
    End Sub

    Private Sub mnuUserPower_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUserPower.Click
        '设置用户功能权限 
        If iIdentityID = 7 Then
            ' iIdentityID is the inherited field that LsvUser_SelectedIndexChanged sets from the
            ' user's JIdentityID; identity 7 is refused here before any dialog opens.
            objMsg.PMsgIDFromXml(60166)
            Exit Sub
        End If
        ' 80103 marks this as a user, as opposed to 80101 for a group; PUserOrGroupPower rejects
        ' ids 0 and 1 itself.
        PUserOrGroupPower(iUserID, 80103, sUserOrGroupName)

    End Sub

    Private Sub mnuAddingUserGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddingUserGroup.Click
        ' The dialog is given the selected group id, which is 0 when a user was picked last.
        Dim oUserGroupForm As UserGroupForm = New UserGroupForm
        oUserGroupForm.iUseGroupID = iUserGroupID
        oUserGroupForm.iOperationID = 35010
        oUserGroupForm.iFunctionID = iFunctionID
        oUserGroupForm.ShowDialog()
        ' Here iVerID 10 is checked first only outside 80115 and bMemSys, so those filters still
        ' apply after adding a group.
        If SystemPara.iVerID = 10 And iFunctionID <> 80115 And Not bMemSys Then
            listDataSet = objClientData.PSelect("TUserGroup", " where JID not in (3,10) Order By JID")
        Else
            ' Every combination of iFunctionID, bMemSys and iVerID selects the same group query as
            ' Load, so the tree shows the same set of groups after a group is added.
            Select Case iFunctionID
                Case 80115
                    listDataSet = objClientData.PSelect("TUserGroup", " where JID not in (3,4,5, 7,8) Order By JID")
                Case Else
                    If bMemSys Then
                        listDataSet = objClientData.PSelect("TUserGroup", " where JID in (1,6) Order By JID")
                        mnuPOSPower.Visible = False
                        mnuOpQueryPopedom.Visible = False
                    ElseIf SystemPara.iVerID = 10 Then
                        '贵族版暂时不拆分收款员 20100829
                        listDataSet = objClientData.PSelect("TUserGroup", " where JID not in (3,10) Order By JID")
                    Else
                        listDataSet = objClientData.PSelect("TUserGroup", " Order By JID")
                    End If
            End Select
        End If
        ' The rebuilt tree has no node selected, but the selection fields keep their old values
        ' until the next click.
        PTreeViewFlash()
    End Sub

    Private Sub mnuDelUserGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelUserGroup.Click
        ' Besides the empty selection, a group with nonzero identity and JID below 10 is kept
        ' silently; JID 6 with identity 6 stops here, while JID 12 with identity 6 reaches
        ' PDelete.
        If iUserGroupID = 0 Then
            objMsg.PMsgIDFromXml(60062)
            Exit Sub
        ElseIf iGroupPID > 0 And iJID < 10 Then
            Exit Sub
        End If
        If objClientData.PDelete(80101, "JID", "TUserGroup", iUserGroupID) Then
            ' Reloads with the same filters as Load, written as an If chain, before the tree is
            ' rebuilt.
            If iFunctionID = 80115 Then
                listDataSet = objClientData.PSelect("TUserGroup", " where JID not in (3,4,5,7,8) Order By JID")
            ElseIf bMemSys Then
                listDataSet = objClientData.PSelect("TUserGroup", " where JID in (1,6) Order By JID")
            ElseIf SystemPara.iVerID = 10 Then
                listDataSet = objClientData.PSelect("TUserGroup", " where JID not in (3,10) Order By JID")
            Else
                listDataSet = objClientData.PSelect("TUserGroup", " Order By JID")
            End If
            PTreeViewFlash()
        End If
    End Sub

    Private Sub mnuUserGroupPower_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUserGroupPower.Click
        '设置用户组功能权限
        If iGroupPID = 7 Then
            objMsg.PMsgIDFromXml(60166)
            Exit Sub
        End If
        PUserOrGroupPower(iUserGroupID, 80101, sUserOrGroupName)
    End Sub

    ''' <summary>
    ''' PUsePosPowerForm picks the user when iUserID is set and otherwise falls back to a
    ''' cashier-type group.
    ''' </summary>
    Private Sub mnuPOSPower_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPOSPower.Click
        '设置POS机使用功能权限
        PUsePosPowerForm(iUserID)
    End Sub

    Private Sub trvUserGroup_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvUserGroup.AfterSelect
        ' Selection state is cleared first, so the root node or a name without a matching row
        ' leaves both ids at 0.
        iUserGroupID = 0
        iUserID = 0
        bUserExist = False
        If listDataSet.Tables("TUserGroup").Rows.Count = 0 Then
            Exit Sub
        End If
        ' Groups are found by display name; doubling single quotes keeps the DataTable.Select
        ' filter valid, so O'Neil becomes 'O''Neil'. When names repeat, the first row returned
        ' wins.
        Dim row1 As DataRow() = listDataSet.Tables(0).Select("JGroupName= '" & trvUserGroup.SelectedNode.Text.Replace("'", "''") & "'")
        If row1.Length > 0 Then
            ' Identity 6 gets the POS layout, 7 the sub-account layout, and any other identity the
            ' plain group layout.
            If row1(0)("JIdentityID") = 6 Then
                MenuVisible(3) ' POS
            ElseIf row1(0)("JIdentityID") = 7 Then
                MenuVisible(4) 'POS 子帐号
            Else
                MenuVisible(1) '用户组
            End If
        End If
        sNodeText = trvUserGroup.SelectedNode.Text
        Dim Row As DataRow() = listDataSet.Tables(0).Select("JGroupName = '" & sNodeText.Replace("'", "''") & "'")
        If Row.Length > 0 Then
            ' listRow is an inherited field and keeps the matched group row after this handler
            ' returns.
            listRow = Row(0)
            iUserGroupID = CInt(listRow("JID"))
            sUserOrGroupName = sNodeText
            iGroupPID = CInt(listRow("JIdentityID"))
            iJID = CInt(listRow("JID"))
            ' Runs only after iUserGroupID is set, because PFlashListBox filters on it.
            PFlashListBox()
        End If
    End Sub

    ''' <summary>
    ''' Clears the list and reloads it from VUserAndGroup for iUserGroupID, adding rows by index so
    ''' item j stays row j; sorting or filtering LsvUser would break the lookups that depend on
    ''' that.
    ''' </summary>
    Sub PFlashListBox()
        LsvUser.Items.Clear()
        sSeleCon = " Where JUserGroupID = " & iUserGroupID
        listBoxDS = objClientData.PSelect("VUserAndGroup", sSeleCon)
        If listBoxDS.Tables(0).Rows.Count > 0 Then
            bUserExist = True
            Dim j As Integer
            For j = 0 To listBoxDS.Tables(0).Rows.Count - 1
                listBoxRow = listBoxDS.Tables(0).Rows(j)
                LsvUser.Items.Add(listBoxRow("JUserCode"))
                LsvUser.Items(j).SubItems.Add(listBoxRow("JUserName"))
                LsvUser.Items(j).SubItems.Add(listBoxRow("JGroupName"))
                If listBoxRow("JNoUse") = 1 Then
                    LsvUser.Items(j).SubItems.Add("禁用")
                End If
            Next j
        End If
    End Sub

    Private Sub LsvUser_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LsvUser.SelectedIndexChanged
        ' The event also fires when the selection is cleared: the user fields then keep their last
        ' values while iUserGroupID is still reset below.
        If LsvUser.SelectedIndices.Count > 0 Then
            If listBoxDS.Tables(0).Rows.Count > 0 Then
                ' The list index is used as a row index into listBoxDS, so PFlashListBox and
                ' mnuDelUser must keep the two aligned.
                iUserID = CInt(listBoxDS.Tables(0).Rows(LsvUser.SelectedIndices(0))("JID"))
                sUserOrGroupName = CStr(listBoxDS.Tables(0).Rows(LsvUser.SelectedIndices(0))("JUserName"))
                iSendGroupID = CInt(listBoxDS.Tables(0).Rows(LsvUser.SelectedIndices(0))("JUserGroupID"))

                iIdentityID = CInt(listBoxDS.Tables(0).Rows(LsvUser.SelectedIndices(0))("JIdentityID"))
                ' Identities 6 and 7 get the POS menu, and the category-discount menu too unless
                ' iVerID is 10; other users have both hidden.
                If iIdentityID = 6 Or iIdentityID = 7 Then
                    '收款人/POS子帐号
                    mnuPOSPower.Visible = True
                    If SystemPara.iVerID <> 10 Then     '贵族版暂时不拆分收款员 20100829
                        mnuSortDisPower.Visible = True
                    End If
                Else
                    mnuPOSPower.Visible = False
                    mnuSortDisPower.Visible = False
                End If
            End If
        End If
        ' bMemSys overrides whatever the identity check showed.
        If bMemSys Then
            mnuSortDisPower.Visible = False
            mnuPOSPower.Visible = False
            mnuOpQueryPopedom.Visible = False
        End If

        ' Zeroing the group id means group menus report "nothing selected" while a user is picked.
        iUserGroupID = 0
    End Sub

    Private Sub LsvUser_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LsvUser.DoubleClick
        iUserGroupID = 0
        ' Sends the edit operation with whatever iUserID holds, which is 0 right after a group
        ' click.
        oUserCreateForm.iFunctionID = 80103
        oUserCreateForm.iOperationID = 35020
        oUserCreateForm.iRecJID = iUserID
        oUserCreateForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' AfterSelect fires only when the selection changes, so this repeats its work when an
    ''' already-selected group is clicked again, clearing the user choice and reloading the list.
    ''' </summary>
    Private Sub trvUserGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvUserGroup.Click
        ' Clicking an empty tree leaves SelectedNode as Nothing, and the .Text calls below would
        ' throw.
        If trvUserGroup.SelectedNode Is Nothing Then
            Exit Sub
        End If
        iUserGroupID = 0
        iUserID = 0
        bUserExist = False

        If listDataSet.Tables("TUserGroup").Rows.Count = 0 Then
            Exit Sub
        End If
        Dim row1 As DataRow() = listDataSet.Tables(0).Select("JGroupName= '" & trvUserGroup.SelectedNode.Text.Replace("'", "''") & "'")

        If row1.Length > 0 Then
            If row1(0)("JIdentityID") = 6 Then
                MenuVisible(3)
            ElseIf row1(0)("JIdentityID") = 7 Then
                MenuVisible(4)
            Else
                MenuVisible(1)
            End If
        End If
        sNodeText = trvUserGroup.SelectedNode.Text
        Dim Row As DataRow() = listDataSet.Tables(0).Select("JGroupName = '" & sNodeText.Replace("'", "''") & "'")
        If Row.Length > 0 Then
            listRow = Row(0)
            iUserGroupID = CInt(listRow("JID"))
            sUserOrGroupName = sNodeText
            iGroupPID = CInt(listRow("JIdentityID"))
            iJID = CInt(listRow("JID"))
            PFlashListBox()
        End If
    End Sub

    Private Sub trvUserGroup_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvUserGroup.DoubleClick
        Dim oUserGroupForm As UserGroupForm
        ' Only a real group row sets iUserGroupID, so double-clicking the root or an empty area
        ' does nothing.
        If iUserGroupID = 0 Then
            Exit Sub
        End If
        oUserGroupForm = New UserGroupForm
        ' Unlike mnuAddingUserGroup, iFunctionID is not passed to this edit dialog.
        oUserGroupForm.iOperationID = 35020
        oUserGroupForm.iUseGroupID = iUserGroupID
        oUserGroupForm.ShowDialog()
        ' Same group query as Load, rerun after the modal dialog closes whether or not anything
        ' was saved.
        Select Case iFunctionID
            Case 80115
                listDataSet = objClientData.PSelect("TUserGroup", " where JID not in (3,4,5,7,8) Order By JID")
            Case Else
                If bMemSys Then
                    listDataSet = objClientData.PSelect("TUserGroup", " where JID in (1,6) Order By JID")
                    mnuPOSPower.Visible = False
                    mnuOpQueryPopedom.Visible = False
                ElseIf SystemPara.iVerID = 10 Then
                    '贵族版暂时不拆分收款员 20100829
                    listDataSet = objClientData.PSelect("TUserGroup", " where JID not in (3,10) Order By JID")
                Else
                    listDataSet = objClientData.PSelect("TUserGroup", " Order By JID")
                End If
        End Select
        PTreeViewFlash()
    End Sub

    Private Sub tlbPower_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbPower.ButtonClick
        ' Buttons are told apart by their Tag string; PDelete and PPower do nothing here.
        Dim StrTemp As String = e.Button.Tag.ToString
        If StrTemp = "PAdding" Then
            ' oUserCreateForm.iUserGroupID is not set here, so it keeps the value from the last
            ' menu add.
            oUserCreateForm.iFunctionID = 80103
            oUserCreateForm.iOperationID = 35010
            If bMemSys Then
                oUserCreateForm.bMemSys = True
            End If
            oUserCreateForm.ShowDialog()
        ElseIf StrTemp = "PDelete" Then
            Exit Sub
        ElseIf StrTemp = "PPower" Then
            Exit Sub
        ElseIf StrTemp = "PHelp" Then
            ' Any error while opening the help file from the startup folder is swallowed, so a
            ' missing file does nothing.
            Try
                System.Diagnostics.Process.Start(Application.StartupPath & "\TallaZoHelp.CHM")
            Catch oException As Exception
            End Try
        ElseIf StrTemp = "PExit" Then
            Me.Close()
        End If
    End Sub

    Private Sub PTreeViewFlash()
        Dim oDataSet As DataSet = New DataSet
        ' Works on a copy so the edition filter below never removes rows from listDataSet, which
        ' the selection handlers still search by name.
        oDataSet = listDataSet.Copy
        ' Same edition test as Load: a code ending in 6 keeps only groups with JID 1 and 6, and
        ' AcceptChanges then drops the rows marked by Delete.
        If CDbl(Strings.Right(AboutSoftWare.iUserRegCode, 1)) = 6 Then
            For Each oTempRow As DataRow In oDataSet.Tables(0).Rows
                Select Case CInt(oTempRow("JID"))
                    Case 1, 6
                    Case Else
                        oTempRow.Delete()
                End Select
            Next
            oDataSet.Tables(0).AcceptChanges()
        End If

        trvUserGroup.Nodes.Clear()
        Dim oNode As TreeNode
        Dim oDataRow As DataRow
        ' Every group becomes a child of one root whose text matches no group row, so selecting
        ' the root leaves both ids at 0.
        oNode = trvUserGroup.Nodes.Add("用户组")
        trvUserGroup.BeginUpdate()
        For Each oDataRow In oDataSet.Tables("TUserGroup").Rows
            ' The node carries only the group name; later lookups find the row again by this text.
            oNode.Nodes.Add(oDataRow("JGroupName"))
        Next
        oNode.Expand()
        trvUserGroup.EndUpdate()
    End Sub

    ''' <summary>
    ''' Ids 0 and 1 are rejected with messages and False; any other id opens the permission dialog
    ''' and returns True. iOperID is 80103 from mnuUserPower and 80101 from mnuUserGroupPower.
    ''' </summary>
    Private Function PUserOrGroupPower(ByVal iUserOrGroupID As Integer, ByVal iOperID As Integer, ByVal sUGName As String) As Boolean
        Select Case iUserOrGroupID
            Case 0 : objMsg.PMsgIDFromXml(60062) : Return False
            Case 1 : objMsg.PMsgIDFromXml(60066) : Return False
            Case Else
                Dim oUserGroupFunctionForm As UserGroupFunctionForm = New UserGroupFunctionForm
                oUserGroupFunctionForm.iFunctionID = iOperID
                oUserGroupFunctionForm.iRecUserOrGroupID = iUserOrGroupID
                ' iSendGroupID comes from the last list selection, so a group call still carries
                ' the group of the user picked before it.
                oUserGroupFunctionForm.iRecGroupID = iSendGroupID
                oUserGroupFunctionForm.sRecUGName = sUGName
                oUserGroupFunctionForm.iSendFuncID = iFunctionID
                oUserGroupFunctionForm.ShowDialog()
                Return True
        End Select
    End Function

    Private Sub UserManageForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        DelInstance(iFunctionID)
    End Sub

    Private Sub UserManageForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Leaves a maximized window as it is and sets every other state, minimized included, to
        ' Normal, so reactivating a minimized form restores it.
        Select Case WindowState
            Case FormWindowState.Maximized
                WindowState = FormWindowState.Maximized
            Case Else
                WindowState = FormWindowState.Normal
        End Select
    End Sub

    Private Sub PUsePosPowerForm(ByVal iUserID As Integer)
        ' The parameter hides the field of the same name. A selected user uses TUserFunc; with no
        ' user, only a group of identity 6 or 7 opens, with its group id passed through the
        ' iUserID property and TUserGroupFunc.
        If iUserID > 0 Then
            Dim oPOSFunctionForm As POSFunctionForm = New POSFunctionForm
            oPOSFunctionForm.iUserID = iUserID
            oPOSFunctionForm.sUserName = sUserOrGroupName
            oPOSFunctionForm.sTableName = "TUserFunc"
            oPOSFunctionForm.ShowDialog()
        ElseIf iGroupPID = 6 Or iGroupPID = 7 Then '收款员
            Dim oPOSFunctionForm As POSFunctionForm = New POSFunctionForm
            oPOSFunctionForm.iUserID = iUserGroupID
            oPOSFunctionForm.sUserName = sUserOrGroupName
            oPOSFunctionForm.sTableName = "TUserGroupFunc"
            oPOSFunctionForm.ShowDialog()
        End If
    End Sub

    Private Sub mnuSortDisPower_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSortDisPower.Click

        '收款员货物分类折扣设置
        If objClientData.PChkPower(30061, 35010) Then
            If UISupportForm.GetInstance(30061) = True Then
                Dim oOperaterClassDiscForm As New OperaterClassDiscForm
                ' The number is converted to the string "30061" for the form Name.
                oOperaterClassDiscForm.Name = 30061
                oOperaterClassDiscForm.iFunctionID = 30061
                oOperaterClassDiscForm.ShowDialog()
            End If
        Else
            objMsg.PMsgIDFromXml(60091)
        End If

    End Sub

#Region " cmuTreeView Code"
    ''' <summary>
    ''' Each context item calls its main-menu handler, and none of those handlers reads sender or e,
    ''' so both paths behave the same.
    ''' </summary>
    Private Sub cmuTreeAddingUser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuTreeAddingUser.Click
        mnuAddingUser_Click(sender, e)
    End Sub

    Private Sub cmuTreeAddingUserGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuTreeAddingUserGroup.Click
        mnuAddingUserGroup_Click(sender, e)
    End Sub

    Private Sub cmuTreeDelUserGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuTreeDelUserGroup.Click
        mnuDelUserGroup_Click(sender, e)
    End Sub

    Private Sub cmuTreeUserGroupPower_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuTreeUserGroupPower.Click
        mnuUserGroupPower_Click(sender, e)
    End Sub

    Private Sub cmuTreeUserPower_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuTreeUserPower.Click
        mnuUserPower_Click(sender, e)
    End Sub

    Private Sub cmuTreePOSPower_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuTreePOSPower.Click
        mnuPOSPower_Click(sender, e)
    End Sub

    Private Sub cmuTreeSortDisPower_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuTreeSortDisPower.Click
        mnuSortDisPower_Click(sender, e)
    End Sub

    Private Sub cmuTreeDelUser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuTreeDelUser.Click
        mnuDelUser_Click(sender, e)
    End Sub

#End Region

    '/// <Summary>
    'Function:右键菜单
    'Purpose:显寻菜单
    'Composed Method
    'Date:2002-7-11
    '/// </Summary>
    Private Sub LsvUser_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LsvUser.MouseDown
        ' MenuItem1 is shown for list clicks and hidden by trvUserGroup_MouseDown, since both
        ' controls share the menu.
        MenuItem1.Visible = True
        If trvUserGroup.SelectedNode Is Nothing Then
            Exit Sub
        End If
        If listDataSet Is Nothing Then
            Exit Sub
        End If
        If e.Button = MouseButtons.Right Then
            ' Starts from the user layout, then adjusts it by the identity of the group selected
            ' in the tree, not by the clicked list item.
            MenuVisible(2)
            Try
                Dim Row As DataRow() = listDataSet.Tables(0).Select("JGroupName= '" & trvUserGroup.SelectedNode.Text.Replace("'", "''") & "'")
                If Row.Length > 0 Then
                    ' For a cashier group, MenuVisible(3) shows group items, and the lines below
                    ' switch back to the user items.
                    If Row(0)("JIdentityID") = 6 Then '判断收款员
                        MenuVisible(3)
                        cmuTreeAddingUserGroup.Visible = False
                        cmuTreeDelUserGroup.Visible = False
                        cmuTreeUserGroupPower.Visible = False
                        cmuTreeUserPower.Visible = True
                        cmuTreeDelUser.Visible = True
                    End If
                    ' Sub-accounts hide MenuItem1 and the query-permission menu; any other
                    ' identity shows that menu again.
                    If Row(0)("JIdentityID") = 7 Then '判断POS收机的子帐号
                        '新增，2008-01-19
                        MenuVisible(4)
                        MenuItem1.Visible = False
                        mnuOpQueryPopedom.Visible = False

                    Else
                        mnuOpQueryPopedom.Visible = True
                    End If
                End If

                ' When no group row matched, Row(0) throws here and the Catch ends the handler, so
                ' the adjustments below are skipped.
                If Row(0)("JIdentityID") <> 6 Or Row(0)("JIdentityID") <> 7 Then
                    cmuTreeDelUserGroup.Visible = False
                    cmuTreeUserGroupPower.Visible = False
                End If
                ' With iVerID 10 the category-discount context item is hidden last, whatever the
                ' layout above showed.
                If SystemPara.iVerID = 10 Then   '贵族版暂时不拆分收款员 20100829
                    cmuTreeSortDisPower.Visible = False
                End If

            Catch oException As Exception
                Return
            End Try

        End If
    End Sub

    Private Sub trvUserGroup_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trvUserGroup.MouseDown
        ' Right-clicking a TreeView does not select the node by itself; selecting it here fires
        ' AfterSelect, so the selection fields are updated before the menu opens. Clicking empty
        ' space keeps the previous node.
        If trvUserGroup.GetNodeAt(e.X, e.Y) IsNot Nothing Then
            trvUserGroup.SelectedNode = trvUserGroup.GetNodeAt(e.X, e.Y)
        End If
        MenuItem1.Visible = False
        If e.Button = MouseButtons.Right Then
            ' The group layout is applied first and replaced when the group's identity is 6 or 7.
            MenuVisible(1)
            Try
                If listDataSet Is Nothing Then
                    Exit Sub
                End If
                ' With no node selected, SelectedNode.Text throws and the Catch below ends the
                ' handler.
                Dim oRows As DataRow() = listDataSet.Tables(0).Select("JGroupName= '" & trvUserGroup.SelectedNode.Text.Replace("'", "''") & "'")
                If oRows.Length > 0 Then
                    If oRows(0)("JIdentityID") = 6 Then '判断收款员
                        MenuVisible(3)
                    End If
                    If oRows(0)("JIdentityID") = 7 Then '判断POS收机的子帐号
                        '新增，2008-01-19
                        MenuVisible(4)
                    End If

                End If

                ' Overrides the group layout: group delete and group permission items stay visible
                ' only for identity 6 or 7, and the permission item also needs iVerID other than
                ' 10.
                If oRows(0)("JIdentityID") = 6 Or oRows(0)("JIdentityID") = 7 Then
                    cmuTreeDelUserGroup.Visible = True
                    If SystemPara.iVerID <> 10 Then   '贵族版暂时不拆分收款员 20100829
                        cmuTreeUserGroupPower.Visible = True
                    End If
                Else
                    cmuTreeDelUserGroup.Visible = False
                    cmuTreeUserGroupPower.Visible = False
                End If
                If SystemPara.iVerID = 10 Then   '贵族版暂时不拆分收款员 20100829
                    cmuTreeSortDisPower.Visible = False
                End If

            Catch oException As Exception
                Return
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Each case sets only some items, and the rest keep their previous visibility, so the result
    ''' also depends on the previous call. The bMemSys branches in cases 1 and 3 only hide POS and
    ''' query items.
    ''' </summary>
    Private Sub MenuVisible(ByVal iMenuType As Integer)
        Select Case iMenuType
            Case 1 ' User Group
                If bMemSys Then
                    mnuPOSPower.Visible = False
                    mnuSortDisPower.Visible = False
                    mnuOpQueryPopedom.Visible = False
                    cmuTreePOSPower.Visible = False
                    cmuTreeSortDisPower.Visible = False
                    mnuUserSupClient.Visible = False
                    mnuUserGoods.Visible = False
                Else
                    cmuTreeAddingUser.Visible = True
                    cmuTreeAddingUserGroup.Visible = True
                    cmuTreeDelUserGroup.Visible = True
                    cmuTreeUserGroupPower.Visible = True
                    cmuTreeBatchUserGroupPower.Visible = True
                    cmuTreeBatchUserGroupPOSPower.Visible = False
                    cmuTreeUserPower.Visible = False
                    mnuPOSPower.Visible = False
                    mnuTreeBatchUserGroupPOSPower.Visible = False
                    cmuTreePOSPower.Visible = False
                    ' The POS item's caption switches between group and user wording to match the
                    ' target PUsePosPowerForm will choose.
                    cmuTreePOSPower.Text = "设置组的POS权限"
                    cmuTreeSortDisPower.Visible = False
                    cmuTreeDelUser.Visible = False
                    mnuUserSupClient.Visible = False
                    mnuUserGoods.Visible = False
                End If
            Case 2 ' User
                cmuTreeAddingUser.Visible = True
                cmuTreeAddingUserGroup.Visible = False
                cmuTreeDelUserGroup.Visible = False
                cmuTreeUserGroupPower.Visible = False
                cmuTreeUserPower.Visible = True
                cmuTreePOSPower.Visible = False
                cmuTreePOSPower.Text = "设置POS权限"
                mnuPOSPower.Text = "设置POS权限"
                cmuTreeBatchUserGroupPower.Visible = False
                cmuTreeBatchUserGroupPOSPower.Visible = False
                cmuTreeSortDisPower.Visible = False
                cmuTreeDelUser.Visible = True
                ' Under iFunctionID 80115 the client-permission menu is left as it was.
                If Not iFunctionID = 80115 Then
                    mnuUserSupClient.Visible = True
                End If
                mnuUserGoods.Visible = True
            Case 3 ' POSuser
                If bMemSys Then
                    mnuPOSPower.Visible = False
                    mnuSortDisPower.Visible = False
                    mnuOpQueryPopedom.Visible = False
                    cmuTreePOSPower.Visible = False
                    cmuTreeSortDisPower.Visible = False
                    mnuUserSupClient.Visible = False
                    mnuUserGoods.Visible = False
                Else
                    cmuTreeAddingUser.Visible = True
                    cmuTreeAddingUserGroup.Visible = True
                    cmuTreeDelUserGroup.Visible = True
                    cmuTreeUserGroupPower.Visible = True
                    cmuTreeUserPower.Visible = False
                    cmuTreePOSPower.Visible = True
                    cmuTreeSortDisPower.Visible = True
                    cmuTreeDelUser.Visible = False
                    mnuPOSPower.Visible = True
                    mnuTreeBatchUserGroupPOSPower.Visible = True
                    If Not iFunctionID = 80115 Then
                        mnuUserSupClient.Visible = True
                    End If
                    mnuUserGoods.Visible = True
                    cmuTreePOSPower.Text = "设置POS权限"
                    ' The tree is recognized by control Name, so renaming trvUserGroup changes
                    ' which branch runs; a Nothing ActiveControl would throw here.
                    If Me.ActiveControl.Name = "trvUserGroup" Then
                        cmuTreeBatchUserGroupPOSPower.Visible = True
                        mnuUserSupClient.Visible = False
                        mnuUserGoods.Visible = False
                        cmuTreeSortDisPower.Visible = False
                        cmuTreeSortDisPower.Visible = False


                        cmuTreePOSPower.Text = "设置组的POS权限"
                        mnuPOSPower.Text = "设置POS权限"
                    End If

                End If

            Case 4 'POS子帐号
                cmuTreeAddingUser.Visible = False
                cmuTreeAddingUserGroup.Visible = False
                cmuTreeDelUserGroup.Visible = False
                cmuTreeUserGroupPower.Visible = False
                cmuTreeUserPower.Visible = False
                cmuTreePOSPower.Visible = True
                cmuTreeSortDisPower.Visible = True
                cmuTreeDelUser.Visible = False
                mnuPOSPower.Visible = True
                mnuTreeBatchUserGroupPOSPower.Visible = True
                mnuUserSupClient.Visible = False
                mnuUserGoods.Visible = False
                ' When the tree has focus, the single POS menu is hidden and only the batch and
                ' context POS items remain.
                If Me.ActiveControl.Name = "trvUserGroup" Then
                    cmuTreeBatchUserGroupPower.Visible = False
                    cmuTreePOSPower.Visible = True
                    cmuTreeBatchUserGroupPOSPower.Visible = True
                    mnuUserSupClient.Visible = False
                    mnuUserGoods.Visible = False
                    cmuTreeSortDisPower.Visible = False
                    mnuPOSPower.Visible = False
                End If

        End Select
        '礼品版不可以批量设置
        If CDbl(Strings.Right(AboutSoftWare.iUserRegCode, 1)) = 6 Then
            mnuTreeBatchUserGroupPOSPower.Visible = False
            mnuBatchUserGroupPower.Visible = False
        End If
    End Sub

    '2007-03-27 往来单位查询权限控制
    Private ofrmUserSupClient As frmUserSupClient

    Private Sub mnuOpQueryPopedom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpQueryPopedom.Click
        ' OwnedForms counts both query-permission windows. With any owned form open and this one
        ' still open, the existing window is brought forward instead of opening a second.
        If Me.OwnedForms.Length > 0 And Not ofrmUserSupClient Is Nothing AndAlso Not ofrmUserSupClient.IsDisposed Then
            ' The window is reused even if a different user is now selected; its iUserID stays the
            ' one it was opened with.
            ofrmUserSupClient.Activate()
            Return
        End If
        ' Like PUserOrGroupPower, rejects user id 0 (nothing selected) and id 1.
        If iUserID = 0 Then
            objMsg.PMsgIDFromXml(60062)
            Exit Sub
        End If
        If iUserID = 1 Then
            objMsg.PMsgIDFromXml(60066)
            Exit Sub
        End If

        ofrmUserSupClient = New frmUserSupClient
        ' The same form class also serves mnuUserGoods with iOpreaType 2; this window uses 1.
        ofrmUserSupClient.iOpreaType = 1
        ofrmUserSupClient.sUser = sUserOrGroupName
        ofrmUserSupClient.iUserID = iUserID
        ' Shown modeless as an owned form, so it stays above this window and closes with it.
        Me.AddOwnedForm(ofrmUserSupClient)
        ofrmUserSupClient.ShowInTaskbar = False
        ofrmUserSupClient.Show()
    End Sub

    Private Sub mnuUserSupClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUserSupClient.Click
        ' The handler ignores its arguments, so passing Nothing opens the same type-1 window as
        ' the menu item.
        Call mnuOpQueryPopedom_Click(Nothing, Nothing)
        Exit Sub
    End Sub

    Private Sub mnuBatchUserGroupPower_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBatchUserGroupPower.Click
        If iUserGroupID = 0 Then
            objMsg.PMsgIDFromXml(60062)
            Exit Sub
        End If
        ' iGroupPID holds the group's JIdentityID, so identity 0 and 1 are refused with messages
        ' even when iUserGroupID is set.
        Select Case iGroupPID
            Case 0 : objMsg.PMsgIDFromXml(60062)
            Case 1 : objMsg.PMsgIDFromXml(60066)
            Case Else
                If objMsg.PMsgBatchUserGroupPower(sUserOrGroupName) Then
                    Dim iIsCover As Integer
                    ' The default button is No (Button2). Yes sends @IsCover = 1 to overwrite
                    ' existing permissions; No sends 0 to add to them.
                    If MessageBox.Show("以覆盖形式进行？(按""否""以添加形式进行, 不影响该组用户已有权限)", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        iIsCover = 1
                    Else
                        iIsCover = 0
                    End If
                    ' A Nothing result from PRunSelectCmd shows message 60740; any other result
                    ' shows 60020.
                    If objClientData.PRunSelectCmd("exec CUserBatchSetupPed @UserGroupID = " & iUserGroupID & ", @IsCover = " & iIsCover) Is Nothing Then
                        objMsg.PMsgIDFromXml(60740)
                    Else
                        objMsg.PMsgIDFromXml(60020)
                    End If
                End If

        End Select
    End Sub


    Private Sub cmuTreeBatchUserGroupPower_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuTreeBatchUserGroupPower.Click
        mnuBatchUserGroupPower_Click(sender, e)
    End Sub

    Private Sub mnuTreeBatchUserGroupPOSPower_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTreeBatchUserGroupPOSPower.Click
        If iUserGroupID = 0 Then
            objMsg.PMsgIDFromXml(60062)
            Exit Sub
        End If
        ' Only identity 6 or 7 continues; any other identity ends the handler with no message.
        Select Case iGroupPID
            Case 0 : objMsg.PMsgIDFromXml(60062)
            Case 1 : objMsg.PMsgIDFromXml(60066)
            Case 6, 7
                If objMsg.PMsgBatchPOSUserGroupPower(sUserOrGroupName) Then
                    ' The group id is passed as the procedure's first positional argument; the
                    ' result is handled as in mnuBatchUserGroupPower.
                    If objClientData.PRunSelectCmd("exec CUserBatchSetupPOSPed " & iUserGroupID) Is Nothing Then
                        objMsg.PMsgIDFromXml(60740)
                    Else
                        objMsg.PMsgIDFromXml(60020)
                    End If
                End If
        End Select
    End Sub

    Private Sub cmuTreeBatchUserGroupPOSPower_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuTreeBatchUserGroupPOSPower.Click
        mnuTreeBatchUserGroupPOSPower_Click(sender, e)
    End Sub

    '2010-02-24 新增，设置货品查询权限
    Private ofrmUserGoods As frmUserSupClient   '设置货品查询权限

    Private Sub mnuUserGoods_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUserGoods.Click
        ' OwnedForms also counts the query-permission window, so the reuse test depends on this
        ' field: with only that other window open, a new goods window is still created.
        If Me.OwnedForms.Length > 0 And Not ofrmUserGoods Is Nothing AndAlso Not ofrmUserGoods.IsDisposed Then
            ofrmUserGoods.Activate()
            Return
        End If
        If iUserID = 0 Then
            objMsg.PMsgIDFromXml(60062)
            Exit Sub
        End If
        If iUserID = 1 Then
            objMsg.PMsgIDFromXml(60066)
            Exit Sub
        End If

        ofrmUserGoods = New frmUserSupClient
        ' Type 2 makes the shared frmUserSupClient form act as the goods-permission window, which
        ' can stay open alongside the type-1 one.
        ofrmUserGoods.iOpreaType = 2
        ofrmUserGoods.sUser = sUserOrGroupName
        ofrmUserGoods.iUserID = iUserID
        Me.AddOwnedForm(ofrmUserGoods)
        ofrmUserGoods.ShowInTaskbar = False
        ofrmUserGoods.Show()
    End Sub
End Class
