' Collects a unit ID and, for the VPN option, a server address and port, then saves them as local
' registration settings. The VPN option is checked on load, and its change event runs
' PSetControlPoint, which shows panels and resizes the form for the current RegLogic.iFunctionID.
' The register button validates the input through PCheckUnitText and writes AStationPara.dat. When
' the function ID is 80008 it also writes PosPara.dat through PWritePosTxt. The result is reported
' through the shared flag RegLogic.bLocalReg.
Imports System.Web
Imports System.IO
Public Class LocalRegForm
    Inherits SystemShare.ImeForm
#Region "变量定义部分"
    Public iMachinID As Integer '机器号
    Dim sUnitID As String              '用户号
    Dim sMachID As String
    Dim sReg As String                '注册码
    Dim sysFunction As SystemShare.sysFunction

    Dim objsystemlogic As New SystemLogic
    Dim objmsg As New MsgShow
    Dim oRegLogic As New RegLogic
#End Region

    Private Sub btnSoftReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSoftReg.Click
        ' If validation fails, the handler returns without closing the form, so the user can
        ' correct the entry.
        If PCheckUnitText() = True Then  '检查用户号


            If rdbVPN.Checked And Trim(txtServerAddress.Text) = "" Then '如果用VPN方式连接，但没有填写IP地址，就弹出提示画面

                objmsg.PMsgIDFromXml(60236)
                RegLogic.bLocalReg = False

                Exit Sub '退出处理，继续自行填写
            End If
            ' The Finally block closes the form whether saving succeeded or threw, so a failed
            ' save ends with bLocalReg False and no chance to retry on this form.
            Try
                '取得用户输入的内容
                If rdbWWW.Checked = True Then
                    ' Passing False overwrites any existing file, and the WWW option stores only
                    ' the unit ID line.
                    Dim sr2 As StreamWriter = New StreamWriter(Application.StartupPath & "\AStationPara.dat", False)
                    sr2.WriteLine(Trim(Me.txtUnitID.Text))
                    sr2.Close()
                    If RegLogic.iFunctionID = 80008 Then
                        PWritePosTxt()
                    End If

                    RegLogic.bLocalReg = True

                Else

                    sUnitID = Trim(Me.txtUnitID.Text)
                    ' CInt throws on a value that does not fit an Integer, which lands in the
                    ' Catch and leaves bLocalReg False.
                    RegLogic.iUnitID = CInt(sUnitID)
                    sMachID = Trim(Me.txtMachineID.Text)

                    oRegLogic.sIP = Trim(Me.txtServerAddress.Text)
                    oRegLogic.sPort = Trim(Me.txtHttpPort.Text)

                    Dim sr2 As StreamWriter = New StreamWriter(Application.StartupPath & "\AStationPara.dat")
                    sr2.WriteLine(sUnitID)
                    sr2.WriteLine(SystemShare.sysFunction.PSetPassNumber("(" & oRegLogic.sPort & ")" & oRegLogic.sIP))
                    sr2.Close()
                    If RegLogic.iFunctionID = 80008 Then
                        PWritePosTxt()
                    End If

                    RegLogic.bLocalReg = True
                End If

                ' The success message appears only after every file for the chosen option has been
                ' written without an exception.
                objmsg.PMsgIDFromXml(25218)

            Catch ex As Exception


                RegLogic.bLocalReg = False

            Finally

                Me.Close()
            End Try

        Else

            Exit Sub '输入错，退出处理，继续自行填写

        End If

    End Sub
    Private Sub LocalRegForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtMachineID.Text = RegLogic.iMachinID
        ' Setting rdbVPN raises CheckedChanged when its value changes, which lays out the panels
        ' before the form is shown.
        rdbVPN.Checked = True
    End Sub
    Private Function PCheckUnitText() As Boolean
        ' The result defaults to False, so every early exit reports failure; only a True result
        ' from PCheckkUnitID makes it True.
        PCheckUnitText = False
        If Trim(txtUnitID.Text) = "" Then  '是否没有输入内容
            objmsg.PMsgIDFromXml(60148)
            Exit Function '没有输入，跳出处理。

        Else
            Try
                If sysFunction.PCheckkUnitID(txtUnitID.Text) = True Then  '用户号为全数字 

                    PCheckUnitText = True
                Else
                    ' The bad entry is cleared both when the check rejects it and when the check
                    ' throws.
                    txtUnitID.Text = ""
                    objmsg.PMsgIDFromXml(60161)
                    Exit Function '有输入，但格式不对，跳出处理。
                End If
            Catch ex As Exception
                txtUnitID.Text = ""
                objmsg.PMsgIDFromXml(60161)
                Exit Function  '有输入，但格式不对，跳出处理

            End Try
        End If
    End Function
#Region " 按Enter转到下一个输入文本框 "

    Private Sub LocalRegForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown             '按Enter
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}") '跳到下一个输入文本框
        End If
    End Sub
#End Region
    ''' <summary>
    ''' CheckedChanged fires on both checking and unchecking rdbVPN, so this one handler redoes the
    ''' layout for either option.
    ''' </summary>
    Private Sub rdbVPN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbVPN.CheckedChanged
        PSetControlPoint()

    End Sub
    Private Sub PSetControlPoint()

        ' A function ID other than 0 or 80008 leaves the designed layout. For 80008 the POS panel
        ' moves down to y 180 when the VPN panel is shown above it, and the form grows by 48
        ' pixels.
        Select Case RegLogic.iFunctionID
            Case 0

                pnlPOSTxt.Visible = False

                If rdbWWW.Checked = True Then


                    pnlVPNTxt.Visible = False
                    btnSoftReg.Location = New System.Drawing.Point(144, 154)
                    Me.Size = New System.Drawing.Size(392, 232)
                Else

                    pnlVPNTxt.Visible = True

                    btnSoftReg.Location = New System.Drawing.Point(144, 204)
                    Me.Size = New System.Drawing.Size(392, 288)

                End If
            Case 80008


                If rdbWWW.Checked = True Then

                    pnlPOSTxt.Location = New System.Drawing.Point(32, 122)
                    pnlVPNTxt.Visible = False
                    btnSoftReg.Location = New System.Drawing.Point(144, 204)
                    Me.Size = New System.Drawing.Size(392, 288)
                Else

                    pnlPOSTxt.Location = New System.Drawing.Point(32, 180)
                    pnlVPNTxt.Visible = True

                    btnSoftReg.Location = New System.Drawing.Point(144, 264)
                    Me.Size = New System.Drawing.Size(392, 336)

                End If

        End Select
    End Sub
    Private Sub PWritePosTxt()
        '设置Pos参数
        Dim sr As New System.IO.StreamWriter(Application.StartupPath & "\PosPara.dat", False)
        sr.WriteLine(Me.txtMachineNO.Text)
        sr.WriteLine(Me.txtAccNO.Text)
        sr.Close()
    End Sub

    ''' <summary>
    ''' Each Leave handler hands its own box and a fixed numeric string to SystemLogic.PAskForInt.
    ''' </summary>
    Private Sub txtMachineNO_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMachineNO.Leave
        objsystemlogic.PAskForInt(txtMachineNO, "1")
    End Sub

    Private Sub txtAccNO_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAccNO.Leave
        objsystemlogic.PAskForInt(txtAccNO, "1001")
    End Sub

    Private Sub txtHttpPort_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHttpPort.Leave
        objsystemlogic.PAskForInt(txtHttpPort, "8088")
    End Sub
End Class
