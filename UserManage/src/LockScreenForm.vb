''' <summary>
''' Shows a lock screen whose title label bounces diagonally around the form, two pixels every 100
''' ms, until a key press hands control back to the form in oGetLonginForm. Load places the label,
''' computes the edge limits and starts timScreen. On each tick PMoveChange picks one of eight
''' directions only at an edge, and the matching step routine moves the label. The step routines
''' record in iXOldPoint or iYOldPoint which edge was left, and PMoveChange reads that at the next
''' edge.
''' </summary>
Public Class LockScreenForm

#Region "局部成员"
    Private iXNewPoint, iYNewPoint, iXOldPoint, iYOldPoint, iMouseMove As Integer
    Public oGetLonginForm As Object
#End Region

#Region "其他成员"
    Private iX, iY, iLeft, iBotton As Integer '记录Title所在的坐标
    Private iDirection As Integer = 1 '1左上 2左下 3右下 4右上 5左 6右 7上 8下
    Public sUserTitle As String
    Private iMouseDown As Integer

#End Region

    Private Sub LockScreenForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        If sUserTitle <> "" Then
            lblTitle.Text = sUserTitle
        End If
        ' AutoSize is turned off so that the 1020-pixel width set below sticks and the current
        ' height is kept.
        If lblTitle.Width >= 1020 Then
            lblTitle.AutoSize = False
            lblTitle.Height = lblTitle.Height
            lblTitle.Width = 1020
        End If
        'Title初始的坐标
        iXNewPoint = (Me.Width - lblTitle.Width) / 2
        iYNewPoint = (Me.Height - lblTitle.Height) / 2
        'Timer的时间
        timScreen.Enabled = True
        timScreen.Interval = 100
        timScreen.Start()
        '最大的范围
        iLeft = Me.Height - lblTitle.Height - pnlSoftWare.Height
        iBotton = Me.Width - lblTitle.Width
        'Title移动后的点
        lblTitle.Location = New Point(0, 0)
        ' With the label at (0,0) and iYOldPoint at 0, the first tick picks direction 1, which
        ' moves down and right.
        iYOldPoint = 0


        lblTeleNo.Location = New Point((pnlSoftWare.Width - lblTeleNo.Width) / 2, (pnlSoftWare.Height - lblTeleNo.Height) / 2)

        Me.Activate()
    End Sub

    Private Sub PEndFullScreen()
        ' oGetLonginForm is late-bound, so the assigned form must expose WindowState, TopMost,
        ' Focus, TimerScreen and iLeaveTime.
        oGetLonginForm.WindowState = FormWindowState.Normal '去掉全屏
        Me.TopMost = False
        oGetLonginForm.TopMost = True '主窗体最前 
        timScreen.Stop()
        oGetLonginForm.Focus()
        iMouseMove = 0
    End Sub
    '键盘事件
    Private Sub LockScreenForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        PEndFullScreen()
    End Sub

    Private Sub LockScreenForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Click
        oGetLonginForm.TopMost = False
        Me.TopMost = True
        oGetLonginForm.TimerScreen.Stop()
        oGetLonginForm.iLeaveTime = 0
    End Sub

    Private Sub timScreen_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timScreen.Tick
        iX = lblTitle.Location.X
        iY = lblTitle.Location.Y
        ' Between edges the label keeps its last direction.
        If iX <= 0 Or iX >= iBotton Or iY <= 0 Or iY >= iLeft Then
            PMoveChange()
        End If
        Select Case iDirection
            Case 1
                PDirectionLeftLD()
            Case 2
                PDirectionLeftLU()
            Case 3
                PDirectionBottonUR()
            Case 4
                PDirectionBottonUL()
            Case 5
                PDirectionRightRD()
            Case 6
                PDirectionRightRU()
            Case 7
                PDirectionAbovtRD()
            Case 8
                PDirectionAbovtLD()
        End Select
        lblTitle.Location = New Point(iXNewPoint, iYNewPoint)
    End Sub

    Private Sub PMoveChange()
        '1左上 2左下 3右下 4右上 5左 6右 7上 8下
        If iX <= 0 And iY >= 0 And iY <= iLeft And iYOldPoint <= 0 Then
            iDirection = 1
            Exit Sub
        ElseIf iX <= 0 And iY >= 0 And iY <= iLeft And iYOldPoint >= iLeft Then
            iDirection = 2
            Exit Sub
        ElseIf iY >= iLeft And iX >= 0 And iX <= iBotton And iXOldPoint <= 0 Then
            iDirection = 3
            Exit Sub
        ElseIf iY >= iLeft And iX >= 0 And iX <= iBotton And iXOldPoint >= iBotton Then
            iDirection = 4
            Exit Sub
        ElseIf iX >= iBotton And iY >= 0 And iY <= iLeft And iYOldPoint <= 0 Then
            iDirection = 5
            Exit Sub
        ElseIf iX >= iBotton And iY >= 0 And iY <= iLeft And iYOldPoint >= iLeft Then
            iDirection = 6
            Exit Sub
        ElseIf iY <= 0 And iX >= 0 And iX <= iBotton And iXOldPoint <= 0 Then
            iDirection = 7
            Exit Sub
        ElseIf iY <= 0 And iX >= 0 And iX <= iBotton And iXOldPoint >= iBotton Then
            iDirection = 8
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Each step routine moves two pixels from the current position and records the edge being
    ''' left.
    ''' </summary>
    Private Sub PDirectionLeftLD()
        iXNewPoint = iX + 2
        iYNewPoint = iY + 2
        iXOldPoint = 0
    End Sub
    Private Sub PDirectionLeftLU()
        iXNewPoint = iX + 2
        iYNewPoint = iY - 2
        iXOldPoint = 0
    End Sub
    Private Sub PDirectionBottonUR()
        iXNewPoint = iX + 2
        iYNewPoint = iY - 2
        iYOldPoint = iLeft
    End Sub
    Private Sub PDirectionBottonUL()
        iXNewPoint = iX - 2
        iYNewPoint = iY - 2
        iYOldPoint = iLeft
    End Sub
    Private Sub PDirectionRightRD()
        iXNewPoint = iX - 2
        iYNewPoint = iY + 2
        iXOldPoint = iBotton
    End Sub
    Private Sub PDirectionRightRU()
        iXNewPoint = iX - 2
        iYNewPoint = iY - 2
        iXOldPoint = iBotton
    End Sub
    Private Sub PDirectionAbovtRD()
        iXNewPoint = iX + 2
        iYNewPoint = iY + 2
        iYOldPoint = 0
    End Sub
    Private Sub PDirectionAbovtLD()
        iXNewPoint = iX - 2
        iYNewPoint = iY + 2
        iYOldPoint = 0
    End Sub

    Private Sub LockScreenForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Odd-numbered presses stop the timer and even-numbered presses restart it.
        If iMouseDown Mod 2 = 0 Then
            timScreen.Stop()
        Else
            timScreen.Start()
        End If
        iMouseDown += 1
    End Sub
End Class
