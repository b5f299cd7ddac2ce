''' <summary>
''' 信息交流面板（pnl0Basic 由主窗体放入停靠区）：显示收到的信息，选择收信人（10000 为全部用户，900 为群发），发送信息到 TInformText。
''' 整个程序只有一个实例（getMyInstance）。
''' </summary>
Public Class MsgExchangeForm
    Inherits Form

    Private Shared oInstance As MsgExchangeForm
    Public WithEvents pnl0Basic As New Panel
    Public WithEvents rtxDisplay As New RichTextBox
    Public WithEvents rtxInput As New RichTextBox
    Public WithEvents btnPSend As New Button
    Public WithEvents cmbJUserID As New ComboBox
    ' 收到的信息文字，由主窗体轮询后写入
    Public sText As String
    Private oUserDS As DataSet
    Private oUpInfoDS As DataSet
    Private iUserID As Integer
    Private sUserID() As String
    Private objSystemLogic As New SystemLogic

    Public Shared Function getMyInstance() As MsgExchangeForm
        If oInstance Is Nothing OrElse oInstance.IsDisposed Then oInstance = New MsgExchangeForm
        Return oInstance
    End Function

    Private Sub New()
        MyBase.New()
        Dim pnlBottom As New Panel With {.Dock = DockStyle.Bottom, .Height = 28}
        rtxDisplay.Dock = DockStyle.Fill
        rtxDisplay.ReadOnly = True
        rtxInput.Dock = DockStyle.Bottom
        rtxInput.Height = 60
        cmbJUserID.Dock = DockStyle.Fill
        btnPSend.Text = "发送"
        btnPSend.Dock = DockStyle.Right
        btnPSend.Width = 60
        pnlBottom.Controls.AddRange(New Control() {cmbJUserID, btnPSend})
        pnl0Basic.Dock = DockStyle.Fill
        pnl0Basic.Controls.AddRange(New Control() {rtxDisplay, rtxInput, pnlBottom})
        Controls.Add(pnl0Basic)
        Text = "信息交流"
    End Sub

    ''' <summary>清空显示，读取在用用户作为收信人列表。</summary>
    Public Sub PLoad()
        rtxDisplay.Clear()
        If ClientPara.oAllInUseUserDS Is Nothing Then ClientPara.oAllInUseUserDS = UISupportForm.objClientData.PSelect("TUser", " Where JNoUse =0")
        oUpInfoDS = objSystemLogic.PBiuldInformTextDS
        oUserDS = ClientPara.oAllInUseUserDS.Clone
        oUserDS.Merge(ClientPara.oAllInUseUserDS.Tables(0).Select("JID <> " & ClientPara.iUserID))
        cmbJUserID.DataSource = oUserDS.Tables(0)
        cmbJUserID.DisplayMember = "JUserName"
        cmbJUserID.ValueMember = "JID"
    End Sub

    ''' <summary>把收到的信息 sText 加到显示区。</summary>
    Public Sub PDisplayRecMsg(ByVal bChangeUser As Boolean)
        If bChangeUser Then rtxDisplay.Clear()
        rtxDisplay.AppendText(sText)
        rtxInput.Focus()
    End Sub

    ''' <summary>主窗体转来的快捷键：Ctrl+S 发送。</summary>
    Public Sub PMyInvokeMethod(ByVal iKey As Integer)
        If iKey = CInt(Keys.S) AndAlso btnPSend.Enabled Then PUpMsgTxt()
    End Sub

    Private Sub btnPSend_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPSend.Click
        PUpMsgTxt()
    End Sub

    ''' <summary>选中 900（群发）时由群发窗体选收信人，未选时回到第一个用户。</summary>
    Private Sub cmbJUserID_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles cmbJUserID.SelectionChangeCommitted
        sUserID = Nothing
        iUserID = CInt(cmbJUserID.SelectedValue)
        If iUserID = 900 Then
            Dim oFrmGroupSend As New frmGroupSend
            oFrmGroupSend.ShowDialog()
            sUserID = oFrmGroupSend.UserID
            If sUserID Is Nothing Then
                cmbJUserID.SelectedIndex = 0
                iUserID = CInt(cmbJUserID.SelectedValue)
            End If
        End If
    End Sub

    ''' <summary>10000 发给除 10000、900 外的全部用户，900 发给群发所选用户，其余发给所选用户。</summary>
    Private Sub PUpMsgTxt()
        If Trim(rtxInput.Text) = "" OrElse oUpInfoDS Is Nothing Then Return
        If iUserID = 0 AndAlso cmbJUserID.SelectedValue IsNot Nothing Then iUserID = CInt(cmbJUserID.SelectedValue)
        oUpInfoDS.Clear()
        Dim oTargets As New List(Of String)
        If iUserID = 10000 Then
            For Each oRow As DataRow In oUserDS.Tables(0).Rows
                If CInt(oRow("JID")) <> 10000 AndAlso CInt(oRow("JID")) <> 900 Then oTargets.Add(oRow("JID").ToString)
            Next
        ElseIf iUserID = 900 Then
            If sUserID IsNot Nothing Then oTargets.AddRange(sUserID)
        Else
            oTargets.Add(iUserID.ToString)
        End If
        For Each sTarget As String In oTargets
            Dim drNew As DataRow = objSystemLogic.PInsertRows(oUpInfoDS)
            objSystemLogic.PClearRows(drNew, 0)
            drNew("JUserID") = sTarget
            drNew("JSenderID") = ClientPara.iUserID
            drNew("JText") = rtxInput.Text
            drNew("JSenderDate") = Format(Now(), "yyyy-MM-dd HH:mm:ss")
        Next
        If UISupportForm.objClientData.PUpdateNotChk(oUpInfoDS, 0) Then
            rtxDisplay.AppendText(vbCrLf + ClientPara.sUserName + " " + CStr(DateAndTime.Now) + vbCrLf + rtxInput.Text + vbCrLf)
            rtxInput.Text = ""
            rtxInput.Focus()
        End If
    End Sub

End Class
