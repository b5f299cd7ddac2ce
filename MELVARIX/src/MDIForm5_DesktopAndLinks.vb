' Runs the main MDI window's desktop and link panels: PPGetMsg fills up to seven title and
' link-label pairs from the server's announcement data, and each link click passes its stored
' address to POpenLinkAddress. Child windows opened through PShowChildForm are owned by this form,
' tagged with their function ID and listed as numbered entries in the bsiWindowForm submenu, and
' that tag is what closing, restoring and renumbering match on. Selecting a tree node reloads the
' start list tab when the node's ID is in iFunID, and PSelectTreeMenuDS reshapes the menu dataset
' through oPopedomForm. A background worker polls for messages, hands any result to the UI thread
' and rings a bell.
Partial Class MDIForm5
    Inherits SystemShare.ImeForm

    ''' <summary>
    ''' Win32 PlaySound from winmm.dll; with SND_FILENAME the first argument is read as a file path
    ''' and hModule is ignored, which is why callers pass 0.
    ''' </summary>
    Private Declare Auto Function PlaySound Lib "winmm.dll" _
       (ByVal lpszSoundName As String, ByVal hModule As Integer, _
        ByVal dwFlags As Integer) As Integer
    ''' <summary>
    ''' Without SND_ASYNC in the flags, each PlaySound call returns only after the sound has
    ''' finished playing.
    ''' </summary>
    Private Const SND_FILENAME As Integer = &H20000

    '客户资料

    '定义连接室的连接地址
    Dim sLinkAddress1, sLinkAddress2, sLinkAddress3, sLinkAddress4, sLinkAddress5, sLinkAddress6, sLinkAddress7 As String
    ''' <summary>
    ''' Supplies the announcement dataset read by PPGetMsg.
    ''' </summary>
    Dim oClientLog As New SystemShare.ClientLog
    Private oStartLsvForm As StartLsvForm
    ''' <summary>
    ''' Stays 0 until the first AfterSelect event, which only flips it to 1, so the tree's first
    ''' selection does not reload the start list.
    ''' </summary>
    Private iAfterselect As Integer ',定义控制lsvDeskTop值的
    Dim oManual As Manual

    ''' <summary>
    ''' Its Pages collection is looked up with oStartLsvForm to decide whether the start list tab is
    ''' still open.
    ''' </summary>
    Private WithEvents xtmmMDIForm As DevExpress.XtraTabbedMdi.XtraTabbedMdiManager
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents imlLsvDesktop As System.Windows.Forms.ImageList
    Friend WithEvents tipShowLsvInfo As System.Windows.Forms.ToolTip
    Friend WithEvents cmuLsvDesktop As System.Windows.Forms.ContextMenu
    Friend WithEvents lklbl4 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTitle4 As System.Windows.Forms.Label
    Friend WithEvents lklbl1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTitle2 As System.Windows.Forms.Label
    Friend WithEvents lklbl2 As System.Windows.Forms.LinkLabel
    Friend WithEvents lbltitle3 As System.Windows.Forms.Label
    Friend WithEvents lklbl3 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTitle1 As System.Windows.Forms.Label
    Friend WithEvents lklbl5 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTitle5 As System.Windows.Forms.Label
    Friend WithEvents lklbl6 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTitle6 As System.Windows.Forms.Label
    Friend WithEvents lklbl7 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTitle7 As System.Windows.Forms.Label
    ''' <summary>
    ''' Window list submenu: the links at indexes 0 to 3 are fixed, and each open child window adds
    ''' a numbered link from index 4 on.
    ''' </summary>
    Private WithEvents bsiWindowForm As DevExpress.XtraBars.BarSubItem
    Friend WithEvents trvSystemFun As System.Windows.Forms.TreeView
    '创建窗体中的任务栏函数
    Friend WithEvents ptOpenDia1 As System.Windows.Forms.OpenFileDialog

    ''' <summary>
    ''' Accepts only absolute http or https addresses; a relative address, a mailto or file address,
    ''' or Nothing fails the check and raises ArgumentException, which every link handler below
    ''' catches and reports with a message box.
    ''' </summary>
    Private Shared Sub POpenLinkAddress(ByVal sAddress As String)
        Dim oUri As Uri = Nothing
        If Not Uri.TryCreate(sAddress, UriKind.Absolute, oUri) OrElse _
           (oUri.Scheme <> Uri.UriSchemeHttp AndAlso oUri.Scheme <> Uri.UriSchemeHttps) Then
            Throw New ArgumentException("Unsupported link address.")
        End If
        ' AbsoluteUri is the normalized form of the parsed address, so the shell receives what was
        ' validated rather than the raw string.
        System.Diagnostics.Process.Start(oUri.AbsoluteUri)
    End Sub

    '定义插入连接室的连接事件
    Private Sub lklbl1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl1.LinkClicked

        Try
            ' Open the link that has been clicked in the LinkLabel.
            lklbl1.LinkVisited = True
            ' LinkVisited is set before the open is attempted, so the label shows as visited even
            ' when the address is rejected.
            POpenLinkAddress(sLinkAddress1)
        Catch ex As Exception
            ' If an error occurs (the file doesn't exist, for example),
            ' warn the user.
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub
    Private Sub lklbl2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl2.LinkClicked

        Try
            ' Open the link that has been clicked in the LinkLabel.
            lklbl2.LinkVisited = True
            POpenLinkAddress(sLinkAddress2)
        Catch ex As Exception
            ' If an error occurs (the file doesn't exist, for example),
            ' warn the user.
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub
    Private Sub Lklbl3_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl3.LinkClicked
        Try
            ' Open the link that has been clicked in the LinkLabel.
            lklbl3.LinkVisited = True
            POpenLinkAddress(sLinkAddress3)
        Catch ex As Exception
            ' If an error occurs (the file doesn't exist, for example),
            ' warn the user.
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub
    Private Sub Lklbl4_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl4.LinkClicked
        Try
            ' Open the link that has been clicked in the LinkLabel.
            lklbl4.LinkVisited = True
            POpenLinkAddress(sLinkAddress4)
        Catch ex As Exception
            ' If an error occurs (the file doesn't exist, for example),
            ' warn the user.
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub
    Private Sub Lklbl5_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl5.LinkClicked
        Try
            ' Open the link that has been clicked in the LinkLabel.
            lklbl5.LinkVisited = True
            POpenLinkAddress(sLinkAddress5)
        Catch ex As Exception
            ' If an error occurs (the file doesn't exist, for example),
            ' warn the user.
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub
    Private Sub Lklbl6_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl6.LinkClicked
        Try
            ' Open the link that has been clicked in the LinkLabel.
            lklbl6.LinkVisited = True
            POpenLinkAddress(sLinkAddress6)
        Catch ex As Exception
            ' If an error occurs (the file doesn't exist, for example),
            ' warn the user.
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub
    Private Sub Lklbl7_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklbl7.LinkClicked

        Try
            ' Open the link that has been clicked in the LinkLabel.
            lklbl7.LinkVisited = True
            POpenLinkAddress(sLinkAddress7)
        Catch ex As Exception
            ' If an error occurs (the file doesn't exist, for example),
            ' warn the user.
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub
    Private Sub PPGetMsg()
        '加载客户端的连接公告
        Dim iLoop As Integer = 0
        If SystemPara.bLocalTry = True Then
            Exit Sub
        End If
        Dim oDS As DataSet
        ' Called outside the Try, so any exception thrown by the fetch itself reaches the caller;
        ' a Nothing result fails at oDS.Tables inside the Try instead.
        oDS = oClientLog.PGetClientLoginMsg()
        '定义一个数据行的类
        Dim oDataRow As DataRow
        Try
            ' The announcements are read from the second table, so a dataset with zero or one
            ' table leaves every label at its designer text.
            If oDS.Tables.Count > 1 Then
                For Each oDataRow In oDS.Tables(1).Rows
                    ' iLoop counts rows from 1, and row n fills slot n; rows after the seventh
                    ' match no branch and are ignored.
                    iLoop = iLoop + 1

                    If iLoop = 1 Then
                        ' CStr raises on a DBNull field; the Catch below then ends the loop, so
                        ' earlier slots keep their new values and later ones keep their old ones.
                        lblTitle1.Text = CStr(oDataRow("JTitle"))
                        lklbl1.Text = CStr(oDataRow("JDescription"))
                        sLinkAddress1 = CStr(oDataRow("JLinkAddress"))
                        ' AutoSize lets each label grow to fit the text it has just received.
                        lblTitle1.AutoSize = True
                        lklbl1.AutoSize = True
                    End If

                    If iLoop = 2 Then
                        lblTitle2.Text = CStr(oDataRow("JTitle"))
                        lklbl2.Text = CStr(oDataRow("JDescription"))
                        sLinkAddress2 = CStr(oDataRow("JLinkAddress"))
                        lblTitle2.AutoSize = True
                        lklbl2.AutoSize = True
                    End If


                    If iLoop = 3 Then
                        lbltitle3.Text = CStr(oDataRow("JTitle"))
                        lklbl3.Text = CStr(oDataRow("JDescription"))
                        sLinkAddress3 = CStr(oDataRow("JLinkAddress"))
                        lbltitle3.AutoSize = True
                        lklbl3.AutoSize = True
                    End If

                    If iLoop = 4 Then
                        lblTitle4.Text = CStr(oDataRow("JTitle"))
                        lklbl4.Text = CStr(oDataRow("JDescription"))
                        sLinkAddress4 = CStr(oDataRow("JLinkAddress"))
                        lblTitle4.AutoSize = True
                        lklbl4.AutoSize = True
                    End If

                    If iLoop = 5 Then
                        lblTitle5.Text = CStr(oDataRow("JTitle"))
                        lklbl5.Text = CStr(oDataRow("JDescription"))
                        sLinkAddress5 = CStr(oDataRow("JLinkAddress"))
                        lblTitle5.AutoSize = True
                        lklbl5.AutoSize = True
                    End If

                    If iLoop = 6 Then
                        lblTitle6.Text = CStr(oDataRow("JTitle"))
                        lklbl6.Text = CStr(oDataRow("JDescription"))
                        sLinkAddress6 = CStr(oDataRow("JLinkAddress"))
                        lblTitle6.AutoSize = True
                        lklbl6.AutoSize = True
                    End If


                    If iLoop = 7 Then
                        lblTitle7.Text = CStr(oDataRow("JTitle"))
                        lklbl7.Text = CStr(oDataRow("JDescription"))
                        sLinkAddress7 = CStr(oDataRow("JLinkAddress"))
                        lblTitle7.AutoSize = True
                        lklbl7.AutoSize = True
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    '在子目录中定制新兰布局，如果在新蓝中存在折兰窗体则不加载直接获得焦点
    Private Sub PShowLsvInForm()
        ' Pages.Item finds no page when oStartLsvForm is Nothing or its tab was closed, so the
        ' start form is rebuilt only then and an open one is left as it is.
        If (xtmmMDIForm.Pages.Item(oStartLsvForm) Is Nothing) Then
            oStartLsvForm = New StartLsvForm
            oStartLsvForm.MdiParent = Me
            oStartLsvForm.Text = "采购业务"
            ' A fresh ListView is created each time the form is rebuilt, so lsvDeskTop always
            ' refers to the list inside the current start form.
            lsvDeskTop = New System.Windows.Forms.ListView
            lsvDeskTop.Dock = DockStyle.Fill
            lsvDeskTop.BackColor = Color.WhiteSmoke
            lsvDeskTop.LargeImageList = imlLsvDesktop
            lsvDeskTop.ContextMenu = cmuLsvDesktop
            lsvDeskTop.MultiSelect = False
            lsvDeskTop.BorderStyle = Windows.Forms.BorderStyle.None
            AddHandler lsvDeskTop.DoubleClick, AddressOf lsvDeskTop_DoubleClick
            oStartLsvForm.pnlLsv.Controls.Add(lsvDeskTop)
            oStartLsvForm.lblSetTopDesk.Visible = True
            ' The handler is attached to this particular form's label, so each rebuilt form wires
            ' its own copy.
            AddHandler oStartLsvForm.lblSetTopDesk.Click, AddressOf LblSetDesk_Click
            tipShowLsvInfo.SetToolTip(oStartLsvForm.lblSetTopDesk, "自定义图标")
            oStartLsvForm.Show()
            oStartLsvForm.Focus()
        End If
    End Sub
    Private Sub LblSetDesk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.PSetTopDesk()
    End Sub
    Private Sub PShowLsvDeskTop()
        '此函数中用一个布尔变量来判断传入的节点ID是否需加载lsvDeskTop, 主要是过滤一些父节点
        Dim bLoadLsvDesktop As Boolean
        Dim iLoop As Integer
        ' Linear search for the selected node's Tag among iFunID; a node whose ID is absent, such
        ' as a parent grouping node, leaves bLoadLsvDesktop False and nothing happens.
        For iLoop = 0 To iFunID.Length - 1
            ' Tag is an Object, so this equality is resolved at run time against the Integer array
            ' element.
            If trvSystemFun.SelectedNode.Tag = iFunID(iLoop) Then
                bLoadLsvDesktop = True
                Exit For
            End If
        Next

        If bLoadLsvDesktop = True Then
            ' The list is reloaded only while the start form tab exists; if the user closed it,
            ' selecting a node does nothing here.
            If Not xtmmMDIForm.Pages.Item(oStartLsvForm) Is Nothing Then
                '如果oStartlsv窗体存在
                PLoadMenuDS(trvSystemFun.SelectedNode.Tag)
                oManual.PAddLblText(trvSystemFun.SelectedNode.Tag)
                ' iTrvFunID keeps the last node that reloaded the list, and the Select Case titles
                ' the tab from it.
                iTrvFunID = trvSystemFun.SelectedNode.Tag
                ' IDs not listed below leave the tab caption as it was.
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
                        oStartLsvForm.Text = "分销连锁"
                    Case 150200
                        oStartLsvForm.Text = "结算中心"
                    Case 85021
                        oStartLsvForm.Text = "财务收支"
                End Select
            End If
        End If

    End Sub

    Private Sub trvSystemFun_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvSystemFun.DoubleClick
        Call Me.TrvDoubleClick(trvSystemFun.SelectedNode)
    End Sub
    Private Sub trvSystemFun_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvSystemFun.AfterSelect

        ' The first selection is swallowed and every later one goes through PShowLsvDeskTop.
        If iAfterselect = 0 Then
            iAfterselect = 1
        Else
            Me.PShowLsvDeskTop()
        End If
    End Sub
    Private Sub PShowChildForm(ByVal oForm As System.Windows.Forms.Form, ByVal iFuncID As Integer)
        ' Owning the form ties it to this window, and OwnedForms is the set searched when windows
        ' are closed, restored or minimized.
        Me.AddOwnedForm(oForm)
        oForm.ShowInTaskbar = False
        ' The function ID in Tag is the key shared by the window and its submenu entry; two
        ' windows with the same ID also share that key.
        oForm.Tag = iFuncID
        oForm.Show()

        AddHandler oForm.Closed, AddressOf oForm_Closed
        ' The submenu entry is added after Show, so it carries the caption the form has at that
        ' point.
        Me.PAddItemToTitleMenu(iFuncID, oForm.Text)
    End Sub

    Private Sub oForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oform1 As Form
        Dim iloop As Integer
        ' With more than one owned form, focus moves to the first other owned form whose Tag
        ' differs from the closing one; if that form is minimized, the main form gets focus
        ' instead, and with one owned form or none the main form gets focus.
        If Me.OwnedForms.Length > 1 Then
            For Each oform1 In Me.OwnedForms
                If sender.Tag = oform1.Tag Then
                    Continue For
                Else
                    If oform1.WindowState <> FormWindowState.Minimized Then
                        oform1.Select()
                        Exit For
                    Else
                        Me.Select()
                        Exit For
                    End If
                End If
            Next
        Else
            Me.Select()
        End If

        ' Only the first link whose item Tag equals the closed form's Tag is removed, and Exit For
        ' stops the loop right after Remove, so the shifted indexes are never read.
        For iloop = 0 To bsiWindowForm.ItemLinks.Count - 1
            If bsiWindowForm.ItemLinks(iloop).Item.Tag = sender.Tag Then
                bsiWindowForm.ItemLinks.Remove(bsiWindowForm.ItemLinks(iloop))
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Restores the first owned form with the given function ID to Normal; it undoes the minimizing
    ''' done on activation and does not maximize.
    ''' </summary>
    Private Sub PWindowFormMax(ByVal iFunID As Integer)
        Dim oform As System.Windows.Forms.Form
        For Each oform In Me.OwnedForms
            If oform.Tag = iFunID Then
                oform.WindowState = System.Windows.Forms.FormWindowState.Normal
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Every time the main window is activated, each owned form is minimized, so a window returns
    ''' only through its submenu entry, which calls PWindowFormMax.
    ''' </summary>
    Private Sub MDIForm3_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim oform As System.Windows.Forms.Form
        '定制子目录中窗体最小化，主要可以点击快拣栏中的任务栏加载选择功能
        For Each oform In Me.OwnedForms
            oform.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Next
    End Sub
    '在任务项中加入菜单项
    Private Sub PAddItemToTitleMenu(ByVal iFunID As Integer, ByVal oFormText As String)
        Dim brbtn As New DevExpress.XtraBars.BarButtonItem
        brbtn.Tag = iFunID
        ' The number is taken before the link is added: with the four fixed links present, Count
        ' is 4 and the first window is captioned "&1  " followed by its title, then "&2  " for the
        ' next, and so on.
        brbtn.Caption = "&" & CStr(bsiWindowForm.ItemLinks.Count - 3) & "  " & oFormText
        Me.bsiWindowForm.ItemLinks.Add(brbtn)
        ' After adding, any window entry sits at index 4, and BeginGroup there draws the separator
        ' between the fixed links and the window list.
        If bsiWindowForm.ItemLinks.Count > 4 Then
            bsiWindowForm.ItemLinks(4).BeginGroup = True
        End If
        ' The click handler reads this item's Tag, so the button restores the window that has the
        ' same function ID.
        AddHandler brbtn.ItemClick, AddressOf bbtnItem_ItemClick
    End Sub
    Private Sub bbtnItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        ' e.Item.Tag holds the function ID stored by PAddItemToTitleMenu.
        PWindowFormMax(e.Item.Tag)
    End Sub
    ''' <summary>
    ''' Renumbers the window entries after one is removed. Mid from the first space drops the
    ''' "&amp;" and all of its digits. For example, "&amp;2  Sales" becomes "  Sales" and
    ''' then "&amp;1  Sales", so the two spaces survive.
    ''' </summary>
    Private Sub bsiWindowForm_LinkDeleted(ByVal sender As Object, ByVal e As DevExpress.XtraBars.LinkEventArgs) Handles bsiWindowForm.LinkDeleted
        Dim iLoop As Integer
        Dim sMenuText As String
        ' Starting at index 4 leaves the fixed links alone and makes the entry at index 4 number
        ' 1, as iLoop - 3 gives.
        For iLoop = 4 To bsiWindowForm.ItemLinks.Count - 1
            sMenuText = bsiWindowForm.ItemLinks(iLoop).Item.Caption
            ' Captions built by PAddItemToTitleMenu always contain the spaces that InStr looks for
            ' here.
            sMenuText = Mid(sMenuText, InStr(sMenuText, " "))
            bsiWindowForm.ItemLinks(iLoop).Item.Caption = "&" & CStr(iLoop - 3) & sMenuText
        Next
        ' The link now at index 4 may be a different one after a deletion, so the separator is set
        ' again.
        If bsiWindowForm.ItemLinks.Count > 4 Then
            bsiWindowForm.ItemLinks(4).BeginGroup = True
        End If
    End Sub

    Private Sub bbtnFunction_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnFunction.ItemClick
        ' Each of these buttons only makes its docking panel visible again; none of them hides a
        ' panel.
        dopFunction.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
    End Sub

    Private Sub bbtnInfoAndReport_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnInfoAndReport.ItemClick
        pctInfoAndReport.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
    End Sub

    Private Sub bbtnMsg_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnMsg.ItemClick
        dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.Visible
    End Sub
    Private Sub lblSetInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSetInfo.Click
        PSetInfo()
    End Sub

    Private Sub lblSetReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSetReport.Click
        PSetReport()
    End Sub
    Private Sub PSelectTreeMenuDS(ByVal oDS As System.Data.DataSet)
        Dim iFuncIDArr() As Integer
        Dim iUserFuncIDArr() As Integer
        '客户定制不需要的菜单
        '加入销售管理的订货管理菜单
        ReDim iFuncIDArr(4)
        ' First group of IDs passed to PUpdateParentID together with the five IDs set below.
        iFuncIDArr(0) = 1501
        iFuncIDArr(1) = 150199
        iFuncIDArr(2) = 1502
        iFuncIDArr(3) = 150299
        iFuncIDArr(4) = 31203
        ' ReDim without Preserve drops the previous values, so each block starts from a new array
        ' whose size is the upper bound plus one, here five entries.
        ReDim iUserFuncIDArr(4)
        iUserFuncIDArr(0) = 85003
        iUserFuncIDArr(1) = 85004
        iUserFuncIDArr(2) = 85005
        iUserFuncIDArr(3) = 85006
        iUserFuncIDArr(4) = 85013
        ' The same oDS is passed to every oPopedomForm call below, in this order, so each call
        ' receives the dataset as the earlier calls left it.
        oPopedomForm.PUpdateParentID(oDS, iFuncIDArr, iUserFuncIDArr)
        ' Upper bound 37 gives 38 IDs, all passed in one PDeleteMeun call.
        ReDim iUserFuncIDArr(37) '定义存放要删除的菜单ID号 +11
        iUserFuncIDArr(0) = 85053   '记帐管理
        iUserFuncIDArr(1) = 86020   '结账
        iUserFuncIDArr(2) = 85048   '应收管理
        iUserFuncIDArr(3) = 86010   '计算当前成本
        iUserFuncIDArr(4) = 1311    '批次管理
        iUserFuncIDArr(5) = 131199
        iUserFuncIDArr(6) = 85010   '代销业务
        iUserFuncIDArr(7) = 85055   '零售管理
        iUserFuncIDArr(8) = 85045   '应付管理
        iUserFuncIDArr(9) = 30061   '客户分类
        iUserFuncIDArr(10) = 140999
        iUserFuncIDArr(11) = 1409   '单据更换
        iUserFuncIDArr(12) = 30761  '供应商分类资料
        iUserFuncIDArr(13) = 190199 '供应商科目
        iUserFuncIDArr(14) = 30060  '供应商资料
        iUserFuncIDArr(15) = 1902   '分销及连锁
        iUserFuncIDArr(16) = 190299
        iUserFuncIDArr(17) = 61913  '门店库存
        iUserFuncIDArr(18) = 30052  '删除客户调价单
        iUserFuncIDArr(19) = 1903   '连锁配送
        iUserFuncIDArr(20) = 20044  '零售收银小票打印
        iUserFuncIDArr(21) = 85054  '零售营业员
        iUserFuncIDArr(22) = 150200 '结算中心
        iUserFuncIDArr(23) = 61228
        iUserFuncIDArr(24) = 61511
        iUserFuncIDArr(25) = 61823
        iUserFuncIDArr(26) = 61230
        iUserFuncIDArr(27) = 61807
        iUserFuncIDArr(28) = 61908
        iUserFuncIDArr(29) = 61901
        iUserFuncIDArr(30) = 61902
        iUserFuncIDArr(31) = 61903
        iUserFuncIDArr(32) = 61904
        iUserFuncIDArr(33) = 61910
        iUserFuncIDArr(34) = 61911
        iUserFuncIDArr(35) = 61914
        iUserFuncIDArr(36) = 61918
        iUserFuncIDArr(37) = 33300
        oPopedomForm.PDeleteMeun(iUserFuncIDArr, oDS)

        ' Each PMenuChange call pairs one function ID with the caption text given for it.
        oPopedomForm.PMenuChange(85013, "会员管理", oDS)
        oPopedomForm.PMenuChange(30620, "会员分类", oDS)
        oPopedomForm.PMenuChange(30672, "会员号码制作", oDS)
        oPopedomForm.PMenuChange(31201, "会员资料", oDS)
        oPopedomForm.PMenuChange(85014, "美容卡管理", oDS)
        oPopedomForm.PMenuChange(30622, "美容卡分类", oDS)
        oPopedomForm.PMenuChange(30660, "美容卡面值", oDS)
        oPopedomForm.PMenuChange(30670, "美容卡初始", oDS)
        oPopedomForm.PMenuChange(30760, "美容卡资料", oDS)
        oPopedomForm.PMenuChange(61915, "美容卡消费统计表", oDS)
        oPopedomForm.PMenuChange(61916, "美容卡消费明细表", oDS)

        '修改销售前台中的功能:修改父功能项的文本
        oPopedomForm.PMenuChange(20001, "美容前台参数设置", oDS)
        oPopedomForm.PMenuChange(20015, "前台营业记录日结", oDS)
        ' 85015 gets its caption here and is passed again to PSaveMeun below.
        oPopedomForm.PMenuChange(85015, "调拨(&I)", oDS)
        oPopedomForm.PMenuChange(61901, "营业记录单据", oDS)
        oPopedomForm.PMenuChange(190399, "美容卡换卡", oDS)

        '将销售管理和库存管理的功能项置于父节点：调配相关前的功能项(查询,期初余额,安全库存设置)删除
        ReDim iUserFuncIDArr(4)
        iUserFuncIDArr(0) = 120399
        iUserFuncIDArr(1) = 110399
        iUserFuncIDArr(2) = 1203
        iUserFuncIDArr(3) = 1103
        iUserFuncIDArr(4) = 85018
        ' PSaveMeun receives 85015 together with the five IDs in this array.
        oPopedomForm.PSaveMeun(85015, iUserFuncIDArr, oDS)

        '将要定制掉的菜单项ID要放到后台不显示。
        ReDim iUserFuncIDArr(5)
        iUserFuncIDArr(0) = 85027   '订单转应收
        iUserFuncIDArr(1) = 61851
        iUserFuncIDArr(2) = 61806
        iUserFuncIDArr(3) = 61802
        iUserFuncIDArr(4) = 85029
        iUserFuncIDArr(5) = 85031

        ' A second PDeleteMeun call with its own six IDs, made after the captions and PSaveMeun
        ' have been applied.
        oPopedomForm.PDeleteMeun(iUserFuncIDArr, oDS)

        '销售管理菜单(团购会员) 调价单更换,收款单更换, 换款单更换, 重算应收帐款,
        '重建基本资料作为保留
        '调入单, 调出单, 零售业务目录文本修改, 零售日结, 更换业务日期, 目录节点名称修改, 余额目录节点调
        ReDim iUserFuncIDArr(14)
        iUserFuncIDArr(0) = 30130
        iUserFuncIDArr(1) = 30135
        iUserFuncIDArr(2) = 85039
        iUserFuncIDArr(3) = 20040
        iUserFuncIDArr(4) = 85037
        iUserFuncIDArr(5) = 80011
        iUserFuncIDArr(6) = 30188
        iUserFuncIDArr(7) = 30120
        iUserFuncIDArr(8) = 30182
        iUserFuncIDArr(9) = 1308
        iUserFuncIDArr(10) = 33501
        iUserFuncIDArr(11) = 33601
        iUserFuncIDArr(12) = 33400
        iUserFuncIDArr(13) = 20004
        iUserFuncIDArr(14) = 30901
        oPopedomForm.PDeleteMeun(iUserFuncIDArr, oDS)
    End Sub
    Private Sub pnlLinkLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlLinkLabel.Click
        Try
            If ptOpenDia1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' The current image is disposed before the copy because an Image loaded with
                ' FromFile keeps its file locked, and this file may be the clientlogo.bmp about to
                ' be overwritten.
                pnlLinkLabel.BackgroundImage.Dispose()
                pnlLinkLabel.BackgroundImage = Nothing
                ' Overwrite is True, so a chosen file always replaces the logo kept in the
                ' application folder, and the panel then loads that copy rather than the user's
                ' original file.
                System.IO.File.Copy(ptOpenDia1.FileName, System.Windows.Forms.Application.StartupPath & "\clientlogo.bmp", True)
                pnlLinkLabel.BackgroundImage = System.Drawing.Image.FromFile(System.Windows.Forms.Application.StartupPath & "\clientlogo.bmp")
                ' With a picture in place, the title and link text over the panel are hidden.
                lblTitle.Visible = False
                Llbl.Visible = False

            End If
        Catch Exp As System.IO.IOException
            ' Only IOException is caught here, so a file that copies correctly but is not a
            ' readable image raises out of this handler.
            MsgBox(Exp.Message, MsgBoxStyle.Critical, "提示")
        End Try
    End Sub
    Private Sub bwSendMsg_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwSendMsg.DoWork
        Dim sChkMsgResult As String = ""
        Dim iLoop As Integer
        Dim sBellFileName As String
        ' Polling is skipped when the service address is the loopback address or when no user ID
        ' above zero is set.
        If ClientDataManage.BasicClientData.sHttpAdress <> "127.0.0.1" Then
            If ClientDataManage.ClientPara.iUserID > 0 Then
                '允许多线程操作UI
                System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
                sChkMsgResult = _
                objClientData.PClientChkMsg(ClientDataManage.ClientPara.iUserID)
                If sChkMsgResult <> "" Then

                    ' Invoke runs PShowChkMsg on the UI thread and waits for it to finish before
                    ' the bell plays.
                    Me.Invoke(New Action(Of String)(AddressOf PShowChkMsg), sChkMsgResult)
                    '播放声音
                    Try
                        sBellFileName = System.Windows.Forms.Application.StartupPath & "\BELL.WAV"
                        ' Two synchronous plays, so the bell sounds twice in a row and the worker
                        ' waits through both; a missing BELL.WAV or a failed call is absorbed by
                        ' the Catch.
                        For iLoop = 0 To 1
                            PlaySound(sBellFileName, 0, SND_FILENAME)
                        Next
                    Catch Exp As Exception

                    End Try

                End If
            End If
        End If
    End Sub

    Private Sub PShowChkMsg(ByVal sChkMsgResult As String)
        ' Input controls are enabled only when iSendInformID is nonzero, and they are set again on
        ' every message that arrives.
        If ClientDataManage.ClientPara.iSendInformID = 0 Then
            rtxInput.Enabled = False
            btnPSend.Enabled = False
            cmbJUserID.Enabled = False
        Else
            rtxInput.Enabled = True
            btnPSend.Enabled = True
            cmbJUserID.Enabled = True
        End If
        ' The text goes through the shared field sText rather than as an argument, so
        ' PDisplayRecMsg reads it from there.
        sText = sChkMsgResult
        PDisplayRecMsg(bChangeUser)
        ' bChangeUser is cleared after one display, so its value affects only the next message
        ' shown.
        bChangeUser = False
    End Sub

    Private Sub bwSendMsg_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwSendMsg.RunWorkerCompleted

    End Sub

    Private Sub btnQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuery.Click
        Dim oDlgQueryMsg As New ClientShare.QueryMsg
        ' The dialog is modal, and Dispose runs once it closes because ShowDialog does not release
        ' a form.
        oDlgQueryMsg.ShowDialog()
        oDlgQueryMsg.Dispose()
    End Sub

End Class
