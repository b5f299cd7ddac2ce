' Lets the signed-in user choose one of their departments, then loads that department's settings
' into shared client values before returning. The constructor clips the form's outline, Load fills
' the labels and the department list, and each selection change copies the chosen row into iDeptID
' and sDeptName. Confirm then reads those values, sets the limit flags and print method, and
' closes with bPass True. Cancel closes with bPass False. The three mouse handlers share pCurrent
' and bIsClick so the user can drag the form by its top 50 pixels.
Imports ClientDataManage.ClientPara
Public Class DeptLoginForm
    Inherits UserManage.UIUser
    ''' <summary>
    ''' Read by the caller after the form closes: True only when the confirm path completed.
    ''' </summary>
    Public bPass As Boolean

    ''' <summary>
    ''' 新建
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()

        InitializeComponent()
        SetWindowLong(New System.Runtime.InteropServices.HandleRef(Me, Me.Handle), -16, 655360)

        ' Width and Height are read once, so the shaped region keeps the designer size and does
        ' not follow later resizing.
        Using gp As New System.Drawing.Drawing2D.GraphicsPath
            Dim multi_x As Integer = Me.Width
            Dim multi_y As Integer = Me.Height
            With gp
                Dim point1 As New Point(0, 5)
                Dim point2 As New Point(0, 3)
                Dim point3 As New Point(3, 0)
                Dim point4 As New Point(5, 0)

                Dim point5 As New Point(multi_x - 5, 0)
                Dim point6 As New Point(multi_x - 3, 0)
                Dim point7 As New Point(multi_x, 4)
                Dim point8 As New Point(multi_x, 8)

                Dim point9 As New Point(multi_x, multi_y)
                Dim point10 As New Point(0, multi_y)

                ' For a 300×200 form, the path curves from (0,5) to (5,0), runs along the top to
                ' (295,0), curves to (300,8), drops down the right side to (300,200), and goes
                ' back along the bottom to (0,200). CloseFigure then returns to (0,5), so only the
                ' top corners are rounded.
                .AddBezier(point1, point2, point3, point4)
                .AddBezier(point5, point6, point7, point8)
                .AddLine(point9, point10)
                .CloseFigure()
            End With
            Me.Region = New Region(gp)

        End Using

    End Sub

    Private Sub DeptLoginForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        lblJUserNameText.Text = sUserName

        lblAccountNameText.Text = sAccName

        ' The department-type filter depends on this parameter value. Both branches limit rows to
        ' the current user.
        If ClientDataManage.BasicClientData.iDALPara(3) = 80013 Then
            objDataSet = objClientData.PSelect("VUserDeptFunc", " Where JUserID = " & iUserID & " and JDeptType in (1,20,30)")
        Else
            objDataSet = objClientData.PSelect("VUserDeptFunc", " Where JUserID = " & iUserID & " and JDeptType >0")
        End If
        ' The combo is bound directly to this table, so SelectedIndex doubles as the row index in
        ' the selection handler.
        cmbOperDeptID.DataSource = objDataSet.Tables(0)
        cmbOperDeptID.DisplayMember = "JClassName"

    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        MyBase.OnPaintBackground(e)

        ' '为窗体 设置背景图
        If Not Me.DesignMode Then
            e.Graphics.DrawImage(My.Resources.dept, Me.ClientRectangle)
        End If

    End Sub



    Private Sub cmbOperDeptID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOperDeptID.SelectedIndexChanged

        If Not objDataSet Is Nothing AndAlso objDataSet.Tables(0).Rows.Count > 0 Then
            ' Writes the chosen department into the shared values that btnPSure_Click passes on.
            iDeptID = objDataSet.Tables(0).Rows.Item(cmbOperDeptID.SelectedIndex).Item("JDeptID")
            sDeptName = objDataSet.Tables(0).Rows.Item(cmbOperDeptID.SelectedIndex).Item("JClassName")
        End If
    End Sub

    Private Sub btnPSure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPSure.Click
        ' With no departments to choose from, a message is shown and the form stays open.
        If objDataSet Is Nothing Then
            objMsg.PMsgIDFromXml(60002)
        ElseIf objDataSet.Tables(0).Rows.Count = 0 Then
            objMsg.PMsgIDFromXml(60002)
        Else
            ' This uses iDeptID as last set by the selection handler. The steps run before bPass
            ' is set, so the caller sees True only after all of them have run.
            objClientData.PGetDeptPara(ClientDataManage.ClientPara.iDeptID)
            PFindRecordInTUserSupClient()
            PGetSaleBillPrnMethodID()
            bPass = True
            Me.Close()
        End If

    End Sub

    Private Sub btnPCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPCancel.Click
        If iFunctionID = 0 Then
            ClientDataManage.ClientPara.iStartStep = 14
        End If
        bPass = False
        ' PDescUser is still called after Close has been requested.
        Me.Close()

        If Not objClientData Is Nothing Then
            objClientData.PDescUser()
        End If
    End Sub

    ''' <summary>
    '''  客户销售单据行点击后弹出窗口选择的打印方案ID
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PGetSaleBillPrnMethodID()
        Dim ojdsTemp = objClientData.PSelectByFields("TBodyLocation", "JFormatID", " Where JFunctionID =1201")
        If Not ojdsTemp Is Nothing AndAlso ojdsTemp.Tables(0).Rows.Count > 0 Then
            ' Only the first matching row is used. When no row matches, iSaleBillPrnMethodID keeps
            ' whatever value it already had.
            iSaleBillPrnMethodID = ojdsTemp.Tables(0).Rows(0).Item("JFormatID")
        End If
    End Sub

    ''' <summary>
    ''' 操作员是否限制客户和商品的变量
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PFindRecordInTUserSupClient()
        ' Each flag is True when the lookup returns a positive value for this user's rows. The
        ' Object from IIf is converted to Boolean.
        bLimitSupClient = IIf(objClientData.PSelectToID("TUserSupClient", " where JUserID=" & iUserID) > 0, True, False)
        bLimitGoods = IIf(objClientData.PSelectToID("TUserGoods", " where JUserID=" & iUserID) > 0, True, False)
    End Sub

    ''' <summary>
    ''' Drag state shared by the three mouse handlers. pCurrent holds the press point in form
    ''' coordinates.
    ''' </summary>
    Private pCurrent As Point
    Private bIsClick As Boolean = False

    <Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SetWindowLong", CharSet:=Runtime.InteropServices.CharSet.Auto)> _
     Private Shared Function SetWindowLong(ByVal hWnd As System.Runtime.InteropServices.HandleRef, ByVal nIndex As Integer, ByVal newLong As Integer) As IntPtr

    End Function
    ''' <summary>
    ''' 在窗体顶部区域按住鼠标左键拖动窗体 -- mouse down
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub pnlUIUser_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' Only a left press inside the top 50 pixels starts a drag.
        If e.Button = Windows.Forms.MouseButtons.Left And e.X < Me.Width And e.X > Me.ClientRectangle.X _
           And e.Y < 50 And e.Y > Me.ClientRectangle.Y Then
            bIsClick = True         '鼠标左键 按下
            pCurrent = e.Location   '获取鼠标所在位置
        Else
            ' Resetting to (0,0) fails the pCurrent.X check in MouseMove, so no drag follows from
            ' this press.
            pCurrent = Nothing

        End If
    End Sub
    ''' <summary>
    ''' mouse move
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub pnlUIUser_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

        If e.Button = Windows.Forms.MouseButtons.Left And e.X < Me.Width And e.X > Me.ClientRectangle.X _
              And e.Y < 50 And e.Y > Me.ClientRectangle.Y Then
            If bIsClick = True And pCurrent.X > Me.ClientRectangle.X And pCurrent.X < Me.Width _
             And pCurrent.Y > Me.ClientRectangle.Y And pCurrent.Y < 50 Then
                ' Suppose the press was at (100,20) and the cursor is now at (110,25). The form
                ' moves 10 right and 5 down, which puts the cursor back at (100,20) relative to
                ' the form.
                Me.Left += e.X - pCurrent.X   '当鼠标左键按下并移动时，移动窗体
                Me.Top += e.Y - pCurrent.Y
            End If
        End If

    End Sub
    ''' <summary>
    ''' mouse up
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub pnlUIUser_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        ' Ends the drag so later moves without a fresh press do nothing.
        bIsClick = False    '鼠标左键 弹起
        pCurrent = Nothing
    End Sub

End Class
