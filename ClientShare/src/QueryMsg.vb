''' <summary>信息查询：当前用户收到与发出的信息（TInformText）。</summary>
Public Class QueryMsg
    Inherits BrowseListForm

    Public Sub New()
        MyBase.New()
        sVTableName = "TInformText"
        tbbPAdding.Visible = False
        tbbPModify.Visible = False
        tbbPDelete.Visible = False
        StartPosition = FormStartPosition.CenterParent
    End Sub

    Public Overrides Sub PFlashListBox()
        sVSelectCondition = " where JUserID = " & ClientPara.iUserID & " or JSenderID = " & ClientPara.iUserID & " order by JSenderDate desc"
        MyBase.PFlashListBox()
    End Sub

End Class
