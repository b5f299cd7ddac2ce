''' <summary>操作日志（TUserLog）查询。</summary>
Public Class DailyBookForm
    Inherits BrowseListForm

    Public Sub New()
        MyBase.New()
        sVTableName = "TUserLog"
        sVSelectCondition = " order by JID desc"
        tbbPAdding.Visible = False
        tbbPModify.Visible = False
        tbbPDelete.Visible = False
    End Sub

End Class
