''' <summary>会员卡积分清零：本机构中自所选日期起没有储值、积分往来的会员卡（不选日期时为全部会员卡）。</summary>
Public Class ClearCardIntegral
    Inherits ImeForm

    Private chkJUnused As New CheckBox With {.Text = "只清此日期以来未消费的卡：", .Checked = True}
    Private dtpJBillDate As New DateTimePicker With {.Format = DateTimePickerFormat.Short}
    Private objMsg As New MsgShow

    Public Sub New()
        MyBase.New()
        Text = "会员卡积分清零"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(360, 110)
        chkJUnused.SetBounds(12, 16, 200, 22)
        dtpJBillDate.SetBounds(216, 16, 130, 22)
        dtpJBillDate.Value = Today.AddYears(-1)
        Dim btnPSure As New Button With {.Text = "清零"}
        btnPSure.SetBounds(176, 70, 80, 26)
        AddHandler btnPSure.Click, AddressOf btnPSure_Click
        Dim btnPExit As New Button With {.Text = "退出", .DialogResult = DialogResult.Cancel}
        btnPExit.SetBounds(266, 70, 80, 26)
        Controls.AddRange(New Control() {chkJUnused, dtpJBillDate, btnPSure, btnPExit})
        CancelButton = btnPExit
    End Sub

    Private Sub btnPSure_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim sCondition(2) As String
        sCondition(1) = IIf(chkJUnused.Checked, " where JBillDate >= '" & dtpJBillDate.Value.ToString("yyyy-MM-dd") & "' ", "")
        sCondition(2) = ""
        If UISupportForm.objClientData.PClearCardIntegral(sCondition, ClientPara.iDeptID, ClientPara.iUserID) Then
            objMsg.PMsgIDFromXml(60020)
            Close()
        End If
    End Sub

End Class
