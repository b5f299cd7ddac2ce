' Runs the main MDI window's start-up. On load it stops at once when PChkProc reports MELVARIX;
' otherwise it takes the user through the user login dialog and then the department login dialog.
' After both pass, it loads fixed settings from CFixInfo.xml, permissions, warnings and layout
' values. The shared flag bFirstEnter decides what a failed login does: it either closes the
' window or puts back the previous user's ClientPara values. PAddLsvMenu builds the menu, and
' iLoop records whether it has already run once.
Imports C1.Win.C1FlexGrid
Imports SystemShare
Imports QueryClient
Imports ClientDataManage
Imports ClientShare
Imports UserManage
Imports System.Data.SqlClient

Partial Public Class MDIForm4
    Inherits SystemShare.ImeForm

    ''' <summary>
    ''' Declared WithEvents so that handler methods can bind to these navigation-bar, repository and
    ''' message-panel controls through Handles clauses.
    ''' </summary>
    Private WithEvents RepositoryItemImageEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemImageEdit
    Private WithEvents RepositoryItemPictureEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Private WithEvents nbiReport2 As DevExpress.XtraNavBar.NavBarItem
    Private WithEvents nbiReport3 As DevExpress.XtraNavBar.NavBarItem
    Private WithEvents RepositoryItemImageEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemImageEdit
    Private WithEvents RepositoryItemButtonEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Private WithEvents nbctrlMsg As DevExpress.XtraNavBar.NavBarControl
    Private WithEvents nbgMsg As DevExpress.XtraNavBar.NavBarGroup
    Private WithEvents nbgctrlMsg As DevExpress.XtraNavBar.NavBarGroupControlContainer
    Public WithEvents pnl0Basic As System.Windows.Forms.Panel
    Public WithEvents cmbJUserID As System.Windows.Forms.ComboBox
    Public WithEvents btnPSend As System.Windows.Forms.Button
    Public WithEvents pnl1Fill As System.Windows.Forms.Panel
    Public WithEvents rtxDisplay As System.Windows.Forms.RichTextBox
    Public WithEvents rtxInput As System.Windows.Forms.RichTextBox
    Private WithEvents nbgSet As DevExpress.XtraNavBar.NavBarGroup
    Private WithEvents nbiBirthday As DevExpress.XtraNavBar.NavBarItem
    Private WithEvents nbiSet As DevExpress.XtraNavBar.NavBarItem
    Private WithEvents NavBarItem1 As DevExpress.XtraNavBar.NavBarItem
    Private WithEvents RepositoryItemPictureEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Private WithEvents RepositoryItemImageEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemImageEdit
    Private WithEvents RepositoryItemPictureEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Private WithEvents hideContainerRight As DevExpress.XtraBars.Docking.AutoHideContainer
    Private WithEvents nbiMemberConsume As DevExpress.XtraNavBar.NavBarItem

#Region "采用事件处理"
    Private Sub MDIForm4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' These locals hold a snapshot of the signed-in user's ClientPara values, taken only when
        ' bFirstEnter is false, so that a re-login cancelled at the department step can restore
        ' them.
        Dim bServerChuPin, bPosCheck As Boolean
        Dim iCurUserID, iCurGroupID, iSendInformID As Integer
        Dim sCurUserName As String = Nothing
        If SystemShare.SystemPara.bServerTry Then
            Me.lblEdition.Visible = True
        End If
        Try
            ' Any failure from PAddFilewall is swallowed, so start-up continues either way.
            SystemShare.sysFunction.PAddFilewall(Application.StartupPath, "MELVARIX.exe")
        Catch ex As Exception
        End Try
        Try
            Dim clSystemLogic As New SystemLogic
            ' When PChkProc returns True, step 10 is recorded in iStartStep before the form
            ' closes.
            If clSystemLogic.PChkProc("MELVARIX") Then
                ClientDataManage.ClientPara.iStartStep = 10
                Me.Close()
                Exit Sub
            End If
            If Not bFirstEnter Then
                iCurUserID = ClientDataManage.ClientPara.iUserID
                sCurUserName = ClientDataManage.ClientPara.sUserName
                bServerChuPin = ClientDataManage.ClientPara.bAmtPower
                bPosCheck = ClientDataManage.ClientPara.bQueryCost
                iSendInformID = ClientDataManage.ClientPara.iSendInformID
                iCurGroupID = ClientDataManage.ClientPara.iParentGroupID
            End If
            Dim bfrmStart As SystemShare.StartSoft = Nothing
            ' The splash form exists only on first entry, and the later Close call sits under the
            ' same condition, so bfrmStart is never Nothing there.
            If bFirstEnter Then
                bfrmStart = New SystemShare.StartSoft
                Cursor.Current = Cursors.WaitCursor
            End If
            Dim fNewLogin As New UserManage.UserLoginForm
            If bFirstEnter Then '用户登录
                ' On first entry PPreShow runs with function 0 before the dialog and ends start-up
                ' if bPass is not set; a re-login uses function 80001 and goes straight to the
                ' dialog.
                fNewLogin.iFunctionID = 0
                fNewLogin.PPreShow()
                bfrmStart.Close()	'关闭启动界面
                Cursor.Current = Cursors.Default
                If Not fNewLogin.bPass Then
                    Me.Close()
                    Exit Sub
                End If
            Else : fNewLogin.iFunctionID = 80001
            End If
            fNewLogin.ShowDialog()
            If fNewLogin.bPass Then
                Dim fNewDeptLogin As New UserManage.DeptLoginForm
                fNewDeptLogin.iFunctionID = 0
                fNewDeptLogin.ShowDialog()
                If fNewDeptLogin.bPass Then
                    oDS = New DataSet
                    ' ReadSchema takes the table layout from the XML itself; if CFixInfo.xml
                    ' cannot be read beside the executable, the exception reaches the outer Catch
                    ' and the form closes.
                    oDS.ReadXml(Application.StartupPath & "\CFixInfo.xml", XmlReadMode.ReadSchema)
                    objClientData = UISupportForm.objClientData
                    If Not bFirstEnter Then iAddMsgPnl = 0
                    oPopedomForm = New UserManage.PopedomControl
                    ' Warnings are set up for the new user before PSetMDILoadValue applies the MDI
                    ' values and the window is maximised.
                    PAutoWarningByCurUser()
                    PSetMDILoadValue()
                    WindowState = FormWindowState.Maximized
                    If ClientPara.bNetAdvise Then  '是否需要网络监控和提醒功能
                        tmeWarning.Enabled = True : bStartChkMsg = True
                    End If
                Else
                    If bFirstEnter Then
                        Me.Close() : Exit Sub
                    Else
                        ' On a re-login cancelled at the department step, the saved values are
                        ' written back so the earlier session's settings stay in effect.
                        ClientDataManage.ClientPara.iUserID = iCurUserID
                        ClientDataManage.ClientPara.sUserName = sCurUserName
                        ClientDataManage.ClientPara.bAmtPower = bServerChuPin
                        ClientDataManage.ClientPara.bQueryCost = bPosCheck
                        ClientDataManage.ClientPara.iSendInformID = iSendInformID
                        ClientDataManage.ClientPara.iParentGroupID = iCurGroupID
                    End If
                End If
            Else
                ' A failed user login closes the window only on first entry; on re-login this
                ' branch changes nothing.
                If bFirstEnter Then
                    Me.Close() : Exit Sub
                End If
            End If
            ' Every branch that does not exit ends here, so the message panel is left in AutoHide
            ' after both first entry and re-login.
            Me.dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible '重新装载用来显示现在现有的信息
            Me.dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
        Catch ex As Exception
            ' Any error during start-up closes the window, and the exception text is discarded.
            ex.ToString()
            Me.Close()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' PShowLsvInForm runs first on every call. When iLoop is 0 the menu is loaded through
    ''' PLoadByInform; on any other value the four docking panels, the status bar, the link-label
    ''' panel, Bar2 and Bar3 are made visible instead.
    ''' </summary>
    Private Sub PAddLsvMenu()
        PShowLsvInForm()
        If iLoop = 0 Then
            PLoadByInform()
        Else
            dopfunction.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
            dopBill.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
            dopInfo.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
            dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
            bStatus.Visible = True
            pnlLinkLabel.Visible = True
            Bar3.Visible = True
            Bar2.Visible = True
        End If
        ' Set after both branches, so only the first call reaches PLoadByInform unless something
        ' else resets iLoop to 0.
        iLoop = 1
    End Sub
End Class
