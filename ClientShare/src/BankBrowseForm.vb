''' <summary>银行账户（30710）浏览；oBankBrowseForm 为配对的银行编辑窗体。</summary>
Public Class BankBrowseForm
    Inherits BrowseListForm

    Public oBankBrowseForm As Object

    Public Sub New()
        MyBase.New()
        sVTableName = "TBank"
    End Sub

    Protected Overrides ReadOnly Property oEditForm() As Object
        Get
            Return oBankBrowseForm
        End Get
    End Property

End Class
