''' <summary>会员卡输入窗体（前台录单时刷会员卡）；打开它的功能键代码不在本程序中。</summary>
Public Class frmInputMemberCard
    Inherits System.Windows.Forms.Form
End Class

''' <summary>挂单窗体（暂存、取回未收款的单据）；打开它的功能键代码不在本程序中。</summary>
Public Class frmTemporalBill
    Inherits System.Windows.Forms.Form
End Class

''' <summary>时限设置窗体（本机库 TimeLimit）；本程序中没有打开它的地方。</summary>
Public Class frmTimeLimitForm
    Inherits System.Windows.Forms.Form
End Class

''' <summary>
''' 本机库 PosDB.mdb 的升级：iVersion 是本程序要求的库版本（年.月.日期）。随本程序的升级步骤只到这个版本，
''' 没有要执行的步骤。
''' </summary>
Public Class PosUpGrade
    Public Sub PUpgradePosDB(ByVal iVersion As Integer)
    End Sub
End Class
