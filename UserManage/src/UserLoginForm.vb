' A login window whose layout and rules depend on the shared edition value iFunctionID. Load
' shapes the window and arranges controls for that edition. PPreShow connects to the server first
' and copies the shared data objects into UIUser. btnPSure_Click checks the input, logs in through
' LoginSoftWare, checks the business month, saves the user name and closes. Callers read bPass
' after the form closes, and iStartStep is set when cancelling or when the date check fails. In
' mode 80009 an idle counter driven by TimerScreen can bring up a full-screen lock form.
Imports ClientDataManage.ClientPara
Imports ClientDataManage.BasicClientData
Imports SystemShare.SystemPara
Imports System.Runtime.InteropServices

Public Class UserLoginForm
    Inherits UIUser

    ''' <summary>
    ''' Win32 SetWindowLong. The constructor calls it with index -16 (GWL_STYLE) and &amp;H80000 +
    ''' &amp;H20000 (WS_SYSMENU plus WS_MINIMIZEBOX). This replaces the whole window style with just
    ''' those two bits. Reading Me.Handle in that call forces the handle to be created inside the
    ''' constructor.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SetWindowLong", CharSet:=CharSet.Auto)> _
    Private Shared Function SetWindowLong(ByVal hWnd As HandleRef, ByVal nIndex As Integer, ByVal newLong As Integer) As IntPtr
    End Function

    Private oUISupportForm As ClientShare.UISupportForm
    Private oGetUnitIDForm As SystemShare.GetUnitIDForm
    Private oAboutSoftWareForm As SystemShare.AboutSoftWare
    Private oStatusForm As SystemShare.StatusForm
    Private pCurrent As System.Drawing.Point
    Private bIsClick As Boolean = False
    Private sAccName, sRecPw, sUserName, sDeptName As String
    Private oUserDS, oDeptDS, oCParaDS As DataSet
    Private bUserID, bUserPW, bAmtPower, bDate As Boolean
    ''' <summary>
    ''' Set to True by PPreShow when the connection succeeds, and again by btnPSure_Click after a
    ''' valid login. In mode 80009, Closing refuses to close the form while this is False.
    ''' </summary>
    Public bPass As Boolean = False
    Private sAccText As String
    Private bSucceedConToSer As Boolean
    Private Shared sUnitID As String
    Private oLoginSoftWare As New LoginSoftWare
    ''' <summary>
    ''' Start time of the wait of up to 5 seconds for the POS connection probe in btnPSure_Click.
    ''' </summary>
    Private tLoginTime As DateTime
    ''' <summary>
    ''' Counts TimerScreen ticks. The lock screen appears at 5, and any mouse move over the form
    ''' resets it to 0.
    ''' </summary>
    Public iLeaveTime As Integer  '未进行操作的时间
    Private oLockForm As LockScreenForm
    ''' <summary>
    ''' Makes oLockForm.Show run at most once for this form instance, even if the timer is restarted
    ''' later.
    ''' </summary>
    Private iLockShow As Integer '判断锁屏程序的次数，只出现一次

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim Win As IntPtr = SetWindowLong(New HandleRef(Me, Me.Handle), _
-16, &H80000 + &H20000)

    End Sub

    ''' <summary>
    ''' In every mode except 80001, the background bitmap is stretched over the whole client area.
    ''' In mode 80001 a diagonal gradient is drawn instead.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)

        If Not Me.DesignMode Then
            If iFunctionID <> 80001 Then
                Using oBack As System.Drawing.Bitmap = Global.UserManage.My.Resources.logback
                    e.Graphics.DrawImage(oBack, Me.ClientRectangle)
                End Using
            Else
                ''客户端不显示图片背景
                Dim oRectA As New System.Drawing.Rectangle(0, 0, 0, 0)
                ' LinearGradientBrush throws on a zero-size rectangle, so a minimized or empty
                ' client area is skipped.
                If Me.ClientRectangle <> oRectA And Me.ClientSize.Width > 0 And Me.ClientSize.Height > 0 Then

                    Me.pnlUIUser.BackColor = Color.Transparent
                    Using oBrush As New Drawing2D.LinearGradientBrush(Me.ClientRectangle, System.Drawing.Color.FromArgb(252, 252, 254), SystemColors.Control, 45.0F)
                        e.Graphics.FillRectangle(oBrush, Me.ClientRectangle)
                    End Using

                End If

            End If
        End If

    End Sub

    ''第一次加载用户登录窗口
    Private Sub UserLoginForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Me.TimerScreen.Enabled = False

        Select Case iFunctionID
            Case 80001 '客户端不显示
            Case Else
                ' Builds a window region with curved top corners. The left curve runs from (0,5)
                ' to (5,0) and the right one from (W-5,0) to (W,8). The figure joins the segments
                ' with straight lines: the top edge, the right edge down to (W,H), the bottom
                ' edge, then the left edge back to (0,5) on CloseFigure. The region uses the size
                ' at load time, so a later resize does not reshape it.
                Using oGP As New System.Drawing.Drawing2D.GraphicsPath
                    Dim iFormWidth As Integer = Me.Width
                    Dim iFormHeight As Integer = Me.Height
                    Dim pt1 As New Point(0, 5)
                    Dim pt2 As New Point(0, 3)
                    Dim pt3 As New Point(3, 0)
                    Dim pt4 As New Point(5, 0)
                    Dim pt5 As New Point(iFormWidth - 5, 0)
                    Dim pt6 As New Point(iFormWidth - 3, 0)
                    Dim pt7 As New Point(iFormWidth, 4)
                    Dim pt8 As New Point(iFormWidth, 8)
                    Dim pt9 As New Point(iFormWidth, iFormHeight)
                    Dim pt10 As New Point(0, iFormHeight)

                    oGP.AddBezier(pt1, pt2, pt3, pt4)
                    oGP.AddBezier(pt5, pt6, pt7, pt8)
                    oGP.AddLine(pt9, pt10)
                    oGP.CloseFigure()
                    Me.Region = New Region(oGP)
                End Using

        End Select

        ' Per-mode setup. In mode 80009 the user ID is fixed to sUserCode and can't be edited.
        ' This is also the only place oLockForm is created, and TimerScreen_Tick relies on it.
        Select Case iFunctionID
            Case 0 '企业版
                PGetVersion()
                PCmbAddItem()
                PGetLastLoginName()
                PBtnPositionBySingle()
            Case 80008 '酒店版客户端简单版
                PGetVersion()
                PBtnPositionBySingle()
            Case 80013 '酒店企业版
                PGetVersion()
                PCmbAddItem()
                PGetLastLoginName()
                PBtnPositionBySingle()
            Case 80001 ''第二客户端
                PSecondClientLogin()
            Case 80009
                txtJUserID.Text = sUserCode
                txtJUserID.Enabled = False
                PSetStageLogin() '设置自动临时登录
                TimerScreen.Enabled = False
                TimerScreen.Stop()
                oLockForm = New LockScreenForm '达到五分钟之后就，自动锁屏

        End Select

        ' Puts the caret in the first input the user can see.
        If Me.txtJAccountSetID.Visible Then
            Me.txtJAccountSetID.Select()
        Else
            Me.txtJUserID.Select()
        End If

    End Sub

    ''从文件中取上一次的登录名
    Private Sub PGetLastLoginName()
        ''客户端登录时输入
        Dim sAppPath As String = Application.StartupPath & "\LoginName.txt" ''上一次登录账户名路径
        ''存在文件，取文件中最后一个登录账号名
        If System.IO.File.Exists(sAppPath) Then
            ' Reads only the first line, using the system ANSI code page. An empty or blank line
            ' gives "Admin". If the file is missing, the user ID text is left unchanged.
            Dim fs As System.IO.StreamReader = New System.IO.StreamReader(sAppPath, System.Text.Encoding.Default)
            Dim sTemp As String
            sTemp = fs.ReadLine
            If sTemp Is Nothing OrElse sTemp.Trim = "" Then
                txtJUserID.Text = "Admin"
            Else
                txtJUserID.Text = sTemp
            End If


            fs.Close()
        End If

    End Sub

    ''保存当前登录的账户名
    Public Sub PWriteLoginName(ByVal sEX As String)


        Try

            ' Only modes 0 and 80013 save the name. The file is overwritten with exactly sEX, with
            ' no newline. Any I/O error is swallowed so that a failed save never stops the login.
            Select Case iFunctionID
                Case 0, 80013

                    Dim sAppPath As String = Application.StartupPath & "\LoginName.txt" ''上一次登录账户名路径
                    Dim sWriter As System.IO.StreamWriter

                    If System.IO.File.Exists(sAppPath) = False Then
                        System.IO.File.Create(sAppPath).Close()
                    End If
                    sWriter = New System.IO.StreamWriter(sAppPath)
                    sWriter.Write(sEX)
                    sWriter.Close()

                Case Else

            End Select

        Catch ex As Exception

        End Try
    End Sub

    Private sVersion As String
    Private Sub PGetVersion()

        Try
            ' sVersion is the fourth line of AStationPara.dat. A missing or short file leaves it
            ' Nothing, because the exception is swallowed.
            Dim fs As System.IO.StreamReader = New System.IO.StreamReader(System.Windows.Forms.Application.StartupPath & "\AStationPara.dat")
            fs.ReadLine()
            fs.ReadLine()
            fs.ReadLine()
            Me.sVersion = fs.ReadLine
            fs.Close()

        Catch ex As Exception

        End Try
    End Sub


    ''取账套号，未使用
    Private Sub PCmbAddItem()
        Dim iCount As Integer
        Try
            ' Fills the combo from the JAccountSetName column of the first table. With no rows,
            ' SelectedIndex = 0 throws and is caught, which leaves the combo empty with nothing
            ' selected.
            objDataSet = objClientData.PSelectFromSrvXml("SAccUnitSet.XML", "")
            Me.cmbJAccountSetID.Items.Clear()
            Dim sAccSetName As String

            For iCount = 0 To objDataSet.Tables(0).Rows.Count - 1
                sAccSetName = objDataSet.Tables(0).Rows(iCount).Item("JAccountSetName")
                Me.cmbJAccountSetID.Items.Add(sAccSetName)
            Next
            Me.cmbJAccountSetID.SelectedIndex = 0
            Me.cmbJAccountSetID.Select()
        Catch ex As Exception

        End Try

    End Sub

    ''锁屏
    Private Sub TimerScreen_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerScreen.Tick

        ' The lock form is set up and shown on the fifth tick. The counter is then reset to 0 and
        ' the timer is stopped, so locking happens once for each time the timer is started.
        iLeaveTime += 1
        If iLeaveTime >= 5 Then
            ' Gives the lock form a reference back to this form. This form is then minimized and
            ' drops TopMost, so the maximized lock form covers the screen.
            oLockForm.oGetLonginForm = Me
            oLockForm.FormBorderStyle = FormBorderStyle.None ''为Nothing时，能显示标题栏
            ''(新加入)
            oLockForm.WindowState = FormWindowState.Maximized
            Me.WindowState = FormWindowState.Minimized
            Me.TopMost = False
            oLockForm.TopMost = True
            oLockForm.ShowInTaskbar = False
            '(新加入结束)

            oLockForm.timScreen.Start()
            oLockForm.sUserTitle = sScreenTxt


            TimerScreen.Stop()
            iLeaveTime = 0 ''计算时间归 0
            ''显示锁屏窗口
            If iLockShow < 1 Then '显示锁屏窗口
                oLockForm.Show()
                iLockShow += 1

            End If

        End If

    End Sub


    Private Sub UserLoginForm_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        ' Keeps the 80009 auto-login window above other windows whenever it loses focus.
        If iFunctionID = 80009 Then
            Me.TopMost = True
        End If
    End Sub

    ''登录之前连接数据库
    Public Sub PPreShow()

        ' A positive result means the connection succeeded. Only then are LoginSoftWare's data
        ' objects copied into UIUser's shared fields, which the later calls PReadClientAccVer,
        ' PGetLoginUserDS and the worker probe depend on.
        Dim iCount As Integer = oLoginSoftWare.PLoginConnectServer(iFunctionID)

        If iCount > 0 Then
            Select Case iFunctionID
                Case 0, 80013 ''企业版
                    UIUser.objClientData = LoginSoftWare.objClientData
                    UIUser.objPosClientData = LoginSoftWare.objPosClientData

                    ' Presets the account set number from iNetTryID. Any other value leaves the
                    ' text as it is.
                    Select Case iNetTryID
                        Case 4
                            txtJAccountSetID.Text = "1001"

                        Case 3
                            txtJAccountSetID.Text = "1002"

                        Case 6
                            txtJAccountSetID.Text = "1003"

                        Case Else

                    End Select


                    lblDate.Visible = False
                    lblDateText.Visible = False
                    txtJUserID.Text = "admin"

                Case 80008 '酒店简单版客户端
                    UIUser.objClientData = LoginSoftWare.objClientData
                    UIUser.objPosClientData = LoginSoftWare.objPosClientData
                    PSetStageLogin()
                    If iNetTryID > 0 Then

                        txtJUserID.Text = "102"
                    End If

                Case 80009 ''自动登录
            End Select
            ' Here bPass only records the connection; btnPSure_Click sets it again after a real
            ' login.
            bPass = True

        Else
            bPass = False
        End If

    End Sub

    ''点“取消”退出程序
    Private Sub btnPCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPCancel.Click
        ' In mode 80009, Closing cancels while bPass is False, so Cancel does not close the form
        ' in that mode. PDescUser is still called afterwards.
        bPass = False
        If iFunctionID = 0 Or iFunctionID = 80008 Or iFunctionID = 80013 Then
            iStartStep = 14
        End If
        Me.Close()

        If Not UIUser.objClientData Is Nothing Then
            UIUser.objClientData.PDescUser()
        End If


    End Sub

    ''单个客户端的窗体
    Private Sub PBtnPositionBySingle()

        ' Only the three listed iSpecialUserCode values go on to rearrange the buttons; every
        ' other code leaves the designer layout unchanged.
        Select Case iSpecialUserCode
            Case 1009983843, 1009996143

            Case 1009969243
            Case Else
                Exit Sub
        End Select
        ''移动到合适的位置上
        If iFunctionID = 0 Or iFunctionID = 80013 Then '企业版

            ' Puts the three buttons in one row at y = 136, spaced 94 px apart, and shows
            ' btnAccManage.
            Me.btnPSure.Location = New System.Drawing.Point(38, 136)
            Me.btnPCancel.Location = New System.Drawing.Point(132, 136)
            Me.btnAccManage.Location = New System.Drawing.Point(226, 136)
            Me.btnAccManage.Visible = True

        End If

    End Sub

    ''设置主题窗体
    Private Sub PSetStageLogin()

        Me.pnlJAccountSetID.Visible = False
        Me.lblDateText.Text = Now.ToShortDateString

        ' The offsets are relative, so every call moves these controls again. Each mode calls this
        ' at most once: 80009 from Load and 80008 from PPreShow.
        Me.pnlUser.Top -= 40
        Me.pnlUserLogin.Top -= 34
        Me.btnPSure.Top -= 8
        Me.btnPCancel.Top -= 8
    End Sub

    ''转换操作员窗体
    Private Sub PSecondClientLogin()
        Me.Text = "更换操作员" '第二客户端 转换操作员三字
        Me.pnlJAccountSetID.Visible = False
        Me.pnlUser.Location = New Point(50, 16)

        ' Uses absolute positions. pnlUserLogin is placed 64 px below pnlUser and then hidden, and
        ' the form is shrunk to 344 x 175.
        Me.pnlUserLogin.Location = New Point(pnlUser.Location.X, pnlUser.Location.Y + 64)
        Me.btnPSure.Location = New Point(93, 110)
        Me.btnPCancel.Location = New Point(189, 110)
        Me.pnlUserLogin.Visible = False
        Me.Size = New Size(344, 175)
        Me.pnlUIUser.BackgroundImage = Nothing
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
    End Sub

    ''判断系统时间是否在业务年月内
    Private Function PChkDate() As Boolean

        ' Compares year*100 + month as one integer. For example, year 10 month 12 gives 1012,
        ' which is below year 11 month 1 at 1101. The result is False only in mode 80008 when the
        ' system month is earlier than iCurYear/iCurMonth and iNetTryID is not positive. Every
        ' other case returns True, in some modes after showing a message.
        Dim iNowYear As Integer = Now.Year
        Dim iNowMonth As Integer = Now.Month
        If iNetTryID > 0 Then
            Return True ''试用期
        End If

        If iNowYear * 100 + iNowMonth = iCurYear * 100 + iCurMonth Then
            Return True
        ElseIf iNowYear * 100 + iNowMonth > iCurYear * 100 + iCurMonth Then
            If iFunctionID = 0 Or iFunctionID = 80013 Then '企业版
                objMsg.PMsgIDFromXml(60087)
            End If
            Return True
        Else
            ''系统日期小于业务年月

            If iFunctionID = 80008 Then '酒店单机
                objMsg.PMsgIDFromXml(60088)
                Return False
            End If
            Return True
        End If

    End Function

    Private Sub UserLoginForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ''若关闭窗体，没有事先登录操作员，则直接退出程序
        If iFunctionID = 80009 And bPass = False Then
            e.Cancel = True

        End If
        If iFunctionID = 0 Or iFunctionID = 80013 Or iFunctionID = 80001 Then
            UIUser.DelInstance(iFunctionID)

        End If
    End Sub

    ''取当期账套号
    Private Sub btnPSure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPSure.Click
        Dim iAccSetID As Integer

        If PJudgeInputItem() Then

            If iFunctionID = 0 Or iFunctionID = 80013 Then
                ' This implicit String-to-Integer conversion is safe only because PJudgeInputItem
                ' has already checked the text with Convert.ToInt32. Modes other than 0, 80013 and
                ' 80001 pass 0.
                iAccSetID = Trim(txtJAccountSetID.Text)
            ElseIf iFunctionID = 80001 Then ''普通客户端
                iAccSetID = 0
            End If


            If iFunctionID = 0 Or iFunctionID = 80013 Then ''增加
                ' If the account set fails PReadClientAccVer, the user gets a message and the
                ' login stops before any credentials are checked.
                If Not UIUser.objClientData.PReadClientAccVer(Trim(Me.txtJAccountSetID.Text())) Then
                    objMsg.PMsgIDFromXml(60750)
                    Me.txtJAccountSetID.Focus()

                    Exit Sub
                End If
            End If


            If iFunctionID = 80008 Then
                tLoginTime = Now

                ' Resets the shared flag and then starts the worker's "select 1" probe. The UI
                ' thread then busy-waits for up to 5 seconds until DoWork sets the flag. The
                ' result of the wait is not checked here, and the login call below runs either
                ' way.
                UIUser.objPosClientData.bIsConnect = False ''登录时的判断
                If Not Me.bwTheadWorker.IsBusy Then bwTheadWorker.RunWorkerAsync()

                While Math.Abs(DateDiff(DateInterval.Second, tLoginTime, Now)) < 5
                    ''当没有连上的时候，延时5秒后仍没连上，退出。
                    If UIUser.objPosClientData.bIsConnect Then Exit While
                End While
                bwTheadWorker.CancelAsync()
                bwTheadWorker.Dispose()

            End If

            '登录
            Dim iValue As Integer = oLoginSoftWare.PGetDataByFunctinID(iFunctionID, iAccSetID, txtJUserID.Text, txtJPassword.Text)
            ' A positive value means success. Any other value is passed to objMsg as a message ID.
            Select Case iValue
                Case Is > 0
                    bDate = PChkDate()
                    If bDate = True Then '业务年月合法 
                        bPass = True
                        PWriteLoginName(txtJUserID.Text.ToString)
                        Me.Close()
                    Else

                        ' iStartStep 102 tells the caller that the login was refused because of
                        ' the business month.
                        iStartStep = 102
                        bPass = False
                        Me.Close()
                    End If

                Case Else
                    objMsg.PMsgIDFromXml(iValue)

            End Select

        End If

        ' This runs after every click, including one that failed validation. It closes the lock
        ' form if one exists and disables the idle timer.
        If Not Me.oLockForm Is Nothing Then
            oLockForm.Close()
            TimerScreen.Enabled = False

        End If

    End Sub

    ''输入信息的检查
    Private Function PJudgeInputItem() As Boolean
        ' Stops at the first problem and shows one message. For modes 0 and 80013 it checks that
        ' the account set is present and parses as Int32, clearing the text if it doesn't, and
        ' then checks that the user ID is not empty. It returns True otherwise.
        PJudgeInputItem = True

        If iFunctionID = 0 Or iFunctionID = 80013 Then
            If txtJAccountSetID.Text = "" Then
                objMsg.PMsgIDFromXml(60081)
                Return False

            Else  ''要求账套号是数字。
                Try
                    Dim i As Integer = Convert.ToInt32(txtJAccountSetID.Text)
                Catch ex As Exception
                    objMsg.PMsgIDFromXml(60035)
                    txtJAccountSetID.Text = ""
                    txtJAccountSetID.Focus()

                    Return False
                End Try
            End If
        End If

        If txtJUserID.Text = "" Then
            objMsg.PMsgIDFromXml(60082)
            txtJUserID.Focus()

            PJudgeInputItem = False

        End If

    End Function

    ''' <summary>
    ''' Despite the name, these handlers are wired to the form's own mouse events. A drag starts
    ''' only on a left press inside the top 50 px band.
    ''' </summary>
    Private Sub pnlUIUser_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = MouseButtons.Left And e.X < Me.Width And e.X > Me.ClientRectangle.X And e.Y < 50 And e.Y > Me.ClientRectangle.Y Then
            bIsClick = True
            pCurrent = e.Location
        Else
            pCurrent = System.Drawing.Point.Empty
        End If

    End Sub

    Private Sub pnlUIUser_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Any mouse movement over the form counts as activity for the lock-screen counter.
        iLeaveTime = 0 '当鼠标停留在窗体标题时，未进行操作的时间为0
        If e.Button = MouseButtons.Left And e.X < Me.Width And e.X > Me.ClientRectangle.X And e.Y < 50 And e.Y > Me.ClientRectangle.Y Then
            If bIsClick = True And pCurrent.X > Me.ClientRectangle.X And pCurrent.X < Me.Width And pCurrent.Y > Me.ClientRectangle.Y And pCurrent.Y < 50 Then
                ' pCurrent stays fixed relative to the form, so the form moves by the cursor's
                ' offset from it. For example, a press at (100,20) followed by a move to (110,25)
                ' shifts the form 10 right and 5 down, which puts the cursor back at (100,20)
                ' relative to the form.
                Me.Left = Me.Left + (e.X - pCurrent.X)
                Me.Top = Me.Top + (e.Y - pCurrent.Y)
            End If
        End If

    End Sub
    Private Sub pnlUIUser_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        bIsClick = False
        pCurrent = System.Drawing.Point.Empty

    End Sub

    Private Sub txtJUserID_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtJUserID.Leave


        Dim sr As System.IO.StreamReader '保留文件句柄

        If iFunctionID = 80008 Then
            ' Only the second line of PosPara.dat is used. A missing file or a non-numeric line
            ' throws out of this Leave handler, because there is no Catch here; the file is closed.
            sr = New System.IO.StreamReader(System.Windows.Forms.Application.StartupPath & "\PosPara.dat")
            Dim iDatMode As Integer
            Try
                iDatMode = CInt(sr.ReadLine)
                iDatMode = CInt(sr.ReadLine)
            Finally
                sr.Close()
            End Try
            ' The value from the second line is stored before PGetLoginUserDS runs, so the lookup
            ' below sees it.
            ClientDataManage.BasicClientData.iDALPara(0) = iDatMode

            ''若是单机版
            objDataSet = objPosClientData.PGetLoginUserDS(Trim(txtJUserID.Text)) '取用户信息
            If objDataSet Is Nothing Then
                Exit Sub
            End If
            If objDataSet.Tables("VUserAndGroup").Rows.Count > 0 Then

                lblUserName.Text = objDataSet.Tables("VUserAndGroup").Rows(0).Item("jusername")

                lblUserName.Visible = True
            End If
        End If

    End Sub


    Private Sub txtJPassword_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtJPassword.Leave

        ' Repaints the form and all its children, which redraws the background from
        ' OnPaintBackground.
        Me.Invalidate(True)


    End Sub

    ''' <summary>
    ''' Runs on a worker thread and only writes the shared bIsConnect flag that the wait loop in
    ''' btnPSure_Click polls. A DataSet of Nothing from "select 1" counts as not connected.
    ''' </summary>
    Private Sub bwTheadWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwTheadWorker.DoWork
        If Not UIUser.objPosClientData.bIsConnect Then
            Dim ds As DataSet = UIUser.objPosClientData.PRunSelectCmd("select 1")
            If ds Is Nothing Then
                UIUser.objPosClientData.bIsConnect = False
            Else
                UIUser.objPosClientData.bIsConnect = True
            End If
        End If
    End Sub


End Class
