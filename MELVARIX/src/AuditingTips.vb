''' <summary>
''' Shows a borderless tips window whose message text can hold bill codes in square brackets.
''' TrackBill pulls those codes out of rtbMessage, maps each to a bill type and a stored record
''' through objClientData, and fills cmbTrackBill. Choosing an entry there opens that bill in the
''' editor. objClientData is created in Load, so TrackBill must run after the form has loaded. The
''' form draws its own title, can be dragged by its surface, and shows pnlContainer only at full
''' width.
''' </summary>
Public Class AuditingTips

    Private Const WM_NCHITTEST As Integer = &H84
    Private Const HTCAPTION As Integer = 2

    Private pCurrent As Point ' 记录按下时鼠标位置
    Private bIsClick As Boolean = False '记录是否点击


    ''' <summary>
    ''' Created in Load; TrackBill reads bill types and bill records through it.
    ''' </summary>
    Private objClientData As ClientDataManage.ClientData

    ''' <summary>
    ''' 重绘窗体大小
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        ' The panel shows only when the width is exactly the maximum width; any narrower width
        ' hides it.
        If Me.Width = Me.MaximumSize.Width Then

            pnlContainer.Visible = True

        Else

            pnlContainer.Visible = False

        End If


    End Sub

    ''' <summary>
    ''' 自绘窗体背景
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        MyBase.OnPaintBackground(e)

        With e.Graphics
            .SmoothingMode = Drawing2D.SmoothingMode.HighQuality

            Using brShadow As New SolidBrush(Color.FromArgb(255, 0, 0, 0)), brText As New SolidBrush(Color.FromArgb(255, 255, 255, 255))
                ' The same text is drawn twice: first in black one pixel right and down as a
                ' shadow, then in white on top.
                .DrawString(Me.lblTitle.Text, Me.lblTitle.Font, brShadow, New Point(11, 5))
                .DrawString(Me.lblTitle.Text, Me.lblTitle.Font, brText, New Point(10, 4))
            End Using
        End With

    End Sub


    Private Sub AuditingTips_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        objClientData = New ClientDataManage.ClientData

    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        Select Case m.Msg
            ' Every hit test on the form surface answers caption, so dragging anywhere on it moves
            ' the window.
            Case WM_NCHITTEST
                m.Result = New IntPtr(HTCAPTION)
            Case Else
                MyBase.WndProc(m)
        End Select

    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter

        Me.PictureBox1.Image = My.Resources.Resources.close1

    End Sub

    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseLeave

        Me.PictureBox1.Image = Nothing

    End Sub

    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

        Me.Close()

    End Sub

    Private dsBill As DataSet
    ''' <summary>
    ''' 单据跟踪
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Sub TrackBill()

        If rtbMessage.Text <> "" Then

            Dim intStart As Integer
            Dim strBillCode As String = ""

            For intIndex As Integer = 0 To rtbMessage.TextLength - 1

                ' Find returns -1 when no "[" is left, so intStart becomes 0 and the scan ends.
                intStart = rtbMessage.Find("[", intIndex, RichTextBoxFinds.NoHighlight) + 1
                If intStart = 0 Then Exit For
                If rtbMessage.Text.IndexOf("]", intStart) < 0 Then Exit For
                strBillCode &= rtbMessage.Text.Substring(intStart, rtbMessage.Text.IndexOf("]", intStart) - intStart) & ";"
                ' This sets intIndex to the position of "]", and Next then resumes just past it.
                ' For "see [AB123] ok", "[" is at 4, so intStart is 5 and "]" is at 10. That
                ' yields "AB123;", and the next search starts at 11.
                intIndex = intStart + rtbMessage.Text.IndexOf("]", intStart) - intStart

            Next

            If strBillCode.Length > 0 Then

                Dim strCodes() As String = strBillCode.Remove(strBillCode.Length - 1, 1).Split(";"c)

                Dim dsBillInfo As DataSet = objClientData.PSelectByFields("TBillInfo", " JID, JName, JCode, JBillTable ", "")
                ' Copy keeps the TBillInfo columns for the result table, and Clear empties its
                ' rows.
                dsBill = dsBillInfo.Copy
                dsBill.Tables(0).Clear()

                For intIndex As Integer = 0 To strCodes.Length - 1

                    ' A code needs more than two characters. Its first two characters are matched
                    ' against JCode to find the bill type, so "AB123" looks up type "AB".
                    If strCodes(intIndex).Length > 2 Then

                        Dim drFind() As DataRow = dsBillInfo.Tables(0).Select("JCode = '" & strCodes(intIndex).Substring(0, 2) & "'")
                        If drFind.Length > 0 Then
                            Dim drIns As DataRow = dsBill.Tables(0).NewRow
                            drIns.ItemArray = drFind(0).ItemArray
                            drIns("JName") = drFind(0)("JName") & ": " & strCodes(intIndex)

                            ' JCode is overwritten with the JID of the matching record in that
                            ' type's bill table, or with DBNull when no record matches.
                            Dim dsFindByBillCode As DataSet = objClientData.PSelectByFields(CStr(drIns("JBillTable")), "JID", " WHERE JBillCode = '" & strCodes(intIndex).Replace("'", "''") & "' ")
                            If dsFindByBillCode IsNot Nothing AndAlso dsFindByBillCode.Tables(0).Rows.Count > 0 Then

                                drIns("JCode") = dsFindByBillCode.Tables(0).Rows(0)("JID")

                            Else

                                drIns("JCode") = DBNull.Value

                            End If

                            dsBill.Tables(0).Rows.Add(drIns)
                        End If
                    End If

                Next

                ' Codes with no stored record are dropped. The loop runs backwards so the row
                ' indices still to be visited are not shifted by each delete.
                For intRow As Integer = dsBill.Tables(0).Rows.Count - 1 To 0 Step -1
                    Dim ro As DataRow = dsBill.Tables(0).Rows(intRow)
                    If ro("JCode") Is DBNull.Value Then ro.Delete()
                Next

                Dim drBill As DataRow = dsBill.Tables(0).NewRow

                drBill("JID") = DBNull.Value
                drBill("JName") = "-单据跟踪-"
                drBill("JCode") = "0"
                drBill("JBillTable") = DBNull.Value
                ' A placeholder row goes at index 0. That is why the selection handler ignores
                ' index 0.
                dsBill.Tables(0).Rows.InsertAt(drBill, 0)

                ' DataSource is cleared before Items.Clear, because a list bound through
                ' DataSource cannot be cleared directly.
                cmbTrackBill.DataSource = Nothing
                cmbTrackBill.Items.Clear()
                cmbTrackBill.DataSource = dsBill.Tables(0)
                cmbTrackBill.DisplayMember = "JName"
                cmbTrackBill.ValueMember = "JCode"

            End If

        End If

    End Sub

    Private Sub cmbTrackBill_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTrackBill.SelectionChangeCommitted

        If cmbTrackBill.SelectedIndex > 0 Then

            Dim drFindBill() As DataRow = {CType(cmbTrackBill.SelectedItem, DataRowView).Row}

            If drFindBill.Length > 0 Then

                Dim fBillEdit As New BasicEdit.UseBillEditClass

                ' The first argument is the bill type's JID. The second is JCode, which TrackBill
                ' replaced with the record's JID.
                fBillEdit.PUseBillFormFromReport(CInt(drFindBill(0)("JID")), CInt(drFindBill(0)("JCode")), 1, 0, False)

            End If

        End If

    End Sub
End Class
