' Drives the main window's desktop and child-window handling. Selecting a tree node rebuilds the
' start panel's labels, images, tags and caption for the node's root function ID. Child forms
' shown through PShowChildForm are owned by this form, tagged with their function ID and listed in
' the bsiWindowForm menu; closing one refocuses another and drops its menu link, and the remaining
' links are renumbered. A BackgroundWorker polls for messages, hands the text to the UI thread
' through the shared field sText, and on completion shows a tip window pinned to the bottom-right
' corner or appends to the one already open.
Imports ClientDataManage
Imports ClientDataManage.CDataManage
Imports SystemShare.SysMessage
Imports SystemShare.DBUtility.CADO
Imports SystemShare.DBUtility
Imports SystemShare
Imports ClientShare
Imports System.Data.SqlClient
Imports System.IO
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Partial Public Class MDIForm3
    Inherits ImeForm

#Region " 赋值操作，用户登录用 "

#Region " 启动后相关菜单加载 "

    ''' <summary>
    ''' Only IDs 85015 and 85060 show the distribution panel, and each branch rewrites the same
    ''' labels, so switching between the two leaves no text, image or Tag behind from the other. Any
    ''' other ID just hides the panel. Both paths set bPBload to True, so the menu reload and
    ''' caption selection at the end run for every ID. An ID with no matching Case keeps the
    ''' previous caption.
    ''' </summary>
    Private Sub PShowLsvDeskTop(ByVal ifuncid As Integer)
        Dim bPBload As Boolean

        If ifuncid = 85015 Or ifuncid = 85060 Then
            oStartLsvForm.pnlDistribution.Visible = True
            If ifuncid = 85015 Then
                With oStartLsvForm
                    .lblGoodsOrder.Text = "补货单"
                    .lblGoodsOrder.Image = My.Resources.补货单
                    .lblGoodsOrder.Tag = 1314

                    .lblOrderSearch.Text = "补货单查询"

                    .lblCheckOrder.Text = "审核补货单"

                    .lblGether.Text = "按补货量采购"
                    .lblGether.Image = My.Resources.采购
                    .lblClientSell.Text = "调拨送货单"
                    .lblClientSell.Image = My.Resources.调拨送货
                    .lblClientSell.Tag = 1203
                    .lblClientPurchase.Text = "调拨收货单"
                    .lblClientPurchase.Image = My.Resources.调拨收货
                    .lblClientPurchase.Tag = 1103

                    .lblReceiveSituation.Tag = 61308

                    ' The controls persist between calls, so the 85060 branch must explicitly turn
                    ' these labels and pictures back on after 85015 has hidden them.
                    .lblClientPay.Visible = False
                    .lblClientGet.Visible = False
                    .picClientGet.Visible = False
                    .picClientPay.Visible = False
                    .lblGoodsSend.Visible = False
                    .PictureBox7.Visible = False
                End With
            Else
                With oStartLsvForm
                    .lblGoodsOrder.Text = "补货单"
                    .lblGoodsOrder.Image = My.Resources.分销订单
                    .lblGoodsOrder.Tag = 1303

                    .lblOrderSearch.Text = "补货单查询"

                    .lblCheckOrder.Text = "审核下级补货单"

                    .lblGether.Text = "汇总生成▼"
                    .lblGether.Image = My.Resources.汇总
                    .lblClientSell.Text = "内部销售单"
                    .lblClientSell.Image = My.Resources.内部销售单
                    .lblClientSell.Tag = 1206

                    .lblClientPurchase.Text = "内部采购单"
                    .lblClientPurchase.Image = My.Resources.内部采购单
                    .lblClientPurchase.Tag = 1106

                    .lblReceiveSituation.Tag = 61311

                    .lblClientPay.Visible = True
                    .lblClientGet.Visible = True
                    .picClientGet.Visible = True
                    .picClientPay.Visible = True
                    ' Goods-send shows only when bUseGoodsConfirm is True, but the iVerID = 60
                    ' check right after hides it again, so that version overrides the setting.
                    If ClientPara.bUseGoodsConfirm = False Then
                        .lblGoodsSend.Visible = False
                        .PictureBox7.Visible = False
                    Else
                        .lblGoodsSend.Visible = True
                        .PictureBox7.Visible = True
                    End If
                    If SystemPara.iVerID = 60 Then
                        .lblGoodsSend.Visible = False
                        .PictureBox7.Visible = False
                    End If
                End With
            End If

            ' Right takes the last character of iUserRegCode as text, and the comparison converts
            ' it to a number. A code ending in 3 passes False, one ending in 5 passes True, and
            ' any other ending skips PShowbyProOrNor entirely.
            If Microsoft.VisualBasic.Right(AboutSoftWare.iUserRegCode, 1) = 3 Then
                PShowbyProOrNor(False)
            ElseIf Microsoft.VisualBasic.Right(AboutSoftWare.iUserRegCode, 1) = 5 Then
                PShowbyProOrNor(True)
            End If
            ' Placed after PShowbyProOrNor so that hiding the gather label and picture for version
            ' 60 under 85015 is applied last.
            If SystemPara.iVerID = 60 And ifuncid = 85015 Then
                With oStartLsvForm
                    .lblGether.Visible = False
                    .picGether.Visible = False
                End With
            End If
            bPBload = True

            ' Removing before adding leaves exactly one Item_Click subscription per label, even
            ' though this method runs on every tree selection. Without RemoveHandler, each call
            ' would add another handler and a single click would fire it repeatedly. Only controls
            ' whose names start with "lbl" are wired, so the picture boxes get no handler.
            For Each oCtrl As Control In oStartLsvForm.pnlDistribution.Controls

                If oCtrl.Name.Substring(0, 3) = "lbl" Then
                    RemoveHandler oCtrl.Click, AddressOf Item_Click
                    AddHandler oCtrl.Click, AddressOf Item_Click
                End If
            Next
        Else
            oStartLsvForm.pnlDistribution.Visible = False

            bPBload = True
        End If

        ' iTrvFunID records the group now displayed, after PLoadMenuDS and PAddLblText have been
        ' given the same ID.
        If bPBload = True Then
            PLoadMenuDS(ifuncid)
            oManual.PAddLblText(ifuncid)
            iTrvFunID = ifuncid
            Select Case iTrvFunID
                Case 85003
                    oStartLsvForm.Text = "采购业务"
                Case 85005
                    oStartLsvForm.Text = "销售业务"
                Case 85007
                    oStartLsvForm.Text = "库存业务"
                Case 85010
                    oStartLsvForm.Text = "代销业务"
                Case 85012
                    oStartLsvForm.Text = "零售管理"
                Case 85015
                    oStartLsvForm.Text = "连锁配送"
                Case 85060
                    oStartLsvForm.Text = "分销业务"
                Case 150200
                    oStartLsvForm.Text = "结算中心"
                Case 85021
                    oStartLsvForm.Text = "财务收支"
                Case 85048
                    oStartLsvForm.Text = "合同管理"
                Case 86010
                    oStartLsvForm.Text = "VMI供应商业务"
                Case 86020
                    oStartLsvForm.Text = "售后服务"
                Case 85057
                    oStartLsvForm.Text = "账本输出"
            End Select
        End If

    End Sub

    ''' <summary>
    ''' After a node expands, only a 16-pixel-high strip across the top of the tree is repainted,
    ''' rather than the whole control.
    ''' </summary>
    Private Sub trvSystemFun_AfterExpand(ByVal sender As Object, _
                ByVal e As System.Windows.Forms.TreeViewEventArgs)
        trvSystemFun.Invalidate(New Rectangle(0, 0, trvSystemFun.ClientSize.Width, 16))
    End Sub

    Private Sub trvSystemFun_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvSystemFun.DoubleClick
        TrvDoubleClick(trvSystemFun.SelectedNode)
    End Sub

    ''' <summary>
    ''' The first AfterSelect is swallowed by moving iAfterselect from 0 to 1, so the desktop is not
    ''' rebuilt on that initial selection. Every later selection finds the root of the selected node
    ''' and passes the root's Tag as the function ID, so choosing any descendant shows its top-level
    ''' group.
    ''' </summary>
    Private Sub trvSystemFun_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvSystemFun.AfterSelect
        If iAfterselect = 0 Then
            iAfterselect = 1
        Else
            Dim ParentNode As TreeNode = Nothing
            PFindParent(trvSystemFun.SelectedNode, ParentNode)
            If ParentNode Is Nothing = False Then
                PShowLsvDeskTop(ParentNode.Tag)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recurses through Parent until it reaches a node without one, and returns that node in
    ''' parent. For a node three levels deep it recurses twice before assigning the root. node must
    ''' not be Nothing, because node.Parent is read first.
    ''' </summary>
    Private Sub PFindParent(ByRef node As TreeNode, ByRef parent As TreeNode)

        If node.Parent Is Nothing = False Then
            PFindParent(node.Parent, parent)
        Else
            parent = node
        End If

    End Sub

#End Region

#Region " 打开窗体 "

    ''' <summary>
    ''' Owning the form keeps it above this window and puts it in OwnedForms, which the close,
    ''' restore and activation handlers scan. The Tag holds iFuncID so those handlers and the
    ''' window-menu entry can be matched to the form. The menu entry is added after Show, so it uses
    ''' the caption the form has at that point.
    ''' </summary>
    Private Sub PShowChildForm(ByVal oForm As Form, ByVal iFuncID As Integer)
        AddOwnedForm(oForm)
        oForm.ShowInTaskbar = False
        oForm.Tag = iFuncID
        AddHandler oForm.Closed, AddressOf oForm_Closed
        oForm.Show()
        PAddItemToTitleMenu(iFuncID, oForm.Text)

    End Sub

    ''' <summary>
    ''' With other owned forms present, the loop skips any form whose Tag equals the closed one's.
    ''' It selects the first remaining form that is not minimized, or selects this window if the
    ''' first one it meets is minimized. It then removes the first menu link whose item Tag matches.
    ''' Exit Sub right after Remove stops the loop before the shifted indexes and the stale upper
    ''' bound are used.
    ''' </summary>
    Private Sub oForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.OwnedForms.Length > 1 Then
            For Each oForm As Form In Me.OwnedForms
                If sender.Tag = oForm.Tag Then
                ElseIf oForm.WindowState <> FormWindowState.Minimized Then
                    oForm.Select()
                    Exit For
                Else
                    Me.Select()
                    Exit For
                End If
            Next
        Else
            Me.Select()
        End If

        For i As Integer = 0 To bsiWindowForm.ItemLinks.Count - 1
            If bsiWindowForm.ItemLinks.Item(i).Item.Tag = sender.Tag Then
                bsiWindowForm.ItemLinks.Remove(bsiWindowForm.ItemLinks.Item(i))
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Restores the first owned form whose Tag equals iFunID to Normal and focuses it. If no form
    ''' matches, nothing happens.
    ''' </summary>
    Private Sub PWindowFormMax(ByVal iFunID As Integer)
        For Each oForm As Form In Me.OwnedForms
            If oForm.Tag = iFunID Then
                oForm.WindowState = FormWindowState.Normal
                oForm.Select()
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Acts only when the pointer is below pnlLinkLabel's top edge in screen coordinates. Owned
    ''' forms that are Minimized or Normal become Minimized, and all others become Maximized, so a
    ''' maximized child stays maximized.
    ''' </summary>
    Private Sub MDIForm3_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Me.PointToScreen(pnlLinkLabel.Location).Y < Control.MousePosition.Y Then
            If Me.OwnedForms.Length > 0 Then
                For Each oform As Form In Me.OwnedForms
                    If oform.WindowState = FormWindowState.Minimized Or oform.WindowState = FormWindowState.Normal Then
                        oform.WindowState = FormWindowState.Minimized
                    Else
                        oform.WindowState = FormWindowState.Maximized
                    End If
                Next
            End If
        End If

    End Sub

#End Region

#Region " TitleMenu操作 "

    ''' <summary>
    ''' The number is Count - 3, taken before the add, so the new link's index i always gets number
    ''' i - 3, the same rule LinkDeleted uses. For example, with four links present, the new link
    ''' lands at index 4 with caption "&amp;1  text". The "&amp;" makes the digit an access key, and
    ''' the two spaces are the split point LinkDeleted searches for. Index 4 gets BeginGroup so a
    ''' separator sits above the first form entry.
    ''' </summary>
    Private Sub PAddItemToTitleMenu(ByVal iFunID As Integer, ByVal oFormText As String)
        Dim bbiItem As New DevExpress.XtraBars.BarButtonItem
        bbiItem.Tag = iFunID
        bbiItem.Caption = "&" & bsiWindowForm.ItemLinks.Count - 3 & "  " & oFormText
        bsiWindowForm.ItemLinks.Add(bbiItem)
        If bsiWindowForm.ItemLinks.Count > 4 Then
            bsiWindowForm.ItemLinks.Item(4).BeginGroup = True
        End If

        AddHandler bbiItem.ItemClick, AddressOf bbtnItem_ItemClick
    End Sub

    ''' <summary>
    ''' e.Item.Tag is the function ID stored in PAddItemToTitleMenu, which PWindowFormMax matches
    ''' against the owned forms' Tags.
    ''' </summary>
    Private Sub bbtnItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        PWindowFormMax(e.Item.Tag)
    End Sub

    ''' <summary>
    ''' Renumbers every link from index 4 onward so the numbers run consecutively from 1 after any
    ''' removal. Index 4 is marked as the group start again, because the link that carried
    ''' BeginGroup may be the one just removed.
    ''' </summary>
    Private Sub bsiWindowForm_LinkDeleted(ByVal sender As Object, ByVal e As DevExpress.XtraBars.LinkEventArgs) Handles bsiWindowForm.LinkDeleted
        Dim cap As String

        ' Mid(cap, InStr(cap, "  ")) drops the leading "&" and the number and keeps the rest. For
        ' example, "&3  Sales" now at index 5 becomes "&2  Sales".
        For i As Integer = 4 To bsiWindowForm.ItemLinks.Count - 1
            cap = bsiWindowForm.ItemLinks.Item(i).Item.Caption
            cap = Mid(cap, InStr(cap, "  "))
            bsiWindowForm.ItemLinks.Item(i).Item.Caption = "&" & CStr(i - 3) & cap
        Next

        If bsiWindowForm.ItemLinks.Count > 4 Then
            bsiWindowForm.ItemLinks.Item(4).BeginGroup = True
        End If
    End Sub

#End Region

#Region " 工具条快捷按钮 "

    ''' <summary>
    ''' Each of these three buttons only makes its docked panel visible again; none of them hides
    ''' it.
    ''' </summary>
    Private Sub bbtnFunction_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnFunction.ItemClick
        dopFunction.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
    End Sub

    Private Sub bbtnInfoAndReport_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnInfoAndReport.ItemClick
        pctInfoAndReport.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
    End Sub

    Private Sub bbtnMsg_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnMsg.ItemClick
        dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
    End Sub

    ''' <summary>
    ''' allineinfo(3) has four elements, indexes 0 to 3, filled from the first four lines of
    ''' AStationPara.dat. ReadLine returns Nothing past the end of the file, and VB compares Nothing
    ''' equal to "", so a file of three or fewer lines also gets "1" as its fourth line while the
    ''' first lines are rewritten unchanged. Only if the user confirms message 60677 is bStart set
    ''' and this form closed. Any exception, such as a missing file, shows message 60678 and leaves
    ''' the form open.
    ''' </summary>
    Private Sub bbtnOldDesk_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnOldDesk.ItemClick
        Try
            Dim sfilename As String = (System.Windows.Forms.Application.StartupPath & "\AStationPara.dat")
            Dim str As New StreamReader(sfilename)
            Dim allineinfo(3) As String
            Dim i As Integer
            For i = 0 To allineinfo.Length - 1
                allineinfo(i) = str.ReadLine()
            Next
            str.Close()

            If allineinfo(3) = "" Then
                Dim stw As New StreamWriter(sfilename)
                allineinfo(3) = "1"
                For i = 0 To allineinfo.Length - 1
                    stw.WriteLine(allineinfo(i))
                Next
                stw.Close()
            End If
            If objmsg.PMsgAskForYesOrNo(60677) Then
                bStart = True
                Me.Close()
            End If
        Catch ex As Exception
            objmsg.PMsgIDFromXml(60678)
        End Try

    End Sub

    ''' <summary>
    ''' bStart is set only by the confirmation path in bbtnOldDesk_ItemClick, so an ordinary close
    ''' starts nothing. sFileName here resolves to a member outside this method, not the local
    ''' variable of the same name declared in that handler.
    ''' </summary>
    Private Sub MDIForm3_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        If bStart Then
            Process.Start(sFileName)
        End If
    End Sub

#End Region

#End Region

#Region "帮助菜单"
    Private Sub lblSetInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSetInfo.Click
        PInfo()
    End Sub

    Private Sub lblSetReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSetReport.Click
        PSetReport()
    End Sub
#End Region

#Region "消息提示"

    ''' <summary>
    ''' Runs on the worker thread. Polling happens only for a logged-in user (iUserID &gt; 0), and
    ''' only non-empty text is passed on. Invoke runs PShowRecMsg on the UI thread and waits for it
    ''' before the sound plays. The Do...Loop Until j &gt; 1 runs its body twice, so BELL.WAV plays
    ''' twice. Sound errors are swallowed so they never fail the worker.
    ''' </summary>
    Private Sub bwSendMes_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwSendMes.DoWork
        Dim sTextTemp As String = ""

        If ClientPara.iUserID > 0 Then
            sTextTemp = objClientData.PClientChkMsg(ClientPara.iUserID)
            If sTextTemp <> "" Then
                sText = sTextTemp
                Me.Invoke(New MethodInvoker(AddressOf PShowRecMsg))

                Try
                    Dim sFileName As String = (System.Windows.Forms.Application.StartupPath + "\BELL.WAV")
                    Dim j As Integer = 0
                    Do
                        '可以指定声音文件
                        PlaySound(sFileName, 0, SND_FILENAME)
                        j += 1
                    Loop Until j > 1
                Catch ex As Exception
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Enables the reply controls only when iSendInformID is non-zero. bChangeUser is passed to
    ''' PDisplayRecMsg and then cleared, so it affects one display only.
    ''' </summary>
    Private Sub PShowRecMsg()
        If ClientPara.iSendInformID = 0 Then
            With Me
                .rtxInput.Enabled = False
                .btnPSend.Enabled = False
                .cmbJUserID.Enabled = False
            End With
        Else
            With Me
                .rtxInput.Enabled = True
                .btnPSend.Enabled = True
                .cmbJUserID.Enabled = True
            End With
        End If
        PDisplayRecMsg(bChangeUser)
        bChangeUser = False
    End Sub

    ''' <summary>
    ''' sText is still set here because PShowRecMsg leaves it alone; only PShowTips resets it to "",
    ''' so each batch is shown once. RunWorkerCompleted normally arrives on the thread that started
    ''' the worker, and BeginInvoke covers the case where marshalling is needed.
    ''' </summary>
    Private Sub bwSendMes_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwSendMes.RunWorkerCompleted
        If bwSendMes.IsBusy = False Then
            If sText <> "" Then
                If Me.InvokeRequired = True Then
                    Me.BeginInvoke(New POpenMsgDelegate(AddressOf PShowTips))
                Else
                    PShowTips()
                End If

            End If
        End If

    End Sub

    Private Sub btnQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuery.Click
        Dim oQueryMsg As New QueryMsg
        oQueryMsg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Checks query permission on 30625 first and shows message 60091 instead of the form when it
    ''' is denied. ShowDialog blocks until the modal form closes.
    ''' </summary>
    Private Sub PShowGoodsRealize()
        If objClientData.PChkPower(30625, CommonMethod.EnumOprNo.iQuery) = False Then
            objmsg.PMsgIDFromXml(60091)
            Exit Sub
        End If
        Dim oGoodsRealize As New BasicEdit.IntegralCash
        oGoodsRealize.ShowInTaskbar = False
        oGoodsRealize.iFunID = 35020
        oGoodsRealize.ShowDialog()
    End Sub

#End Region

#Region " Warning 窗体操作 "

    ''' <summary>
    ''' The first selected item's Tag chooses the form. VB converts sFunctionID for each comparison,
    ''' so both Integer and String Case values match, for example "30631" against 30631. Each form
    ''' field is reused: a new form is created only when the field is Nothing or disposed, otherwise
    ''' the existing form is restored to Normal. Cases 30631, 30632 and "31201" share oWarnBirth, so
    ''' while one is open the others only restore it, without applying their own settings.
    ''' </summary>
    Private Sub lsvWarning_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvWarning.DoubleClick
        Dim dr, dr2 As DataRow
        Dim sFunctionID As String
        sFunctionID = lsvWarning.SelectedItems.Item(0).Tag

        Select Case sFunctionID
            Case 30631
                oWarningDS = objClientData.PSelectByFields _
                    ("TWarningInform", "JPreDays, JRefreshInterval", " Where JFunctionID = 30631 and JUserID =" & ClientPara.iUserID)
                ' Settings come from the first TWarningInform row for this function and user; with
                ' no row, no form opens.
                If Not oWarningDS Is Nothing AndAlso oWarningDS.Tables.Count > 0 AndAlso oWarningDS.Tables(0).Rows.Count > 0 Then
                    dr = oWarningDS.Tables(0).Rows(0)
                    If oWarnBirth Is Nothing OrElse oWarnBirth.IsDisposed = True Then
                        oWarnBirth = New ClientShare.EmployeeBrowseForm
                        oWarnBirth.Name = 31201
                        oWarnBirth.iFunctionID = 31201
                        oWarnBirth.iChooseID = 4
                        ' Here JRefreshInterval feeds DayBeforeInvalidation and JPreDays feeds
                        ' YearOfDidntUsed. Case 30632 instead maps JPreDays to Upper and
                        ' JRefreshInterval to Lower.
                        oWarnBirth.DayBeforeInvalidation = dr.Item("JRefreshInterval")
                        oWarnBirth.YearOfDidntUsed = dr.Item("JPreDays")
                        oWarnBirth.Show(Me)
                    Else
                        oWarnBirth.WindowState = FormWindowState.Normal
                    End If
                End If
            Case 30632
                oWarningDS = objClientData.PSelectByFields _
                    ("TWarningInform", "JPreDays, JRefreshInterval", " Where JFunctionID = 30632 and JUserID =" & ClientPara.iUserID)
                If Not oWarningDS Is Nothing AndAlso oWarningDS.Tables.Count > 0 AndAlso oWarningDS.Tables(0).Rows.Count > 0 Then
                    dr2 = oWarningDS.Tables(0).Rows(0)
                    If oWarnBirth Is Nothing OrElse oWarnBirth.IsDisposed = True Then
                        oWarnBirth = New ClientShare.EmployeeBrowseForm
                        oWarnBirth.Name = 31203
                        oWarnBirth.iFunctionID = 31203
                        oWarnBirth.iChooseID = 3
                        oWarnBirth.Upper = dr2.Item("JPreDays")
                        oWarnBirth.Lower = dr2.Item("JRefreshInterval")
                        oWarnBirth.Show(Me)
                    Else
                        oWarnBirth.WindowState = FormWindowState.Normal
                    End If
                End If
            Case "61807"
                If oReportForm Is Nothing OrElse oReportForm.IsDisposed = True Then
                    oReportForm = New QueryClient.TSReportOutputForm
                    oReportForm.Name = 61807
                    oReportForm.iReportJID = 61807
                    oReportForm.bStandard = True
                    oReportForm.bThreadWaning = True
                    oReportForm.ShowInTaskbar = False
                    ' Only this report form receives iInterval; the 61607 form below is set up the
                    ' same way without it.
                    oReportForm.iInterval = iInterval
                    oReportForm.Show(Me)
                Else
                    oReportForm.WindowState = FormWindowState.Normal
                End If
            Case "1302"
                If oWarnOutdate Is Nothing OrElse oWarnOutdate.IsDisposed = True Then
                    oWarnOutdate = New BasicEdit.WarningBillForm
                    oWarnOutdate.Show(Me)
                Else
                    oWarnOutdate.WindowState = FormWindowState.Normal
                End If
            Case "31201"
                If oWarnBirth Is Nothing OrElse oWarnBirth.IsDisposed = True Then
                    oWarnBirth = New ClientShare.EmployeeBrowseForm
                    oWarnBirth.Name = 31201
                    oWarnBirth.iFunctionID = 31201
                    oWarnBirth.iChooseID = 1
                    oWarnBirth.Show(Me)
                Else
                    oWarnBirth.WindowState = FormWindowState.Normal
                End If
            Case "61607"
                If oWarnOverdate Is Nothing OrElse oWarnOverdate.IsDisposed = True Then
                    oWarnOverdate = New QueryClient.TSReportOutputForm
                    oWarnOverdate.Name = 61607
                    oWarnOverdate.iReportJID = 61607
                    oWarnOverdate.bStandard = True
                    oWarnOverdate.bThreadWaning = True
                    oWarnOverdate.ShowInTaskbar = False
                    oWarnOverdate.Show(Me)
                Else
                    oWarnOverdate.WindowState = FormWindowState.Normal
                End If
            ' All three tags share the single oContractForm.
            Case 1309, 1311, 1312
                If oContractForm Is Nothing OrElse oContractForm.IsDisposed = True Then
                    oContractForm = New BasicEdit.WarnContractBill
                    oContractForm.ShowInTaskbar = False
                    oContractForm.Show(Me)
                Else
                    oContractForm.WindowState = FormWindowState.Normal
                End If

        End Select
    End Sub

#End Region

#Region "消息提示"

    ''' <summary>
    ''' Creates the tip window once; later calls append to its text, so messages accumulate until it
    ''' closes. The location puts the tip 3 pixels inside this form's right edge and 26 pixels above
    ''' its bottom edge. For example, with Left 0, Width 1024 and a tip 100 wide, the tip's Left is
    ''' 1024 - 100 - 3 = 921. tOnAffect starts at once with a 1 ms interval, while tOffAffect is
    ''' only created and configured here.
    ''' </summary>
    Private Sub PShowTips()

        If oAuditingTips Is Nothing Then
            oAuditingTips = New AuditingTips
            oAuditingTips.Size = New System.Drawing.Size(100, 20)
            oAuditingTips.Location = New Point(Me.Left + Me.Width - oAuditingTips.Width - 3, Me.Top + Me.Height - oAuditingTips.Height - 26)
            oAuditingTips.rtbMessage.Text = sText

            AddHandler oAuditingTips.FormClosing, New FormClosingEventHandler(AddressOf PCloseTips)
            AddHandler oAuditingTips.FormClosed, New FormClosedEventHandler(AddressOf PDisposeTips)
            AddHandler oAuditingTips.btnChange.Click, New System.EventHandler(AddressOf POpenMsg)
            oAuditingTips.Show()

            bIsTipsOn = True
            tOnAffect = New System.Windows.Forms.Timer
            AddHandler tOnAffect.Tick, New System.EventHandler(AddressOf POnAffect)
            tOnAffect.Interval = 1
            tOnAffect.Enabled = True
            tOnAffect.Start()
            tOffAffect = New System.Windows.Forms.Timer
            AddHandler tOffAffect.Tick, New System.EventHandler(AddressOf POffAffect)
            tOffAffect.Interval = 1
        Else
            oAuditingTips.rtbMessage.Text += sText
        End If

        ' The caret goes to just before the last character so the newest text scrolls into view.
        ' sText is then cleared so the next worker completion does not repeat it.
        oAuditingTips.rtbMessage.Focus()
        oAuditingTips.rtbMessage.SelectionStart = oAuditingTips.rtbMessage.TextLength - 1
        sText = ""

        PMsgAffect()
        oAuditingTips.TrackBill()

    End Sub

    ''' <summary>
    ''' Whenever this form is resized, the tip window moves back to the same corner offset used when
    ''' it was created.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        If Not oAuditingTips Is Nothing Then
            oAuditingTips.Location = New Point(Me.Left + Me.Width - oAuditingTips.Width - 3, Me.Top + Me.Height - oAuditingTips.Height - 26)
        End If
    End Sub

#End Region

End Class
