''' <summary>货品组成关系（31220）浏览。</summary>
Public Class ConstructionBrowForm
    Inherits BrowseListForm

    Public oConstructionForm As Object

    Public Sub New()
        MyBase.New()
        sVTableName = "TConstruction"
    End Sub

    Protected Overrides ReadOnly Property oEditForm() As Object
        Get
            Return oConstructionForm
        End Get
    End Property

End Class
