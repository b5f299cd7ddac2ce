''' <summary>
''' 职员（31200）、会员卡（31201、31203）、储值卡（30760、30761）、电子券（85045）浏览。
''' 会员预警：iChooseID 1 为 DayForNotice 天内过生日，3 为积分超出 Lower..Upper，4 为 DayBeforeInvalidation 天内到期。
''' </summary>
Public Class EmployeeBrowseForm
    Inherits BrowseListForm

    Public oEmployeeForm As Object
    Public iChooseID As Integer
    Public DayForNotice As Integer
    Public DayBeforeInvalidation As Integer
    Public YearOfDidntUsed As Integer
    Public Upper As Decimal
    Public Lower As Decimal

    Protected Overrides ReadOnly Property oEditForm() As Object
        Get
            Return oEmployeeForm
        End Get
    End Property

    Public Overrides Sub PFlashListBox()
        Select Case iFunctionID
            Case 31201, 31203
                sVTableName = "TMemberCard"
                Select Case iChooseID
                    Case 1
                        sVSelectCondition = " where JNoUse = 0 and datediff(day, getdate(), dateadd(year, datediff(year, JBirthday, getdate()), JBirthday)) between 0 and " & DayForNotice
                    Case 3
                        sVSelectCondition = " where JNoUse = 0 and (JIntegral > " & Upper.ToString(Globalization.CultureInfo.InvariantCulture) & " or JIntegral < " & Lower.ToString(Globalization.CultureInfo.InvariantCulture) & ")"
                    Case 4
                        sVSelectCondition = " where JNoUse = 0 and datediff(day, getdate(), JEndDate) between 0 and " & DayBeforeInvalidation
                    Case Else
                        sVSelectCondition = ""
                End Select
            Case 30760, 30761
                sVTableName = "TSaveCard"
            Case 85045
                sVTableName = "TEleTicket"
            Case Else
                sVTableName = "TEmployee"
        End Select
        MyBase.PFlashListBox()
    End Sub

End Class
