''' <summary>按所选年月重新计算前台单据的会员积分。</summary>
Public Class ReCalPOSBillIntegral
    Inherits ImeForm

    Public iOperationID As Integer
    Private dtpJYearMonth As New DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "yyyy-MM", .ShowUpDown = True}
    Private objMsg As New MsgShow

    Public Sub New()
        MyBase.New()
        Text = "重算前台单据积分"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(300, 100)
        Dim lblJYearMonth As New Label With {.Text = "年月：", .TextAlign = ContentAlignment.MiddleRight}
        lblJYearMonth.SetBounds(12, 16, 80, 22)
        dtpJYearMonth.SetBounds(96, 16, 120, 22)
        If ClientPara.iCurYear > 0 Then dtpJYearMonth.Value = New Date(ClientPara.iCurYear, Math.Max(1, ClientPara.iCurMonth), 1)
        Dim btnPSure As New Button With {.Text = "重算"}
        btnPSure.SetBounds(116, 62, 80, 26)
        AddHandler btnPSure.Click, AddressOf btnPSure_Click
        Dim btnPExit As New Button With {.Text = "退出", .DialogResult = DialogResult.Cancel}
        btnPExit.SetBounds(206, 62, 80, 26)
        Controls.AddRange(New Control() {lblJYearMonth, dtpJYearMonth, btnPSure, btnPExit})
        CancelButton = btnPExit
    End Sub

    Private Sub btnPSure_Click(ByVal sender As Object, ByVal e As EventArgs)
        If UISupportForm.objClientData.PReCalPOSIntegral(dtpJYearMonth.Value.Year * 100 + dtpJYearMonth.Value.Month) >= 0 Then
            objMsg.PMsgIDFromXml(60020)
            Close()
        End If
    End Sub

End Class
