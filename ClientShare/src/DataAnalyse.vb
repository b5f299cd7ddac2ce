''' <summary>报表行数据的判断。</summary>
Public Class DataAnalyse

    ''' <summary>
    ''' 单元格值是否为实在的记录（可以下钻）：空、空串、以及小于等于 0 的数值（合计、小计、无分类行）都不是。
    ''' </summary>
    Public Function PIsSubstantial(ByVal oValue As Object) As Boolean
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return False
        Dim sValue As String = oValue.ToString.Trim
        If sValue = "" Then Return False
        If IsNumeric(sValue) Then Return CDec(sValue) > 0
        Return True
    End Function

End Class
