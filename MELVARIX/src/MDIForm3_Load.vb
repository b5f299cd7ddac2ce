' Loads the main MDI window. It runs the user and department login dialogs, reads the menu table
' from CFixInfo.xml into oDS, and prunes its rows by registration code, version and client
' settings. The pruned rows then drive the function tree, the desktop list and the double-click
' dispatch to PEventInterface, with each menu node checked against oPopedomForm. The same Load
' path serves the first start and a later re-login (bFirstEnter False). On re-login the previous
' user's ClientPara values are saved first and restored if the department login fails. Toolbar
' handlers route user switching, password change and exit to shared routines.
Imports SystemShare
Imports ClientShare
Imports ClientDataManage

Partial Public Class MDIForm3
    Inherits ImeForm

#Region "  变量定义  "

#End Region

#Region " 加载MDI父窗体 "

    ''' <summary>
    ''' Builds the session in a fixed order: process check, user login, department login, then menu
    ''' pruning and permission setup. After that it applies the UI settings, lays out the panels and
    ''' loads warnings. Any exception inside the main Try shows its message and closes the form.
    ''' </summary>
    Private Sub MDIForm3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sUserName As String, bOldAmtPower As Boolean, bOldQueryCost As Boolean, iOldParentGroupID As Integer, iOldInformID As Integer, iOldID As Integer
        ' Turning off the cross-thread check lets code on other threads touch controls without
        ' raising InvalidOperationException.
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
        imgWarning.Images.Add("", CType(My.Resources.Alert_03_005, Image))

        If SystemPara.bServerTry = True Then
            lblEdition.Visible = True
        End If
        ' Any failure in PAddFilewall is swallowed so that startup carries on.
        Try
            sysFunction.PAddFilewall(Application.StartupPath, "MELVARIX.exe")
        Catch objE As Exception

        End Try
        Try
            Dim oClient As New SystemLogic
            ' When PChkProc returns True, iStartStep is set to 10 and the form closes before any
            ' login dialog is shown.
            If oClient.PChkProc("MELVARIX") = True Then
                ClientPara.iStartStep = 10
                Me.Close()
                Exit Sub
            End If

            ' On re-login, the current user's ClientPara values are saved so that a cancelled
            ' department login can put them back further down.
            If bFirstEnter = False Then
                iOldID = ClientPara.iUserID
                sUserName = ClientPara.sUserName
                bOldAmtPower = ClientPara.bAmtPower
                bOldQueryCost = ClientPara.bQueryCost
                iOldInformID = ClientPara.iSendInformID
                iOldParentGroupID = ClientPara.iParentGroupID
            End If
            Dim oStart As System.Windows.Forms.Form = Nothing
            ' The StartSoft splash form is created only on the first entry, and it is closed once
            ' PPreShow returns.
            If bFirstEnter = True Then
                oStart = New StartSoft
                Cursor.Current = Cursors.WaitCursor
            End If
            Dim oFormUser As New UserManage.UserLoginForm
            With oFormUser
                ' On the first entry, PPreShow runs before the dialog with iFunctionID 0, and a
                ' failed bPass at that point closes the form without showing the dialog. On
                ' re-login, function code 80001 is used, the same code the change-user button
                ' passes.
                If bFirstEnter = True Then
                    .iFunctionID = 0
                    oFormUser.PPreShow()
                    oStart.Close()
                    Cursor.Current = Cursors.Default
                    If oFormUser.bPass = False Then
                        Me.Close()
                        Exit Sub
                    End If
                Else
                    .ShowInTaskbar = False
                    .iFunctionID = 80001
                End If
                .ShowDialog()

                ' A failed user login closes the form only on the first entry; on re-login the
                ' method simply falls through to PCustomField.
                If oFormUser.bPass = False Then
                    If bFirstEnter = True Then
                        Me.Close()
                        Exit Sub
                    End If
                Else
                    Dim oDeptForm As New UserManage.DeptLoginForm
                    oDeptForm.iFunctionID = 0
                    oDeptForm.ShowDialog()

                    ' Only a passed department login rebuilds the menu data. Every Rows.Remove
                    ' below deletes rows from oDS.Tables(0) itself, so every later Select, tree
                    ' build and permission check sees only the rows that remain.
                    If oDeptForm.bPass = True Then
                        oDS = New DataSet
                        Dim DRow As DataRow
                        Dim DRs As DataRow()
                        ' ReadSchema takes the column types from the schema stored in the file, so
                        ' numeric comparisons on JID and JParentID work in Select filters.
                        oDS.ReadXml(Application.StartupPath & "\CFixInfo.xml", XmlReadMode.ReadSchema)
                        ' PAddedFirstItem receives the top-level rows before any pruning happens.
                        DRs = oDS.Tables(0).Select(" JParentID=1")
                        PAddedFirstItem(DRs)

                        ' These rows are removed for every user and version.
                        DRs = oDS.Tables(0).Select("JID in (61980,30627,30621,31205,61983,30210,30222)")
                        If DRs.Length >= 1 Then
                            For Each DRow In DRs
                                oDS.Tables(0).Rows.Remove(DRow)
                            Next
                        End If

                        ' The Right(…, 1) checks below look only at the last character of the
                        ' registration code.
                        If Strings.Right(AboutSoftWare.iUserRegCode, 1) = "3" Then
                            DRs = oDS.Tables(0).Select("JID in (850516,61825,61826,85048,85060, 61327)")
                            If DRs.Length >= 1 Then
                                For Each DRow In DRs
                                    oDS.Tables(0).Rows.Remove(DRow)
                                Next
                            End If
                        End If

                        ' iFunctionID is read back from the login form after the dialog has
                        ' closed, so the value that counts is the one the dialog left, 0 or 80013.
                        If oFormUser.iFunctionID = 0 OrElse oFormUser.iFunctionID = 80013 Then
                            DRs = oDS.Tables(0).Select("JID in (30210,30222)")
                            For Each DRow In DRs
                                oDS.Tables(0).Rows.Remove(DRow)
                            Next
                        End If
                        If Not AboutSoftWare.iUserRegCode = "1000013268" And Not AboutSoftWare.iUserRegCode = "1000089368" And Not AboutSoftWare.iUserRegCode = "1000130868" Then
                            DRs = oDS.Tables(0).Select("JID in (61406,62001,61407)")
                            If DRs.Length >= 1 Then
                                For Each DRow In DRs
                                    oDS.Tables(0).Rows.Remove(DRow)
                                Next
                            End If
                        End If

                        If Not AboutSoftWare.iUserRegCode = "1006216743" Then
                            DRs = oDS.Tables(0).Select("JID in (61530)")
                            If DRs.Length >= 1 Then
                                For Each DRow In DRs
                                    oDS.Tables(0).Rows.Remove(DRow)
                                Next
                            End If
                        End If

                        ' The division is floating point, so only iVerID 60 gives exactly 6. For
                        ' example, 61 / 10 = 6.1, so version 61 takes the rename.
                        If SystemPara.iVerID / 10 <> 6 Then
                            DRs = oDS.Tables(0).Select("JID = 30011")
                            If DRs.Length >= 1 Then
                                ' The menu caption becomes the sColor value followed by "设置".
                                DRs(0)("JClassName") = ClientPara.sColor & "设置"
                            End If
                        End If
                        If Not Strings.Right(AboutSoftWare.iUserRegCode, 1) = "8" Then
                            DRs = oDS.Tables(0).Select("JID in (1231)")
                            If DRs.Length >= 1 Then
                                For Each DRow In DRs
                                    oDS.Tables(0).Rows.Remove(DRow)
                                Next
                            End If
                        End If

                        If Not AboutSoftWare.iUserRegCode = "1006672543" Then
                            DRs = oDS.Tables(0).Select("JID in (61827)")
                            If DRs.Length >= 1 Then
                                For Each DRow In DRs
                                    oDS.Tables(0).Rows.Remove(DRow)
                                Next
                            End If
                        End If

                        If ClientPara.bGenericBillType = True Then
                            ' AND binds tighter than OR in the filter, so it matches JID 1201
                            ' named 直拨销售单 or JID 1101 named 直拨采购单.
                            DRs = oDS.Tables(0).Select("JID in (1201) and JClassName='直拨销售单'or JID in (1101) and JClassName='直拨采购单'")
                            If DRs.Length >= 1 Then
                                For Each DRow In DRs
                                    oDS.Tables(0).Rows.Remove(DRow)
                                Next
                            End If
                        End If

                        ' Rows 31010, 30902 and 30301 stay only for version 110; rows 30188 and
                        ' 30120 stay only for version 20.
                        If SystemPara.iVerID <> 110 Then
                            DRs = oDS.Tables(0).Select("JID in (31010,30902, 30301)")
                            For Each DRow In DRs
                                oDS.Tables(0).Rows.Remove(DRow)
                            Next
                        End If
                        If SystemPara.iVerID <> 20 Then
                            DRs = oDS.Tables(0).Select("JID in (30188,30120)")
                            For Each DRow In DRs
                                oDS.Tables(0).Rows.Remove(DRow)
                            Next
                        End If

                        ' A registration code ending in "3" also loses these rows, on top of the
                        ' earlier removal for the same suffix.
                        Select Case Strings.Right(AboutSoftWare.iUserRegCode, 1)
                            Case "3"
                                DRs = oDS.Tables(0).Select("JID in (1515,151599,61311)")
                                For Each DRow In DRs
                                    oDS.Tables(0).Rows.Remove(DRow)
                                Next

                        End Select

                        ' PSelectTreeMenuDS receives the pruned DataSet, so permission lookups
                        ' work only on the menu rows that are left.
                        oPopedomForm = New UserManage.PopedomControl
                        oPopedomForm.PSelectTreeMenuDS(oDS)

                        objClientData = UISupportForm.objClientData
                        If bFirstEnter = False Then
                            ' On re-login the message panel counter is reset to 0.
                            iAddMsgPnl = 0
                        End If


                        oPopedomForm = New UserManage.PopedomControl
                        ' PSetMDILoadValue runs only after oDS, objClientData and iAddMsgPnl have
                        ' been set for the new session.
                        Call PSetMDILoadValue()

                        '用户登陆进入系统后,最大化显示
                        Me.WindowState = FormWindowState.Maximized
                        ' When bNetAdvise is on, the warning timer starts and bStartChkMsg is set
                        ' so that messages get polled.
                        If ClientPara.bNetAdvise = True Then
                            tmeWarning.Enabled = True
                            bStartChkMsg = True
                        End If


                    Else
                        ' A failed department login closes the form on the first entry. On
                        ' re-login it puts back the six ClientPara values saved before the
                        ' dialogs.
                        If bFirstEnter = True Then
                            Me.Close()
                            Exit Sub
                        Else
                            ClientPara.iUserID = iOldID
                            ClientPara.sUserName = sUserName
                            ClientPara.bAmtPower = bOldAmtPower
                            ClientPara.bQueryCost = bOldQueryCost
                            ClientPara.iSendInformID = iOldInformID
                            ClientPara.iParentGroupID = iOldParentGroupID
                        End If
                    End If
                End If
            End With

            ' PCustomField applies the color and size settings on every path that reaches this
            ' line, including a failed re-login.
            ClientLogic.PCustomField(Me, ClientPara.sColor, ClientPara.sSize)
        Catch objE As Exception
            MessageBox.Show(objE.Message)
            Me.Close()
            Exit Sub
        End Try



        ' Each dock panel is made Visible and then AutoHide, so it is laid out first and then
        ' collapsed to an auto-hide tab.
        dopWarning.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
        dopWarning.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
        dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
        dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
        ' -1 marks that no child or parent tree node is open yet.
        iOpenedCNode = -1
        iOpenedPNode = -1
        '加载消息
        Call PAutoWarningByCurUser()
    End Sub
    ''' <summary>
    ''' Builds the list-view forms, the guide page and the function tree from oDS. The class-level
    ''' iLoop tells the first call (0), which runs PLoadByInform, from later calls, which re-show
    ''' the docked panels and bars. iLoop is set to 1 afterwards.
    ''' </summary>
    Private Sub PAddLsvMenu()
        '显示版本外,把报表、信息、桌面放到LsvItem无中

        PShowLsvInForm()
        PAddManualPage()
        PAddTreeviewNode()
        xtmmMDIForm.Pages(oStartLsvForm).MdiChild.TabIndex = 2
        oStartLsvForm.Focus()
        '加载信息
        If iLoop = 0 Then
            PLoadByInform()
        Else
            dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
            dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
            pctInfoAndReport.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
            dopFunction.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
            bStatus.Visible = True
            pnlLinkLabel.Visible = True
            Bar3.Visible = True
            Bar2.Visible = True
        End If
        iLoop = 1
        tipShowLsvInfo.SetToolTip(lsvReport, "右击鼠标自定义图标")
        tipShowLsvInfo.SetToolTip(lsvInfo, "右击鼠标自定义图标")
        tipShowLsvInfo.SetToolTip(lsvDeskTop, "右击鼠标自定义图标")


    End Sub
    ''' <summary>
    ''' Creates the Manual MDI child only once, while it has no page. Later calls just hand it the
    ''' current oPopedomForm, so a new user's permissions replace the old ones.
    ''' </summary>
    Private Sub PAddManualPage()

        If xtmmMDIForm.Pages(oManual) Is Nothing Then
            oManual = New Manual
            oManual.MdiParent = Me
            oManual.Text = "业务指南"
            oManual.oPopedomForm = oPopedomForm
            oManual.Show()
        Else
            oManual.oPopedomForm = oPopedomForm
        End If
    End Sub

    ''' <summary>
    ''' Recursively attaches the children of menu row iID to oNode, in JOrderID order, keeping only
    ''' rows that pass PPassByPopedom. Any exception is swallowed, which stops building the rest of
    ''' that subtree.
    ''' </summary>
    Public Sub PAddTrvMeun(ByVal iID As Integer, ByVal oNode As TreeNode)
        Dim DRows As DataRow(), DRow As DataRow
        Dim Node As TreeNode
        Dim iLoop As Integer
        Try
            iLoop = 0
            DRows = oDS.Tables(0).Select("JParentID = " & iID, "JOrderID Asc")
            ' Under 85015 only the listed JIDs are shown, even if other children exist.
            If iID = 85015 Then
                DRows = oDS.Tables(0).Select("JParentID = " & iID & " AND JID IN (1314, 30091, 20018, 1304, 30092, 1203, 1103, 1216, 20042, 20016, 85018)", "JOrderID ASC")
            End If
            If Not DRows Is Nothing Then
                For Each DRow In DRows
                    If oPopedomForm.PPassByPopedom(CInt(DRow("JID"))) = True Then
                        iLoop = 1
                        Node = New TreeNode
                        Node.Text = CType(DRow("JClassName"), String)
                        Node.Tag = DRow("JID")
                        ' Fixed captions replace the table captions for 1314, 20018 and 85018
                        ' under 85015, and for 130499 under 85018.
                        If iID = 85015 Then
                            Dim chVal As Integer = Integer.Parse(CStr(DRow("JID")))
                            If chVal = 1314 Then Node.Text = "补货单"
                            If chVal = 20018 Then Node.Text = "审核补货单"
                            If chVal = 85018 Then Node.Text = "单据查询"
                        ElseIf iID = 85018 Then
                            Dim chVal As Integer = Integer.Parse(CStr(DRow("JID")))
                            If chVal = 130499 Then Node.Text = "配货单"
                        End If

                        ' Rows 1304, 30092 and 130499 are attached as leaves when
                        ' iMoveOutBillSeleID is 1. Otherwise the node is not added to oNode, and
                        ' its children are built only into that detached node.
                        If Node.Tag = 1304 Or Node.Tag = 30092 Or Node.Tag = 130499 Then
                            If ClientPara.iMoveOutBillSeleID = 1 Then
                                oNode.Nodes.Add(Node)
                            Else
                                PAddTrvMeun(CInt(DRow("JID")), Node)
                            End If
                        Else
                            oNode.Nodes.Add(Node)
                            PAddTrvMeun(CInt(DRow("JID")), Node)
                        End If

                    End If
                Next
                ' When children exist but none passed the permission check, oNode is removed from
                ' its parent, so a menu whose entries are all denied disappears. A top-level node
                ' that is not attached yet is dropped by PAddTreeviewNode instead.
                If iLoop = 0 And Not oNode Is Nothing Then
                    Dim DRTemp As DataRow() = oDS.Tables(0).Select("JParentID =" & oNode.Tag, "JOrderID Asc")
                    If Not DRTemp.Length = 0 Then
                        oNode.Remove()
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds trvSystemFun from the top-level rows, in JOrderID order, filling iFunID with their
    ''' JIDs as it goes.
    ''' </summary>
    Private Sub PAddTreeviewNode()
        Dim DRows As DataRow(), DRow As DataRow
        Dim iLoop As Integer
        trvSystemFun.Nodes.Clear()
        DRows = oDS.Tables(0).Select("JParentID=1", "JOrderID")
        ReDim iFunID(DRows.Length - 2)
        For Each DRow In DRows
            ' 85051 and 85001 are always skipped. 86020 is shown only when the registration code
            ' ends in 5 or 8 and iVerID is 30, 40 or 90. Mid from position Length returns the last
            ' character.
            If DRow("JID") = 85051 Or DRow("JID") = 85001 Then
            ElseIf DRow("JID") = 86020 And Not (Mid(AboutSoftWare.iUserRegCode, AboutSoftWare.iUserRegCode.Length) = 5 Or Strings.Right(AboutSoftWare.iUserRegCode, 1) = 8) Then
            ElseIf DRow("JID") = 86020 And Not (SystemPara.iVerID = 30 Or SystemPara.iVerID = 40 Or SystemPara.iVerID = 90) Then
            Else
                ' 85050, 85041 and 85032 still get a tree node, but their iFunID slot is left
                ' unset even though iLoop advances.
                If Not (DRow("JID") = 85050 Or DRow("JID") = 85041 Or DRow("JID") = 85032) Then iFunID(iLoop) = CInt(DRow("JID"))
                Dim Node As New TreeNode
                Dim sChildCaption As String = CType(DRow("JClassName"), String)
                ' The caption is cut before its last "(", so "Name(X)" shows as "Name".
                sChildCaption = Mid(sChildCaption, 1, sChildCaption.LastIndexOf("("))

                Node.Text = sChildCaption
                If DRow("JID") = 85015 Then Node.Text = "连锁配送"
                Node.Tag = DRow("JID")
                PAddTrvMeun(DRow("JID"), Node)
                ' A top-level node is added only when at least one child survived the permission
                ' filter.
                If Node.Nodes.Count = 0 Then
                Else
                    trvSystemFun.Nodes.Add(Node)
                End If
                iLoop += 1
            End If
        Next
        If Not trvSystemFun.Nodes.Count = 0 Then
            trvSystemFun.SelectedNode = trvSystemFun.Nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' A desktop item with no child rows runs its JID through PEventInterface. Otherwise the list
    ''' is replaced by the child rows, each tagged with its JID, so the next double click drills one
    ''' level deeper.
    ''' </summary>
    Private Sub PDoubleClick()
        Dim DRows As DataRow() = oDS.Tables(0).Select("JParentID =" & lsvDeskTop.SelectedItems(0).Tag)
        If DRows.Length = 0 And lsvDeskTop.SelectedItems.Count > 0 Then
            PEventInterface(CInt(lsvDeskTop.SelectedItems(0).Tag))
        Else
            Dim iLoop As Integer, DRow As DataRow
            iLoop = 0
            If Not DRows.Length = 0 Then lsvDeskTop.Clear()
            For Each DRow In DRows
                lsvDeskTop.Items.Add(DRow("JClassName"))
                lsvDeskTop.Items(iLoop).Tag = DRow("JID")
                iLoop += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Only leaf nodes act. These three captions map to fixed function codes instead of the node's
    ''' Tag; every other leaf passes its Tag.
    ''' </summary>
    Private Sub TrvDoubleClick(ByVal trv As TreeNode)
        Dim Dr As DataRow() = oDS.Tables(0).Select("JParentID =" & trv.Tag)
        If Dr.Length = 0 And Not trv.Tag Is Nothing Then
            Select Case trv.Text
                '以下三句是不显示多仓库进入菜单的菜单点时不能弹出单据的解决方法
                Case "部门资料"
                    PEventInterface(80057)
                Case "直拨采购单"
                    PEventInterface(80058)
                Case "直拨销售单"
                    PEventInterface(80059)
                Case Else
                    PEventInterface(CInt(trv.Tag))
            End Select
        End If
    End Sub
#Region "  + 换用户    "

    ''' <summary>
    ''' Passes 80001, the same function code Load uses for a re-login.
    ''' </summary>
    Private Sub barbtnReUser_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnReUser.ItemClick
        Call PReplaceInput(80001)
    End Sub

#End Region

#Region "  + 改密码    "

    ''' <summary>
    ''' Passes function code 80002 to PReplacePassWord.
    ''' </summary>
    Private Sub bbtnRePwd_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnRePwd.ItemClick
        Call PReplacePassWord(80002)
    End Sub

#End Region

#Region "  + 退出系统  "
    ''' <summary>
    ''' Leaves the application through PExitSystem.
    ''' </summary>
    Private Sub bbtnExit_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExit.ItemClick
        Call PExitSystem()
    End Sub

#End Region

#End Region

End Class
