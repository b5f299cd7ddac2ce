''' <summary>
''' Collects a unit ID and, for soft types 1 and 2, client details, then closes so the caller can
''' read iUnitID, sClientName, sQuestion and bClose. Shared iMachineCode must be set before the form
''' loads for it to be displayed. The ID box is checked when focus leaves it, and again for
''' emptiness on Register. Register copies the ID into ServerMangBasic.iUnitID and, for types 1 and
''' 2, posts a registration question through OnlineSupport.
''' </summary>
Public Class GetUnitIDForm

    Public iUnitID As Integer
    Public Shared iMachineCode As Integer
    Private oOnlineSupport As New OnlineSupport
    Private objmsg As New MsgShow()
    Public sQuestion As String
    Public iSoftType As Integer
    Public bClose As Boolean
    Public sClientName As String
    Private sysFunction As sysFunction
    Private sFocusText As String

    Private Sub GetUnitIDForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.lblMachineCodeText.Text = iMachineCode
        Me.txtJUnitID.Focus()
    End Sub

    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        If Trim(Me.txtJUnitID.Text) = "" Then
            objmsg.PMsgIDFromXml(60148)
            txtJUnitID.Focus()
            Exit Sub
        End If
        Me.iUnitID = CInt(Me.txtJUnitID.Text)
        ServerMangBasic.iUnitID = Me.iUnitID
        If iSoftType = 1 Then '加入客户名称不允许为空，不能为小于5个字符
            If Trim(Me.txtClient.Text) = "" Then
                objmsg.PMsgIDFromXml(60879)
                txtClient.Focus()
                Exit Sub
            End If
            If Trim(txtClient.Text).Length < 5 Then
                objmsg.PMsgIDFromXml(60880)
                txtClient.Focus()
                Exit Sub
            End If
            sClientName = Trim(txtClient.Text)
            Me.sQuestion = "用户注册：" & Me.txtClient.Text & " " & Me.txtTel.Text & " " & Me.txtLinkMan.Text
            Me.oOnlineSupport.PPutQuestion(sQuestion)
            objmsg.PMsgIDFromXml(60149)
        ElseIf Me.iSoftType = 2 Then
            If Trim(Me.txtClient.Text) = "" Then
                objmsg.PMsgIDFromXml(60879)
                txtClient.Focus()
                Exit Sub
            End If
            If Trim(Me.txtClient.Text).Length < 5 Then
                objmsg.PMsgIDFromXml(60880)
                txtClient.Focus()
                Exit Sub
            End If
            sClientName = Trim(Me.txtClient.Text)
            Me.sQuestion = "用户注册：" & Me.txtClient.Text & " " & Me.txtTel.Text & " " & Me.txtLinkMan.Text
            Me.oOnlineSupport.PPutQuestion(sQuestion)
            objmsg.PMsgIDFromXml(60881)
        Else
            objmsg.PMsgIDFromXml(60149)
        End If
        ' A True bClose tells the caller that registration was completed rather than the trial
        ' chosen.
        Me.bClose = True
        Me.Close()
    End Sub

    Private Sub btnOnTrial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOnTrial.Click
        ' The trial path leaves iUnitID and the client fields as they were and only flags that
        ' registration was skipped.
        Me.bClose = False
        Me.Close()
    End Sub

    Private Sub txtJUnitID_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtJUnitID.Leave
        ' The text saved on GotFocus lets an unchanged value leave without being re-checked or
        ' re-warned.
        If Me.txtJUnitID.Text = Me.sFocusText Then Exit Sub

        If Trim(Me.txtJUnitID.Text) = "" Then
            objmsg.PMsgIDFromXml(60148)
            Exit Sub
        End If


        Try
            ' A 10-digit value above Integer's maximum, such as 3000000000, makes CInt throw, so
            ' it lands in the Catch and is cleared like any other rejected ID.
            If Len(Me.txtJUnitID.Text) = 10 And sysFunction.PCheckkUnitID(CInt(Me.txtJUnitID.Text)) Then
            Else
                Me.txtJUnitID.Text = ""
                objmsg.PMsgIDFromXml(60161)
            End If
        Catch ex As Exception
            Me.txtJUnitID.Text = ""
            objmsg.PMsgIDFromXml(60161)
        End Try

    End Sub

    Private Sub txtJUnitID_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtJUnitID.GotFocus
        Me.sFocusText = Me.txtJUnitID.Text
    End Sub

    Private Sub GetUnitIDForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            ' Enter acts as Tab, so it also moves focus out of the ID box and triggers its Leave
            ' check.
            SendKeys.Send("{TAB}")
        End If
    End Sub
End Class
