' Starts the main MDI window, builds its shared desktop and opens function screens by numeric
' function ID. Load runs a process check and then a user login and a department login. Only after
' both logins pass does it read CFixInfo.xml, start the warning timer and background worker, and
' build the desktop forms. PEventInterface maps a function ID to a screen, usually after a
' permission check (PChkPower) and a single-instance check (UISupportForm.GetInstance).
' PShowChildForm then registers each screen as an owned form whose Tag is the function ID, and
' PMax and oForm_Closed find windows again by that Tag.
Imports System.Threading
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO.File
Imports System.Runtime.InteropServices
Imports SystemShare.SystemConstant
Imports SystemShare.SystemLogic
Imports ClientDataManage.ClientPara
Imports ClientShare
Imports SystemShare
Imports UserManage
Imports System.Drawing.Imaging
Partial Public Class MDIForm
    Inherits SystemShare.ImeForm
#Region "变量定义"

    '返回桌面窗体
    '固定资产管理窗体

    '凭证簿
    '帐务系统菜单按钮对应的FunctionID

    Public WithEvents cmbJUserID As System.Windows.Forms.ComboBox

#End Region

#Region "窗体事件"

    Private Sub MDIForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Dim frmForm As Form

        ' The panel's location is turned into screen coordinates so it can be compared with the
        ' cursor; when the window is activated with the mouse below that point, every owned child
        ' window is minimized.
        If Me.PointToScreen(pnlLinkLabel.Location).Y < Control.MousePosition.Y Then
            If Me.OwnedForms.Length > 0 Then
                For Each frmForm In Me.OwnedForms
                    frmForm.WindowState = FormWindowState.Minimized
                Next
            End If
        End If
    End Sub

    Private Sub MDIForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' objClientData is only used when it has been created, so closing before it exists does
        ' not call PDescUser.
        If Not objClientData Is Nothing Then
            objClientData.PDescUser()
        End If
    End Sub

    Private Sub MDIForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ex As Exception
        Dim oStartSoft As SystemShare.StartSoft

        ' Any exception from PAddFilewall is swallowed, so startup continues even when this
        ' registration fails.
        Try
            sysFunction.PAddFilewall(Application.StartupPath, "CALDETRO.exe")

        Catch ex

        End Try
        objSystemLogic = New SystemLogic
        ' When PChkProc returns true for the program name, iStartStep is set to 10 and the form
        ' closes before any login is shown.
        If objSystemLogic.PChkProc("CALDETRO") Then
            iStartStep = 10 '门户标志重置
            Me.Close()
            Exit Sub
        End If
        ' StartSoft is created before the login form is prepared and closed right after PPreShow,
        ' with the wait cursor shown only during that span.
        oStartSoft = New SystemShare.StartSoft
        Cursor.Current = Cursors.WaitCursor
        Dim iUserCode As Integer
        Dim oForm As UserManage.UserLoginForm
        Dim oDeptForm As DeptLoginForm
        '获取登录窗体的实例()
        oForm = New UserManage.UserLoginForm

        '要求用户登录()
        oForm.iFunctionID = 80013
        oForm.PPreShow()
        oStartSoft.Close()
        Cursor.Current = Cursors.Default
        ' bPass is checked twice: after PPreShow, where false closes the program without showing
        ' the dialog, and again after ShowDialog.
        If oForm.bPass = False Then
            Me.Close()
            Exit Sub
        End If

        oForm.ShowDialog()
        If oForm.bPass = True Then
            oDeptForm = New DeptLoginForm
            ' The department login is opened with function ID 0 and runs only after the user login
            ' passes.
            oDeptForm.iFunctionID = 0
            oDeptForm.ShowDialog()
            If oDeptForm.bPass = True Then
                oDS = New DataSet
                ' ReadSchema reads the schema stored in the file along with its data; nothing here
                ' catches a missing or unreadable file.
                oDS.ReadXml(Application.StartupPath & "\CFixInfo.xml", XmlReadMode.ReadSchema)

                ' The timer is enabled whenever both logins pass; the bNetAdvise block below
                ' enables it again and also sets bStartChkMsg.
                tmeWarning.Enabled = True
                PSetMDILoadValue()

                PShowLsvInForm()

                ' RunWorkerAsync throws if the worker is already running, so it is started only
                ' when idle.
                If Not bgwWarning.IsBusy Then
                    bgwWarning.RunWorkerAsync()
                End If

                Me.WindowState = FormWindowState.Maximized

                If bNetAdvise Then
                    tmeWarning.Enabled = True
                    bStartChkMsg = True
                End If
                ' oAccData is created only when it is Nothing; PEventInterface calls it for
                ' function IDs 80119 and 80116.
                If oAccData Is Nothing Then
                    oAccData = New ClientDataManage.AccData
                End If


            Else
                Me.Close()
                Exit Sub
            End If
        Else
            Me.Close()
            Exit Sub
        End If
        '测试版只装分录新增、会计帐的实帐结转、科目余额表、分录簿、出纳帐、凭证簿、管理报表簿等功能
        iUserCode = SystemPara.iSpecialUserCode
        If iUserCode = 1009969243 Then
            Call PSingleVersionMenuFalse()
        End If

        ' Reached only after both logins pass, so PLoadByInform always runs after the desktop has
        ' been built.
        PLoadByInform()

    End Sub
    ''' <summary>
    ''' The desktop forms are created only when none of the three has a page in xtmmMDIForm, which
    ''' also keeps the double-click handler from being attached twice.
    ''' </summary>
    Private Sub PShowLsvInForm()
        '2010.08.20 返回桌面，设置为透明，始终显示
        If xtmmMDIForm.Pages(oBackForm) Is Nothing And xtmmMDIForm.Pages(oAssetForm) Is Nothing And xtmmMDIForm.Pages(oBillform) Is Nothing Then
            oBackForm = New BackForm
            oAssetForm = New FixedAssetForm
            oBillform = New BillBook

            oBackForm.MdiParent = Me
            oAssetForm.MdiParent = Me
            oBillform.MdiParent = Me
            oBackForm.Text = "账务系统"

            ' A single ListView serves all three forms, using the desktop image list for large
            ' icons and the report/info list for small ones.
            lsvDeskTop = New ListView
            lsvDeskTop.Dock = DockStyle.Fill
            lsvDeskTop.BackColor = Color.WhiteSmoke
            lsvDeskTop.LargeImageList = imlLsvDesktop
            lsvDeskTop.SmallImageList = imlLsvRportAndInfo
            lsvDeskTop.ContextMenu = cmuLsvDesktop
            lsvDeskTop.BorderStyle = BorderStyle.None
            AddHandler lsvDeskTop.DoubleClick, AddressOf lsvDeskTop_DoubleClick

            ' A WinForms control has only one parent, so each Add moves the list view; after these
            ' three lines it sits in oBillform's pnlBack.
            oBackForm.pnlLsv.Controls.Add(lsvDeskTop)
            oAssetForm.pnlBack.Controls.Add(lsvDeskTop)
            oBillform.pnlBack.Controls.Add(lsvDeskTop)

            oAssetForm.Show()
            oBackForm.Show()
            oBillform.Show()
        End If


    End Sub
    Private Sub lsvDeskTop_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        PDoubleClickByLsv(lsvDeskTop)
    End Sub
    ''' <summary>
    ''' Only the first selected item counts. Three captions map to fixed IDs 80057, 80058 and 80059;
    ''' any other item's Tag must convert to Integer, e.g. Tag "61754" calls PEventInterface(61754).
    ''' </summary>
    Private Sub PDoubleClickByLsv(ByVal olsv As ListView)
        If olsv.SelectedItems.Count > 0 Then
            Select Case olsv.SelectedItems(0).Text
                Case "部门资料"
                    PEventInterface(80057)
                Case "直拨采购单"
                    PEventInterface(80058)
                Case "直拨销售单"
                    PEventInterface(80059)
                Case Else
                    PEventInterface(CInt(olsv.SelectedItems(0).Tag))
            End Select
        End If
    End Sub
    ''' <summary>
    ''' GetInstance is checked before the permission check, so when it returns False nothing opens
    ''' and no message is shown. sender is late-bound, so the form passed in must expose iFunctionID
    ''' and iOperationID.
    ''' </summary>
    Private Sub PShowFixAssetFunc(ByVal ifunctionid As Integer, ByVal ioperationid As Integer, ByVal sender As Object)
        If UISupportForm.GetInstance(ifunctionid) Then 'getinstance为true表示允许打开，即直接打开了子菜单，不允许再打开
            If objClientData.PChkPower(ifunctionid, ioperationid) Then '有权限才打开主台帐
                sender.iFunctionID = ifunctionid
                sender.iOperationID = ioperationid
                PShowChildForm(sender, ifunctionid)
            Else
                objmsg.PMsgIDFromXml(60091)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Central dispatcher. When PShowHider returns True, it returns at once and PMax is skipped;
    ''' IDs matching no case fall through to PMax only.
    ''' </summary>
    Public Sub PEventInterface(ByVal iFuncID As Integer, Optional ByVal sender As Object = Nothing)

        If PShowHider(iFuncID) Then Exit Sub

        Dim ochildform As System.Windows.Forms.Form
        Select Case iFuncID
            Case 30773
                ' For 30773 the sender's Name chooses the screen, so this case expects a named
                ' control as sender; any other name opens nothing.
                If sender.Name = "lblFixAssetFind" Then
                    If objClientData.PChkPower(30773, 35060) Then

                        '********单窗体模块，2010.07.22*****************************
                        For Each ochildform In Me.OwnedForms
                            If ochildform.Name = "AssetBrowser" Then
                                ochildform.WindowState = FormWindowState.Normal
                                ochildform.Activate()
                                Exit Sub
                            End If
                        Next
                        Dim oAssetBrowser As AccEdit.AssetBrowser
                        oAssetBrowser = New AccEdit.AssetBrowser
                        oAssetBrowser.iFunctionID = 30773
                        oAssetBrowser.iOperationID = 35060

                        PShowChildForm(oAssetBrowser, 30773)
                    Else
                        objmsg.PMsgIDFromXml(60091)
                    End If

                ElseIf sender.Name = "lblAssetAdd2" Or sender.Name = "lblAssetAdd1" Then
                    If objClientData.PChkPower(30773, 35010) Then
                        '********单窗体模块，2010.07.22*****************************
                        For Each ochildform In Me.OwnedForms
                            If ochildform.Name = "FixedAsset" Then
                                ochildform.WindowState = FormWindowState.Normal
                                ochildform.Activate()
                                Exit Sub
                            End If
                        Next
                        Dim opFixedAsset As AccEdit.FixedAsset
                        opFixedAsset = New AccEdit.FixedAsset
                        opFixedAsset.iFunctionID = 30773
                        opFixedAsset.iOperationID = 35010

                        ' lblAssetAdd2 opens the asset form with status 1 and lblAssetAdd1 with
                        ' status 0.
                        opFixedAsset.AssetInputStatus = 1
                        If sender.Name = "lblAssetAdd1" Then
                            opFixedAsset.AssetInputStatus = 0
                        End If
                        PShowChildForm(opFixedAsset, 30773)
                    Else
                        objmsg.PMsgIDFromXml(60091)
                    End If
                End If
            Case 1702 '固定资产变动单
                ' The change bill opens only when PSelectToID returns 0 for TDepreciation filtered
                ' by the current JYear and JMonth; any other result shows message 60810. The
                ' decrease bill below uses the same test.
                If objClientData.PSelectToID("TDepreciation", " Where JYear =" & iCurYear & " and JMonth =" & iCurMonth) = 0 Then
                    Dim oFixAssetChangeBill As New AccEdit.FixAssetChangeBill
                    PShowFixAssetFunc(1702, 35010, oFixAssetChangeBill)
                Else
                    objmsg.PMsgIDFromXml(60810)

                End If


            Case 1703 '固定资产减少单
                If objClientData.PSelectToID("TDepreciation", " Where JYear =" & iCurYear & " and JMonth =" & iCurMonth) = 0 Then
                    Dim oSFixAssetDecreaseBill As New AccEdit.FixedAssetDecrease
                    PShowFixAssetFunc(1703, 35010, oSFixAssetDecreaseBill)
                Else
                    objmsg.PMsgIDFromXml(60810)
                End If
            Case 1704
                Dim oFixAssetWorkload As New AccEdit.FixAssetWorkload
                PShowFixAssetFunc(1704, 35010, oFixAssetWorkload)

            Case 1705
                Dim oAssetDepreciation As New AccEdit.AssetDepreciation
                PShowFixAssetFunc(1705, 35010, oAssetDepreciation)

            Case 30165, 30166, 30167, 30168
                POpenBasicForm(iFuncID)

            Case 30100
                POpenBasicFormByDept(30100, 1)

            Case 33520
                PShowAccBillClassForm(33520) '账务科目权限分配

            Case 30770
                PShowAccountForm(30770)
            Case 30775
                PShowTransferDefineForm()

            ' 17011, 17012 and 17015 all open function 1701, with operations 35010, 35040 and
            ' 35060 respectively.
            Case 17011  '会计备查帐
                PShowAccBillForm(1701, 35010)

            Case 17012
                PShowAccBillBrowseFrom(1701, 35040)

            Case 80121
                If UISupportForm.GetInstance(80121) Then
                    If objClientData.PChkPower(80121, 35010) Then

                        Dim oAccCarryLoss As New AccEdit.AccCarryLoss
                        PShowChildForm(oAccCarryLoss, iFuncID)
                    Else
                        objmsg.PMsgIDFromXml(60091)
                    End If
                End If
            Case 80128
                If Not PShowHider(80128) Then
                    If UISupportForm.GetInstance(80128) Then
                        Dim oTransferAccBill As New AccEdit.TransferAccBill
                        ' Assigning the integer to Name stores the string "80128".
                        oTransferAccBill.Name = 80128
                        oTransferAccBill.iFunctionID = 80128
                        PShowChildForm(oTransferAccBill, iFuncID)

                    End If
                End If

            Case 80119
                ' Account charging runs only while iCount is below 2; otherwise this ID does
                ' nothing.
                If iCount < 2 Then
                    If objClientData.PChkPower(80119, 35010) Then
                        oAccData.PChargeAccount(True)
                    Else
                        objmsg.PMsgIDFromXml(60091)
                    End If
                End If

            Case 80116
                '会计结账
                If objClientData.PChkPower(80116, 35010) Then
                    ' The status bar's third panel (index 2) is rewritten with the current year
                    ' and month only when PCloseBooks returns True.
                    If oAccData.PCloseBooks Then
                        stbMDI.Panels(2).Text = "进销存期间：" & iCurYear & "年" & iCurMonth & "月"
                    End If
                Else
                    objmsg.PMsgIDFromXml(60091)
                End If

            Case 17015
                PShowAccBillBrowseFrom(1701, 35060)


            Case 61754
                '公司银行账户结余情况
                PUseReportOutputForm(61754)
            ' The six-digit menu IDs map to report IDs by dropping the last digit: 617511 gives
            ' 61751, 617521 gives 61752 and 617531 gives 61753.
            Case 617511
                '未清账项目表(供应商)
                PUseReportOutputForm(61751)
            Case 617521
                '未清账项目表(经营户)
                PUseReportOutputForm(61752)
            Case 617531
                '未清账项目表(集团单位)
                PUseReportOutputForm(61753)
            ' These report IDs are passed to the report form unchanged.
            Case 61755, _
                61757, _
               61759, _
               61760, _
               61765, _
             61766, _
            61767, _
             61768, _
             61763, _
             61764, _
             61771, _
             61772, _
             61775, _
            61776, _
            61777, _
               61778, _
            61780, _
              61781

                '管理报表簿
                '资产负债表
                '利润表
                '多栏式明细表实例化
                PUseReportOutputForm(iFuncID)


            Case 30710
                If objClientData.PChkPower(30710, 35010) Then
                    If UISupportForm.GetInstance(30710) Then
                        ' The browse and edit forms are given references to each other before the
                        ' browse form is shown.
                        Dim oBankBrowseForm As New ClientShare.BankBrowseForm
                        oBankBrowseForm.Name = 30710
                        Dim ofrmBankEditForm As BasicEdit.BankEditForm
                        ofrmBankEditForm = New BasicEdit.BankEditForm
                        oBankBrowseForm.oBankBrowseForm = ofrmBankEditForm
                        ofrmBankEditForm.oBankEditForm = oBankBrowseForm
                        oBankBrowseForm.iFunctionID = 30710
                        PShowChildForm(oBankBrowseForm, 30710)
                    End If
                Else
                    objmsg.PMsgIDFromXml(60091)
                End If
            Case 11787, 11789 '出纳员内部流水帐：普通银行帐
                PShowCasherBrowseFrom(iFuncID, 35010)
            Case 11792
                If objClientData.PChkPower(11792, 35010) Then
                    If UISupportForm.GetInstance(11792) Then
                        Dim oBankSettleAmtForm As New AccEdit.BankSettleAmt
                        oBankSettleAmtForm.Name = 11792
                        Dim ofrmBankEditForm As BasicEdit.BankEditForm
                        ofrmBankEditForm = New BasicEdit.BankEditForm
                        ofrmBankEditForm.oBankEditForm = oBankSettleAmtForm

                        oBankSettleAmtForm.iFunctionID = 11792
                        PShowChildForm(oBankSettleAmtForm, 11792)
                    End If
                Else
                    objmsg.PMsgIDFromXml(60091)
                End If
            ' 11786 and 11791 open the same form class, told apart only by the Name and
            ' iFunctionID they are given.
            Case 11786, 11791
                If objClientData.PChkPower(iFuncID, 35010) Then
                    If UISupportForm.GetInstance(iFuncID) Then
                        Dim oBankBalanceForm As New AccEdit.BankBalance
                        oBankBalanceForm.Name = iFuncID
                        Dim ofrmBankEditForm As BasicEdit.BankEditForm
                        ofrmBankEditForm = New BasicEdit.BankEditForm
                        ofrmBankEditForm.oBankEditForm = oBankBalanceForm

                        oBankBalanceForm.iFunctionID = iFuncID
                        PShowChildForm(oBankBalanceForm, iFuncID)
                    End If
                Else
                    objmsg.PMsgIDFromXml(60091)
                End If
            Case 11794
                If objClientData.PChkPower(11794, 35010) Then
                    If UISupportForm.GetInstance(11794) Then
                        Dim oCasherAcc As New AccEdit.CasherAcc
                        oCasherAcc.Name = 11794
                        oCasherAcc.iFunctionID = 11794
                        PShowChildForm(oCasherAcc, 11794)
                    End If
                Else
                    objmsg.PMsgIDFromXml(60091)
                End If
            Case 11790
                PShowCasherSettleResultFrom(11790, 35010)

        End Select

        PMax(iFuncID)
    End Sub
    ''' <summary>
    ''' Finds the first owned form whose Tag equals the ID set by PShowChildForm. A maximized one is
    ''' only selected; any other, including a minimized one, is set to Normal.
    ''' </summary>
    Private Sub PMax(ByVal iFunID As Integer)
        Dim oDeskForm As Form
        For Each oDeskForm In Me.OwnedForms
            If oDeskForm.Tag = iFunID Then
                If oDeskForm.WindowState = FormWindowState.Maximized Then
                    oDeskForm.Select()
                Else
                    oDeskForm.WindowState = FormWindowState.Normal
                End If
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' This path checks permission before GetInstance, the reverse of PShowFixAssetFunc, so a
    ''' denied user always gets message 60091.
    ''' </summary>
    Private Sub PShowSettlementBill(ByVal iFuncID As Integer)

        If objClientData.PChkPower(iFuncID, 35010) Then
            If UISupportForm.GetInstance(iFuncID) Then
                Dim oSettleBill As New BasicEdit.SettleBill
                oSettleBill.Name = iFuncID
                oSettleBill.iOperationID = 35010
                oSettleBill.iFunctionID = iFuncID
                PShowChildForm(oSettleBill, iFuncID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If

    End Sub

    ''' <summary>
    ''' The Tag set here is the key PMax and oForm_Closed use to find the window, and owning it
    ''' keeps it out of the taskbar. For 61764 a TSReportOutputForm is shown modally, so
    ''' PEventInterface reaches PMax only after it closes.
    ''' </summary>
    Private Sub PShowChildForm(ByVal oForm As Form, ByVal iFuncID As Integer)
        Me.AddOwnedForm(oForm)
        oForm.ShowInTaskbar = False
        oForm.Tag = iFuncID
        AddHandler oForm.Closed, AddressOf oForm_Closed

        If iFuncID = 61764 Then
            If oForm.GetType Is GetType(QueryClient.TSReportOutputForm) Then
                oForm.ShowDialog()
            Else
                oForm.Show()
            End If
        Else
            oForm.Show()
        End If
    End Sub

    ''' <summary>
    ''' Selects the first other owned window whose Tag differs from the closed one. For example,
    ''' with owned forms tagged 30710 and 11794, closing 30710 selects 11794, or the MDI form when
    ''' 11794 is minimized.
    ''' </summary>
    Private Sub oForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs)

        If Me.OwnedForms.Length > 1 Then
            Dim frmForm As Form
            For Each frmForm In Me.OwnedForms
                If sender.Tag = frmForm.Tag Then
                    Continue For
                Else
                    If frmForm.WindowState <> FormWindowState.Minimized Then
                        frmForm.Select()
                    Else
                        Me.Select()
                    End If
                    Exit For
                End If
            Next
        Else
            Me.Select()
        End If

    End Sub

#Region "创建公共变量"
    Private Sub PFunctionID()
        ' These 22 IDs are the same set handled by the report cases in PEventInterface, including
        ' the three six-digit menu IDs.
        iBookBill = New Integer() {617511, _
                                    61754, _
                                    617521, _
                                    617531, _
                                    61764, _
                                    61763, _
                                    61759, _
                                    61760, _
                                    61755, _
                                    61757, _
                                    61765, _
                                    61766, _
                                    61767, _
                                    61768, _
                                    61771, _
                                    61772, _
                                    61775, _
                                    61776, _
                                    61777, _
                                    61778, _
                                    61780, _
                                    61781}

        iInfoFunID = New Integer() {30100, 31200}

    End Sub
#End Region

#Region "窗体布局公共函数"



#Region "界面与内存、数据的关联"

    Private Sub PGetUserDSData()
        Dim oRows() As DataRow
        ' The filter keeps every user except the current one. For example, with JIDs 1, 2 and 3
        ' and current user 2, the filter is "JID <> 2" and the combo lists users 1 and 3.
        oRows = ClientPara.oAllInUseUserDS.Tables(0).Select("JID <> " & ClientPara.iUserID)
        ' Clone copies only the structure, so after the Merge oUserDS holds just the filtered
        ' rows, and the combo shows their JUserName values.
        oUserDS = ClientPara.oAllInUseUserDS.Clone
        oUserDS.Merge(oRows)
        cmbJUserID.DataSource = oUserDS.Tables(0)
        cmbJUserID.DisplayMember = "JUserName"
    End Sub
#End Region

#End Region


#End Region

End Class
