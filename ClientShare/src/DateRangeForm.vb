''' <summary>日期区间对话框：起止日期与确定/取消（按钮随窗体下沿，子类加高窗体放它的条件栏）；按“确定”时调用 PSure，由查询条件窗体各自生成条件。</summary>
Public Class DateRangeForm
    Inherits ImeForm

    Protected dtpJBillDate1 As New DateTimePicker With {.Format = DateTimePickerFormat.Short}
    Protected dtpJBillDate2 As New DateTimePicker With {.Format = DateTimePickerFormat.Short}

    Public Sub New()
        MyBase.New()
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(320, 110)
        Dim lblJBillDate As New Label With {.Text = "日期：", .TextAlign = ContentAlignment.MiddleRight}
        lblJBillDate.SetBounds(4, 16, 50, 22)
        dtpJBillDate1.SetBounds(56, 16, 120, 22)
        dtpJBillDate1.Value = Today.AddDays(1 - Today.Day)
        dtpJBillDate2.SetBounds(186, 16, 120, 22)
        Dim btnPSure As New Button With {.Text = "确定", .DialogResult = DialogResult.OK, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        btnPSure.SetBounds(136, 70, 80, 26)
        AddHandler btnPSure.Click, Sub() PSure()
        Dim btnPCancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        btnPCancel.SetBounds(226, 70, 80, 26)
        Controls.AddRange(New Control() {lblJBillDate, dtpJBillDate1, dtpJBillDate2, btnPSure, btnPCancel})
        AcceptButton = btnPSure
        CancelButton = btnPCancel
    End Sub

    Protected Overridable Sub PSure()
    End Sub

End Class
