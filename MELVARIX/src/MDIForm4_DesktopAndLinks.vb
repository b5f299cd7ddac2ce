' Builds the start page and navigation for the MDI main form and opens child forms from list
' items, links and nav-bar entries. Nav-bar clicks pass a group ID to PFindMenu, which fills the
' shared desktop list from ID arrays set by PFunctionID and from rows in oDS. Double-clicking an
' item sends its function ID to PEventInterface. Child forms are tagged with their function ID
' through PShowChildForm, and PMax, oForm_Closed and the Activated handler find them by that tag.
' PPGetMsg loads up to six title and link pairs, and the link handlers open those addresses
' through POpenLinkAddress.
Imports System.Data.SqlClient
Imports SystemShare
Imports DevExpress.XtraEditors
Imports ClientShare
Imports DevExpress.XtraBars
Imports DevExpress.XtraNavBar
Imports ClientDataManage.ClientDataM
Imports BasicEdit
Imports System.Diagnostics
Imports ClientDataManage.ClientLog
Partial Public Class MDIForm4
    Inherits SystemShare.ImeForm

    ''' <summary>
    ''' Binds an EventHandler-shaped instance method of oForm, looked up by its name sName, and runs
    ''' it through Control.Invoke on the form's thread. This MDI form is passed as the sender, with
    ''' empty event args.
    ''' </summary>
    Private Sub PInvokeMethod(ByVal oForm As Form, ByVal sName As String)
        Dim d As System.EventHandler
        Dim params() As Object

        ' The named method must have the (Object, EventArgs) signature to bind to
        ' System.EventHandler.
        d = [Delegate].CreateDelegate(System.Type.GetType("System.EventHandler"), oForm, sName)
        params = New Object() {Me, New EventArgs()}
        If d IsNot Nothing Then
            oForm.Invoke(d, params)
        End If
    End Sub
    Private Sub pnlSele_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlSele.SizeChanged
        ' Below 120 pixels of panel width the user combo is hidden, and it shows again once the
        ' panel grows back to 120 or more.
        If pnlSele.Size.Width < 120 Then
            cmbJUserID.Visible = False
        Else
            cmbJUserID.Visible = True
        End If
    End Sub

    Private Sub rtxDisplay_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rtxDisplay.TextChanged
        pnlMsg.Visible = False
    End Sub

    Private Sub dopInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dopInfo.Click
        ' Only the first selected item is used, and its Tag must hold a function ID that CInt can
        ' convert.
        If lsvInfo.SelectedItems.Count > 0 Then
            PEventInterface(CInt(Me.lsvInfo.SelectedItems(0).Tag))
        End If
    End Sub

    Private Sub bbtHelp_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtHelp.ItemClick
        PHelpList()
    End Sub

    Private Sub PAboutSoftTallaZo()
        Dim oAboutForm As New SystemShare.AboutSoftWare
        oAboutForm.ShowInTaskbar = False
        oAboutForm.iSeleID = 0
        oAboutForm.ShowDialog()
    End Sub
    Private Sub bbtnAboutSsoft_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnAboutTorrelor.ItemClick
        PAboutSoftTallaZo()
    End Sub

    ''' <summary>
    ''' This has no Handles clause because lsvDeskTop is created at run time in PShowLsvInForm,
    ''' which attaches it with AddHandler.
    ''' </summary>
    Private Sub lsvDeskTop_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        PDoubleClickByLsv(lsvDeskTop)
    End Sub
    Private Sub lsvInfo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvInfo.DoubleClick
        PDoubleClickByLsv(lsvInfo)
    End Sub
    Private Sub lsvBill_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvBill.DoubleClick
        PDoubleClickByLsv(lsvBill)
    End Sub
    ''' <summary>
    ''' The context-menu Open command behaves like a double-click on the desktop list.
    ''' </summary>
    Private Sub munOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles munOpen.Click
        PDoubleClickByLsv(lsvDeskTop)
    End Sub

    ''' <summary>
    ''' Shared by every list: the selected item's function ID goes to PEventInterface, and nothing
    ''' happens when no item is selected.
    ''' </summary>
    Private Sub PDoubleClickByLsv(ByVal olsv As ListView)
        If olsv.SelectedItems.Count > 0 Then
            ' These three captions are routed to fixed function IDs regardless of the item's Tag.
            ' The Exit Sub in each case skips the Tag-based call below.
            Select Case olsv.SelectedItems(0).Text
                Case "部门资料"
                    PEventInterface(80057)
                    Exit Sub
                Case "直拨采购单"
                    PEventInterface(80058)
                    Exit Sub
                Case "直拨销售单"
                    PEventInterface(80059)
                    Exit Sub
            End Select
            ' For all other items the Tag set by PFindMenu (the row's JID) is the function ID.
            PEventInterface(CInt(olsv.SelectedItems(0).Tag))
        End If
    End Sub
    Private Sub Llbl_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Llbl.LinkClicked
        Try
            Me.Llbl.LinkVisited = True
            ' Opens a fixed address rather than one of the loaded link addresses. Any failure to
            ' start the process ends in the message box below.
            System.Diagnostics.Process.Start("http://www.vendorsite.example")

        Catch ex As System.Exception
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub
    Private Sub POpenLinkAddress(ByVal sAddress As String)
        Dim oUri As Uri = Nothing
        If Uri.TryCreate(sAddress, UriKind.Absolute, oUri) AndAlso _
            (oUri.Scheme = Uri.UriSchemeHttp OrElse oUri.Scheme = Uri.UriSchemeHttps) Then
            System.Diagnostics.Process.Start(oUri.AbsoluteUri)
        Else
            Throw New ArgumentException("Unsupported link address.")
        End If
    End Sub
    ''' <summary>
    ''' The six link handlers differ only in their label and field. Each one opens the address that
    ''' PPGetMsg stored for its slot.
    ''' </summary>
    Private Sub lklbl1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl1.LinkClicked
        Try
            Me.lklbl1.LinkVisited = True
            POpenLinkAddress(sLinkAddress1)
        Catch ex As System.Exception
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub
    Private Sub lklbl2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl2.LinkClicked
        Try
            Me.lklbl2.LinkVisited = True
            POpenLinkAddress(sLinkAddress2)
        Catch ex As System.Exception
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub
    Private Sub Lklbl3_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl3.LinkClicked
        Try
            Me.lklbl3.LinkVisited = True
            POpenLinkAddress(sLinkAddress3)
        Catch ex As System.Exception
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub
    Private Sub Lklbl4_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl4.LinkClicked
        Try
            Me.lklbl4.LinkVisited = True
            POpenLinkAddress(sLinkAddress4)
        Catch ex As System.Exception
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub
    Private Sub Lklbl5_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl5.LinkClicked
        Try
            Me.lklbl5.LinkVisited = True
            POpenLinkAddress(sLinkAddress5)
        Catch ex As System.Exception
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub
    Private Sub Lklbl6_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl6.LinkClicked
        Try
            Me.lklbl6.LinkVisited = True
            POpenLinkAddress(sLinkAddress6)
        Catch ex As System.Exception
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the six title/link slots from the second table of the login message data, taking rows
    ''' in order, so row 1 fills slot 1 and so on. Rows after the sixth are counted but not used,
    ''' and slots with no row keep their designer text.
    ''' </summary>
    Private Sub PPGetMsg()
        Dim i As Integer = 0
        ' The lookup is skipped entirely when SystemPara.bLocalTry is True.
        If SystemShare.SystemPara.bLocalTry = False Then
            With oClientLog.PGetClientLoginMsg
                Try
                    ' The data must hold at least two tables, because the slot rows are read from
                    ' the table at index 1.
                    If .Tables.Count > 1 Then
                        Dim myrow As DataRow
                        For Each myrow In .Tables(1).Rows
                            ' The counter starts at 0, so it matches the slot number for each row:
                            ' the first row gives i = 1.
                            i = i + 1
                            If i = 1 Then
                                Me.lblTitle1.Text = myrow("JTitle")
                                Me.lklbl1.Text = myrow("JDescription")
                                sLinkAddress1 = myrow("JLinkAddress")
                                ' AutoSize is switched on after the new text is set so the
                                ' controls resize to fit it.
                                Me.lblTitle1.AutoSize = True
                                Me.lklbl1.AutoSize = True
                            End If
                            If i = 2 Then
                                Me.lblTitle2.Text = myrow("JTitle")
                                Me.lklbl2.Text = myrow("JDescription")
                                sLinkAddress2 = myrow("JLinkAddress")
                                Me.lblTitle2.AutoSize = True
                                Me.lklbl2.AutoSize = True
                            End If
                            If i = 3 Then
                                Me.lbltitle3.Text = myrow("JTitle")
                                Me.lklbl3.Text = myrow("JDescription")
                                sLinkAddress3 = myrow("JLinkAddress")
                                Me.lbltitle3.AutoSize = True
                                Me.lklbl3.AutoSize = True
                            End If
                            If i = 4 Then
                                Me.lblTitle4.Text = myrow("JTitle")
                                Me.lklbl4.Text = myrow("JDescription")
                                sLinkAddress4 = myrow("JLinkAddress")
                                Me.lblTitle4.AutoSize = True
                                Me.lklbl4.AutoSize = True
                            End If
                            If i = 5 Then
                                Me.lblTitle5.Text = myrow("JTitle")
                                Me.lklbl5.Text = myrow("JDescription")
                                sLinkAddress5 = myrow("JLinkAddress")
                                Me.lblTitle5.AutoSize = True
                                Me.lklbl5.AutoSize = True
                            End If
                            If i = 6 Then
                                Me.lblTitle6.Text = myrow("JTitle")
                                Me.lklbl6.Text = myrow("JDescription")
                                sLinkAddress6 = myrow("JLinkAddress")
                                Me.lblTitle6.AutoSize = True
                                Me.lklbl6.AutoSize = True
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try
            End With
        End If
    End Sub

    Private Sub bbtStartForm_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtStartForm.ItemClick
        PShowLsvInForm()
    End Sub

    ''' <summary>
    ''' Builds the start page only when the tabbed MDI manager has no page for the current
    ''' oStartLsvForm. A fresh desktop ListView is created each time and docked into the page's list
    ''' panel. The nav-bar handlers below rely on oStartLsvForm and lsvDeskTop existing.
    ''' </summary>
    Private Sub PShowLsvInForm()
        If xtmmMDIForm.Pages(oStartLsvForm) Is Nothing Then
            oStartLsvForm = New StartLsvForm
            oStartLsvForm.MdiParent = Me
            oStartLsvForm.Text = " 起始页面 "

            lsvDeskTop = New ListView
            lsvDeskTop.Dock = DockStyle.Fill
            lsvDeskTop.BackColor = Color.WhiteSmoke
            lsvDeskTop.LargeImageList = imlLsvDesktop
            lsvDeskTop.SmallImageList = imlLsvRportAndInfo
            lsvDeskTop.ContextMenu = Me.cmuLsvDesktop
            lsvDeskTop.BorderStyle = BorderStyle.None
            ' The double-click handler is attached here because the list is created in code, not
            ' in the designer.
            AddHandler lsvDeskTop.DoubleClick, AddressOf lsvDeskTop_DoubleClick
            oStartLsvForm.pnlLsv.Controls.Add(lsvDeskTop)
            oStartLsvForm.Show()
        End If

    End Sub

    ''' <summary>
    ''' Sets the function-ID arrays that PFindMenu reads, and it must run before PFindMenu, which
    ''' reads iID.Length. The store and shop arrays are empty, so those groups produce an empty
    ''' list.
    ''' </summary>
    Private Sub PFunctionID()
        iBill = New Integer() {30761, 190199, 190299, 190399}
        iStoreFunID = New Integer() {}
        iShopFunID = New Integer() {}
        iMemberFunID = New Integer() {30672, 31201, 30620, 30060, 31203, 30050, 30052, 30680, 30690}
        iConsume = New Integer() {30627, 31203, 31205}
        iInfoFunID = New Integer() {30100, 31200}
        iSystemFunID = New Integer() {80105, 80004, 80006, 80007, 80113, 80114, 80012, 80107, 20001, 80112}
    End Sub
    ''' <summary>
    ''' Maps a nav-bar group ID to an array of function IDs, then rebuilds lsv with one item per ID
    ''' that has a matching JID row in oDS.Tables(0). Items keep the array's order, and IDs without
    ''' a row are skipped.
    ''' </summary>
    Private Sub PFindMenu(ByVal iFunctionID As Integer, ByVal lsv As ListView)
        Dim iID() As Integer
        Select Case iFunctionID
            Case 85007
                iID = iStoreFunID
            Case 85012
                iID = iShopFunID
            Case 85017
                iID = iMemberFunID
            Case 85018
                iID = iConsume
            ' The three report groups rebuild iReportFunID on every call, so it always holds the
            ' most recently chosen report group.
            Case 85050
                iReportFunID = New Integer() {61805, 61813, 61815, 61814, 61816, 61817, 61818, 61803, 61801}
                iID = iReportFunID
            Case 85060
                iReportFunID = New Integer() {61918, 61917, 61914, 61911, 61910, 61907, 61905, 61906, 61904, 61903}
                iID = iReportFunID
            Case 85070
                iReportFunID = New Integer() {61925, 61923, 61922, 61908, 61980, 61203, 61983}
                iID = iReportFunID
            Case 85032
                iID = iInfoFunID
            Case 85041
                iID = iSystemFunID
            ' Any unlisted group ID, including a Tag that converts to 0, falls back to the bill
            ' IDs.
            Case Else
                iID = iBill
        End Select
        Dim i As Integer
        Dim drTemp() As DataRow
        lsv.Items.Clear()
        For i = 0 To iID.Length - 1
            ' The filter is a numeric comparison on JID, and only the first matching row is used.
            drTemp = oDS.Tables(0).Select("JID=" & iID(i))
            If drTemp.Length = 0 Then
                Continue For
            End If
            Dim lsvItem As New ListViewItem
            lsvItem.Text = drTemp(0)("JClassName")
            lsvItem.Tag = drTemp(0)("JID")
            ' Items in the info and bill lists, and report items, all use image 0. Everything else
            ' picks its image by JID below, and IDs not listed there keep the ListViewItem default
            ' of no image.
            If lsv.Name = "lsvInfo" Or lsv.Name = "lsvBill" Then
                lsvItem.ImageIndex = 0
            ElseIf iFunctionID = 85050 Or iFunctionID = 85060 Or iFunctionID = 85070 Then
                lsvItem.ImageIndex = 0
            Else
                Dim iTempID As Integer = Convert.ToInt32(drTemp(0)("JID"))
                ' For example, group 85018 yields IDs 30627, 31203 and 31205, which get images 26,
                ' 27 and 28 in that order.
                If iTempID = 30627 Then
                    lsvItem.ImageIndex = 26
                ElseIf iTempID = 31203 Then
                    lsvItem.ImageIndex = 27
                ElseIf iTempID = 31205 Then
                    lsvItem.ImageIndex = 28
                ElseIf iTempID = 1205 Then
                    lsvItem.ImageIndex = 0
                ElseIf iTempID = 1102 Then
                    lsvItem.ImageIndex = 1
                ElseIf iTempID = 1202 Then
                    lsvItem.ImageIndex = 2
                ElseIf iTempID = 1403 Then
                    lsvItem.ImageIndex = 3
                ElseIf iTempID = 1407 Then
                    lsvItem.ImageIndex = 4
                ElseIf iTempID = 1408 Then
                    lsvItem.ImageIndex = 5
                ElseIf iTempID = 1000 Then
                    lsvItem.ImageIndex = 7
                ElseIf iTempID = 1509 Then
                    lsvItem.ImageIndex = 6
                ElseIf iTempID = 20015 Then
                    lsvItem.ImageIndex = 7
                ElseIf iTempID = 20001 Then
                    ' The caption is replaced only when the last character of the registration
                    ' code equals 6, and the image is 8 either way.
                    If Microsoft.VisualBasic.Right(SystemShare.AboutSoftWare.iUserRegCode, 1) = 6 Then
                        lsvItem.Text = "硬件参数"
                    End If
                    lsvItem.ImageIndex = 8
                ElseIf iTempID = 30100 Then
                    lsvItem.ImageIndex = 9
                    lsvItem.Text = "分店资料"
                ElseIf iTempID = 31200 Then
                    lsvItem.ImageIndex = 10
                ElseIf iTempID = 30200 Then
                    lsvItem.ImageIndex = 11
                ElseIf iTempID = 30600 Then
                    lsvItem.ImageIndex = 12
                ElseIf iTempID = 30900 Then
                    lsvItem.ImageIndex = 13
                ElseIf iTempID = 30500 Then
                    lsvItem.ImageIndex = 14
                ElseIf iTempID = 30800 Then
                    lsvItem.ImageIndex = 15
                ElseIf iTempID = 80105 Then
                    lsvItem.ImageIndex = 16
                ElseIf iTempID = 80004 Then
                    lsvItem.ImageIndex = 17
                ElseIf iTempID = 80006 Then
                    lsvItem.ImageIndex = 18
                ElseIf iTempID = 80007 Then
                    lsvItem.ImageIndex = 19
                ElseIf iTempID = 80112 Then
                    lsvItem.ImageIndex = 25
                ElseIf iTempID = 80113 Then
                    lsvItem.Text = "短信账户设置"
                    lsvItem.ImageIndex = 24
                ElseIf iTempID = 80114 Then
                    lsvItem.ImageIndex = 20
                ElseIf iTempID = 80010 Then
                    lsvItem.ImageIndex = 21
                ElseIf iTempID = 80012 Then
                    lsvItem.ImageIndex = 22
                ElseIf iTempID = 80107 Then
                    lsvItem.ImageIndex = 23
                End If
            End If
            lsv.Items.Add(lsvItem)

        Next
    End Sub

    ''' <summary>
    ''' Each nav handler that shows the list hides the member panel, makes the list visible and
    ''' focuses the start page. The view mode is set after the items are filled.
    ''' </summary>
    Private Sub nbiStore_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiStore.LinkClicked
        PFindMenu(nbiStore.Tag, Me.lsvDeskTop)
        oStartLsvForm.pnlMemFacture.Visible = False
        lsvDeskTop.Visible = True
        oStartLsvForm.Focus()
        lsvDeskTop.View = View.LargeIcon
    End Sub

    Private Sub nbiInfo_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiInfo.LinkClicked
        PFindMenu(nbiInfo.Tag, lsvDeskTop)
        oStartLsvForm.pnlMemFacture.Visible = False
        lsvDeskTop.Visible = True
        oStartLsvForm.Focus()
        lsvDeskTop.View = View.LargeIcon
    End Sub

    Private Sub nbiMember_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiMember.LinkClicked
        ' The member entry shows the member panel instead of refilling the list, and it auto-hides
        ' the message dock panel.
        dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
        oStartLsvForm.pnlMemFacture.Visible = True
        lsvDeskTop.Visible = False
        oStartLsvForm.Focus()
    End Sub

    Private Sub nbiMemberConsume_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiMemberConsume.LinkClicked
        PFindMenu(nbiMemberConsume.Tag, lsvDeskTop)
        oStartLsvForm.pnlMemFacture.Visible = False
        lsvDeskTop.Visible = True
        oStartLsvForm.Focus()
        lsvDeskTop.View = View.LargeIcon
    End Sub

    ''' <summary>
    ''' One handler serves the three report nav items and picks the group by the clicked link's
    ''' caption. An unknown caption falls back to the first report item's group. Reports are shown
    ''' in List view rather than LargeIcon.
    ''' </summary>
    Private Sub nbiReport_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiReport1.LinkClicked, nbiReport2.LinkClicked, nbiReport3.LinkClicked
        Select Case e.Link.Caption
            Case "进销存报表"
                PFindMenu(nbiReport1.Tag, lsvDeskTop)
            Case "零售报表"
                PFindMenu(nbiReport2.Tag, lsvDeskTop)
            Case "报表输出"
                PFindMenu(nbiReport3.Tag, lsvDeskTop)
            Case Else
                PFindMenu(nbiReport1.Tag, lsvDeskTop)
        End Select
        oStartLsvForm.pnlMemFacture.Visible = False
        lsvDeskTop.Visible = True
        oStartLsvForm.Focus()
        lsvDeskTop.View = View.List
    End Sub

    Private Sub nbiShop_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiShop.LinkClicked
        PFindMenu(nbiShop.Tag, lsvDeskTop)
        oStartLsvForm.pnlMemFacture.Visible = False
        lsvDeskTop.Visible = True
        oStartLsvForm.Focus()
        lsvDeskTop.View = View.LargeIcon
    End Sub

    Private Sub nbiSystem_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiSystemInfo.LinkClicked
        PFindMenu(nbiSystemInfo.Tag, Me.lsvDeskTop)
        oStartLsvForm.pnlMemFacture.Visible = False
        lsvDeskTop.Visible = True
        oStartLsvForm.Focus()
        lsvDeskTop.View = View.LargeIcon
    End Sub
    ''' <summary>
    ''' Wires every control in the member panel whose name starts with "lbl" to lbl_Click. Each call
    ''' adds another handler to each label, so it should run once per panel instance.
    ''' </summary>
    Private Sub PLblAddClickEvent()
        Dim ctl As Control
        For Each ctl In oStartLsvForm.pnlMemFacture.Controls
            If Mid(ctl.Name, 1, 3) = "lbl" Then
                AddHandler ctl.Click, AddressOf lbl_Click
            End If
        Next
    End Sub
    Private Sub lbl_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Labels whose Tag is 0 or less do nothing. Any other Tag is taken as a function ID.
        If sender.Tag > 0 Then
            PEventInterface(sender.Tag)
        End If
    End Sub
    ''' <summary>
    ''' On each activation all owned child forms are minimized unless bYes was set just before. The
    ''' flag is then cleared, so it suppresses only one activation.
    ''' </summary>
    Private Sub MDIForm4_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Not bYes Then
            Dim fm As Form
            For Each fm In Me.OwnedForms
                fm.WindowState = FormWindowState.Minimized
            Next
        End If
        bYes = False
    End Sub

    ''' <summary>
    ''' The child form's Tag is set to its function ID, which is how PMax and oForm_Closed find it
    ''' later. It is owned by this form and kept out of the taskbar.
    ''' </summary>
    Private Sub PShowChildForm(ByVal oForm As Form, ByVal iFuncID As Integer)
        Me.AddOwnedForm(oForm)
        oForm.ShowInTaskbar = False
        oForm.Tag = iFuncID
        oForm.Show()
        AddHandler oForm.Closed, AddressOf oForm_Closed
    End Sub

    Private Sub nbiSet_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiSet.LinkClicked
        PEventInterface(nbiSet.Tag)
    End Sub

    ''' <summary>
    ''' bYes is set after the birthday form is shown so the next activation does not minimize it.
    ''' PMax then restores the owned form tagged 31201.
    ''' </summary>
    Private Sub nbiBirthday_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiBirthday.LinkClicked
        Me.PShowMemBirthday()
        bYes = True
        PMax(31201)
    End Sub

    Private Sub PShowMemBirthday()
        ' The form is created only when UISupportForm.GetInstance(31201) returns True.
        If UISupportForm.GetInstance(31201) Then
            Dim oBirthdayForm As New EmployeeBrowseForm
            ' Name is set from a number, which Visual Basic converts to the string "31201".
            oBirthdayForm.Name = 31201
            oBirthdayForm.iFunctionID = 31201
            oBirthdayForm.iChooseID = 1
            oBirthdayForm.DayForNotice = iJPreDays
            PShowChildForm(oBirthdayForm, 31201)
        End If
    End Sub
    ''' <summary>
    ''' Acts on the first owned form whose Tag equals iFunID and then stops. A maximized form is
    ''' only selected, and any other state (for example minimized) is set to Normal.
    ''' </summary>
    Private Sub PMax(ByVal iFunID As Integer)
        Dim fm As Form
        For Each fm In Me.OwnedForms
            If fm.Tag = iFunID Then
                If fm.WindowState = FormWindowState.Maximized Then
                    fm.Select()
                    Exit Sub
                Else
                    fm.WindowState = FormWindowState.Normal
                    Exit Sub
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' When more than one owned form remains, focus goes to the first owned form whose Tag differs
    ''' from the closed one. If that form is minimized, focus goes to this MDI form instead. With
    ''' one or no owned forms, this form is selected directly.
    ''' </summary>
    Private Sub oForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ofm As Form
        If Me.OwnedForms.Length > 1 Then
            For Each ofm In Me.OwnedForms
                If sender.Tag <> ofm.Tag Then
                    If ofm.WindowState <> FormWindowState.Minimized Then
                        ofm.Select()
                        Exit Sub
                    Else
                        Me.Select()
                        Exit Sub
                    End If
                End If
            Next
        Else
            Me.Select()
        End If

    End Sub
    Private Sub PMerberConsume_Show(ByVal iFuncID As Integer)
        ' The consume form opens only when the user has query permission for iFuncID. Otherwise
        ' message 60091 is shown from the XML message store.
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) Then
            Dim oBasic As New BasicEdit.MerberConsume
            oBasic.Name = iFuncID
            oBasic.iFunctionID = iFuncID
            oBasic.iOperationID = CommonMethod.EnumOprNo.iQuery
            PShowChildForm(oBasic, iFuncID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
End Class
