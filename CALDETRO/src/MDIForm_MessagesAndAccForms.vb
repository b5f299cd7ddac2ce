' Runs the main MDI window's internal messaging panel, its startup loading and the launchers for
' accounting child windows. PSetMDILoadValue does the startup work. It fills the status bar and
' calls PAddLsvMenu, which the first time calls PLoadByInform to build the message DataSet and
' user list. It then fills lsvBill through PFindMenu and wires label clicks through
' PLblAddClickEvent to lbl_Click, which passes them to PEventInterface. PUpMsgTxt turns typed text
' into rows of oUpInfoDS and saves them through objClientData. The PShow* launchers share one
' sequence: PShowHider, an optional PChkPower check, GetInstance, creating the form,
' PShowChildForm and usually PMax.
Imports SystemShare.Sys
Imports System.DBNull
Imports System.Math
Imports System.Security.Cryptography
Imports AccEdit.AccEdit
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports ClientDataManage.ClientData
Imports ClientDataManage.ClientPara
Imports SystemShare.UserForm
Imports System.Runtime.InteropServices
Imports System.Data.Common
Imports System.Data.ProviderBase
Imports SystemShare
Imports Microsoft.Win32.Registry
Imports ClientShare.UISupportForm
Imports SystemShare.BDESoftKey

Partial Public Class MDIForm
    Inherits SystemShare.ImeForm

    ''' <summary>
    ''' Appends the shared sText field to the conversation box, then leaves the caret in the input
    ''' box so the user can reply at once.
    ''' </summary>
    Private Sub PDisplayRecMsg(ByVal bChangeUser As Boolean)
        rtxDisplay.AppendText(sText)
        rtxDisplay.Focus()
        rtxInput.Focus()
    End Sub
    ''' <summary>
    ''' Resets the conversation box and prepares the messaging panel, then builds the outgoing
    ''' DataSet before filling the user data.
    ''' </summary>
    Private Sub PLoadByInform()
        rtxDisplay.Clear()

        ' The list of active users (JNoUse = 0) is loaded only while the shared
        ' ClientPara.oAllInUseUserDS is Nothing, so later calls reuse the cached DataSet instead
        ' of querying TUser again.
        If ClientDataManage.ClientPara.oAllInUseUserDS Is Nothing Then
            ClientDataManage.ClientPara.oAllInUseUserDS = objClientData.PSelect("TUser", " Where JNoUse =0")
        End If

        ' An iSendInformID of 0 leaves the panel read-only: the input box, send button and
        ' recipient combo are all disabled; any other value enables all three.
        If ClientDataManage.ClientPara.iSendInformID = 0 Then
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

    End Sub

    Private Sub pnlSele_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlSele.SizeChanged
        ' Below 120 pixels of panel width the recipient combo is hidden; at 120 or more it is
        ' shown again on the next resize.
        If pnlSele.Size.Width < 120 Then
            cmbJUserID.Visible = False
        Else : cmbJUserID.Visible = True
        End If
    End Sub


    ''' <summary>
    ''' oUpInfoDS receives the empty text-message DataSet that PUpMsgTxt later fills and saves, so
    ''' this must run before any send.
    ''' </summary>
    Private Sub PBiuldDS()
        oUpInfoDS = objSystemLogic.PBiuldInformTextDS
    End Sub


    ''' <summary>
    ''' Fills up to six title/link label pairs from the login message DataSet; nothing is read when
    ''' running as a local trial (SystemPara.bLocalTry).
    ''' </summary>
    Private Sub PPGetMsg()
        Dim iMsgCount As Integer = 0
        Dim drData As DataRow
        Dim ds As DataSet
        If SystemPara.bLocalTry = False Then
            ds = oClientLog.PGetClientLoginMsg
            Try
                ' Messages come from the second table, so a result with only one table leaves the
                ' labels untouched.
                If ds.Tables.Count > 1 Then
                    For Each drData In ds.Tables(1).Rows
                        iMsgCount = iMsgCount + 1
                        ' Rows map to label slots by position: row 1 fills
                        ' lblTitle1/lklbl1/sLinkAddress1, row 2 the second set, and so on; rows
                        ' after the sixth are counted but not shown.
                        If iMsgCount = 1 Then
                            lblTitle1.Text = drData("JTitle")
                            lklbl1.Text = drData("JDescription")
                            sLinkAddress1 = drData("JLinkAddress")
                            lblTitle1.AutoSize = True
                            lklbl1.AutoSize = True
                        End If
                        If iMsgCount = 2 Then
                            lblTitle2.Text = drData("JTitle")
                            lklbl2.Text = drData("JDescription")
                            sLinkAddress2 = drData("JLinkAddress")
                            lblTitle2.AutoSize = True
                            lklbl2.AutoSize = True
                        End If
                        If iMsgCount = 3 Then
                            lbltitle3.Text = drData("JTitle")
                            lklbl3.Text = drData("JDescription")
                            sLinkAddress3 = drData("JLinkAddress")
                            lbltitle3.AutoSize = True
                            lklbl3.AutoSize = True
                        End If
                        If iMsgCount = 4 Then
                            lblTitle4.Text = drData("JTitle")
                            lklbl4.Text = drData("JDescription")
                            sLinkAddress4 = drData("JLinkAddress")
                            lblTitle4.AutoSize = True
                            lklbl4.AutoSize = True
                        End If
                        If iMsgCount = 5 Then
                            lblTitle5.Text = drData("JTitle")
                            lklbl5.Text = drData("JDescription")
                            sLinkAddress5 = drData("JLinkAddress")
                            lblTitle5.AutoSize = True
                            lklbl5.AutoSize = True
                        End If
                        If iMsgCount = 6 Then
                            lblTitle6.Text = drData("JTitle")
                            lklbl6.Text = drData("JDescription")
                            sLinkAddress6 = drData("JLinkAddress")
                            lblTitle6.AutoSize = True
                            lklbl6.AutoSize = True
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Builds one outgoing message row per recipient and saves them in a single update; text that
    ''' is empty or only spaces is ignored.
    ''' </summary>
    Private Sub PUpMsgTxt()
        Dim drData As DataRow
        Dim drNew As DataRow
        Dim sRecipientID As String
        If Trim(rtxInput.Text) = "" Then
            Return
        End If

        If (Not oUpInfoDS Is Nothing) Then
            ' Rows from the previous send are removed first, so each save contains only the
            ' current message.
            If oUpInfoDS.Tables(0).Rows.Count > 0 Then
                oUpInfoDS.Clear()
            End If
            ' iUserID 10000 sends to every user in oUserDS except IDs 10000 and 900; for example,
            ' with users 5, 900 and 10000 only one row, for user 5, is created.
            If iUserID = 10000 Then
                For Each drData In oUserDS.Tables(0).Rows()
                    If (drData("JID") <> 10000 And drData("JID") <> 900) Then
                        drNew = objSystemLogic.PInsertRows(oUpInfoDS)
                        objSystemLogic.PClearRows(drNew, 0)
                        drNew("JUserID") = drData("JID")
                        drNew("JSenderID") = ClientDataManage.ClientPara.iUserID
                        drNew("JText") = rtxInput.Text
                        ' The send time is stored as text in "yyyy-MM-dd HH:mm:ss" form, e.g.
                        ' 2-digit month and 24-hour clock.
                        drNew("JSenderDate") = Microsoft.VisualBasic.Strings.Format(Now(), "yyyy-MM-dd HH:mm:ss")
                    End If
                Next
            ElseIf iUserID = 900 Then
                If Not sUserID Is Nothing Then
                    For Each sRecipientID In sUserID
                        drNew = objSystemLogic.PInsertRows(oUpInfoDS)
                        objSystemLogic.PClearRows(drNew, 0)
                        drNew("JUserID") = sRecipientID
                        drNew("JSenderID") = ClientDataManage.ClientPara.iUserID
                        drNew("JText") = rtxInput.Text
                        drNew("JsenderDate") = Microsoft.VisualBasic.Strings.Format(Now(), "yyyy-MM-dd HH:mm:ss")
                    Next
                End If
            Else
                ' Any other iUserID is the single recipient of one row.
                drNew = objSystemLogic.PInsertRows(oUpInfoDS)
                objSystemLogic.PClearRows(drNew, 0)
                drNew("JUserID") = iUserID
                drNew("JSenderID") = ClientDataManage.ClientPara.iUserID
                drNew("JText") = rtxInput.Text
                drNew("JSenderDate") = Microsoft.VisualBasic.Strings.Format(Now(), "yyyy-MM-dd HH:mm:ss")

            End If
            ' Only a successful update echoes the message into the conversation box with the
            ' sender name and time and clears the input; on failure the text stays in the input
            ' box.
            If objClientData.PUpdateNotChk(oUpInfoDS, 0) Then
                rtxDisplay.AppendText(vbCrLf + ClientDataManage.ClientPara.sUserName + " " + CStr(DateAndTime.Now) + vbCrLf + rtxInput.Text + vbCrLf)
                rtxDisplay.Focus()
                rtxInput.Text = ""
                rtxInput.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' While iLoop is 0 the messaging panel is loaded. Otherwise the docking panels, link-label
    ''' panel and bars are made visible again. iLoop is set to 1 after either path, so the next call
    ''' takes the second path.
    ''' </summary>
    Private Sub PAddLsvMenu()

        PShowLsvInForm()
        If iLoop = 0 Then
            PLoadByInform()
        Else
            dopBill.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
            dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
            pnlLinkLabel.Visible = True

            Bar3.Visible = True
            Bar2.Visible = True
        End If
        iLoop = 1
    End Sub

    ''' <summary>
    ''' Fills a ListView with menu entries whose IDs come from an ID array: function 85032 uses
    ''' iInfoFunID, any other value uses iBookBill (PSetMDILoadValue passes 0, giving iBookBill).
    ''' </summary>
    Private Sub PFindMenu(ByVal iFunctionID As Integer, ByVal lsv As System.Windows.Forms.ListView)
        Dim i As Integer
        Dim dr() As DataRow
        Dim iMenuIDs() As Integer
        Dim lsvItem As ListViewItem
        Select Case iFunctionID
            Case 85032
                iMenuIDs = iInfoFunID
            Case Else
                iMenuIDs = iBookBill
        End Select
        lsv.Items.Clear()
        For i = 0 To iMenuIDs.Length - 1
            ' Each ID is looked up in oDS table 0 by JID; IDs with no matching row are skipped, so
            ' the list can be shorter than the array.
            dr = oDS.Tables(0).Select("JID=" & iMenuIDs(i))
            If dr.Length = 0 Then Continue For
            lsvItem = New ListViewItem
            lsvItem.Text = dr(0)("JClassName")
            ' The Tag keeps the JID so a click handler can tell which function was chosen, while
            ' the visible text is JClassName.
            lsvItem.Tag = dr(0)("JID")
            ' Only lsvInfo and lsvBill get image index 0; items in other lists have no icon set
            ' here.
            If lsv.Name = "lsvInfo" Or lsv.Name = "lsvBill" Then
                lsvItem.ImageIndex = 0
            End If
            lsv.Items.Add(lsvItem)
        Next

    End Sub
    ''' <summary>
    ''' Routes clicks from controls whose names begin with "lbl", and from tagged menu items of
    ''' cmInput, to lbl_Click on three forms. oBillform, oAssetForm and oBackForm must already
    ''' exist.
    ''' </summary>
    Private Sub PLblAddClickEvent()
        Dim ctl As Control
        Dim mnuItm As MenuItem
        For Each ctl In oBillform.Panel5.Controls
            If Trim(Mid(ctl.Name, 1, 3)) = "lbl" Then
                ' Removing the handler before adding it keeps one subscription per control even
                ' when this method runs more than once; without it each call would add another
                ' handler and fire lbl_Click repeatedly.
                RemoveHandler ctl.Click, AddressOf lbl_Click
                AddHandler ctl.Click, AddressOf lbl_Click
            End If
        Next
        For Each mnuItm In oBillform.cmInput.MenuItems
            ' Menu items with a Nothing or empty Tag are left without a handler.
            If mnuItm.Tag IsNot Nothing AndAlso mnuItm.Tag <> "" Then
                RemoveHandler mnuItm.Click, AddressOf lbl_Click
                AddHandler mnuItm.Click, AddressOf lbl_Click
            End If
        Next

        For Each ctl In oAssetForm.Panel5.Controls
            If Trim(Mid(ctl.Name, 1, 3)) = "lbl" Then
                RemoveHandler ctl.Click, AddressOf lbl_Click
                AddHandler ctl.Click, AddressOf lbl_Click
            End If
        Next

        For Each ctl In oBackForm.pnlMemFacture.Controls
            If Trim(Mid(ctl.Name, 1, 3)) = "lbl" Then
                RemoveHandler ctl.Click, AddressOf lbl_Click
                AddHandler ctl.Click, AddressOf lbl_Click
            End If
        Next

    End Sub

    Private Sub lbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' For tags 80119 and 80116 only every other click goes through: iCount goes 0 to 1 and the
        ' click proceeds, then 1 to 2, which resets it to 0 and returns. The counter is shared by
        ' both tags.
        If sender.tag = "80119" Or sender.tag = "80116" Then
            iCount = iCount + 1
            If iCount > 1 Then
                iCount = 0
                Return
            End If
        End If
        ' An empty Tag, or a Tag that is not greater than zero, is ignored; otherwise the Tag is
        ' passed to PEventInterface as the function ID, with the sender.
        If sender.Tag <> "" AndAlso sender.Tag > 0 Then
            PEventInterface(sender.Tag, sender)
        End If


    End Sub
    ''' <summary>
    ''' Startup loading for the MDI window: shows a status window, fills the five status-bar panels
    ''' from ClientPara, reads the user's rights and group, then sets up menus and list views in a
    ''' fixed order.
    ''' </summary>
    Private Sub PSetMDILoadValue()
        Dim frm As StatusForm = Nothing
        ' Any error during loading is shown to the user. The Finally block still closes the status window
        ' and restores the cursor.
        Try
            frm = New StatusForm
            frm.Show("正在获取数据......", Nothing)
            Cursor.Current = Cursors.WaitCursor
            stbMDI.Panels(0).Text = ClientDataManage.ClientPara.sStatus
            stbMDI.Panels(1).Text = "账套号：" & ClientDataManage.ClientPara.iAccID
            stbMDI.Panels(2).Text = "业务期间：" & ClientDataManage.ClientPara.iCurYear & "年" & ClientDataManage.ClientPara.iCurMonth & "月"
            stbMDI.Panels(3).Text = "机构：" & ClientDataManage.ClientPara.sDeptName
            stbMDI.Panels(4).Text = "操作员：" & ClientDataManage.ClientPara.sUserName
            Dim ds As DataSet
            Dim dsGroup As DataSet
            Dim iGroupID As Integer
            Dim sSql As String
            objClientData = ClientShare.UISupportForm.objClientData
            ' Selects the current user's rights rows for operation 35010 on functions 80004, 80005
            ' and 80006, ordered by function ID.
            sSql = " Where (JUserID =" & ClientDataManage.ClientPara.iUserID & " and JFunctionID =80004 and JOperationID =35010) or (JUserID = " & _
                     ClientDataManage.ClientPara.iUserID & " and JFunctionID = 80005 and JOperationID = 35010)" & _
                     " Or (JUserID =" & ClientDataManage.ClientPara.iUserID & " and JFunctionID =80006  and JOperationID =35010) order by JFunctionID"
            ds = objClientData.PSelect("TUserFunc", sSql)
            dsGroup = objClientData.PSelect("VUserAndGroup", " Where JID =" & ClientDataManage.ClientPara.iUserID)
            If Not dsGroup Is Nothing AndAlso dsGroup.Tables(0).Rows.Count > 0 Then
                ' Used only when the user has a row in VUserAndGroup. A user in group "店长组" gets group ID
                ' 6 instead of the parent group ID.
                iGroupID = dsGroup.Tables(0).Rows(0)("JParentGroupID")
                If dsGroup.Tables(0).Rows(0)("JGroupName") = "店长组" Then
                    iGroupID = 6
                End If
            End If
            PDispItemByCostMethod()
            ' When SystemPara.iNetTryID is greater than zero, the password change, next-month,
            ' last-month and close-server menu items are disabled.
            If SystemPara.iNetTryID > 0 Then
                mnuReplacePassWord.Enabled = False
                mnuToNextMonth.Enabled = False
                mnuToLastMonth.Enabled = False
                mnuCloseServer.Enabled = False
            End If

            ' PAddLsvMenu runs before the list and click wiring; PLblAddClickEvent comes last,
            ' after the other forms' panels are set up.
            PAddLsvMenu()
            PFunctionID()
            'Bill and Bank
            oBackForm.pnlMemFacture.Visible = True
            lsvDeskTop.Visible = False
            PFindMenu(0, lsvBill)
            'add click event 2009－04－12
            PLblAddClickEvent()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            frm.Close()
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    Private Sub PDispItemByCostMethod()

    End Sub


    ''' <summary>
    ''' Opens the memo form for a function ID. Nothing new is created when PShowHider returns True
    ''' or GetInstance returns False.
    ''' </summary>
    Private Sub PShowAccMemoForm(ByVal iFuncID As Integer)

        If PShowHider(iFuncID) = True Then Exit Sub


        If ClientShare.UISupportForm.GetInstance(iFuncID) = False Then Exit Sub

        Dim fm As New AccEdit.AccMemoForm

        fm.iFunctionID = iFuncID
        ' The form Name is the function ID as text, the same key passed to PShowHider and
        ' GetInstance.
        fm.Name = iFuncID

        PShowChildForm(fm, iFuncID)

    End Sub

    ''' <summary>
    ''' Opens the finance parameter form as a modal dialog owned by this window, after a rights
    ''' check on operation 35010 for the function.
    ''' </summary>
    Private Sub PShowFinancePara(ByVal iFuncID As Integer)
        If PShowHider(iFuncID) = True Then Exit Sub

        If objClientData.PChkPower(iFuncID, 35010) = False Then
            Exit Sub
        End If

        If ClientShare.UISupportForm.GetInstance(iFuncID) = False Then Exit Sub

        Dim fm As New AccEdit.FinancePara
        fm.iFunctionID = iFuncID
        fm.Name = iFuncID
        Me.AddOwnedForm(fm)
        fm.ShowInTaskbar = False
        fm.Tag = iFuncID
        AddHandler fm.Closed, AddressOf oForm_Closed
        fm.ShowDialog()
        ' Runs only after the dialog closes and re-reads iCurYear and iCurMonth, so panel 2 shows
        ' whatever period values they hold at that point.
        stbMDI.Panels(2).Text = "进销存期间：" & ClientDataManage.ClientPara.iCurYear & "年" & ClientDataManage.ClientPara.iCurMonth & "月"

    End Sub
    ''' <summary>
    ''' Rights are checked against function 33520 with operation 35010, whatever iFuncID is passed;
    ''' PMax(iFuncID) runs even when no form is created.
    ''' </summary>
    Private Sub PShowAccBillClassForm(ByVal iFuncID As Integer)
        If PShowHider(iFuncID) = False Then
            If objClientData.PChkPower(33520, 35010) = True Then
                If ClientShare.UISupportForm.GetInstance(iFuncID) = True Then
                    Dim fm As New AccEdit.AccBillClass
                    fm.Name = iFuncID
                    PShowChildForm(fm, iFuncID)
                End If
            End If
        End If

        PMax(iFuncID)
    End Sub
    Private Sub PShowAccountAccForm(ByVal iFuncID As Integer)
        If PShowHider(iFuncID) = True Then Exit Sub

        If ClientShare.UISupportForm.GetInstance(iFuncID) = False Then Exit Sub

        Dim fm As New AccEdit.AccountAcc

        fm.Name = iFuncID
        fm.WindowState = FormWindowState.Normal
        PShowChildForm(fm, iFuncID)

    End Sub

    Private Sub PShowAccBillBrowseFrom(ByVal iFunctionID As Integer, ByVal iOperationID As Integer)
        ' The window key joins function and operation IDs as text: 80004 and 35010 give
        ' "8000435010", so each operation of one function gets its own browse window.
        If PShowHider(iFunctionID & iOperationID) = False Then
            If objClientData.PChkPower(iFunctionID, iOperationID) = True Then
                If ClientShare.UISupportForm.GetInstance(iFunctionID & iOperationID) = True Then

                    Dim fm As New AccEdit.AccBillBrowse

                    fm.Name = iFunctionID & iOperationID
                    Dim fm1 As New AccEdit.AccBill
                    fm1.Name = iFunctionID

                    ' The browse form and its AccBill edit form hold references to each other, so
                    ' each can reach the other; the edit form is named by the function ID alone.
                    fm.oAccBillEdit = fm1
                    fm1.oAccBillBrowse = fm
                    fm1.iFunctionID = iFunctionID
                    fm.iOperationID = iOperationID
                    fm.iFuncID = iFunctionID

                    PShowChildForm(fm, iFunctionID)
                End If
            Else
                ' Without the right for this function/operation pair, message 60091 from the XML
                ' message table is shown and no form opens.
                objmsg.PMsgIDFromXml(60091)
            End If
        End If

        PMax(iFunctionID)
    End Sub

    ''' <summary>
    ''' Same key, rights and message 60091 handling as the bill browser, with no paired edit form;
    ''' PMax(iFunctionID) runs in every branch.
    ''' </summary>
    Private Sub PShowCasherBrowseFrom(ByVal iFunctionID As Integer, ByVal iOperationID As Integer)
        If PShowHider(iFunctionID & iOperationID) = False Then
            If objClientData.PChkPower(iFunctionID, iOperationID) = True Then

                If ClientShare.UISupportForm.GetInstance(iFunctionID & iOperationID) = True Then

                    Dim fm As New AccEdit.CasherBrowse

                    fm.Name = iFunctionID & iOperationID
                    fm.iOperationID = iOperationID

                    fm.iFuncID = iFunctionID

                    PShowChildForm(fm, iFunctionID)
                End If

            Else
                objmsg.PMsgIDFromXml(60091)
            End If
        End If

        PMax(iFunctionID)
    End Sub
    ''' <summary>
    ''' Opens the settlement result window with the same joined function/operation key and rights
    ''' check as the browse windows.
    ''' </summary>
    Private Sub PShowCasherSettleResultFrom(ByVal iFunctionID As Integer, ByVal iOperationID As Integer)
        If PShowHider(iFunctionID & iOperationID) = False Then
            If objClientData.PChkPower(iFunctionID, iOperationID) = True Then

                If ClientShare.UISupportForm.GetInstance(iFunctionID & iOperationID) = True Then

                    Dim fm As New AccEdit.CasherSettleResult

                    fm.Name = iFunctionID & iOperationID
                    fm.iOperationID = iOperationID

                    fm.iFuncID = iFunctionID

                    PShowChildForm(fm, iFunctionID)
                End If

            Else
                objmsg.PMsgIDFromXml(60091)
            End If
        End If

        PMax(iFunctionID)
    End Sub

    ''' <summary>
    ''' Opens the account browser with no rights check. It is paired with an Account edit form and
    ''' limited to the current ClientPara department ID.
    ''' </summary>
    Private Sub PShowAccountForm(ByVal iFuncID As Integer)
        If PShowHider(iFuncID) = False Then
            If ClientShare.UISupportForm.GetInstance(iFuncID) = True Then

                Dim fm As New ClientShare.AccBrowse
                Dim fm1 As New AccEdit.Account

                fm.Name = iFuncID
                fm1.accbrowse = fm
                fm.AccountEdit = fm1
                fm.iDeptID = ClientDataManage.ClientPara.iDeptID
                PShowChildForm(fm, iFuncID)
            End If
        End If

        PMax(iFuncID)
    End Sub


    ''' <summary>
    ''' Rights are checked before PShowHider here; the operation ID is passed both as iChooseID and
    ''' iOperationID of the search form.
    ''' </summary>
    Private Sub PAccBatchPrint(ByVal iFuncID As Integer, ByVal iOperationID As Integer)
        If objClientData.PChkPower(iFuncID, iOperationID) = True Then
            If PShowHider(iFuncID) = False Then
                If ClientShare.UISupportForm.GetInstance(iFuncID) = True Then
                    Dim fm As New AccEdit.AccSeekForm
                    fm.iChooseID = iOperationID
                    fm.iFunctionID = iFuncID
                    fm.iOperationID = iOperationID
                    PShowChildForm(fm, iFuncID)
                End If
            End If
        End If
        PMax(iFuncID)
    End Sub


    ''' <summary>
    ''' Opens the supplier/client browser with its BasicEdit edit form; the two forms reference each
    ''' other and share the function ID as Name.
    ''' </summary>
    Private Sub PUseSupplyClientForm(ByVal iFuncID As Integer)
        If PShowHider(iFuncID) = False Then
            If ClientShare.UISupportForm.GetInstance(iFuncID) = True Then

                Dim fm As New ClientShare.SupClientBrowseForm

                fm.Name = iFuncID

                Dim oSupClientForm As New BasicEdit.SuppplyForm
                oSupClientForm.Name = iFuncID

                fm.oSupClientForm = oSupClientForm
                oSupClientForm.oSupCliEditForm = fm

                fm.iFunctionID = iFuncID

                PShowChildForm(fm, iFuncID)
            End If
        End If
        PMax(iFuncID)
    End Sub
    ''' <summary>
    ''' Opens a single AccBill form named by the joined function/operation text; without the right,
    ''' message 60091 is shown instead.
    ''' </summary>
    Private Sub PShowAccBillForm(ByVal iFuncID As Integer, ByVal iOperationID As Integer)
        If PShowHider(iFuncID & iOperationID) = False Then
            If objClientData.PChkPower(iFuncID, iOperationID) Then

                If ClientShare.UISupportForm.GetInstance(iFuncID) = True Then

                    Dim fm As New AccEdit.AccBill

                    fm.iFuncID = iFuncID
                    fm.iOperationID = iOperationID
                    fm.Name = iFuncID & iOperationID

                    PShowChildForm(fm, iFuncID)
                End If
            Else
                objmsg.PMsgIDFromXml(60091)
            End If
        End If

        PMax(17011)
    End Sub

End Class
