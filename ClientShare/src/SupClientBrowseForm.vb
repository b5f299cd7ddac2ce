''' <summary>供应商、客户（30700、30701、30750、30800）浏览。</summary>
Public Class SupClientBrowseForm
    Inherits BrowseListForm

    Public oSupClientForm As Object

    Public Sub New()
        MyBase.New()
        sVTableName = "TSupClient"
    End Sub

    Protected Overrides ReadOnly Property oEditForm() As Object
        Get
            Return oSupClientForm
        End Get
    End Property

End Class
