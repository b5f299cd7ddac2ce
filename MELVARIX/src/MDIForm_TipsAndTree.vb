' Runs the floating audit-tips window, the server error-log fetch, the function-tree behaviour and
' the choice of startup form. The tips window is driven by two timers: POnAffect fades it in until
' bIsTipsOn is set, and a close request starts POffAffect, which fades it out and closes it.
' PDisposeTips then disposes the window and timers and sets the fields to Nothing, which the null
' check in OnMove relies on. The error log is read on a BackgroundWorker into sErrLog, and
' PGetLogDone shows it.
Imports System.Reflection
Imports ClientShare
Imports SystemShare
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraBars
Imports System.Text
Imports QueryClient

Partial Public Class MDIForm3
    Inherits ImeForm


    '窗体移动时调整“审核提示”窗体的位置
    Protected Overrides Sub OnMove(ByVal e As System.EventArgs)
        MyBase.OnMove(e)

        If oAuditingTips Is Nothing = False Then
            ' Pins the tips to the form's lower-right corner: a form at (100,100) sized 800x600
            ' with a 200x150 tip puts the tip at (100+800-200-3, 100+600-150-26) = (697,524).
            oAuditingTips.Location = New Point(Me.Left + Me.Width - oAuditingTips.Width - 3, Me.Top + Me.Height - oAuditingTips.Height - 26)
        End If
    End Sub
    '查看所有消息
    Private Sub POpenMsg(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.InvokeRequired = True Then
            ' BeginInvoke queues PMsgInfrom on the UI thread and returns without waiting; on the
            ' UI thread it is called directly.
            Me.BeginInvoke(New POpenMsgDelegate(AddressOf PMsgInfrom))
        Else
            PMsgInfrom()
        End If
    End Sub
    ''' <summary>
    ''' “审核提示” 抖动效果
    ''' </summary>
    Private Sub PMsgAffect()
        ' The four moves in each pass add up to zero in both x and y, and the saved location is
        ' restored at the end anyway; the Sleep calls block the calling thread for 5×3×20 = 300 ms
        ' in total.
        Dim oLocation As Point = oAuditingTips.Location
        For i As Integer = 1 To 5
            oAuditingTips.Location = New Point(oAuditingTips.Left + 5, oAuditingTips.Top + 5)
            System.Threading.Thread.Sleep(20)
            oAuditingTips.Location = New Point(oAuditingTips.Left - 5, oAuditingTips.Top + 5)
            System.Threading.Thread.Sleep(20)
            oAuditingTips.Location = New Point(oAuditingTips.Left + 5, oAuditingTips.Top - 5)
            System.Threading.Thread.Sleep(20)
            oAuditingTips.Location = New Point(oAuditingTips.Left - 5, oAuditingTips.Top - 5)
        Next
        oAuditingTips.Location = oLocation
    End Sub
    ''' <summary>
    ''' “审核提示” 淡入效果
    ''' </summary>
    Private Sub POnAffect(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Each tick adds 0.1 opacity, moves left and up by 20 and grows by 20, so the bottom-right
        ' corner stays fixed; the timer stops only when Opacity reads exactly 1.
        If oAuditingTips.Opacity = 1 Then
            bIsTipsOn = True
            tOnAffect.Enabled = False
            tOnAffect.Stop()
        Else
            oAuditingTips.Opacity = oAuditingTips.Opacity + 0.1
            oAuditingTips.Location = New Point(oAuditingTips.Left - 20, oAuditingTips.Top - 20)
            oAuditingTips.Size = New Size(oAuditingTips.Width + 20, oAuditingTips.Height + 20)
        End If
    End Sub
    ''' <summary>
    ''' “审核提示” 淡出效果
    ''' </summary>
    Private Sub POffAffect(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Mirror of the fade-in, shrinking toward the fixed bottom-right corner; at zero it clears
        ' bIsTipsOn before Close, so the FormClosing handler no longer cancels the close.
        If oAuditingTips.Opacity = 0 Then
            bIsTipsOn = False
            tOffAffect.Enabled = False
            tOffAffect.Stop()
            oAuditingTips.Close()
        Else
            oAuditingTips.Opacity = oAuditingTips.Opacity - 0.1
            oAuditingTips.Location = New Point(oAuditingTips.Left + 20, oAuditingTips.Top + 20)
            oAuditingTips.Size = New Size(oAuditingTips.Width - 20, oAuditingTips.Height - 20)
        End If
    End Sub
    ''' <summary>
    ''' 设置tips的关闭动画
    ''' </summary>
    Private Sub PCloseTips(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' The first close request arrives while bIsTipsOn is True, so it is cancelled and only
        ' starts the fade-out; the real close comes from POffAffect once opacity reaches zero.
        tOffAffect.Enabled = True
        tOffAffect.Start()
        If bIsTipsOn = True Then e.Cancel = True
    End Sub
    ''' <summary>
    ''' 释放提示窗体
    ''' </summary>
    Private Sub PDisposeTips(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        ' Runs after the close has completed; setting the fields to Nothing makes OnMove skip
        ' repositioning.
        oAuditingTips.Dispose()
        tOnAffect.Dispose()
        tOffAffect.Dispose()
        oAuditingTips = Nothing
        tOnAffect = Nothing
        tOffAffect = Nothing
    End Sub

    Private Sub bbtnGainErrlog_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnGainErrlog.ItemClick
        ' The handler stays in a DoEvents loop until the worker finishes, so the status form keeps
        ' painting while the read runs; both Using blocks dispose the worker and form afterwards.
        Using oWork As New System.ComponentModel.BackgroundWorker
            Using oForm As New StatusForm
                AddHandler oWork.DoWork, AddressOf PGetErrLog
                AddHandler oWork.RunWorkerCompleted, AddressOf PGetLogDone
                ' Cleared first so that a failed or empty read leaves nothing for PGetLogDone to
                ' show.
                sErrLog = ""
                oForm.Show("正在获取服务器错误信息。。。", Nothing)
                oWork.RunWorkerAsync()
                While oWork.IsBusy = True
                    Application.DoEvents()
                End While
                oForm.Close()
            End Using
        End Using
        GC.Collect()
    End Sub
    Private Sub PGetErrLog(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        Try
            ' Runs on the worker thread; the file's bytes are decoded as UTF-8, and any exception
            ' leaves sErrLog empty.
            sErrLog = System.Text.Encoding.UTF8.GetString(objClientData.PReadStreamFile("ErrorLog.txt"))
        Catch ex As Exception
            MsgBox("通讯中断或未发现服务器错误信息", MsgBoxStyle.Information, "提示")
        End Try
    End Sub
    Private Sub PGetLogDone(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)

        Using oWork As System.ComponentModel.BackgroundWorker = sender
            ' An empty string, from a failure or an empty file, means no window is opened.
            If sErrLog <> "" Then

                Dim oMsg As New MsgForm
                oMsg.Size = New Size(640, 480)
                oMsg.Text = "服务器错误信息记录"
                oMsg.Show("", sErrLog, Me)
            End If
            ' Detaches both handlers, so the worker no longer holds references to this form's
            ' methods.
            RemoveHandler CType(sender, System.ComponentModel.BackgroundWorker).DoWork, AddressOf PGetErrLog
            RemoveHandler CType(sender, System.ComponentModel.BackgroundWorker).RunWorkerCompleted, AddressOf PGetLogDone
        End Using
    End Sub
    Private Sub bbtnProblem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnProblem.ItemClick
        Process.Start("http://www.support.example/Services.aspx?ID=1303")
    End Sub
    ''' <summary>
    ''' Rewrites JClassName in place by keeping its last four characters and replacing the start
    ''' with a full category name chosen by the first two characters, so a name starting with 采购
    ''' becomes 采购业务 followed by those four characters; rows matching no prefix and not containing
    ''' VMI供应商 stay unchanged.
    ''' </summary>
    Private Sub PAddedFirstItem(ByVal oFirstItemRow() As DataRow)
        Dim sName As String = ""
        Dim ssName As String = ""

        For Each oRow As DataRow In oFirstItemRow

            sName = Strings.Right(oRow("JClassName").ToString(), 4)
            ssName = Strings.Left(oRow("JClassName").ToString(), 2)

            Select Case ssName
                Case "采购"
                    oRow("JClassName") = "采购业务" & sName
                Case "销售"
                    oRow("JClassName") = "销售业务" & sName
                Case "库存"
                    oRow("JClassName") = "库存管理" & sName
                Case "代销"
                    oRow("JClassName") = "代销业务" & sName
                Case "结算"
                    oRow("JClassName") = "结算中心" & sName
                Case "合同"
                    oRow("JClassName") = "合同管理" & sName
                Case "资料"
                    oRow("JClassName") = "资料设置" & sName
                Case "系统"
                    oRow("JClassName") = "系统管理" & sName
                Case Else
                    If oRow("JClassName").ToString.Contains("VMI供应商") = True Then
                        oRow("JClassName") = "VMI供应商" & sName
                    End If
            End Select
        Next

    End Sub
    ''' <summary>
    ''' 弹出容量自动调整窗体
    ''' </summary>
    Private Sub PRlEect(ByVal iFunID As Integer)
        ' Without query permission for this function, message 60091 is shown; with it, the form is
        ' only built when GetInstance returns True, and it is named after the function ID.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim oReleaseCapacity As New BasicEdit.RlElectWeight
                oReleaseCapacity.Name = CStr(iFunID)
                oReleaseCapacity.iFunctionID = iFunID
                oReleaseCapacity.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(oReleaseCapacity, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub
    ''' <summary>
    ''' 弹出设置会员等级窗体
    ''' </summary>
    Private Sub PSetMemberAuto(ByVal iFunID As Integer)
        ' Same permission and GetInstance gate as PRlEect, but it opens the member-level form.
        If objClientData.PChkPower(iFunID, CommonMethod.EnumOprNo.iQuery) = True Then
            If UISupportForm.GetInstance(iFunID) = True Then
                Dim oSetLevel As New BasicEdit.SetMemberLevel
                oSetLevel.Name = CStr(iFunID)
                oSetLevel.iFunctionID = iFunID
                oSetLevel.iOperationID = CommonMethod.EnumOprNo.iQuery
                PShowChildForm(oSetLevel, iFunID)
            End If
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    ''' <summary>
    ''' iOpened holds the index of the currently expanded node at one tree level, with -1 meaning
    ''' none; the previous node is collapsed before the new index is recorded, so only one node per
    ''' level stays open.
    ''' </summary>
    Private Sub POperaNode(ByRef iOpened As Integer, ByVal iIndex As Integer, ByVal oParent As Object)
        Select Case iOpened
            Case -1
                iOpened = iIndex
            Case Else
                oParent.Nodes(iOpened).Collapse(False)
                iOpened = iIndex
        End Select
    End Sub
    Private Sub trvSystemFun_BefortExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvSystemFun.BeforeExpand
        ' For a root node, the previously open root is collapsed and the child tracker is reset to
        ' -1; for a child node, tracking happens within its parent and the parent's index becomes
        ' the open root.
        If e.Node.Parent Is Nothing Then
            POperaNode(iOpenedPNode, e.Node.Index, trvSystemFun)
            iOpenedCNode = -1
        Else
            POperaNode(iOpenedCNode, e.Node.Index, e.Node.Parent)
            iOpenedPNode = e.Node.Parent.Index
        End If
    End Sub
    ''' <summary>
    ''' 清除所有会员卡赠送积分
    ''' </summary>
    Private Sub PClearCardfrm()
        ' Shown modally, so the caller waits until it is closed.
        Dim oClearCardfrm As New ClearCardIntegral
        oClearCardfrm.ShowDialog()
    End Sub
    Private Delegate Sub POpenMsgDelegate()
End Class

Module SubMain
    <STAThread()>
    Public Sub Main()
        Application.EnableVisualStyles()

        Try
            ' Reads exactly four lines; a file with fewer lines leaves the rest as Nothing.
            Dim w As IO.StreamReader = New IO.StreamReader(Application.StartupPath & "\AStationPara.dat")

            Dim Apara(3) As String
            Dim i As Integer
            For i = 0 To Apara.Length - 1
                Apara(i) = w.ReadLine()
            Next
            w.Close()
            w = Nothing

            Dim connStr As String = Apara(0)
            ' The last character of the first line picks the form: "2" gives MDIForm5, "6" gives
            ' MDIForm4, and anything else falls through to the fourth-line test.
            Dim lsxh As String = Mid(connStr, Len(connStr))

            If lsxh = "2" Then
                Application.Run(New MDIForm5)
            ElseIf lsxh = "6" Then
                Application.Run(New MDIForm4)
            Else
                ' In VB a Nothing string compares equal to "", so a missing fourth line also
                ' starts MDIForm3.
                If Apara(3) = "" Then
                    Application.Run(New MDIForm3)
                Else
                    Application.Run(New MDIForm)
                End If
            End If

        Catch oe As Exception
            ' Any failure, such as a missing file, is shown as a message box, and Main then
            ' returns, ending the program.
            MessageBox.Show(oe.ToString)
        End Try

    End Sub

End Module
