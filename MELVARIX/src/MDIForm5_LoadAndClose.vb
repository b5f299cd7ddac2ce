Imports SystemShare
Imports ClientShare
Imports ClientDataManage

Partial Public Class MDIForm5
    Inherits SystemShare.ImeForm

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " 加载MDI父窗体 "

    ''' <summary>
    ''' 登录（首次）或换操作员（PReplaceInput 置 bFirstEnter=False 后再调用），读取 CFixInfo.xml 的功能表，
    ''' 建功能树、桌面、报表与资料列表、信息栏，与 MDIForm3_Load 同一流程。
    ''' </summary>
    Private Sub MDIForm5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sUserName As String = Nothing, bOldAmtPower As Boolean, bOldQueryCost As Boolean, iOldParentGroupID As Integer, iOldInformID As Integer, iOldID As Integer
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
        If SystemPara.bServerTry = True Then lblEdition.Visible = True
        Try
            sysFunction.PAddFilewall(Application.StartupPath, "MELVARIX.exe")
        Catch objE As Exception
        End Try
        Try
            If New SystemLogic().PChkProc("MELVARIX") = True Then
                ClientPara.iStartStep = 10
                Me.Close()
                Exit Sub
            End If
            If bFirstEnter = False Then
                iOldID = ClientPara.iUserID
                sUserName = ClientPara.sUserName
                bOldAmtPower = ClientPara.bAmtPower
                bOldQueryCost = ClientPara.bQueryCost
                iOldInformID = ClientPara.iSendInformID
                iOldParentGroupID = ClientPara.iParentGroupID
            End If
            Dim oFormUser As New UserManage.UserLoginForm
            If bFirstEnter = True Then
                Dim oStart As New StartSoft
                oFormUser.iFunctionID = 0
                oFormUser.PPreShow()
                oStart.Close()
                If oFormUser.bPass = False Then
                    Me.Close()
                    Exit Sub
                End If
            Else
                oFormUser.ShowInTaskbar = False
                oFormUser.iFunctionID = 80001
            End If
            oFormUser.ShowDialog()
            If oFormUser.bPass = False Then
                If bFirstEnter = True Then Me.Close()
                Exit Sub
            End If
            Dim oDeptForm As New UserManage.DeptLoginForm
            oDeptForm.iFunctionID = 0
            oDeptForm.ShowDialog()
            If oDeptForm.bPass = False Then
                If bFirstEnter = True Then
                    Me.Close()
                Else
                    ClientPara.iUserID = iOldID
                    ClientPara.sUserName = sUserName
                    ClientPara.bAmtPower = bOldAmtPower
                    ClientPara.bQueryCost = bOldQueryCost
                    ClientPara.iSendInformID = iOldInformID
                    ClientPara.iParentGroupID = iOldParentGroupID
                End If
                Exit Sub
            End If

            oDS = New DataSet
            oDS.ReadXml(Application.StartupPath & "\CFixInfo.xml", XmlReadMode.ReadSchema)
            objClientData = UISupportForm.objClientData
            oPopedomForm = New UserManage.PopedomControl
            PSelectTreeMenuDS(oDS)

            btiStatus.Caption = ClientPara.sStatus
            btiAccID.Caption = "账套号：" & ClientPara.iAccID
            btiTime.Caption = "业务期间：" & ClientPara.iCurYear & "年" & ClientPara.iCurMonth & "月"
            btiDept.Caption = "机构：" & ClientPara.sDeptName
            btiUserName.Caption = "操作员：" & ClientPara.sUserName
            objClientData.PWriteDailyBook(1, ClientPara.iDeptID, ClientPara.iUserID)

            PShowLsvInForm()
            If xtmmMDIForm.Pages(oManual) Is Nothing Then
                oManual = New Manual
                oManual.MdiParent = Me
                oManual.Text = "业务指南"
                oManual.oPopedomForm = oPopedomForm
                oManual.Show()
            Else
                oManual.oPopedomForm = oPopedomForm
            End If
            PAddTreeviewNode()
            oStartLsvForm.Focus()
            PLoadReportDS()
            PLoadDataDS()
            PFindTopMenuDS()
            iTrvFunID = 85003
            PLoadMenuDS(iTrvFunID)
            PLoadByInform()
            For Each oBtnItem As DevExpress.XtraBars.BarItem In bmaMDITitle.Items
                If TypeOf oBtnItem Is DevExpress.XtraBars.BarButtonItem Then PMainItemEnableFalseByNetTry(oBtnItem)
            Next

            Me.WindowState = FormWindowState.Maximized
            If ClientPara.bNetAdvise = True Then tmeWarning.Enabled = True
            ClientLogic.PCustomField(Me, ClientPara.sColor, ClientPara.sSize)
        Catch objE As Exception
            objE.ToString()
            Me.Close()
            Exit Sub
        End Try
        dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
        dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
        Call PAutoWarningByCurUser()
    End Sub

    ''' <summary>
    ''' 功能树：第一层为 JParentID=1 的模块（去掉 85051、85001），其下按权限逐层加入；iFunID 记下各模块号供 PShowLsvDeskTop 用。
    ''' </summary>
    Private Sub PAddTreeviewNode()
        Dim DRows As DataRow() = oDS.Tables(0).Select("JParentID=1", "JOrderID")
        Dim iLoop As Integer = 0
        trvSystemFun.Nodes.Clear()
        ReDim iFunID(DRows.Length - 1)
        For Each DRow As DataRow In DRows
            If Not (DRow("JID") = 85051 Or DRow("JID") = 85001) Then
                iFunID(iLoop) = CInt(DRow("JID"))
                iLoop += 1
                Dim Node As New TreeNode
                Dim sChildCaption As String = CType(DRow("JClassName"), String)
                If sChildCaption.LastIndexOf("(") > 0 Then sChildCaption = Mid(sChildCaption, 1, sChildCaption.LastIndexOf("("))
                Node.Text = sChildCaption
                Node.Tag = DRow("JID")
                PAddTrvMeun(CInt(DRow("JID")), Node)
                If Node.Nodes.Count > 0 Then trvSystemFun.Nodes.Add(Node)
            End If
        Next
        If trvSystemFun.Nodes.Count > 0 Then trvSystemFun.SelectedNode = trvSystemFun.Nodes(0)
    End Sub

    Private Sub PAddTrvMeun(ByVal iID As Integer, ByVal oNode As TreeNode)
        For Each DRow As DataRow In oDS.Tables(0).Select("JParentID = " & iID, "JOrderID Asc")
            If oPopedomForm.PPassByPopedom(CInt(DRow("JID"))) = True Then
                Dim Node As New TreeNode
                Node.Text = CType(DRow("JClassName"), String)
                Node.Tag = DRow("JID")
                oNode.Nodes.Add(Node)
                PAddTrvMeun(CInt(DRow("JID")), Node)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 只有叶子打开功能；三个同号不同名的节点按名称转到各自的功能号。
    ''' </summary>
    Private Sub TrvDoubleClick(ByVal trv As TreeNode)
        If trv Is Nothing OrElse trv.Tag Is Nothing Then Exit Sub
        If oDS.Tables(0).Select("JParentID =" & trv.Tag).Length = 0 Then
            Select Case trv.Text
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

    Private Sub bbtnReUser_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnReUser.ItemClick
        Call PReplaceInput(80001)
    End Sub

    Private Sub bbtnRePwd_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnRePwd.ItemClick
        Call PReplacePassWord(80002)
    End Sub

    Private Sub bbtnExit_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExit.ItemClick
        Call PExitSystem()
    End Sub

    Private Sub BarButtonItem2_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem2.ItemClick
        PShowLsvInForm()
    End Sub

    Private Sub tmeWarning_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmeWarning.Tick
        If SystemPara.iNetTryID > 0 Then tmeWarning.Stop() : Exit Sub
        If bwSendMsg.IsBusy = False Then bwSendMsg.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' 与 MDIForm3 相同：登录完成（iStartStep ≥ 150）后退出要确认，记退出日志并注销用户。
    ''' </summary>
    Private Sub MDIForm5_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If ClientPara.iStartStep < 100 Then Exit Sub
        If ClientPara.iStartStep >= 150 AndAlso Not objmsg.PMsgAskIDFromXmlBybtn2(60256) Then
            e.Cancel = True
            Exit Sub
        End If
        Try
            objClientData.PWriteDailyBook(2, ClientPara.iDeptID, ClientPara.iUserID)
        Catch ex As Exception
        End Try
        If Not objClientData Is Nothing Then objClientData.PDescUser()
    End Sub

#End Region

End Class
