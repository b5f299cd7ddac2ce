' Runs the main MDI window's lifetime. On load it checks for a second running instance, runs user
' and department login, and builds the top menu from a fixed XML table filtered by registration
' code, version and settings. It then sets up the status bar, the home form, the message timer and
' the title. The same load path serves both the first start and a later user switch, told apart by
' bFirstEnter; on a switch the previous ClientPara login values are saved first and written back
' if department login fails. ClientPara.iStartStep is shared with the Closing handler, which uses
' it to decide whether to prompt, write the log and exit.
Imports Microsoft.VisualBasic.ControlChars
Imports System
Imports System.Data
Imports System.Drawing.Printing
Imports ClientShare
Imports UserManage
Imports SystemShare
Imports ClientDataManage
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraNavBar
Imports QueryClient
Imports BasicEdit
Imports UserManage.LoginSoftWare

Partial Public Class MDIForm
    Inherits SystemShare.ImeForm

    Private Sub MDIForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim bIsBussPeriod As Boolean
        Dim bIsQueryCost As Boolean

        Dim iUserID As Integer
        Dim sUserName As String = Nothing
        Dim iInformID As Integer
        Dim iParentGroupID As Integer

        Dim oSystemLogic As SystemShare.SystemLogic

        Try
            ' Adds a firewall entry for the program's executable; any failure is swallowed so
            ' startup continues.
            sysFunction.PAddFilewall(Application.StartupPath, "MELVARIX.exe")
        Catch ex As Exception

        End Try

        Try
            oSystemLogic = New SystemShare.SystemLogic

            ' When PChkProc reports the program already running, iStartStep is set to 10, which is
            ' below 100, so MDIForm_Closing returns at once and the window closes without asking
            ' or writing the log.
            If oSystemLogic.PChkProc("MELVARIX") Then  '检测到程序已经运行
                ClientPara.iStartStep = 10
                '又因为登录窗体提示
                Me.Close()
                Return
            End If

            ' bFirstEnter False means the form is being entered again to switch user; the current
            ' login values are kept here so they can be restored if department login is not
            ' passed.
            If bFirstEnter = False Then
                iUserID = ClientPara.iUserID
                sUserName = ClientPara.sUserName
                bIsBussPeriod = ClientPara.bAmtPower
                bIsQueryCost = ClientPara.bQueryCost

                iInformID = ClientPara.iSendInformID

                iParentGroupID = ClientPara.iParentGroupID
            End If

            Dim oStartSoft As SystemShare.StartSoft = Nothing
            ' The startup splash and wait cursor appear only on first start; PPreShow runs before
            ' the splash is closed, and a False bPass from it ends the program before the login
            ' dialog is shown.
            If bFirstEnter = True Then
                oStartSoft = New SystemShare.StartSoft
                Cursor.Current = Cursors.WaitCursor
            End If

            Dim oUserLoginForm As New UserManage.UserLoginForm
            If bFirstEnter = True Then
                oUserLoginForm.iFunctionID = 0
                oUserLoginForm.PPreShow()

                oStartSoft.Close()
                Cursor.Current = Cursors.Default

                If oUserLoginForm.bPass = False Then
                    '没有启动程序（有可能用户未点击“同意”按钮）；需提示
                    Close()
                    Return
                End If
            Else
                ' Function ID 80001 marks the login as a user switch rather than a first start;
                ' iFunctionID is read again after the dialogs to decide on rows 30210 and 30222.
                oUserLoginForm.iFunctionID = 80001
            End If
            oUserLoginForm.ShowDialog()

            If oUserLoginForm.bPass = True Then
                Dim oDeptLoginForm As New UserManage.DeptLoginForm
                oDeptLoginForm.iFunctionID = 0
                oDeptLoginForm.ShowDialog()

                ' Only with both user and department login passed is the shared client data taken
                ' and the menu rebuilt; otherwise a first start closes and a switch restores the
                ' saved values.
                If oDeptLoginForm.bPass = True Then '机构达到要求
                    objClientData = UISupportForm.objClientData
                    If bFirstEnter = False Then
                        iAddMsgPnl = 0
                    End If
                    '装载菜单：注释掉不需要用到的菜单

                    oMenuParaDS = New DataSet
                    oMenuParaDT = New DataTable
                    ' The menu definition table comes from CFixInfo.XML; each following block
                    ' removes rows by JID so those entries never become menu items, and later
                    ' blocks work on what earlier blocks left.
                    oMenuParaDS = ClientLogic.PSelectFromHostXml("CFixInfo.XML", "")

                    'JID=61980：库房组成（操作）
                    Dim arrSelDataRows() As DataRow = oMenuParaDS.Tables(0).Select("JID in (61980,30627,30621,31205,61983)")  '操作权限表
                    If arrSelDataRows.Length > 0 Then
                        For Each dtrCurrent As DataRow In arrSelDataRows
                            oMenuParaDS.Tables(0).Rows.Remove(dtrCurrent)
                        Next
                    End If

                    ' The last character of the registration code picks the edition; e.g. a code
                    ' ending in 3 also drops rows 850516, 61825, 61826, 85048, 85060 and 61327.
                    If Microsoft.VisualBasic.Right(AboutSoftWare.iUserRegCode, 1) = "3" Then  '隐藏“零售”、“局域网”，仅有“销售”、“供应商”，
                        arrSelDataRows = oMenuParaDS.Tables(0).Select("JID in (850516,61825,61826,85048, 85060, 61327)") '零售
                        If arrSelDataRows.Length > 0 Then
                            For Each dtrCurrent As DataRow In arrSelDataRows
                                oMenuParaDS.Tables(0).Rows.Remove(dtrCurrent)
                            Next
                        End If
                    End If

                    ' Rows 61406, 62001 and 61407 are kept only for the three listed registration
                    ' codes and removed for every other code; the two blocks below follow the same
                    ' pattern for single codes.
                    If AboutSoftWare.iUserRegCode = "1000013268" Or AboutSoftWare.iUserRegCode = "1000089368" Or AboutSoftWare.iUserRegCode = "1000130868" Then

                    Else
                        arrSelDataRows = oMenuParaDS.Tables(0).Select("JID in (61406,62001,61407)")  '操作权限表
                        If arrSelDataRows.Length > 0 Then
                            For Each dtrCurrent As DataRow In arrSelDataRows
                                oMenuParaDS.Tables(0).Rows.Remove(dtrCurrent)
                            Next
                        End If
                    End If

                    If AboutSoftWare.iUserRegCode = "1006216743" Then

                    Else
                        arrSelDataRows = oMenuParaDS.Tables(0).Select("JID in (61530)")  '操作权限表
                        If arrSelDataRows.Length > 0 Then
                            For Each dtrCurrent As DataRow In arrSelDataRows
                                oMenuParaDS.Tables(0).Rows.Remove(dtrCurrent)
                            Next
                        End If
                    End If

                    ' Row 1231 stays only when the registration code ends in 8.
                    If Microsoft.VisualBasic.Right(AboutSoftWare.iUserRegCode, 1) <> "8" Then  '隐藏：不显示销售批发”里面的“商品只读查询”功能(强制全部权限)
                        arrSelDataRows = oMenuParaDS.Tables(0).Select("JID in (1231)")
                        If arrSelDataRows.Length > 0 Then
                            For Each dtrCurrent As DataRow In arrSelDataRows
                                oMenuParaDS.Tables(0).Rows.Remove(dtrCurrent)
                            Next
                        End If
                    End If

                    If AboutSoftWare.iUserRegCode = "1006672543" Then
                    Else
                        arrSelDataRows = oMenuParaDS.Tables(0).Select("JID in (61827)")  '操作权限表
                        If arrSelDataRows.Length > 0 Then
                            For Each dtrCurrent As DataRow In arrSelDataRows
                                oMenuParaDS.Tables(0).Rows.Remove(dtrCurrent)
                            Next
                        End If
                    End If

                    '如果勾选“遵循商品模板”，则隐藏“直拨”功能
                    If ClientPara.bGenericBillType = True Then
                        ' Removes row 1201 only when its name is the direct sale bill and row 1101
                        ' only when it is the direct purchase bill, so other rows sharing those
                        ' JIDs stay.
                        arrSelDataRows = oMenuParaDS.Tables(0).Select("JID in (1201) and JClassName='直拨销售单'or JID in (1101) and JClassName='直拨采购单'") '操作权限表
                        If arrSelDataRows.Length > 0 Then
                            For Each dtrCurrent As DataRow In arrSelDataRows
                                oMenuParaDS.Tables(0).Rows.Remove(dtrCurrent)
                            Next
                        End If
                    End If

                    ' Rows 31010, 30902 and 30301 are kept only when the version ID is exactly
                    ' 110.
                    If SystemPara.iVerID <> 110 Then '直接调入
                        arrSelDataRows = oMenuParaDS.Tables(0).Select("JID in (31010,30902, 30301)") '操作权限表
                        If arrSelDataRows.Length > 0 Then
                            For Each dtrCurrent As DataRow In arrSelDataRows
                                oMenuParaDS.Tables(0).Rows.Remove(dtrCurrent)
                            Next
                        End If
                    End If

                    ' Checks the function ID as the login dialog left it, so a first start (0) or
                    ' 80013 removes rows 30210 and 30222.
                    If oUserLoginForm.iFunctionID = 0 OrElse oUserLoginForm.iFunctionID = 80013 Then
                        arrSelDataRows = oMenuParaDS.Tables(0).Select("JID in (30210,30222)")   '操作权限表
                        For Each dtrCurrent As DataRow In arrSelDataRows
                            oMenuParaDS.Tables(0).Rows.Remove(dtrCurrent)
                        Next
                    End If
                    '根据"是否在一个母菜单下显示"参数关联子菜单、父菜单
                    If oMenuParaDS Is Nothing = False Then
                        ' Overwrites the captions of fixed parent rows; the letter after & becomes
                        ' the menu's keyboard accelerator, e.g. JID 85050 opens with Alt+R.
                        For Each drCurrent As DataRow In oMenuParaDS.Tables(0).Rows
                            Dim iJID As Integer
                            iJID = CType(drCurrent("JID"), Integer)
                            Select Case iJID
                                Case 85050
                                    drCurrent.Item("JClassName") = "报表(&R)"
                                Case 85057
                                    drCurrent.Item("JClassName") = "账本(&Q)"
                                Case 85012
                                    drCurrent.Item("JClassName") = "零售(&V)"
                                Case 86010
                                    drCurrent.Item("JClassName") = "VMI(&S)"
                                Case 85058
                                    drCurrent.Item("JClassName") = "会员(&K)"
                                Case 86020
                                    drCurrent.Item("JClassName") = "售后(&W)"
                                Case 85021
                                    drCurrent.Item("JClassName") = "财务(&W)"
                                Case 85015
                                    drCurrent.Item("JClassName") = "连锁(&I)"
                                Case 85060
                                    drCurrent.Item("JClassName") = "分销(&Z)"
                                Case Else

                            End Select
                        Next
                    End If
                    oMenuParaDT = oMenuParaDS.Tables(0)
                    oPopedomForm = New UserManage.PopedomControl
                    If bFirstEnter = False Then
                        ' On a user switch the old top-level links are cleared so the rebuilt menu
                        ' does not duplicate them.
                        MainMenu.ItemLinks.Clear()
                    End If

                    ' Top-level menus are the rows with JOrderID 110 to 220 under object
                    ' 1000000001, sorted by JOrderID so the bar keeps that order; the JID becomes
                    ' the item Id that PPassByPopedom checks before PAddItems is given the item.
                    arrSelDataRows = oMenuParaDT.Select("JOrderID >= 110 and JOrderID <= 220 and JObjectID = 1000000001", "JOrderID")
                    For Each dtrCurrent As DataRow In arrSelDataRows
                        oMainSubItem = New BarSubItem
                        oMainSubItem.Caption = dtrCurrent.Item("JClassName")
                        oMainSubItem.Id = CType(dtrCurrent.Item("JID"), Integer)
                        '根据权限添加父菜单
                        If oPopedomForm.PPassByPopedom(oMainSubItem.Id) Then
                            MainMenu.AddItem(oMainSubItem)
                            PAddItems(oMainSubItem)
                        End If
                    Next

                    ' Runs after oPopedomForm exists, since PSetMDILoadValue hands it to the home
                    ' form.
                    PSetMDILoadValue()
                    Me.WindowState = FormWindowState.Maximized

                    ' The warning timer runs only when network advice is on, and bStartChkMsg lets
                    ' tmeWarning_Tick start the message worker.
                    If ClientPara.bNetAdvise = True Then
                        tmeWarning.Enabled = True
                        bStartChkMsg = True
                    End If
                    PAutoWarningByCurUser() '更新语音

                    ' After a switch, the all-user data is reloaded and bChangeUser records that
                    ' the user changed.
                    If bFirstEnter = False Then
                        Dim obj As New UserManage.LoginSoftWare
                        obj.PGetDataForAllUserDS()
                        bChangeUser = True
                    End If

                    oMsgExchangeForm = MsgExchangeForm.getMyInstance

                    ' Right returns a string that is compared with the numeric Case 8; for any
                    ' other last character the title changes only when iDALPara(4) equals the one
                    ' listed value, otherwise the existing title stays.
                    Select Case Microsoft.VisualBasic.Right(AboutSoftWare.iUserRegCode, 1)
                        Case 8
                            Me.Text = PDispTitleNameByVer(BasicClientData.iDALPara(4), "云帆ERP.NET客户机 - ")
                        Case Else
                            If BasicClientData.iDALPara(4) = 1009956943 Then
                                Me.Text = PDispTitleNameByVer(BasicClientData.iDALPara(4), "云帆进销存网络版 - ")
                            End If
                    End Select

                Else '需要重新登录

                    If bFirstEnter = True Then
                        '没有启动程序（有可能用户未点击“同意”按钮）；需提示
                        Me.Close()
                        Return
                    Else
                        ' Department login failed after a switch: the values saved at the start
                        ' are written back so the previous user stays logged in.
                        ClientPara.iUserID = iUserID
                        ClientPara.sUserName = sUserName
                        ClientPara.bAmtPower = bIsBussPeriod
                        ClientPara.bQueryCost = bIsQueryCost
                        ClientPara.iSendInformID = iInformID

                        ClientPara.iParentGroupID = iParentGroupID

                    End If
                End If
            Else
                ' User login not passed: a first start closes, while a switch keeps the window
                ' open.
                If bFirstEnter = True Then
                    '没有启动程序（有可能用户未点击“同意”按钮）；需提示
                    Me.Close()
                    Return
                End If
            End If
        Catch ex As Exception
            ' Any load error is only shown as a message and BarMenuItem still runs; the early
            ' Return paths skip it.
            MessageBox.Show(ex.Message)
        End Try
        BarMenuItem()
    End Sub

    ''' <summary>
    ''' Removes each top-level submenu link whose VisibleLinks count is zero. After a removal the
    ''' indexes shift and the loop bound was fixed when the loop began, so it restarts from index 0;
    ''' e.g. links [A empty, B, C empty] removes A, restarts, then finds C at index 1 and removes
    ''' it.
    ''' </summary>
    Private Sub BarMenuItem()
ReStart:
        For i As Integer = 0 To BarManager.MainMenu.ItemLinks.Count - 1
            Dim Item As BarSubItemLink = CType(MainMenu.ItemLinks(i), BarSubItemLink)
            If Item.VisibleLinks.Count = 0 Then
                BarManager.MainMenu.ItemLinks.RemoveAt(i)
                GoTo ReStart
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the window title by appending an industry name chosen from the version and
    ''' registration code; combinations that match no case return Nothing.
    ''' </summary>
    Private Function PDispTitleNameByVer(ByVal iUserRegCode As Integer, ByVal sTitleName As String) As String
        ' Integer part of iVerID/10 joined with the last digit of the code; e.g. iVerID 45 and a
        ' code ending in 8 give "4" & "8" = "48", the general industry case, while iVerID 110
        ' gives three characters, which no case matches.
        Dim sVerCode As String = Int(SystemPara.iVerID / 10) & Microsoft.VisualBasic.Right(iUserRegCode, 1)

        Select Case sVerCode

            Case 33, 35, 38
                PDispTitleNameByVer = sTitleName + "电子行业"
            Case 43, 45, 48
                PDispTitleNameByVer = sTitleName + "通用行业"
            Case 63, 65, 68
                PDispTitleNameByVer = sTitleName + "服装鞋帽行业"
            Case 53, 55, 58
                PDispTitleNameByVer = sTitleName + "食品及化妆品行业"
            Case 73, 75, 78
                PDispTitleNameByVer = sTitleName + "超市便利店行业"
            Case 83, 85, 88
                PDispTitleNameByVer = sTitleName + "饰品及工艺品行业"
            Case 93, 95, 98
                PDispTitleNameByVer = sTitleName + "手机通讯行业"
            Case 23, 25, 28
                PDispTitleNameByVer = sTitleName + "门锁行业"
            Case Else

        End Select
    End Function

    Private Sub MDIForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Steps below 100 (a second instance sets 10, the exit path sets 0) close without
        ' prompting or writing the log.
        If ClientPara.iStartStep < 100 Then
            Return
        End If
        ' From step 150 on and with bStart False, message 60256 must be confirmed or the close is
        ' cancelled; steps 100 to 149 skip the question.
        If ClientPara.iStartStep >= 150 Then
            If bStart = False Then
                If objmsg.PMsgAskIDFromXmlBybtn2(60256) = False Then
                    e.Cancel = True
                    Return
                End If
            End If
        End If
        Try
            ' Writes a daily book entry of type 2 for the current department and user; if this
            ' throws, Application.Exit is skipped but PDescUser below still runs.
            objClientData.PWriteDailyBook(2, ClientPara.iDeptID, ClientPara.iUserID)
            ' Application.Exit raises this Closing again: below step 100 it closes without asking
            ClientPara.iStartStep = 0
            Application.Exit()
        Catch ex As Exception

        End Try
        If objClientData Is Nothing = False Then
            objClientData.PDescUser()
        End If
    End Sub

    '设置初始化参数
    Private Sub PSetMDILoadValue()
        ' Shows a status window while the status bar, default finance menus, log thread, user
        ' group and home form are set up; Finally closes it and restores the cursor even when a
        ' step fails.
        Dim oLoadStatus As SystemShare.StatusForm = Nothing
        Try
            oLoadStatus = New SystemShare.StatusForm
            oLoadStatus.Show("正在获取数据......", Nothing)
            Cursor.Current = Cursors.WaitCursor

            stbMDI.Panels(0).Text = ClientPara.sStatus
            stbMDI.Panels(1).Text = "账套号：" & ClientPara.iAccID
            stbMDI.Panels(2).Text = "业务期间：" & ClientPara.iCurYear & "年" & ClientPara.iCurMonth & "月"
            stbMDI.Panels(3).Text = "机构：" & ClientPara.sDeptName
            stbMDI.Panels(4).Text = "操作员：" & ClientPara.sUserName

            Dim sWhere As String
            ' Selects this user's TUserFunc rows for functions 80004, 80005 and 80006 with
            ' operation 35010, ordered by function ID, into oToNextDS.
            sWhere = " Where (JUserID =" & ClientPara.iUserID & " and JFunctionID =80004 and JOperationID =35010)" & _
                " or (JUserID = " & ClientPara.iUserID & " and JFunctionID = 80005 and JOperationID = 35010)" & _
            " Or (JUserID =" & ClientPara.iUserID & " and JFunctionID =80006  and JOperationID =35010)" & _
                " order by JFunctionID"

            '获取财务管理功能的凭证序时账、凭证汇总表、日结单、月结单 默认菜单
            oToNextDS = objClientData.PSelect("TUserFunc", sWhere)

            ' PWriteDaily runs on a separate thread so loading continues without waiting for it.
            Dim oStartdaily As New Threading.Thread(AddressOf PWriteDaily)
            oStartdaily.Start()

            Dim dsTemp As DataSet
            Dim iGroupId As Integer
            dsTemp = objClientData.PSelect("VUserAndGroup", " Where JID =" & ClientPara.iUserID)
            If dsTemp Is Nothing = False AndAlso dsTemp.Tables(0).Rows.Count > 0 Then
                ' With no row in VUserAndGroup the group stays 0 and the home form still loads.
                iGroupId = dsTemp.Tables(0).Rows(0).Item("JParentGroupID")
                ' A user in the store-manager group gets group 6 instead of the parent group read
                ' above.
                If dsTemp.Tables(0).Rows(0).Item("JGroupName") = "店长组" Then
                    iGroupId = 6
                End If
            End If

            ' When GetInstance(111) returns True a new BackForm is created and shown as an MDI
            ' child; otherwise an existing or new BackForm is only loaded, not shown.
            If BackForm.GetInstance(111) Then   '局域网打开
                oBackForm = New BackForm

                Dim iFmWid, iBackWid, iFmHei, iBackHei As Integer
                Dim iDwidth, iDHeight As Integer

                iFmWid = 796
                iFmHei = 505
                iBackWid = 800
                iBackHei = 600

                iDwidth = Screen.PrimaryScreen.Bounds.Width
                iDHeight = Screen.PrimaryScreen.Bounds.Height
                oBackForm.Location = New Point(-1, -1)

                ' Screens at least 1024x768 get a fixed 1019x667 form; screens smaller in both
                ' directions get a size reduced by their difference from 800x600, e.g. exactly
                ' 800x600 gives 793 by 498, and the form fills the client area. A screen small in
                ' only one direction keeps the default size.
                If iDwidth >= 1024 And iDHeight >= 768 Then    '1024*768
                    oBackForm.Size = New Size(1019, 667)
                ElseIf iDwidth < 1024 And iDHeight < 768 Then    '800*600
                    oBackForm.Size = New Size(iFmWid + iDwidth - iBackWid - 3, iFmHei + iDHeight - iBackHei - 7)
                    oBackForm.Dock = DockStyle.Fill
                    oBackForm.ControlBox = False
                End If

                oBackForm.MdiParent = Me
                oBackForm.oGetMDIForm = Me

                oBackForm.oPopedomForm = oPopedomForm
                oBackForm.ControlBox = False
                oBackForm.iParentGroupID = iGroupId

                oBackForm.oPopedomForm = oPopedomForm
                oBackForm.Show()
            Else
                If oBackForm Is Nothing Then
                    oBackForm = New BackForm
                End If
                oBackForm.oPopedomForm = oPopedomForm
                ' Going through Object binds iParentGroupID and BackForm_Load at run time.
                Dim oLoadForm As Object
                oLoadForm = oBackForm
                oLoadForm.iParentGroupID = iGroupId
                oLoadForm.BackForm_Load(Me, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            oLoadStatus.Close()
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub tmeWarning_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmeWarning.Tick
        ' A positive iNetTryID stops the timer; only the load path enables it again.
        If SystemPara.iNetTryID > 0 Then
            tmeWarning.Stop()
            Return
        End If

        If bStartChkMsg = False Then
            Return
        End If

        ' The worker is started only when idle, so a slow check is never overlapped by the next
        ' tick.
        If bwSendMsg.IsBusy = False Then bwSendMsg.RunWorkerAsync()
    End Sub

End Class
