''' <summary>单据查询条件：单据类型 iBillFunctionID 在所选日期区间的条件 sVSelectCondition。</summary>
Public Class TSBillQueryConditionForm
    Inherits ImeForm

    Public iFunctionID As Integer
    Public iBillFunctionID As Integer
    Public sVSelectCondition As String
    Private dtpJBillDate1 As New DateTimePicker With {.Format = DateTimePickerFormat.Short}
    Private dtpJBillDate2 As New DateTimePicker With {.Format = DateTimePickerFormat.Short}

    Public Sub New()
        MyBase.New()
        Text = "单据查询"
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(320, 110)
        Dim lblJBillDate As New Label With {.Text = "日期：", .TextAlign = ContentAlignment.MiddleRight}
        lblJBillDate.SetBounds(4, 16, 50, 22)
        dtpJBillDate1.SetBounds(56, 16, 120, 22)
        dtpJBillDate1.Value = Today.AddDays(1 - Today.Day)
        dtpJBillDate2.SetBounds(186, 16, 120, 22)
        Dim btnPSure As New Button With {.Text = "确定", .DialogResult = DialogResult.OK}
        btnPSure.SetBounds(136, 70, 80, 26)
        AddHandler btnPSure.Click, AddressOf btnPSure_Click
        Dim btnPCancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel}
        btnPCancel.SetBounds(226, 70, 80, 26)
        Controls.AddRange(New Control() {lblJBillDate, dtpJBillDate1, dtpJBillDate2, btnPSure, btnPCancel})
        AcceptButton = btnPSure
        CancelButton = btnPCancel
    End Sub

    Private Sub btnPSure_Click(ByVal sender As Object, ByVal e As EventArgs)
        sVSelectCondition = " where JBillType = " & iBillFunctionID & " and JBillDate >= '" & dtpJBillDate1.Value.ToString("yyyy-MM-dd") & _
                            "' and JBillDate < '" & dtpJBillDate2.Value.AddDays(1).ToString("yyyy-MM-dd") & "'"
    End Sub

End Class
