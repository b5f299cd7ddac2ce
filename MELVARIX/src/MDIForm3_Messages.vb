' Runs the main window's side panels: the user's desktop function lists, user-to-user text
' messages, the downloaded news links and the desktop settings dialog. List items carry a function
' ID in Tag, and double-click, menu and link handlers pass that ID to PEventInterface. Messaging
' state is shared through fields: PLoadByInform fills oUserDS and oUpInfoDS, the recipient combo
' sets iUserID and sUserID, and PUpMsgTxt reads all four when Send or Ctrl+S is used. PBiuldDS and
' PGetUserDSData must run before PUpMsgTxt, or sending does nothing.
Imports System.Data
Imports System.Data.SqlClient
Imports DevExpress.XtraBars
Imports ClientShare
Imports ClientDataManage
Imports BasicEdit
Imports QueryClient

Imports DevExpress.XtraEditors
Imports DevExpress.XtraNavBar
Imports SystemShare.SystemPara

Partial Public Class MDIForm3
    Inherits SystemShare.ImeForm

#Region "窗体加载初始化函数"

    ''' <summary>
    ''' Fills lsvInfo with the desktop functions of custom type 2 saved for the current user, in
    ''' JOrderID order. PGetShowDesktopPopedom(2) runs first, and if sCurrentArray is then empty the
    ''' method returns before Clear, so the list keeps its old items. Any exception is swallowed and
    ''' leaves the list partly filled.
    ''' </summary>
    Private Sub PLoadDataDS()
        Dim iCal As Integer
        Dim oFunDS As DataSet '选择的功能的DS

        Dim oFunRow() As DataRow, rowTmp As DataRow   '选择的功能的Row，有可能数组
        Dim oLvItem As ListViewItem
        Try
            iCal = 0
            oFunDS = New Data.DataSet

            PGetShowDesktopPopedom(2)

            If sCurrentArray Is Nothing OrElse sCurrentArray.Length = 0 Then
                Return
            End If
            ' The query picks this user's type-2 desktop rows whose JFunctionID is in
            ' sCurrentArray; JClassName from this query is never read, because display names come
            ' from oDS below.
            oFunDS = objClientData.PSelectByOrderFields("TCustomDesksTop", "convert(varchar,'') as JClassName,JFunctionID,JOrderID", _
                                                " where JUserID =" & ClientPara.iUserID & _
                                                "and JCustomType = 2 and JFunctionID in (" & sCurrentArray, _
                                                ") order by JOrderID")
            lsvInfo.Items.Clear()
            If Not oFunDS Is Nothing Then
                If oFunDS.Tables.Count <> 0 Then
                    For Each rowTmp In oFunDS.Tables(0).Rows
                        ' Each saved function ID is looked up in the function table oDS by JID; an
                        ' ID with no match adds no item, so stale desktop rows simply disappear
                        ' from the list.
                        oFunRow = oDS.Tables(0).Select("JID=" & rowTmp("JFunctionID"))
                        For Each oRow As DataRow In oFunRow
                            oLvItem = New ListViewItem()
                            oLvItem.Text = oRow("JClassName")
                            ' The JID stored in Tag is what PDoubleClickByLsv and dopInfo_Click
                            ' later pass to PEventInterface.
                            oLvItem.Tag = oRow("JID")
                            oLvItem.ImageIndex = 17
                            lsvInfo.Items.Add(oLvItem)
                        Next
                    Next
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "通讯消息"
    Private Sub cmbJUserID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbJUserID.SelectedIndexChanged
        Dim oRowFind() As DataRow
        ' sTmp holds the last text already resolved, so a repeated event or the Leave handler with
        ' unchanged text does no work and does not reopen the group dialog.
        If sTmp <> cmbJUserID.Text.Trim Then
            sTmp = cmbJUserID.Text.Trim
            sUserID = Nothing '每次选择时的群发消息用户为空
            ' Single quotes are doubled so the typed text stays a valid DataTable filter literal,
            ' e.g. O'Neil becomes 'O''Neil'; the text may match either a user code or a user name.
            oRowFind = oUserDS.Tables(0).Select("JUserCode = '" & Replace(Trim(cmbJUserID.Text), "'", "''") & "' or JUserName = '" & Replace(Trim(cmbJUserID.Text), "'", "''") & "' ")
            If oRowFind Is Nothing Then
                ' Unmatched text falls back to the first user in oUserDS, and the combo text is
                ' rewritten to that user's name.
                iUserID = oUserDS.Tables(0).Rows(0)("JID")
                cmbJUserID.Text = oUserDS.Tables(0).Rows(0)("JUserName")
            Else
                If oRowFind.Length > 0 Then
                    iUserID = oRowFind(0)("JID")
                    cmbJUserID.Text = oRowFind(0)("JUserName")

                    '如果选择"群发"时
                    If iUserID = 900 Then
                        ' ShowDialog blocks, so UserID is read only after the group dialog closes;
                        ' a Nothing result reverts the recipient to the first user.
                        oFrmGroupSend = New frmGroupSend()
                        oFrmGroupSend.ShowDialog()
                        sUserID = oFrmGroupSend.UserID
                        If sUserID Is Nothing Then
                            iUserID = oUserDS.Tables(0).Rows(0)("JID")
                            cmbJUserID.Text = oUserDS.Tables(0).Rows(0)("JUserName")
                        End If
                    End If
                Else
                    iUserID = oUserDS.Tables(0).Rows(0)("JID")
                    cmbJUserID.Text = oUserDS.Tables(0).Rows(0)("JUserName")
                End If
            End If
        End If
    End Sub

    Private Sub cmbJUserID_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbJUserID.Leave
        ' Leaving the combo runs the same resolution, so free-typed text becomes a real iUserID
        ' before Send is pressed.
        cmbJUserID_SelectedIndexChanged(sender, e)

    End Sub

    '事件通知
    Public Sub btnPSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPSend.Click
        ' Ctrl+S reaches this same handler through PInvokeMethod, so both paths send identically.
        PUpMsgTxt()
    End Sub


    Private Sub PBiuldDS()
        ' oUpInfoDS is the outgoing-message table; PUpMsgTxt silently does nothing while it is
        ' Nothing.
        oUpInfoDS = objSystemLogic.PBiuldInformTextDS()
    End Sub

    Private Sub PGetUserDSData()
        Dim oRowS As DataRow()
        ' Recipients exclude the current user; Clone copies only the schema and Merge adds the
        ' filtered rows, giving a separate DataSet bound to the combo.
        oRowS = ClientPara.oAllInUseUserDS.Tables(0).Select("JID <> " & ClientPara.iUserID)
        oUserDS = ClientPara.oAllInUseUserDS.Clone
        oUserDS.Merge(oRowS)
        cmbJUserID.DataSource = oUserDS.Tables(0)
        cmbJUserID.DisplayMember = "JUserName"

    End Sub

    '显示接收消息
    Private Sub PDisplayRecMsg(ByVal bChangeUser As Boolean)
        ' Appends whatever is held in sText; focus moves to the display and back so the caret ends
        ' in the input box.
        rtxDisplay.AppendText(sText)
        rtxDisplay.Focus()
        rtxInput.Focus()
    End Sub

    ''' <summary>
    ''' Sets up the messaging panel in a fixed order: the active-user cache (JNoUse = 0) is loaded
    ''' only if empty, because PGetUserDSData reads it; the outgoing table is built before any send;
    ''' news links load last. A zero ClientPara.iSendInformID disables input, Send and the recipient
    ''' combo.
    ''' </summary>
    Private Sub PLoadByInform()
        rtxDisplay.Clear()
        If ClientPara.oAllInUseUserDS Is Nothing Then ClientPara.oAllInUseUserDS = objClientData.PSelect("TUser", " Where JNoUse =0")
        If ClientPara.iSendInformID = 0 Then
            rtxInput.Enabled = False
            btnPSend.Enabled = False
            cmbJUserID.Enabled = False
        Else
            rtxInput.Enabled = True
            btnPSend.Enabled = True
            cmbJUserID.Enabled = True
        End If

        PBiuldDS()

        PGetUserDSData()

        PPGetMsg()
    End Sub

    '征对通讯消息，捕获回车消息并处理
    'Ctrl+S 发送消息
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' Runs for the whole form before controls see the key. The Enter case is empty and falls
        ' through to the base class.
        Select Case keyData
            Case Keys.Enter
            ' Keys.S Or Keys.Control matches exactly Ctrl+S; Ctrl+Shift+S is a different value and
            ' is not caught.
            Case Keys.S Or Keys.Control '发内
                If ClientPara.iSendInformID = 0 Then
                Else
                    PInvokeMethod(Me, "btnPSend_Click")
                    ' Returning True consumes Ctrl+S so no control also handles it; with sending
                    ' disabled the key goes to the base class unchanged.
                    Return True
                End If
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Builds one outgoing row per recipient and saves them in a single PUpdateNotChk call. Blank
    ''' or whitespace-only input sends nothing. Example: oUserDS holds users 5, 7, 900 and 10000 and
    ''' 10000 is selected, so rows are made for 5 and 7 only.
    ''' </summary>
    Private Sub PUpMsgTxt()
        Dim oFilterRow As DataRow
        Dim oRow As DataRow
        Dim sTmp As String
        If Trim(rtxInput.Text) = "" Then Exit Sub
        If Not oUpInfoDS Is Nothing Then
            If oUpInfoDS.Tables(0).Rows.Count > 0 Then
                ' Rows from the previous send are cleared so they are not submitted a second time.
                oUpInfoDS.Clear()
            End If
            If iUserID = 10000 Then
                For Each oRow In oUserDS.Tables(0).Rows '选择全部用户
                    If Not oRow("JID") = 10000 And Not oRow("JID") = 900 Then
                        oFilterRow = objSystemLogic.PInsertRows(oUpInfoDS)
                        objSystemLogic.PClearRows(oFilterRow, 0)
                        oFilterRow("JUserID") = oRow("JID")
                        oFilterRow("JSenderID") = ClientPara.iUserID
                        oFilterRow("JText") = rtxInput.Text
                        ' The date is stored as text in 24-hour form; Now is read per row, so rows
                        ' of one send can differ by a second.
                        oFilterRow("JSenderDate") = Format(Now(), "yyyy-MM-dd HH:mm:ss")
                    End If
                Next
            ElseIf iUserID = 900 Then '选择群发用户时
                If Not sUserID Is Nothing Then
                    ' sTmp here is the local string, not the field the combo handler uses, so the
                    ' loop leaves the combo's remembered text alone.
                    For Each sTmp In sUserID
                        oFilterRow = objSystemLogic.PInsertRows(oUpInfoDS)
                        objSystemLogic.PClearRows(oFilterRow, 0)
                        oFilterRow("JUserID") = sTmp
                        oFilterRow("JSenderID") = ClientPara.iUserID
                        oFilterRow("JText") = rtxInput.Text
                        oFilterRow("JsenderDate") = Format(Now(), "yyyy-MM-dd HH:mm:ss")
                    Next
                End If
            Else
                oFilterRow = objSystemLogic.PInsertRows(oUpInfoDS)
                objSystemLogic.PClearRows(oFilterRow, 0)
                oFilterRow("JUserID") = iUserID
                oFilterRow("JSenderID") = ClientPara.iUserID
                oFilterRow("JText") = rtxInput.Text
                oFilterRow("JSenderDate") = Format(Now(), "yyyy-MM-dd HH:mm:ss")
            End If
            ' The message is echoed and the input cleared only when the save reports success; on
            ' failure the text stays in the box for another try.
            If objClientData.PUpdateNotChk(oUpInfoDS, 0) Then
                rtxDisplay.AppendText(vbNewLine & ClientPara.sUserName & "　" & Now & vbNewLine & "　　" & rtxInput.Text & vbNewLine)
                rtxDisplay.Focus()
                rtxInput.Text = ""
                rtxInput.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Binds an EventHandler by name to a method of oForm and runs it through Invoke on the form's
    ''' UI thread, with this form as sender. The name must match a method with the EventHandler
    ''' signature, or CreateDelegate throws.
    ''' </summary>
    Private Sub PInvokeMethod(ByVal oForm As Form, ByVal sName As String)
        Dim toInvoke As EventHandler = DirectCast([Delegate].CreateDelegate(Type.GetType("System.EventHandler"), oForm, sName), EventHandler)
        Dim parameters() As Object = New Object() {Me, New System.EventArgs}
        If Not toInvoke Is Nothing Then
            oForm.Invoke(toInvoke, parameters)
        Else
        End If
    End Sub

#End Region

#Region "预算报表"

    Private Sub pnlSele_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlSele.SizeChanged
        ' The recipient combo is hidden whenever the panel is narrower than 120 pixels.
        If pnlSele.Size.Width < 120 Then
            cmbJUserID.Visible = False
        Else
            cmbJUserID.Visible = True
        End If
    End Sub

    Private Sub rtxDisplay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtxDisplay.TextChanged
        ' Any change to the display text, including the echo of a sent message, hides pnlMsg.
        pnlMsg.Visible = False
    End Sub

    Private Sub dopInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dopInfo.Click
        ' Only the first selected item is used; with nothing selected the click does nothing.
        If lsvInfo.SelectedItems.Count > 0 Then
            PEventInterface(lsvInfo.SelectedItems(0).Tag)
        End If
    End Sub

    Private Sub bbtHelp_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtHelp.ItemClick
        PHelpList()
    End Sub

    Private Sub PAboutSoftTallaZo()
        Dim oFrmAboutTorrelor As SystemShare.AboutSoftWare

        ' The about dialog is modal and kept off the taskbar, with iSeleID set to 0.
        oFrmAboutTorrelor = New SystemShare.AboutSoftWare
        oFrmAboutTorrelor.ShowInTaskbar = False
        oFrmAboutTorrelor.iSeleID = 0
        oFrmAboutTorrelor.ShowDialog()

    End Sub

    Private Sub bbtnAboutTorrelor_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnAboutTorrelor.ItemClick
        PAboutSoftTallaZo()
    End Sub

    '设置列表
    Private Sub munSetLsv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles munSetLsv.Click
        PSetTopDesk()
    End Sub

    ''' <summary>
    ''' Opens desktop settings modally for the current user with custom type 1, this form and the
    ''' current tree function iTrvFunID. After it closes, iSaved &gt; 0 reloads the top menu and the
    ''' menu for iTrvFunID, then resets iSaved so the next close without saving reloads nothing.
    ''' </summary>
    Private Sub PSetTopDesk()
        Dim oSetDeskTop As New SetDeskTopVisibleForm

        oSetDeskTop.iUserID = ClientPara.iUserID
        iCustomType = 1

        oSetDeskTop.iCustomType = 1
        oSetDeskTop.oMDIForm3 = Me
        oSetDeskTop.oPopedomForm = oPopedomForm
        oSetDeskTop.Text = "桌面设置"
        oSetDeskTop.iFunID = iTrvFunID

        ' Passes the last character of the registration code as the version value.
        oSetDeskTop.iVersionID = Strings.Right(SystemShare.AboutSoftWare.iUserRegCode, 1)
        oSetDeskTop.ShowDialog()

        If iSaved > 0 Then
            PFindTopMenuDS()
            PLoadMenuDS(iTrvFunID)
            iSaved = 0
        End If
    End Sub

    Private Sub lsvDeskTop_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PDoubleClickByLsv(lsvDeskTop)
    End Sub

    Private Sub lsvInfo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvInfo.DoubleClick
        PDoubleClickByLsv(lsvInfo)
    End Sub

    Private Sub lsvReport_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvReport.DoubleClick
        PDoubleClickByLsv(lsvReport)
    End Sub

    Private Sub munOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles munOpen.Click
        PDoubleClickByLsv(lsvDeskTop)
    End Sub

    ''' <summary>
    ''' Opens the selected item's function. Three item texts are mapped to fixed function IDs
    ''' whatever their Tag holds; every other item uses its Tag, which must convert to Integer.
    ''' Nothing happens when no item is selected.
    ''' </summary>
    Private Sub PDoubleClickByLsv(ByVal olsv As ListView)
        Dim iID As Integer
        Dim sName As String
        If olsv.SelectedItems.Count > 0 Then
            sName = olsv.SelectedItems(0).Text
            If sName = "部门资料" Then
                PEventInterface(80057)
            ElseIf sName = "直拨采购单" Then
                PEventInterface(80058)
            ElseIf sName = "直拨销售单" Then
                PEventInterface(80059)
            Else
                iID = olsv.SelectedItems(0).Tag
                PEventInterface(iID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns a copy of oLvMunDS keeping only rows whose top menu, found by PFindTopMun with iL 0,
    ''' equals iFunID; Nothing comes back for a missing or empty input. Example: rows 11 and 12
    ''' where only 11 lies under iFunID give iArray {0, 12}, and row 12 is removed.
    ''' </summary>
    Private Function PShowLsvMun(ByVal iFunID As Integer, ByVal oLvMunDS As DataSet) As DataSet
        Dim oNewLvMunDS As DataSet = Nothing
        Dim i As Integer
        Dim oRows() As DataRow
        Dim iArray() As Integer
        Dim iArraySize As Integer
        Dim iFunctMenuID As Integer
        If oLvMunDS Is Nothing Then
            Return oNewLvMunDS
        ElseIf oLvMunDS.Tables(0).Rows.Count = 0 Then
            Return oNewLvMunDS
        End If
        ' Clone plus Merge makes a separate DataSet, so the removals below leave the caller's
        ' oLvMunDS intact.
        oNewLvMunDS = oLvMunDS.Clone
        oNewLvMunDS.Merge(oLvMunDS)
        iArraySize = oNewLvMunDS.Tables(0).Rows.Count - 1
        ReDim iArray(iArraySize)
        For i = 0 To oNewLvMunDS.Tables(0).Rows.Count - 1
            iFunctMenuID = PFindTopMun(oNewLvMunDS.Tables(0).Rows(i)("JFunctionID"), 0)
            If iFunID <> iFunctMenuID Then
                iArray(i) = oNewLvMunDS.Tables(0).Rows(i)("JFunctionID")
            End If
        Next
        ' Each recorded ID removes only the first matching row, but duplicate rows fill their own
        ' array slots, so every duplicate is removed.
        For i = 0 To iArray.Length - 1
            oRows = oNewLvMunDS.Tables(0).Select("JFunctionID=" & iArray(i))
            If oRows.Length > 0 Then
                oNewLvMunDS.Tables(0).Rows.Remove(oRows(0))
            End If
        Next
        Return oNewLvMunDS
    End Function

    ''' <summary>
    ''' Climbs the JParentID chain in oDS recursively and returns the highest ID reached, stopping
    ''' when a row or its parent is not in oDS. Example: 300 to 200 to 100 with no parent row
    ''' returns 100. With iL = 1 the climb stops one level under 85050: 300 to 200 to 85050 returns
    ''' 200. A caught exception makes the result 0, the Integer default.
    ''' </summary>
    Private Function PFindTopMun(ByVal iFuncID As Integer, ByVal iL As Integer) As Integer
        Dim oRows() As DataRow
        Dim oParentRows() As DataRow
        Try
            oRows = oDS.Tables(0).Select("JID=" & iFuncID)
            If oRows.Length > 0 Then
                oParentRows = oDS.Tables(0).Select("JID=" & oRows(0)("JParentID"))
                If oParentRows.Length > 0 Then
                    If iL = 1 Then
                        If oParentRows(0)("JID") = 85050 Then
                            Return iFuncID
                        End If
                    End If
                    Return PFindTopMun(oParentRows(0)("JID"), iL)
                Else
                    Return iFuncID
                End If
            Else
                Return iFuncID
            End If
        Catch ex As Exception
        End Try
    End Function

    '超链接点击事件
    Private Sub Llbl_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Llbl.LinkClicked
        Try
            Llbl.LinkVisited = True
            ' Opens a fixed web address with the system's default handler; any failure only shows
            ' a message.
            System.Diagnostics.Process.Start("http://www.vendor.example")
        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub

    ''' <summary>
    ''' Each numbered link opens the address PPGetMsg stored for it; an invalid address makes
    ''' POpenLinkAddress throw, and the handler turns that into the same message.
    ''' </summary>
    Private Sub lklbl1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl1.LinkClicked
        Try
            lklbl1.LinkVisited = True
            POpenLinkAddress(sLinkAddress1)
        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub

    Private Sub lklbl2_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl2.LinkClicked
        Try
            lklbl2.LinkVisited = True
            POpenLinkAddress(sLinkAddress2)
        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub

    Private Sub Lklbl3_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl3.LinkClicked
        Try
            lklbl3.LinkVisited = True
            POpenLinkAddress(sLinkAddress3)
        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub

    Private Sub Lklbl4_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl4.LinkClicked
        Try
            lklbl4.LinkVisited = True
            POpenLinkAddress(sLinkAddress4)
        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub

    Private Sub Lklbl5_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl5.LinkClicked
        Try
            lklbl5.LinkVisited = True
            POpenLinkAddress(sLinkAddress5)
        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub

    Private Sub Lklbl6_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl6.LinkClicked
        Try
            lklbl6.LinkVisited = True
            POpenLinkAddress(sLinkAddress6)
        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub

    Private Sub Lklbl7_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl7.LinkClicked
        Try
            lklbl7.LinkVisited = True
            POpenLinkAddress(sLinkAddress7)
        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub

    ''' <summary>
    ''' Launches only absolute http or https URIs. A relative path, a file URI or a mailto URI
    ''' throws ArgumentException instead of starting a process.
    ''' </summary>
    Private Sub POpenLinkAddress(ByVal sAddress As String)
        Dim oUri As Uri = Nothing
        If Uri.TryCreate(sAddress, UriKind.Absolute, oUri) AndAlso _
           (oUri.Scheme = Uri.UriSchemeHttp OrElse oUri.Scheme = Uri.UriSchemeHttps) Then
            System.Diagnostics.Process.Start(oUri.AbsoluteUri)
        Else
            Throw New ArgumentException("Invalid link address.")
        End If
    End Sub

    '获取软件消息
    Private Sub PPGetMsg()
        ' i counts rows so the first seven news rows fill the seven title and link pairs in order.
        ' Extra rows are ignored, and with fewer rows the remaining controls keep their old text
        ' and address.
        Dim i As Integer = 0
        Dim oRow As DataRow
        '判断是否本地测试
        If Not bLocalTry Then
            ' The fetch is skipped during local testing, so the link controls keep their
            ' design-time text.
            Dim ot As DataSet = oClientLog.PGetClientLoginMsg
            Try
                ' News rows live in the second table, so a result with a single table shows
                ' nothing. An exception, such as a null column, is swallowed after the earlier
                ' rows are already shown.
                If ot.Tables.Count > 1 Then
                    For Each oRow In ot.Tables(1).Rows
                        i = i + 1
                        If i = 1 Then
                            lblTitle1.Text = oRow("JTitle")
                            lklbl1.Text = oRow("JDescription")
                            sLinkAddress1 = oRow("JLinkAddress")
                            ' AutoSize is switched on after the text is set so each label grows to
                            ' fit the downloaded title.
                            lblTitle1.AutoSize = True
                            lklbl1.AutoSize = True
                        End If
                        If i = 2 Then
                            lblTitle2.Text = oRow("JTitle")
                            lklbl2.Text = oRow("JDescription")
                            sLinkAddress2 = oRow("JLinkAddress")
                            lblTitle2.AutoSize = True
                            lklbl2.AutoSize = True
                        End If
                        If i = 3 Then
                            lbltitle3.Text = oRow("JTitle")
                            lklbl3.Text = oRow("JDescription")
                            sLinkAddress3 = oRow("JLinkAddress")
                            lbltitle3.AutoSize = True
                            lklbl3.AutoSize = True
                        End If
                        If i = 4 Then
                            lblTitle4.Text = oRow("JTitle")
                            lklbl4.Text = oRow("JDescription")
                            sLinkAddress4 = oRow("JLinkAddress")
                            lblTitle4.AutoSize = True
                            lklbl4.AutoSize = True
                        End If
                        If i = 5 Then
                            lblTitle5.Text = oRow("JTitle")
                            lklbl5.Text = oRow("JDescription")
                            sLinkAddress5 = oRow("JLinkAddress")
                            lblTitle5.AutoSize = True
                            lklbl5.AutoSize = True
                        End If
                        If i = 6 Then
                            lblTitle6.Text = oRow("JTitle")
                            lklbl6.Text = oRow("JDescription")
                            sLinkAddress6 = oRow("JLinkAddress")
                            lblTitle6.AutoSize = True
                            lklbl6.AutoSize = True
                        End If
                        If i = 7 Then
                            lblTitle7.Text = oRow("JTitle")
                            lklbl7.Text = oRow("JDescription")
                            sLinkAddress7 = oRow("JLinkAddress")
                            lblTitle7.AutoSize = True
                            lklbl7.AutoSize = True
                        End If
                    Next

                End If
            Catch ex As Exception
            End Try
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Builds the start child form only when its page is absent, so repeated calls never add a
    ''' second list view or attach handlers twice. The desktop list view is created in code, so its
    ''' DoubleClick and the settings label's Click are wired with AddHandler rather than Handles.
    ''' </summary>
    Private Sub PShowLsvInForm()

        If xtmmMDIForm.Pages(oStartLsvForm) Is Nothing Then
            oStartLsvForm = New StartLsvForm
            oStartLsvForm.MdiParent = Me
            oStartLsvForm.Text = "采购业务"

            lsvDeskTop = New System.Windows.Forms.ListView
            lsvDeskTop.Dock = System.Windows.Forms.DockStyle.Fill
            lsvDeskTop.BackColor = System.Drawing.Color.WhiteSmoke
            lsvDeskTop.LargeImageList = imlLsvDesktop
            lsvDeskTop.MultiSelect = False
            lsvDeskTop.BorderStyle = System.Windows.Forms.BorderStyle.None
            lsvDeskTop.ContextMenu = cmuLsvDesktop
            AddHandler lsvDeskTop.DoubleClick, AddressOf lsvDeskTop_DoubleClick
            oStartLsvForm.pnlLsv.Controls.Add(lsvDeskTop)

            oStartLsvForm.lblSetTopDesk.Visible = True

            AddHandler oStartLsvForm.lblSetTopDesk.Click, AddressOf LblSetDesk_Click
            tipShowLsvInfo.SetToolTip(oStartLsvForm.lblSetTopDesk, "自定义图标")
            oStartLsvForm.Show()
        End If

    End Sub

    Private Sub LblSetDesk_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        PSetTopDesk()
    End Sub

#Region "功能"

    Private Sub Item_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Tag is read late-bound from sender. Function 20016 shows the custom menu when the start
        ' form's lblClientSell.Tag is 1206, unless bIsShow says it is already shown; any other
        ' item opens its function through PEventInterface.
        If sender.Tag = 20016 And oStartLsvForm.lblClientSell.Tag = 1206 Then
            If bIsShow Then Exit Sub
            PShowCMenu()
        Else
            PEventInterface(sender.Tag)
        End If
    End Sub

    Private Sub PShowbyProOrNor(ByVal isdisp As Boolean)
        ' Label and picture pairs for sell orders and gathering are switched together, so each
        ' caption and its icon always share the same visibility.
        With oStartLsvForm
            .lblSellOrder.Visible = isdisp
            .picSellOrder.Visible = isdisp

            .lblGether.Visible = isdisp
            .picGether.Visible = isdisp
        End With

    End Sub

#End Region

End Class
