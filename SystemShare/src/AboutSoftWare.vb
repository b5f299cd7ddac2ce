' Shows an About dialog whose title, product name, edition label and version text are picked at
' load time from the public iSeleID field and from registration values held in shared fields and
' in SystemPara. The form paints its own chrome instead of relying on designer visuals.
' OnPaintBackground draws the 64-pixel title strip, gradients, icon and border. OnPaint then
' overlays the shadowed product and edition text. WndProc makes that strip draggable. Callers must
' set iSeleID and the shared registration fields before the form loads, because AboutSoftWare_Load
' reads them only once.
Imports System.Drawing.Drawing2D
Public Class AboutSoftWare

    Public iSeleID As Integer   '1 服务器端,0 客户端,2财务小版本 3 出口管理系统
    Public Const sClientVer As String = "2011.03." & "20110316"
    Public Const sServerVer As String = "2011.03." & "20110316"
    Public Const sPOSVer As String = "2011.03." & "20110316"

    ''' <summary>
    ''' Shared, so a caller can set the user number once before any instance exists. Load tests its
    ''' last character to pick the product variant, and it is also shown in lblJUserCode.
    ''' </summary>
    Public Shared iUserRegCode As String '注册机
    Public Shared iUserRegMachine As Int32

    ''' <summary>
    ''' The close button is built in code after InitializeComponent so its position can follow the
    ''' final form size, 88 pixels in from the right and 40 up from the bottom. It is made the
    ''' active control so it holds focus when the dialog opens.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Dim btnOK As New Button
        btnOK.Location = New Point(Me.Width - 88, Me.Height - 40)
        btnOK.Size = New Size(72, 24)
        btnOK.UseVisualStyleBackColor = True
        btnOK.Text = "关闭"
        AddHandler btnOK.Click, AddressOf btnPOK_Click
        Me.Controls.Add(btnOK)
        Me.ActiveControl = btnOK
    End Sub

#Region "控件绘制"

    ''' <summary>
    ''' Text is drawn twice, first in gray one pixel lower and right, then in white, so the white
    ''' text sits on a drop shadow. The edition name is placed 32 pixels above lblJUserCode.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        With e.Graphics

            Dim font1 = New Font("幼圆", 18, FontStyle.Bold, GraphicsUnit.Point)
            Dim font2 = New Font("幼圆", 12, FontStyle.Bold, GraphicsUnit.Point)

            Dim textSize As SizeF = TextRenderer.MeasureText(lblSoftWareName.Text, font1)

            ' The loop retries the drawing after an exception with 宋体 regular fonts in place of 幼圆
            ' bold. It exits only once a full drawing pass succeeds.
            While True
                Try

                    With e.Graphics
                        .TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                        ' The name is offset by a third of the spare width. For a 400-pixel client
                        ' and 160-pixel text, x = 240 / 3 = 80, so the text sits left of centre.
                        .DrawString(lblSoftWareName.Text, font1, Brushes.Gray, (Me.ClientSize.Width - textSize.Width) / 3 + 1, 21)
                        .DrawString(lblSoftWareName.Text, font1, Brushes.White, (Me.ClientSize.Width - textSize.Width) / 3, 20)
                        .DrawString(lblVerName.Text, font2, Brushes.White, Me.lblJUserCode.Left + 1, Me.lblJUserCode.Top - 32 + 1)
                        Using shadowBrush As New SolidBrush(Color.FromArgb(160, 0, 0, 0))
                            .DrawString(lblVerName.Text, font2, shadowBrush, Me.lblJUserCode.Left, Me.lblJUserCode.Top - 32)
                        End Using
                        ' Restores the default hint so later painting on the same Graphics is not
                        ' antialiased.
                        .TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
                    End With

                    Exit While
                Catch ex As Exception
                    font1.Dispose()
                    font2.Dispose()
                    font1 = New Font("宋体", 18, FontStyle.Regular, GraphicsUnit.Point)
                    font2 = New Font("宋体", 12, FontStyle.Regular, GraphicsUnit.Point)
                End Try

            End While
            font1.Dispose()
            font2.Dispose()
        End With
    End Sub
    ''' <summary>
    ''' Layers from back to front: two separator lines at y 64 and 65, the body gradient from y 66,
    ''' a 20-pixel fade strip over the top of the body, the title image clipped to the top 64
    ''' pixels, the icon at (32, 8), and finally the border.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)

        Dim g = e.Graphics
        Dim r As Rectangle = New Rectangle( _
         Me.ClientRectangle.X, Me.ClientRectangle.Y, _
         Me.ClientRectangle.Width, Me.ClientRectangle.Height)
        Dim rTitle As Rectangle = New Rectangle( _
         r.X, r.Y, r.Width, 64)
        Dim rLine As Rectangle = New Rectangle( _
         r.X, 66, r.Width, 20)
        Dim rHead As Rectangle = New Rectangle( _
         r.X, rLine.Y, r.Width, r.Bottom)
        ' The icon rectangle takes its size from the bitmap's own dimensions, so it is drawn
        ' unscaled.
        Dim rIcon As Rectangle = New Rectangle( _
            r.X + 32, r.Y + 8, _
            My.Resources._48.PhysicalDimension.Width, _
            My.Resources._48.PhysicalDimension.Height)

        g.CompositingQuality = CompositingQuality.GammaCorrected
        Using linePen As New Pen(Color.FromArgb(216, 149, 0)), whitePen As New Pen(Color.White), _
              headBrush As New LinearGradientBrush(rHead, SystemColors.Control, Color.FromArgb(241, 239, 226), LinearGradientMode.Vertical), _
              lineBrush As New LinearGradientBrush(rLine, Color.FromArgb(222, 213, 164), SystemColors.Control, LinearGradientMode.Vertical)
            g.DrawLine(linePen, r.X, 64, r.Width, 64)
            g.DrawLine(whitePen, r.X, 65, r.Width, 65)
            g.FillRectangle(headBrush, rHead)
            ' Filled after headBrush so this band overwrites the top of the body gradient.
            g.FillRectangle(lineBrush, rLine)
        End Using
        g.DrawImageUnscaledAndClipped(My.Resources.titlebg, rTitle)
        g.DrawImageUnscaled(My.Resources._48, rIcon)
        ' Shrinking by one pixel keeps the right and bottom border lines inside the client area.
        ' Otherwise they would fall outside it and be lost.
        r.Size -= New Size(1, 1)
        Using borderPen As Pen = New Pen(Color.FromArgb(118, 108, 84), 1)
            ' The 3-pixel light pen is drawn first and the 1-pixel dark pen over its centre,
            ' leaving a light inner edge beside a dark outline.
            Using wPen As Pen = New Pen(Color.FromArgb(249, 245, 223), 3)
                g.DrawRectangle(wPen, r)
            End Using
            g.DrawRectangle(borderPen, r)
        End Using
    End Sub
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        MyBase.WndProc(m)
        Const WM_NCHITTEST = &H84
        Select Case m.Msg
            Case WM_NCHITTEST
                Dim title As Rectangle = New Rectangle(Me.ClientRectangle.Location, New Size(Me.Width, 64))
                If title.Contains(Me.PointToClient(Cursor.Position)) Then
                    ' A hit-test result of 2 is HTCAPTION, so Windows treats the top 64 pixels as
                    ' a caption and the user can drag the borderless window from there.
                    m.Result = 2
                Else
                    MyBase.WndProc(m)
                End If

        End Select
    End Sub

#End Region

    Dim oSystempara As SystemPara

    Private Sub AboutSoftWare_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A value of 0 uses the client version string, 1 the server string, and 2 also shows the
        ' server string. Any other value keeps the designer texts, apart from the user and machine
        ' lines set below.
        Select Case iSeleID
            Case 0
                If iUserRegCode = 1009956943 Then
                    Me.Text = "关于启网进销存.NET客户机"
                    lblSoftWareName.Text = "启网进销存.NET系统"
                Else
                    Select Case SystemPara.iSpecialUserCode
                        Case 1009983843
                            Me.Text = "关于启网进销存单机版"
                            lblSoftWareName.Text = "启网进销存单机版"
                            lblVerName.Text = "通用行业"
                            lblJUserCode.Visible = False
                        Case 1009996143
                            Me.Text = "关于启网服装单机版"
                            lblSoftWareName.Text = "启网进销存单机版"
                            lblVerName.Text = "服装行业"
                            lblJUserCode.Visible = False
                        Case Else
                            ' Only the last character of the user number picks the variant here.
                            ' Both the 2 branch and the Else branch still run PVerName, which may
                            ' overwrite lblVerName.
                            Select Case Microsoft.VisualBasic.Right(iUserRegCode, 1)
                                Case 8
                                    Me.Text = "关于启网ERP.NET客户机"
                                    lblSoftWareName.Text = "启网ERP.NET客户机"
                                Case 6
                                    Me.Text = "会员管理系统"
                                    lblSoftWareName.Text = "会员管理系统"
                                    lblVerName.Text = ""
                                Case 2
                                    Me.Text = "美容服务系统"
                                    lblSoftWareName.Text = "关于启网分销.NET客户机"
                                    lblVerName.Text = "美容行业标准版"
                                Case Else
                                    Me.Text = "关于启网分销.NET客户机"
                            End Select
                            Call PVerName()
                    End Select
                End If
                lblVersionText.Text = sClientVer
            Case 1
                Me.Text = "关于启网服务器"
                lblSoftWareName.Text = "启网服务器"
                lblVersionText.Text = sServerVer
                Call PVerName()
                Select Case SystemPara.iSpecialUserCode
                    ' These special user codes hide the user number line on the server form.
                    Case 1009983843, 1009996143, 1009969243
                        lblJUserCode.Visible = False
                End Select
            Case 2
                If SystemPara.iSpecialUserCode = 1009969243 Then
                    lblJUserCode.Visible = False
                    Me.Text = "关于启网财务单机版"
                    lblSoftWareName.Text = "启网财务单机版"
                Else
                    Me.Text = "关于启网财务.NET"
                    lblSoftWareName.Text = "启网财务.NET系统"
                End If
                lblVersionText.Text = sServerVer
                lblVerName.Visible = False
        End Select
        lblJUserCode.Text = "用户号：  " & iUserRegCode
        lblJMachineID.Text = "机器号：  " & iUserRegMachine
        ' Centres the edition label horizontally on the form. With Width 400 and a label 120 wide,
        ' x = 140.
        lblVerName.Location = New System.Drawing.Point((Width - lblVerName.Width) / 2, lblVerName.Location.Y)
    End Sub


    Private Sub btnPOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' The label's own text is used as the target passed to Process.Start. Any launch failure is
    ''' caught, so the dialog stays open.
    ''' </summary>
    Private Sub libNetAddress_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles libNetAddress.LinkClicked
        Try
            System.Diagnostics.Process.Start(libNetAddress.Text)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds a key from the tens part of SystemPara.iVerID followed by the last character of the
    ''' user number. For iVerID 45 and a number ending in 3, Int(4.5) gives 4, so the key is "43",
    ''' which is compared against the case values and selects 通用行业标准版.
    ''' </summary>
    Private Sub PVerName()
        Dim sVerType As String = Int(SystemPara.iVerID / 10) & Microsoft.VisualBasic.Right(iUserRegCode, 1)

        ' If no case matches, lblVerName keeps whatever text it already had.
        Select Case sVerType
            Case 23
                lblVerName.Text = "门锁行业标准版"
            Case 25
                lblVerName.Text = "门锁行业专业版" '门锁行业专业版
            Case 33
                lblVerName.Text = "IT电子行业标准版"
            Case 35
                lblVerName.Text = "IT电子行业专业版" 'IT电子行业专业版
            Case 43
                lblVerName.Text = "通用行业标准版"  '通用行业标准版 
            Case 45
                lblVerName.Text = "通用行业专业版"
            Case 63
                lblVerName.Text = "服装鞋帽行业标准版" '服装鞋帽行业标准版
            Case 65
                lblVerName.Text = "服装鞋帽行业专业版" '服装鞋帽行业专业版
            Case 53
                lblVerName.Text = "食品及化妆品行业标准版"
            Case 55
                lblVerName.Text = "食品及化妆品行业专业版"
            Case 73
                lblVerName.Text = "超市便利店行业标准版" '超市便利店行业标准版
            Case 75
                lblVerName.Text = "超市便利店行业专业版"
            Case 83
                lblVerName.Text = "饰品及工艺品行业标准版" '饰品及工艺品行业标准版
            Case 85
                lblVerName.Text = "饰品及工艺品行业专业版" '饰品及工艺品行业专业版
            Case 93
                lblVerName.Text = "手机通讯行业标准版" '手机通讯行业标准版
            Case 95
                lblVerName.Text = "手机通讯行业专业版" '手机通讯行业专业版
                ''''''ERP户
            Case 38
                lblVerName.Text = "IT电子行业ERP"
            Case 48
                lblVerName.Text = "通用行业ERP"
            Case 58
                lblVerName.Text = "食品及化妆品行业ERP"
            Case 68
                lblVerName.Text = "服装鞋帽行业ERP"
            Case 78
                lblVerName.Text = "超市便利店行业ERP"
            Case 88
                lblVerName.Text = "饰品及工艺品行业ERP"
            Case 98
                lblVerName.Text = "手机通讯行业ERP"
            ' An iVerID from 110 to 119 gives a tens part of 11, so the key is three digits, such
            ' as "113".
            Case 113
                lblVerName.Text = "餐饮行业标准版" '餐饮行业标准版
            Case 115
                lblVerName.Text = "餐饮行业专业版" '餐饮行业专业版
        End Select
    End Sub
End Class
