''' <summary>供应商、客户（30700、30701、30750、30800）浏览。</summary>
Public Class SupClientBrowseForm
    Inherits BrowseListForm

    Public oSupClientForm As Object

    Public Sub New()
        MyBase.New()
        sVTableName = "TSupClient"
    End Sub

    ''' <summary>只列出本功能号（30700 客户、30800 供应商）的往来单位。</summary>
    Public Overrides Sub PFlashListBox()
        sVSelectCondition = " where JFunctionID = " & iFunctionID
        MyBase.PFlashListBox()
    End Sub

    Protected Overrides ReadOnly Property oEditForm() As Object
        Get
            Return oSupClientForm
        End Get
    End Property

End Class
