' Adds the messaging panel, the per-user shortcut lists and their settings dialogs to the MDI main
' form. Messages are typed in rtxInput and sent to the recipient chosen in cmbJUserID, who may be
' one user, everyone (ID 10000) or a group picked in a dialog (ID 900). Each message becomes a row
' in oUpInfoDS, which is saved through objClientData and then echoed into rtxDisplay. The lists
' lsvDeskTop and lsvInfo are built from TCustomDesksTop rows for the current user, filtered by the
' permission list that PGetShowDesktopPopedom leaves in sCurrentArray. Captions come from the
' function table in oDS. After a settings dialog closes, a positive iSaved makes the form reload
' the matching list and reset iSaved to 0.
Imports System.Resources
Imports ClientDataManage
Imports SystemShare.ErrorDisposer
Imports System.Windows.Forms
Imports SystemShare
Imports UserManage
Imports BasicEdit
Imports ClientShare

Partial Public Class MDIForm5
    Inherits SystemShare.ImeForm

#Region "定义变量"

    Private bChangeUser As Boolean
    ''' <summary>
    ''' Public so the settings dialog, which gets this form as oMDIForm3, can reach it; each dialog
    ''' caller reads it after closing, reloads on a positive value and sets it back to 0.
    ''' </summary>
    Public iSaved As Integer
    ''' <summary>
    ''' Holds the list type last passed to the settings dialog: 1 for the desktop list, 2 for the
    ''' info list, 3 for the report list.
    ''' </summary>
    Private iCustomType As Integer

    ''记录登陆对象的资料
    Private iVersionID As Integer
    '记录在线人员
    Private oUserDS, oUpInfoDS As DataSet
    ''' <summary>
    ''' Supplies the empty outgoing-message DataSet and the row insert and clear helpers that
    ''' PUpMsgTxt relies on.
    ''' </summary>
    Private objSystemLogic As New SystemShare.SystemLogic
    ''' <summary>
    ''' Text that PDisplayRecMsg appends to rtxDisplay as it stands.
    ''' </summary>
    Public sText As String
    ''' <summary>
    ''' Top-menu function ID that PSetTopDesk passes to the settings dialog and then uses to reload
    ''' lsvDeskTop.
    ''' </summary>
    Private iTrvFunID As Integer
    ''' <summary>
    ''' Saved desktop entries of type 1, or Nothing when the user has no permitted entries;
    ''' PLoadMenuDS filters it per top menu.
    ''' </summary>
    Private oDeskTopMenuDS As DataSet
    ''' <summary>
    ''' Not declared WithEvents, so its events reach handlers only when they are attached at run
    ''' time.
    ''' </summary>
    Private lsvDeskTop As ListView
    Private oFrmGroupSend As frmGroupSend
    ''' <summary>
    ''' Recipient IDs returned by the group-send dialog, used only when iUserID is 900; set to
    ''' Nothing each time the recipient text changes.
    ''' </summary>
    Private sUserID() As String
    ''' <summary>
    ''' Compared with the trimmed combo text so that an unchanged recipient skips the lookup.
    ''' </summary>
    Private sTmp As String
#End Region

    Friend WithEvents pnlMsg As System.Windows.Forms.Panel
    Friend WithEvents pnlSele As System.Windows.Forms.Panel
    Public WithEvents btnPSend As System.Windows.Forms.Button
    Public WithEvents cmbJUserID As System.Windows.Forms.ComboBox
    Public WithEvents rtxInput As System.Windows.Forms.RichTextBox
    Public WithEvents rtxDisplay As System.Windows.Forms.RichTextBox
    Friend WithEvents lsvInfo As System.Windows.Forms.ListView
    Friend WithEvents Llbl As System.Windows.Forms.LinkLabel

    ''' <remarks>2007-01</remarks>
    Private Sub PSetReport()

        ' Opens the shared settings dialog for the report list (custom type 3); the dialog gets
        ' this form, the permission form and the current user.
        Dim ofrmSetDesk As New BasicEdit.SetDeskTopVisibleForm()
        ofrmSetDesk.iUserID = ClientPara.iUserID

        iCustomType = 3
        ofrmSetDesk.iCustomType = 3

        ofrmSetDesk.oMDIForm3 = Me

        ofrmSetDesk.oPopedomForm = oPopedomForm
        ' The version is the last character of the registration code converted with CInt; a code
        ' ending in "3" gives 3, and a non-digit last character throws here.
        ofrmSetDesk.iVersionID = CInt(Microsoft.VisualBasic.Right(AboutSoftWare.iUserRegCode, 1))
        ofrmSetDesk.ShowDialog()
        ofrmSetDesk.Dispose()


        ' Reload only when the dialog reported a save, then clear the flag so a later cancelled
        ' dialog does not trigger another reload.
        If iSaved > 0 Then

            PLoadReportDS()
            iSaved = 0

        End If

    End Sub

    Private Sub munLoadSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles munLoadSet.Click

        PSetInfo()
    End Sub


    ''' <summary>
    ''' Same dialog flow as PSetReport, but for custom type 2, and a positive iSaved reloads lsvInfo
    ''' through PLoadDataDS.
    ''' </summary>
    Private Sub PSetInfo()

        Dim ofrmSetDesk As New BasicEdit.SetDeskTopVisibleForm()
        ofrmSetDesk.iUserID = ClientPara.iUserID
        iCustomType = 2
        ofrmSetDesk.iCustomType = 2
        ofrmSetDesk.oMDIForm3 = Me
        ofrmSetDesk.oPopedomForm = oPopedomForm
        ofrmSetDesk.iVersionID = CInt(Microsoft.VisualBasic.Right(AboutSoftWare.iUserRegCode, 1))
        ofrmSetDesk.ShowDialog()
        ofrmSetDesk.Dispose()


        If iSaved > 0 Then

            PLoadDataDS()
            iSaved = 0

        End If

    End Sub

    Private Sub PFindTopMenuDS()

        ' Argument 1 selects the desktop list; the permitted function IDs come back in
        ' sCurrentArray and are spliced into the IN clause.
        PGetShowDesktopPopedom(1)

        ' An empty sCurrentArray would produce "in ()", so the query is skipped and oDeskTopMenuDS
        ' is emptied, so no earlier user's entries stay.
        If sCurrentArray Is Nothing OrElse sCurrentArray.Length = 0 Then
            oDeskTopMenuDS = Nothing
        Else
            ' Selects the user's type-1 entries ordered by JOrderID, with an empty JClassName
            ' column; captions are filled later from oDS by JID. The closing part of the clause is
            ' passed as a separate argument.
            oDeskTopMenuDS = objClientData.PSelectByOrderFields("TCustomDesksTop", "convert(varchar,'') as JClassName,JFunctionID,JOrderID", " where JUserID =" + ClientPara.iUserID.ToString + "and JCustomType = 1 and JFunctionID in (" + sCurrentArray, ") order by JOrderID")

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds lsvDeskTop with the saved entries that fall under top menu iFunID. PShowLsvMun does
    ''' the filtering, and oDS supplies the caption and tag for each entry.
    ''' </summary>
    Private Sub PLoadMenuDS(ByVal iFunID As Integer)
        Dim iIndex As Integer
        Try

            iIndex = 0
            Dim oTopLv As DataSet = PShowLsvMun(iFunID, oDeskTopMenuDS)
            ' Cleared before any check, so a Nothing result from PShowLsvMun leaves the list
            ' empty, not stale.
            lsvDeskTop.Items.Clear()
            If Not (oTopLv Is Nothing) Then
                If oTopLv.Tables.Count > 0 Then

                    Dim oTableDataOldRowNew As DataRow()
                    Dim oTableDataOldRow As DataRow
                    Dim iColPot As Integer

                    For Each oTableDataRowNew As DataRow In oTopLv.Tables(0).Rows
                        ' An entry whose JFunctionID has no JID row in oDS is skipped, so removed
                        ' functions never show.
                        oTableDataOldRowNew = oDS.Tables(0).Select("JID=" & oTableDataRowNew("JFunctionID"))
                        If oTableDataOldRowNew.Length = 0 Then
                        Else
                            For Each oTableDataOldRow In oTableDataOldRowNew
                                Dim item As ListViewItem = New ListViewItem
                                item.Text = oTableDataOldRow("JClassName")
                                item.Tag = oTableDataOldRow("JID")
                                ' Icon index is chosen from a fixed JID table. For example, JID
                                ' 1301 gets image 0 and 1101 gets image 3, while an ID not listed
                                ' keeps the ListViewItem default of -1, which shows no image.
                                iColPot = Convert.ToInt32(oTableDataOldRow("JID"))
                                If iColPot = 1301 Then
                                    item.ImageIndex = 0
                                ElseIf iColPot = 1101 Then
                                    item.ImageIndex = 3
                                ElseIf iColPot = 1299 Then
                                    item.ImageIndex = 2
                                ElseIf iColPot = 1404 Then
                                    item.ImageIndex = 4
                                ElseIf iColPot = 1311 Then
                                    item.ImageIndex = 1
                                ElseIf iColPot = 1302 Then
                                    item.ImageIndex = 7
                                ElseIf iColPot = 1201 Then
                                    item.ImageIndex = 25
                                ElseIf iColPot = 1199 Then
                                    item.ImageIndex = 6
                                ElseIf iColPot = 1402 Then
                                    item.ImageIndex = 10
                                ElseIf iColPot = 1309 Then
                                    item.ImageIndex = 8
                                ElseIf iColPot = 1307 Then
                                    item.ImageIndex = 5
                                ElseIf iColPot = 1310 Then
                                    item.ImageIndex = 9
                                ElseIf iColPot = 1205 Then
                                    item.ImageIndex = 26
                                ElseIf iColPot = 1102 Then
                                    item.ImageIndex = 17
                                ElseIf iColPot = 1202 Then
                                    item.ImageIndex = 15
                                ElseIf iColPot = 1104 Then
                                    item.ImageIndex = 13
                                ElseIf iColPot = 1204 Then
                                    item.ImageIndex = 12
                                ElseIf iColPot = 1110 Then
                                    item.ImageIndex = 14
                                ElseIf iColPot = 1210 Then
                                    item.ImageIndex = 11
                                ElseIf iColPot = 1401 Then
                                    item.ImageIndex = 19
                                ElseIf iColPot = 1403 Then
                                    item.ImageIndex = 18
                                ElseIf iColPot = 1407 Then
                                    item.ImageIndex = 16
                                ElseIf iColPot = 1408 Then
                                    item.ImageIndex = 51
                                ElseIf iColPot = 1303 Then
                                    item.ImageIndex = 22
                                ElseIf iColPot = 1304 Then
                                    item.ImageIndex = 2
                                ElseIf iColPot = 1203 Then
                                    item.ImageIndex = 34
                                ElseIf iColPot = 1103 Then
                                    item.ImageIndex = 33
                                ElseIf iColPot = 1106 Then
                                    item.ImageIndex = 36
                                ElseIf iColPot = 1206 Then
                                    item.ImageIndex = 35
                                ElseIf iColPot = 1508 Then
                                    item.ImageIndex = 52
                                ElseIf iColPot = 1507 Then
                                    item.ImageIndex = 53
                                ElseIf iColPot = 1504 Then
                                    item.ImageIndex = 43
                                ElseIf iColPot = 1503 Then
                                    item.ImageIndex = 44
                                ElseIf iColPot = 1506 Then
                                    item.ImageIndex = 47
                                ElseIf iColPot = 1505 Then
                                    item.ImageIndex = 45
                                ElseIf iColPot = 1601 Then
                                    item.ImageIndex = 46
                                ElseIf iColPot = 1901 Then
                                    item.ImageIndex = 21
                                ElseIf iColPot = 20001 Then
                                    item.ImageIndex = 20
                                ElseIf iColPot = 31202 Then
                                    item.ImageIndex = 49
                                ElseIf iColPot = 85045 Then
                                    item.ImageIndex = 54
                                ElseIf iColPot = 31204 Then
                                    item.ImageIndex = 55
                                ElseIf iColPot = 30061 Then
                                    item.ImageIndex = 50
                                ElseIf iColPot = 1509 Then
                                    item.ImageIndex = 56
                                ElseIf iColPot = 31201 Then
                                    item.ImageIndex = 57
                                ElseIf iColPot = 61901 Then
                                    item.ImageIndex = 58
                                ElseIf iColPot = 1502 Then
                                    item.ImageIndex = 40
                                ElseIf iColPot = 1501 Then
                                    item.ImageIndex = 39
                                ElseIf iColPot = 1114 Then
                                    item.ImageIndex = 37
                                ElseIf iColPot = 1214 Then
                                    item.ImageIndex = 41
                                ElseIf iColPot = 1513 Then
                                    item.ImageIndex = 38
                                ElseIf iColPot = 1514 Then
                                    item.ImageIndex = 42
                                ElseIf iColPot = 1108 Then
                                    item.ImageIndex = 28
                                ElseIf iColPot = 1109 Then
                                    item.ImageIndex = 27
                                ElseIf iColPot = 1405 Then
                                    item.ImageIndex = 32
                                ElseIf iColPot = 1208 Then
                                    item.ImageIndex = 29
                                ElseIf iColPot = 1209 Then
                                    item.ImageIndex = 30
                                ElseIf iColPot = 1406 Then
                                    item.ImageIndex = 31
                                End If

                                lsvDeskTop.Items.Add(item)
                            Next
                        End If

                    Next

                End If
            End If

        Catch ex As Exception


        End Try
    End Sub

    ''' <summary>
    ''' Fills lsvInfo from the user's type-2 entries in the same way as PLoadMenuDS, without the
    ''' top-menu filter, giving every item image 17.
    ''' </summary>
    Private Sub PLoadDataDS()
        Dim iIndex As Integer
        Try

            iIndex = 0

            Dim oTopLv As New DataSet
            ' Argument 2 selects the permission list for the info entries.
            PGetShowDesktopPopedom(2)
            ' Without a permission list nothing is queried, and lsvInfo is left empty.
            lsvInfo.Items.Clear()
            If sCurrentArray Is Nothing OrElse sCurrentArray.Length = 0 Then
                Exit Sub
            End If

            oTopLv = objClientData.PSelectByOrderFields("TCustomDesksTop", "convert(varchar,'') as JClassName,JFunctionID,JOrderID", " where JUserID =" + ClientPara.iUserID.ToString + "and JCustomType = 2 and JFunctionID in (" + sCurrentArray, ") order by JOrderID")

            If Not oTopLv Is Nothing Then
                If Not oTopLv.Tables.Count = 0 Then

                    Dim oTableDataOldRowNew As DataRow()
                    Dim oTableDataOldRow As DataRow
                    For Each oTableDataRowNew As DataRow In oTopLv.Tables(0).Rows
                        oTableDataOldRowNew = oDS.Tables(0).Select("JID=" & oTableDataRowNew("JFunctionID"))
                        If oTableDataOldRowNew.Length > 0 Then
                            For Each oTableDataOldRow In oTableDataOldRowNew
                                Dim item As ListViewItem = New ListViewItem
                                item.Text = oTableDataOldRow("JClassName")
                                item.Tag = oTableDataOldRow("JID")
                                item.ImageIndex = 17
                                lsvInfo.Items.Add(item)
                            Next
                        End If

                    Next
                End If
            End If
        Catch ex As Exception
            ' Unlike PLoadMenuDS, errors here are shown to the user.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub cmbJUserID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbJUserID.SelectedIndexChanged
        ' Leaving or re-selecting with unchanged text skips the lookup.
        If sTmp = Me.cmbJUserID.Text.Trim Then
            Exit Sub
        Else
            sUserID = Nothing
            Dim sFilterText As String = Microsoft.VisualBasic.Trim(Me.cmbJUserID.Text).Replace("'", "''")
            ' Quotes are doubled so a name containing an apostrophe stays a valid Select filter;
            ' the text may match either the login code or the display name.
            Dim obr() As DataRow = Me.oUserDS.Tables(0).Select("JUserCode = '" + sFilterText + "' or JUserName = '" + sFilterText + "'")
            If obr Is Nothing Then
                ' Every unmatched case falls back to the first row of oUserDS, so iUserID always
                ' names a listed user. That row is not the current user, because PGetUserDSData
                ' removes them.
                Me.iUserID = oUserDS.Tables(0).Rows(0)("JID")
                Me.cmbJUserID.Text = oUserDS.Tables(0).Rows(0)("JUserName")
            Else
                If obr.Length > 0 Then
                    Me.iUserID = obr(0)("JID")
                    Me.cmbJUserID.Text = obr(0)("JUserName")

                    ' ID 900 opens the group picker; its UserID array becomes the recipient list
                    ' for PUpMsgTxt.
                    If Me.iUserID = 900 Then
                        oFrmGroupSend = New frmGroupSend
                        oFrmGroupSend.ShowDialog()
                        sUserID = oFrmGroupSend.UserID
                        oFrmGroupSend.Dispose()
                        ' If the picker returns no selection, the recipient reverts to the first
                        ' listed user instead of staying on 900 with no recipients.
                        If sUserID Is Nothing Then
                            Me.iUserID = oUserDS.Tables(0).Rows(0)("JID")
                            Me.cmbJUserID.Text = oUserDS.Tables(0).Rows(0)("JUserName")
                        End If
                    End If

                Else
                    Me.iUserID = oUserDS.Tables(0).Rows(0)("JID")
                    Me.cmbJUserID.Text = oUserDS.Tables(0).Rows(0)("JUserName")
                End If
            End If
        End If
    End Sub

    Private Sub cmbJUserID_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbJUserID.Leave
        '这一段是判断当用户在收信人框里输入文本信息时点击发送按钮自动把最近搜索的收信人后作为收信人发信的代码
        cmbJUserID_SelectedIndexChanged(sender, e)
    End Sub

    Public Sub btnPSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPSend.Click
        PUpMsgTxt()
    End Sub

    Private Sub PBiuldDS()
        ' Builds the empty outgoing-message DataSet that PUpMsgTxt fills; PUpMsgTxt sends nothing
        ' while it is Nothing.
        oUpInfoDS = objSystemLogic.PBiuldInformTextDS()
    End Sub

    Private Sub PGetUserDSData()

        ''按要求，启动界面只显示除本人外所有已有账户
        Dim oRows() As DataRow = ClientPara.oAllInUseUserDS.Tables(0).Select("JID <> " + ClientPara.iUserID.ToString)
        ' Clone copies only the schema, and Merge adds the rows other than the current user. With
        ' users 1, 2 and 3 and the current user 2, the combo lists 1 and 3.
        oUserDS = ClientPara.oAllInUseUserDS.Clone
        oUserDS.Merge(oRows)
        ' The combo shows JUserName, while the selection handler looks rows up by name or code to
        ' get JID.
        cmbJUserID.DataSource = oUserDS.Tables(0)
        cmbJUserID.DisplayMember = "JUserName"
    End Sub

    Private Sub PDisplayRecMsg(ByVal bChangeUser As Boolean)


        rtxDisplay.AppendText(sText)
        ' Focus passes through rtxDisplay and ends on rtxInput, so the user can keep typing after
        ' new text is shown.
        rtxDisplay.Focus()
        rtxInput.Focus()
    End Sub


    Private Sub PLoadByInform()

        rtxDisplay.Clear()
        ' The user list is loaded once, with only rows where JNoUse is 0, and is then reused from
        ' ClientPara.
        If ClientPara.oAllInUseUserDS Is Nothing Then ClientPara.oAllInUseUserDS = objClientData.PSelect("TUser", " Where JNoUse =0")
        ' A zero iSendInformID disables input, Send and recipient choice, so the panel only shows
        ' messages.
        If ClientPara.iSendInformID = 0 Then

            rtxInput.Enabled = False
            btnPSend.Enabled = False
            cmbJUserID.Enabled = False
        Else

            rtxInput.Enabled = True
            btnPSend.Enabled = True
            cmbJUserID.Enabled = True

        End If

        ' The order matters: the outgoing DataSet is built and the recipient list bound before
        ' PPGetMsg runs.
        PBiuldDS()

        PGetUserDSData()

        PPGetMsg()

    End Sub
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case (keyData)
            Case Keys.Enter
            ' Plain Enter is left alone. Every key except a sent Ctrl+Enter goes to the base
            ' handling, such as a new line in rtxInput.
            Case (Keys.Control Or Keys.Enter)
                ' With sending disabled, Ctrl+Enter is not consumed and falls through to the base
                ' handling.
                If ClientPara.iSendInformID = 0 Then

                Else
                    ' Calls the Send handler by name through reflection, so renaming
                    ' btnPSend_Click breaks Ctrl+Enter without a compile error.
                    PInvokeMethod(Me, "btnPSend_Click")
                    Return True
                End If
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Builds one oUpInfoDS row per recipient, saves them together and echoes the message locally
    ''' only after a successful save. Blank or whitespace-only input sends nothing.
    ''' </summary>
    Private Sub PUpMsgTxt()

        If Microsoft.VisualBasic.Trim(rtxInput.Text) = "" Then

            Exit Sub
        Else

            If Not (oUpInfoDS Is Nothing) Then
                If oUpInfoDS.Tables(0).Rows.Count > 0 Then
                    ' Rows from the previous send are removed so only this message is saved.
                    oUpInfoDS.Clear()
                End If

                Dim oRowNew As DataRow
                ' ID 10000 sends to everyone in oUserDS except the 10000 and 900 entries. The
                ' current user is not included, because oUserDS never holds them.
                If iUserID = 10000 Then

                    For Each oOldRow As DataRow In oUserDS.Tables(0).Rows
                        If Not oOldRow("JID") = 10000 And Not oOldRow("JID") = 900 Then
                            oRowNew = objSystemLogic.PInsertRows(oUpInfoDS)
                            objSystemLogic.PClearRows(oRowNew, 0)
                            oRowNew("JUserID") = oOldRow("JID")
                            oRowNew("JSenderID") = ClientPara.iUserID
                            oRowNew("JText") = rtxInput.Text
                            oRowNew("JSenderDate") = Format(Now, "yyyy-MM-dd HH:mm:ss")
                        End If
                    Next

                ElseIf iUserID = 900 Then
                    ' With no group chosen, no rows are added and the save runs on an empty table.
                    If Not sUserID Is Nothing Then
                        For Each sIntUserID As String In sUserID
                            oRowNew = objSystemLogic.PInsertRows(oUpInfoDS)
                            objSystemLogic.PClearRows(oRowNew, 0)
                            oRowNew("JUserID") = sIntUserID
                            oRowNew("JSenderID") = ClientPara.iUserID
                            oRowNew("JText") = rtxInput.Text
                            oRowNew("JsenderDate") = Format(Now, "yyyy-MM-dd HH:mm:ss")

                        Next
                    End If
                Else
                    oRowNew = objSystemLogic.PInsertRows(oUpInfoDS)
                    objSystemLogic.PClearRows(oRowNew, 0)
                    oRowNew("JUserID") = iUserID
                    oRowNew("JSenderID") = ClientPara.iUserID
                    oRowNew("JText") = rtxInput.Text
                    oRowNew("JSenderDate") = Format(Now, "yyyy-MM-dd HH:mm:ss")
                End If

                ' On failure nothing is echoed and rtxInput keeps its text, so the user can retry.
                If objClientData.PUpdateNotChk(oUpInfoDS, 0) Then

                    ' Echo format is a blank line, then the sender name and time, then the text.
                    rtxDisplay.AppendText(vbCrLf & ClientPara.sUserName & " " & Now & vbCrLf & rtxInput.Text & vbCrLf)
                    rtxDisplay.Focus()
                    rtxInput.Text = ""
                    rtxInput.Focus()
                Else

                End If
            End If
        End If
    End Sub

    Private Sub PInvokeMethod(ByVal oForm As Form, ByVal sName As String)
        ' Binds the named instance method of oForm as an EventHandler. Invoke then runs it on the
        ' form's UI thread with this form as sender and empty EventArgs.
        Dim oMD As EventHandler = CType([Delegate].CreateDelegate(Type.GetType("System.EventHandler"), oForm, sName), EventHandler)
        Dim objs() As Object
        objs = New Object() {Me, New EventArgs}
        If oMD Is Nothing Then
        Else
            oForm.Invoke(oMD, objs)
        End If

    End Sub

    Private Sub pnlSele_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlSele.SizeChanged
        ' Below 120 pixels of panel width the recipient combo is hidden.
        If pnlSele.Size.Width < 120 Then
            cmbJUserID.Visible = False
        Else
            cmbJUserID.Visible = True
        End If


    End Sub

    Private Sub rtxDisplay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtxDisplay.TextChanged
        ' Any change to the display, whether received or echoed, hides pnlMsg.
        pnlMsg.Visible = False
    End Sub

    Private Sub dopInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dopInfo.Click

        If lsvInfo.SelectedItems.Count > 0 Then
            ' The item's Tag holds the function JID, and PEventInterface opens it.
            Me.PEventInterface(CInt(lsvInfo.SelectedItems(0).Tag))
        End If

    End Sub

    Private Sub bbtHelp_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtHelp.ItemClick
        PHelpList()
    End Sub

    ''' <summary>
    ''' Shows the About dialog modally with selection 0, out of the taskbar.
    ''' </summary>
    Private Sub PAboutSoftTallaZo()

        Dim oFrmAbout As AboutSoftWare = New AboutSoftWare()

        oFrmAbout.ShowInTaskbar = False
        oFrmAbout.iSeleID = 0
        oFrmAbout.ShowDialog()

    End Sub


    Private Sub bbtnAboutSsoft_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnAboutSsoft.ItemClick

        PAboutSoftTallaZo()

    End Sub

    Private Sub munSetLsv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles munSetLsv.Click

        PSetTopDesk()

    End Sub

    Private Sub PSetTopDesk()
        ' Same dialog flow for the desktop list (type 1); it also passes the current top-menu ID,
        ' and a save reloads both the entry DataSet and lsvDeskTop.
        Dim ofrmSetDesk As New BasicEdit.SetDeskTopVisibleForm()
        ofrmSetDesk.iUserID = ClientPara.iUserID
        iCustomType = 1
        ofrmSetDesk.iCustomType = 1
        ofrmSetDesk.oMDIForm3 = Me

        ofrmSetDesk.iFunID = iTrvFunID
        ofrmSetDesk.oPopedomForm = oPopedomForm
        ofrmSetDesk.iVersionID = CInt(Microsoft.VisualBasic.Right(AboutSoftWare.iUserRegCode, 1))
        ofrmSetDesk.ShowDialog()
        ofrmSetDesk.Dispose()


        If iSaved > 0 Then
            ' PFindTopMenuDS must run first so that PLoadMenuDS filters freshly loaded entries.
            PFindTopMenuDS()
            PLoadMenuDS(iTrvFunID)
            iSaved = 0

        End If

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if attached with AddHandler; munOpen_Click opens the
    ''' same selection.
    ''' </summary>
    Private Sub lsvDeskTop_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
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
    ''' Opens the function for the first selected item; nothing happens with no selection.
    ''' </summary>
    Private Sub PDoubleClickByLsv(ByVal olsv As ListView)
        If olsv.SelectedItems.Count > 0 Then

            Dim sInfo As String = olsv.SelectedItems(0).Text
            ' Three fixed captions open the fixed IDs 80057, 80058 and 80059, whatever their Tag;
            ' any other item opens CInt of its Tag.
            If sInfo = "部门资料" Then
                Me.PEventInterface(80057)

            ElseIf sInfo = "直拨采购单" Then
                Me.PEventInterface(80058)
            ElseIf sInfo = "直拨销售单" Then
                Me.PEventInterface(80059)


            Else
                Me.PEventInterface(CInt(olsv.SelectedItems(0).Tag))
            End If
        End If
    End Sub


#Region "用作最近使用的功能移除最近使用中相同的功能"
    ''' <summary>
    ''' 用作最近使用的功能移除最近使用中相同的功能
    ''' </summary>
    ''' <param name="iFunID">要移除的功能</param>
    ''' <remarks>2007-04</remarks>
    Private Function PShowLsvMun(ByVal iFunID As Integer, ByVal oLvMunDS As DataSet) As DataSet
        ' Returns a copy of oLvMunDS keeping only rows whose top menu, found by PFindTopMun,
        ' equals iFunID. It returns Nothing when the input is Nothing or has no rows.
        Dim iCount As Integer
        Dim iTopOneID(), i, iTopID As Integer
        Dim oTableNewData As DataSet = Nothing
        Dim oRows As DataRow()
        If oLvMunDS Is Nothing Then
            Exit Function
        Else
            If oLvMunDS.Tables(0).Rows.Count = 0 Then
                GoTo Lin
            Else
                oTableNewData = oLvMunDS.Clone

                oTableNewData.Merge(oLvMunDS)
            End If
            iCount = oTableNewData.Tables(0).Rows.Count - 1

            ReDim iTopOneID(iCount)
            For i = 0 To oTableNewData.Tables(0).Rows.Count - 1
                ' A row under iFunID leaves slot i at 0; any other row records its own JFunctionID
                ' to be removed below.
                iTopID = PFindTopMun(oTableNewData.Tables(0).Rows(i)("JFunctionID"), 0)
                If iFunID = iTopID Then
                Else
                    iTopOneID(i) = oTableNewData.Tables(0).Rows(i)("JFunctionID")
                End If
            Next

            For i = 0 To iTopOneID.Length - 1
                ' Each recorded ID removes one matching row. If top menu 13 is asked for and the
                ' rows are 1301 (top 13) and 1401 (top 14), only 1301 is kept.
                oRows = oTableNewData.Tables(0).Select("JFunctionID=" & iTopOneID(i))
                If oRows.Length > 0 Then
                    oTableNewData.Tables(0).Rows.Remove(oRows(0))
                End If
            Next

        End If
Lin:    Return oTableNewData
    End Function

    ''' <summary>
    ''' 查找顶级菜单
    ''' </summary>
    Private Function PFindTopMun(ByVal iFuncID As Integer, ByVal iL As Integer) As Integer
        ' Climbs the JParentID links in oDS and returns the first ID whose parent is not itself a
        ' JID in oDS. Example: 1301 with parent 13, and 13 with parent 0 where oDS has no JID 0,
        ' gives 13. An ID missing from oDS is returned as it is, and an exception returns 0. iL
        ' is only passed on unchanged to the recursive call.
        Try
            Dim oRows As DataRow()
            Dim oParentRows As DataRow()
            oRows = oDS.Tables(0).Select("JID=" & iFuncID)
            If oRows.Length > 0 Then
                oParentRows = oDS.Tables(0).Select("JID=" & oRows(0)("JParentID"))
                If oParentRows.Length > 0 Then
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
#End Region

    Private Sub Llbl_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Llbl.LinkClicked
        ' Marks the label as visited before opening the fixed address with the system's default
        ' handler; a failure to start is reported in a message box.
        Dim sTargetURL As String = "http://www.tallazo.example"
        Try
            Llbl.LinkVisited = True
            System.Diagnostics.Process.Start(sTargetURL)
        Catch other As System.Exception
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub


End Class
