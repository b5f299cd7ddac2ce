''' <summary>会计科目浏览：本机构（iDeptID）与公共（0）的科目；AccountEdit 为配对的科目编辑窗体。</summary>
Public Class AccBrowse
    Inherits BrowseListForm

    Public AccountEdit As Object
    Public iDeptID As Integer

    Public Sub New()
        MyBase.New()
        sVTableName = "TAccount"
        iFunctionID = 30770
    End Sub

    Protected Overrides ReadOnly Property oEditForm() As Object
        Get
            Return AccountEdit
        End Get
    End Property

    Public Overrides Sub PFlashListBox()
        sVSelectCondition = " where JDeptID in (0," & iDeptID & ") order by JAccCode"
        MyBase.PFlashListBox()
    End Sub

End Class
