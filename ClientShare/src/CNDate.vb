Imports System.Globalization

''' <summary>日期的中文写法：公历日期、星期、农历日期。</summary>
Public Class CNDate

    Private ReadOnly dDate As Date
    Private Shared ReadOnly sGan() As String = {"甲", "乙", "丙", "丁", "戊", "己", "庚", "辛", "壬", "癸"}
    Private Shared ReadOnly sZhi() As String = {"子", "丑", "寅", "卯", "辰", "巳", "午", "未", "申", "酉", "戌", "亥"}
    Private Shared ReadOnly sMonth() As String = {"正", "二", "三", "四", "五", "六", "七", "八", "九", "十", "冬", "腊"}
    Private Shared ReadOnly sDigit() As String = {"", "一", "二", "三", "四", "五", "六", "七", "八", "九", "十"}

    Public Sub New(ByVal dMyDate As Date)
        dDate = dMyDate
    End Sub

    ''' <summary>如 2026年12月15日。</summary>
    Public Function GetDate() As String
        Return dDate.Year & "年" & dDate.Month & "月" & dDate.Day & "日"
    End Function

    ''' <summary>如 星期二。</summary>
    Public Function GetWeek() As String
        Return "星期" & "日一二三四五六".Substring(dDate.DayOfWeek, 1)
    End Function

    ''' <summary>农历，如 丙午年十月廿六；闰月写作 闰X月。</summary>
    Public Function GetCNDate() As String
        Dim oCalendar As New ChineseLunisolarCalendar
        Dim iYear As Integer = oCalendar.GetYear(dDate)
        Dim iMonth As Integer = oCalendar.GetMonth(dDate)
        Dim iDay As Integer = oCalendar.GetDayOfMonth(dDate)
        Dim iLeap As Integer = oCalendar.GetLeapMonth(iYear)
        Dim sLeap As String = ""
        ' 有闰月的年份，闰月及其后各月的序号比月份大 1
        If iLeap > 0 AndAlso iMonth >= iLeap Then
            If iMonth = iLeap Then sLeap = "闰"
            iMonth -= 1
        End If
        Dim iCycle As Integer = oCalendar.GetSexagenaryYear(dDate)
        Dim sYear As String = sGan(oCalendar.GetCelestialStem(iCycle) - 1) & sZhi(oCalendar.GetTerrestrialBranch(iCycle) - 1)
        Dim sDay As String
        Select Case iDay
            Case Is <= 10 : sDay = "初" & sDigit(iDay)
            Case Is < 20 : sDay = "十" & sDigit(iDay - 10)
            Case 20 : sDay = "二十"
            Case Is < 30 : sDay = "廿" & sDigit(iDay - 20)
            Case Else : sDay = "三十"
        End Select
        Return sYear & "年" & sLeap & sMonth(iMonth - 1) & "月" & sDay
    End Function

End Class
