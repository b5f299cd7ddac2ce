' Background polling for incoming messages, plus handlers that open a cash form and a
' message-query dialog. The worker fetches text only when the server address is not loopback and
' the user ID is above zero. Non-empty text goes to PShowRecMsg on the UI thread, followed by a
' bell.
Imports UserManage
Imports ClientShare
Imports SystemShare
Imports ClientDataManage
Imports BasicEdit

Partial Public Class MDIForm4
    Inherits ImeForm

    ''' <summary>
    ''' Opens IntegralCash in query mode only when the user has query permission for iFuncID;
    ''' otherwise it shows message 60091.
    ''' </summary>
    Private Sub PSetGoods_Show(ByVal iFuncID As Integer)
        If objClientData.PChkPower(iFuncID, CommonMethod.EnumOprNo.iQuery) = True Then
            Dim objForm As New IntegralCash
            objForm.iFunID = 35020
            objForm.iFunctionID = iFuncID
            objForm.Name = iFuncID
            objForm.iOperationID = CommonMethod.EnumOprNo.iQuery
            PShowChildForm(objForm, iFuncID)
        Else
            objmsg.PMsgIDFromXml(60091)
        End If
    End Sub

    Private Sub bsSendMsg_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bsSendMsg.DoWork
        Dim strMess As String = ""
        Dim i As Integer
        ' DoWork runs on a worker thread; the control updates below are marshaled to the UI
        ' thread through Invoke.
        Control.CheckForIllegalCrossThreadCalls = False
        If BasicClientData.sHttpAdress <> "127.0.0.1" Then
            If ClientPara.iUserID > 0 Then
                strMess = objClientData.PClientChkMsg(ClientPara.iUserID)
            End If
            ' Empty text means nothing arrived, which also covers a user ID of zero or less, since
            ' no fetch happens then.
            If strMess <> "" Then
                Me.Invoke(New Action(Of String)(AddressOf PShowRecMsg), strMess)
                Dim path As String
                Try
                    path = Application.StartupPath + "\BELL.WAV"
                    ' Plays the bell twice, and any failure is swallowed so it cannot end the
                    ' worker.
                    For i = 0 To 1
                        PlaySound(path, 0, SND_FILENAME)
                    Next
                Catch ex As System.Exception
                End Try
            End If
        End If
    End Sub

    Private Sub PShowRecMsg(ByVal strMess As String)
        ' A send-permission ID of zero locks the reply box, send button and recipient list.
        If ClientPara.iSendInformID = 0 Then
            rtxInput.Enabled = False
            btnPSend.Enabled = False
            cmbJUserID.Enabled = False
        Else
            rtxInput.Enabled = True
            btnPSend.Enabled = True
            cmbJUserID.Enabled = True
        End If
        sText = strMess
        ' The flag is reset after one display, so only the first message after a user change sees
        ' it as True.
        PDisplayRecMsg(bChangeUser)
        bChangeUser = False
    End Sub


    Private Sub bsSendMsg_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bsSendMsg.RunWorkerCompleted

    End Sub

    Private Sub btnQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuery.Click
        ' Using disposes the dialog once ShowDialog returns.
        Using OBJFORM As New QueryMsg
            OBJFORM.ShowDialog()
        End Using
    End Sub

End Class
