''' <summary>由年、月、日得到日期串（sFormat 为空时为 yyyy-MM-dd）。</summary>
Public Class DateFormat

    Public Function PGetDate(ByVal iYear As Integer, ByVal iMonth As Integer, ByVal iDay As Integer, ByVal sFormat As String) As String
        Return PFormat(New Date(iYear, iMonth, iDay), sFormat)
    End Function

    ''' <summary>该月最后一天。</summary>
    Public Function PLastDateInMonth(ByVal iYear As Integer, ByVal iMonth As Integer, ByVal sFormat As String) As String
        Return PFormat(New Date(iYear, iMonth, Date.DaysInMonth(iYear, iMonth)), sFormat)
    End Function

    ''' <summary>该月最后一天（iDay 不用，与 PGetDate 参数一致）。</summary>
    Public Function PLastDateInMonth(ByVal iYear As Integer, ByVal iMonth As Integer, ByVal iDay As Integer, ByVal sFormat As String) As String
        Return PLastDateInMonth(iYear, iMonth, sFormat)
    End Function

    Private Function PFormat(ByVal dDate As Date, ByVal sFormat As String) As String
        Return dDate.ToString(IIf(sFormat Is Nothing OrElse sFormat = "", "yyyy-MM-dd", sFormat))
    End Function

End Class
