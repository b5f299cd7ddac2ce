''' <summary>单据查询条件：单据类型 iBillFunctionID 在所选日期区间的条件 sVSelectCondition。</summary>
Public Class TSBillQueryConditionForm
    Inherits DateRangeForm

    Public iFunctionID As Integer
    Public iBillFunctionID As Integer
    Public sVSelectCondition As String

    Public Sub New()
        MyBase.New()
        Text = "单据查询"
    End Sub

    Protected Overrides Sub PSure()
        sVSelectCondition = " where JBillType = " & iBillFunctionID & " and JBillDate >= '" & dtpJBillDate1.Value.ToString("yyyy-MM-dd") & _
                            "' and JBillDate < '" & dtpJBillDate2.Value.AddDays(1).ToString("yyyy-MM-dd") & "'"
    End Sub

End Class
