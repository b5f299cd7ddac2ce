' Click handlers for the main MDI window's ledger, fixed-asset, bank and report menus, plus
' tab-strip mouse tracking. Many handlers just pass a numeric function code to shared helpers of
' this class (POpenBasicForm, PUseReportOutputForm, PEventInterface, PShowAccBillForm). The asset
' handlers check objClientData.PChkPower with a function and operation code. They then reuse an
' already-open owned form whose Name matches, or build the AccEdit form, stamp its codes and show
' it as a child. A BackgroundWorker pair fills the shared field sErrLog with the server's error
' log and displays it, while bClick decides whether a tab change is kept or reverted to
' iTabFormIndex.
Imports System.Text
Imports ClientDataManage
Imports SystemShare
Imports UserManage
Imports ClientShare
Imports BasicEdit

Partial Public Class MDIForm
    Inherits ImeForm

    ''' <summary>
    ''' Opens the multi-column account form only when PShowHider returns False and
    ''' UISupportForm.GetInstance allows code 61764; unlike the asset handlers, no PChkPower check
    ''' is made here.
    ''' </summary>
    Private Sub mnuMuiltColAcc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMuiltColAcc.Click
        If PShowHider(61764) = False Then
            If UISupportForm.GetInstance(61764) Then
                Dim dForm As New AccEdit.AccMultiCol
                ' Routes the form's PEventSeek event to PUseReportOutputForm, so the child can ask
                ' the main window to open a report output form; the event's delegate must match
                ' that method's signature.
                AddHandler dForm.PEventSeek, AddressOf Me.PUseReportOutputForm
                ' Name is a String, so the integer becomes the text "61764"; the function code
                ' doubles as the form's name.
                dForm.Name = 61764
                dForm.iFunctionID = 61764
                PShowChildForm(dForm, 61764)
            End If
        End If
    End Sub

    Private Sub MnuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuItem.Click
        POpenBasicForm(30210)
    End Sub

    Private Sub mnuItemAcc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemAcc.Click
        PUseReportOutputForm(61771)
    End Sub

    Private Sub mnuItemItemAcc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemItemAcc.Click
        PUseReportOutputForm(61772)
    End Sub

    Private Sub mnuAccClass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAccClass.Click
        POpenBasicForm(30222)
    End Sub

    Private Sub mnuAssetsClass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAssetsClass.Click
        POpenBasicForm(30165)
    End Sub

    Private Sub mnuAssetsAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAssetsAdd.Click
        POpenBasicForm(30166)
    End Sub

    Private Sub mnuAssetSub_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAssetSub.Click
        POpenBasicForm(30167)
    End Sub

    Private Sub mnuAssetStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAssetStatus.Click
        POpenBasicForm(30168)
    End Sub

    Private Sub mnuAssetAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAssetAdd.Click
        ' GetInstance is checked before permission here, and no OwnedForms scan is done, unlike
        ' the decrease, transfer and workload handlers.
        If UISupportForm.GetInstance(30773) Then
            If objClientData.PChkPower(30773, 35010) Then
                Dim dForm As New AccEdit.FixedAsset()
                dForm.iFunctionID = 30773
                dForm.iOperationID = 35010
                dForm.AssetInputStatus = 1
                PShowChildForm(dForm, 30773)
            Else
                ' Shown when the permission check fails; every denial in this file uses the same
                ' message ID 60091.
                objmsg.PMsgIDFromXml(60091)
            End If
        End If

    End Sub

    Private Sub mnuAssetSubtract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAssetSubtract.Click
        ' Permission is checked first, so a user without rights for 1703/35010 never reaches the
        ' window lookup.
        If objClientData.PChkPower(1703, 35010) Then
            ' Single-instance rule: an owned form named exactly "FixedAssetDecrease" is restored
            ' to normal size, brought forward, and the handler exits without creating a second
            ' one; a form carrying any other Name is not matched and a new one is built.
            For Each dForm As Form In Me.OwnedForms
                If dForm.Name = "FixedAssetDecrease" Then
                    dForm.WindowState = FormWindowState.Normal
                    dForm.Activate()
                    Exit Sub
                End If
            Next

            Dim mForm As New AccEdit.FixedAssetDecrease()
            ' PShowFixAssetFunc gets the same function and operation codes as the permission check
            ' above; keep the two in step when editing.
            PShowFixAssetFunc(1703, 35010, mForm)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub mnuAssetTrans_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAssetTrans.Click
        If objClientData.PChkPower(1702, 35010) Then
            For Each dForm As Form In Me.OwnedForms
                ' Same lookup-then-create pattern as the decrease handler, keyed on
                ' "FixAssetChangeBill" under function 1702.
                If dForm.Name = "FixAssetChangeBill" Then
                    dForm.WindowState = FormWindowState.Normal
                    dForm.Activate()
                    Exit Sub
                End If
            Next
            Dim mForm As New AccEdit.FixAssetChangeBill()
            PShowFixAssetFunc(1702, 35010, mForm)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub mnuDepreInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDepreInput.Click
        If objClientData.PChkPower(1704, 35010) Then
            For Each dForm As Form In Me.OwnedForms
                ' Same pattern again, keyed on "FixAssetWorkload" under function 1704.
                If dForm.Name = "FixAssetWorkload" Then
                    dForm.WindowState = FormWindowState.Normal
                    dForm.Activate()
                    Exit Sub
                End If
            Next
            Dim mForm As New AccEdit.FixAssetWorkload()
            PShowFixAssetFunc(1704, 35010, mForm)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub mnuAssetBrowser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAssetBrowser.Click
        ' Uses the same function as asset entry (30773) but operation 35060, and shows the form
        ' through PShowChildForm directly instead of PShowFixAssetFunc.
        If objClientData.PChkPower(30773, 35060) Then
            For Each dForm As Form In Me.OwnedForms
                If dForm.Name = "AssetBrowser" Then
                    dForm.WindowState = FormWindowState.Normal
                    dForm.Activate()
                    Exit Sub
                End If
            Next
            Dim mForm As New AccEdit.AssetBrowser()
            mForm.iFunctionID = 30773
            mForm.iOperationID = 35060
            PShowChildForm(mForm, 30773)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' Handles mnuUsedDepre although the method name says AssetDepreciation; renaming the menu item
    ''' must keep this Handles clause in step.
    ''' </summary>
    Private Sub mnuAssetDepreciation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUsedDepre.Click
        If objClientData.PChkPower(1705, 35010) Then
            For Each dForm As Form In Me.OwnedForms
                If dForm.Name = "AssetDepreciation" Then
                    dForm.WindowState = FormWindowState.Normal
                    dForm.Activate()
                    Exit Sub
                End If
            Next
            ' The codes stamped on the form repeat the permission check's 1705 and 35010.
            Dim mForm As New AccEdit.AssetDepreciation()
            mForm.iFunctionID = 1705
            mForm.iOperationID = 35010
            PShowChildForm(mForm, 1705)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub mnuInnerClientAcc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInnerClientAcc.Click
        PUseReportOutputForm(61775)
    End Sub

    Private Sub mnuInnerClientClientAcc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInnerClientClientAcc.Click
        PUseReportOutputForm(61776)
    End Sub

    Private Sub mnuInnerSupClientAcc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInnerSupClientAcc.Click
        PUseReportOutputForm(61777)
    End Sub

    Private Sub mnuInnerSupClientSupClientAcc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInnerSupClientSupClientAcc.Click
        PUseReportOutputForm(61778)
    End Sub

    ''' <summary>
    ''' Runs on the worker thread: reads "ErrorLog.txt" through objClientData.PReadStreamFile and
    ''' decodes the bytes as UTF-8 into sErrLog. On any exception sErrLog keeps the value cleared by
    ''' MenuItem5_Click, and a message box says communication was interrupted or no server error
    ''' information was found.
    ''' </summary>
    Private Sub PGetErrLog(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            sErrLog = System.Text.Encoding.UTF8.GetString(objClientData.PReadStreamFile("ErrorLog.txt"))
        Catch ex As Exception
            MsgBox("通讯中断或未发现服务器错误信息", MsgBoxStyle.Information, "提示")
        End Try
    End Sub

    ''' <summary>
    ''' Completion step: takes the worker from sender, shows the log in a 640 by 480 MsgForm owned
    ''' by this window when text was read, then detaches both handlers so the worker keeps no
    ''' references to this form; the Using block disposes the worker on exit.
    ''' </summary>
    Private Sub PGetLogDone(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Using bgWorker As System.ComponentModel.BackgroundWorker = DirectCast(sender, System.ComponentModel.BackgroundWorker)
            ' An empty result, whether from a failed read or an empty file, opens no window.
            If sErrLog <> "" Then
                Dim mForm As New SystemShare.MsgForm
                mForm.Size = New System.Drawing.Size(640, 480)
                mForm.Text = "服务器错误信息记录"
                mForm.Show("", sErrLog, Me)
            End If

            RemoveHandler bgWorker.DoWork, AddressOf Me.PGetErrLog
            RemoveHandler bgWorker.RunWorkerCompleted, AddressOf Me.PGetLogDone
        End Using
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Fetches the server error log without freezing the window: wires PGetErrLog and PGetLogDone
    ''' to a new BackgroundWorker, shows a StatusForm, starts the worker, waits in a DoEvents loop
    ''' until IsBusy turns False, then closes the status form.
    ''' </summary>
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        Using bgWorker As System.ComponentModel.BackgroundWorker = New ComponentModel.BackgroundWorker
            Using mForm As New StatusForm
                AddHandler bgWorker.DoWork, AddressOf Me.PGetErrLog
                AddHandler bgWorker.RunWorkerCompleted, AddressOf Me.PGetLogDone
                ' Cleared before each run so a log from an earlier click is not shown again if
                ' this read fails.
                sErrLog = ""

                mForm.Show("正在获取服务器错误信息。。。", Nothing)
                bgWorker.RunWorkerAsync()
                '主动阻塞
                While bgWorker.IsBusy
                    ' Pumping messages keeps the status form painted and lets the worker's
                    ' completion, posted to the UI thread, be delivered inside this loop; only
                    ' then does IsBusy become False. Other menu clicks are processed during the
                    ' wait as well.
                    Application.DoEvents()
                End While
                mForm.Close()
            End Using
        End Using
        GC.Collect()
    End Sub

    ''' <summary>
    ''' MouseDown and MouseUp bracket a user click on the tab strip, so SelectedPageChanged can tell
    ''' a click from a page change made in code.
    ''' </summary>
    Private Sub xtmmMDIForm_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xtmmMDIForm.MouseDown
        Me.bClick = True
    End Sub

    Private Sub xtmmMDIForm_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xtmmMDIForm.MouseUp
        Me.bClick = False
    End Sub

    ''' <summary>
    ''' Only a change made while the mouse is down updates iTabFormIndex; any other change is
    ''' reverted by reselecting the stored index. Example: with iTabFormIndex = 1, code selecting
    ''' page 3 is snapped back to page 1, while a click on page 2 stores 2 and reselects page 2.
    ''' iTabFormIndex must be a valid page index or Pages(iTabFormIndex) fails.
    ''' </summary>
    Private Sub xtmmMDIForm_SelectedPageChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xtmmMDIForm.SelectedPageChanged
        If Me.bClick Then
            iTabFormIndex = Me.xtmmMDIForm.Pages.IndexOf(Me.xtmmMDIForm.SelectedPage)
        End If
        Me.xtmmMDIForm.SelectedPage = Me.xtmmMDIForm.Pages(iTabFormIndex)
    End Sub

    Private Sub mnuAssetChangeBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAssetChangeBrowse.Click
        ' Shares function 1702 with the transfer bill but checks operation 35060 and looks up
        ' "AssetChangeBrowse", so the browser and the transfer bill can be open together.
        If objClientData.PChkPower(1702, 35060) Then
            For Each dForm As Form In Me.OwnedForms
                If dForm.Name = "AssetChangeBrowse" Then
                    dForm.WindowState = FormWindowState.Normal
                    dForm.Activate()
                    Exit Sub
                End If
            Next
            Dim mForm As New AccEdit.AssetChangeBrowse()
            PShowFixAssetFunc(1702, 35060, mForm)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub mnuAssetReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAssetReport.Click
        PUseReportOutputForm(61846)
    End Sub

    Private Sub mnuAssetAccReportDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAssetAccReportDetail.Click
        PUseReportOutputForm(61847)
    End Sub

    ''' <summary>
    ''' Check and browse both go through PShowAccBillBrowseFrom for function 1720, differing only in
    ''' operation code (35040 versus 35060); MumoffAdd uses PShowAccBillForm with 35010 instead.
    ''' </summary>
    Private Sub MumoffsetChk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MumoffsetChk.Click
        PShowAccBillBrowseFrom(1720, 35040)
    End Sub

    Private Sub MumoffsetBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MumoffsetBrowse.Click
        PShowAccBillBrowseFrom(1720, 35060)
    End Sub

    Private Sub mnuGroupReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGroupReport.Click
        ' A new AccReportForm is built on every click without searching open forms, set to report
        ' type 2 and shown with function code 0.
        Dim mForm As New QueryClient.AccReportForm
        If mForm IsNot Nothing Then
            mForm.Activate()
        End If
        mForm.iReportType = 2
        PShowChildForm(mForm, 0)
    End Sub

    Private Sub MumoffAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MumoffAdd.Click
        PShowAccBillForm(1720, 35010)
    End Sub

    Private Sub mnuIOIOAcc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuIOIOAcc.Click
        PUseReportOutputForm(61781)
    End Sub

    Private Sub mnuIOAcc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuIOAcc.Click
        PUseReportOutputForm(61780)
    End Sub

    Private Sub mnuCheckIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCheckIn.Click
        ' Three gates in order: PShowHider must return False, then permission for 20047/35010,
        ' then UISupportForm.GetInstance.
        If PShowHider(20047) = False Then
            If objClientData.PChkPower(20047, 35010) Then
                If ClientShare.UISupportForm.GetInstance(20047) Then
                    Dim dForm As New AccEdit.TCheckBillFrom
                    dForm.iFunctionID = 20047
                    dForm.Name = 20047
                    PShowChildForm(dForm, 20047)
                End If
            Else
                objmsg.PMsgIDFromXml(60091)
            End If
        End If

        ' PMax runs on every click, including when permission is denied or PShowHider returned
        ' True.
        PMax(20047)

    End Sub

    Private Sub mnuCountType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCountType.Click
        POpenBasicForm(30650)
    End Sub

    Private Sub mnuBankCount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBankCount.Click
        ' The bank and cashier items pass only a function code to PEventInterface, with Nothing as
        ' the second argument.
        PEventInterface(30710, Nothing)
    End Sub

    Private Sub mnuMoneyDaylist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMoneyDaylist.Click
        PEventInterface(11787, Nothing)
    End Sub

    Private Sub mnuBankBill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBankBill.Click
        PEventInterface(11789, Nothing)
    End Sub

    Private Sub mnuBankSettleAmt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBankSettleAmt.Click
        PEventInterface(11792, Nothing)
    End Sub

    Private Sub mnuBankcomparison_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBankcomparison.Click
        PEventInterface(11790, Nothing)
    End Sub

    Private Sub mnuBankBanlce_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBankBanlce.Click
        PEventInterface(11786, Nothing)
    End Sub

    Private Sub mnuBankBalanceAcc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBankBalanceAcc.Click
        PEventInterface(11791, Nothing)
    End Sub

    Private Sub mnuCasherAcc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCasherAcc.Click
        PEventInterface(11794, Nothing)
    End Sub

End Class
