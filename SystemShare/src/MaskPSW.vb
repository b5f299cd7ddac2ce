''' <summary>
''' Modal password prompt whose behaviour depends on iFunctionID. For 1001 it checks the entry
''' against sValPassword, and for 30680 it needs two matching entries. For 61901 it shows the plain
''' text passed in through objMask so it can be edited. The result goes back through objMask: True
''' or False for the checks, and the entered text for 61901. When iPwdpad is nonzero, input comes
''' from a password pad on COM port iPwdpadCOM: Load points the pad at the text boxes and starts
''' reading, TextChange treats a non-digit as end of entry, and FormClosing closes the port.
''' </summary>
Public Class MaskPSW
    ''' <summary>
    ''' Expected password for function 1001; for 30680 it is overwritten with the trimmed confirmed
    ''' entry.
    ''' </summary>
    Public sValPassword As String = ""
    Private sPassword As String = ""
    Private objMsg As New MsgShow
    '装箱；用来接收txtpsw.text 
    Public objMask As Object
    Public iFunctionID As Integer
    Private sTitle As String = ""
    Private style As String = ""
    Private objPwd As New Pwdpad
    Public iPwdpadCOM As Integer
    Public iPwdpad As Integer


    ''' <summary>
    ''' An empty title, whether never set or assigned as empty, falls back to the default
    ''' member-password prompt, so the label never shows blank.
    ''' </summary>
    Public Property showTitle() As String
        Get
            If sTitle = "" Then
                sTitle = "请输入会员密码："
            End If
            Return sTitle
        End Get
        Set(ByVal value As String)
            sTitle = value
            If sTitle = "" Then
                sTitle = "请输入会员密码："
            End If
        End Set
    End Property

    Private Sub btncancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncancel.Click
        Select Case iFunctionID
            Case 1001
                objMask = False
            ' For 61901 objMask is left holding the text passed in, so cancelling hands back the
            ' original value.
            Case 61901
            Case 30680   '赠送会员
                objMask = False
            Case Else
        End Select
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Select Case iFunctionID
            Case 1001
                ' A blank or all-space entry is ignored, but the comparison below uses the
                ' untrimmed text.
                If Trim(txtPSW.Text) = "" Then Exit Sub
                sPassword = txtPSW.Text
                If sPassword = sValPassword Then '输入正确
                    objMask = True
                    Me.Close()
                Else
                    objMsg.PMsgIDFromXml(25230)   '会员密码输入错误,请重输!
                    txtPSW.Clear()
                    Me.ActiveControl = txtPSW
                    ' After a wrong entry the pad is told to read again into the cleared box.
                    If iPwdpad <> 0 Then
                        objPwd.PReadFortxtPwd(txtPSW)
                    End If
                End If
            Case 61901
                objMask = txtPSW.Text
                Me.Close()
            Case 30680   '赠送会员
                ' Both boxes are compared after trimming; a mismatch clears both and restarts
                ' entry from the first box.
                If Trim(txtPSW.Text) <> Trim(txtSecondPwd.Text) Then
                    objMsg.PMsgIDFromXml(25230)   '会员密码输入错误,请重输!
                    txtPSW.Clear()
                    txtSecondPwd.Clear()
                    Me.ActiveControl = txtPSW
                    If iPwdpad <> 0 Then
                        objPwd.PReadFortxtPwd(txtPSW)
                    End If
                    Exit Sub
                Else
                    '未放到UI层代码，暂无用sValPassword赋值.
                    sValPassword = Trim(txtPSW.Text)
                    objMask = True
                    Me.Close()
                End If
        End Select

    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim bol As Boolean
        ' With a pad attached every key is consumed by returning True, so typing cannot reach the
        ' boxes; only Escape acts, closing with objMask False.
        If iPwdpad <> 0 Then
            Select Case keyData
                Case Keys.Escape
                    Me.Close()
                    objMask = False
                    bol = True
                Case Keys.Down, Keys.Up
                    bol = True
                Case Else
                    bol = True
            End Select
        Else
            Select Case keyData
                Case Keys.Return
                    ' Return moves focus to the next control until the OK button has focus, where
                    ' returning False lets the key press the button; other keys also return False
                    ' and are processed normally.
                    If Me.ActiveControl.Name <> btnOK.Name Then
                        SendKeys.Send("{tab}")
                    Else
                        bol = False
                    End If
                Case Keys.Escape
                    objMask = False
                    Me.Close()
                    bol = True
                Case Else
            End Select
        End If
        Return bol
    End Function

    Private Sub MaskPSW_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The port has to be set before the pad read started further down.
        objPwd.Port = iPwdpadCOM

        ' The second box is shown only for 30680, and PPutCtrl must run after this because the
        ' layout depends on its visibility.
        pnlSecondPwd.Visible = False
        Select Case iFunctionID
            Case 61901
                txtPSW.Text = objMask
                txtPSW.UseSystemPasswordChar = False
                txtPSW.ShortcutsEnabled = True
            Case 30680
                pnlSecondPwd.Visible = True

        End Select
        PPutCtrl()
        lblPSW.Text = showTitle
        If iPwdpad <> 0 Then
            objPwd.TxtPwd = txtPSW
            objPwd.TxtSecPwd = txtSecondPwd
            objPwd.PReadFortxtPwd(txtPSW)
        End If


    End Sub
    Private Sub PPutCtrl()
        Dim iPnlSecondPwdHeight As Integer = 0
        If pnlSecondPwd.Visible = True Then
            iPnlSecondPwdHeight = pnlSecondPwd.Height
        End If
        ' Stacks the OK panel under the first panel, adding the second panel's height only when it
        ' is visible: with pnlFirstPwd at Y=10 and Height 40 and a visible 40-high second panel,
        ' pnlOK lands at Y=90 and the form height becomes 90 + pnlOK.Height + 30.
        pnlOK.Location = New Point(pnlFirstPwd.Location.X, pnlFirstPwd.Location.Y + pnlFirstPwd.Height + iPnlSecondPwdHeight)
        Me.Height = pnlOK.Location.Y + pnlOK.Height + 30
    End Sub

    Private Sub MaskPSW_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        objPwd.CloseCOM()
    End Sub

    Private Sub TextChange(ByVal sender As System.Windows.Forms.TextBox, ByVal e As System.EventArgs) Handles txtPSW.TextChanged, txtSecondPwd.TextChanged
        If iPwdpad <> 0 Then
            Try
                ' In pad mode a trailing digit is kept, while any other trailing character ends
                ' the entry: it is removed, which raises this event again, then focus moves to the
                ' second box or OK is run.
                If sender.Text.Substring(sender.Text.Length - 1) >= "0" And sender.Text.Substring(sender.Text.Length - 1) <= "9" Then

                Else
                    sender.Text = sender.Text.Remove(sender.Text.Length - 1)
                    If sender.Name = Me.txtPSW.Name And pnlSecondPwd.Visible = True Then
                        Me.ActiveControl = txtSecondPwd
                        objPwd.PReadFortxtPwd(txtSecondPwd)

                    ElseIf (sender.Name = txtSecondPwd.Name) Or (sender.Name = txtPSW.Name And pnlSecondPwd.Visible = False) Then
                        btnOK_Click(sender, e)
                    End If
                End If

            Catch ex As Exception
                ' Empty text makes Substring throw, so clearing a box ends up here and sends focus
                ' back to txtPSW.
                Me.ActiveControl = txtPSW
                Exit Sub
            End Try
        End If

    End Sub
End Class
