''' <summary>采购、销售计划浏览。</summary>
Public Class PurchSalePlanBrowseForm
    Inherits BrowseListForm

    Public oPurchSalePlanEditForm As Object

    Public Sub New()
        MyBase.New()
        sVTableName = "TPurchSalePlanBill"
    End Sub

    Protected Overrides ReadOnly Property oEditForm() As Object
        Get
            Return oPurchSalePlanEditForm
        End Get
    End Property

End Class
