''' <summary>货品（30900、30901）浏览；iPoolGoods 为货品池（即功能号）。</summary>
Public Class GoodsBrowseForm
    Inherits BrowseListForm

    Public oGoodsEditForm As Object
    Public iChooseID As Integer
    Public iPoolGoods As Integer

    Public Sub New()
        MyBase.New()
        sVTableName = "TGoods"
    End Sub

    Private Sub GoodsBrowseForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If iFunctionID = 0 Then iFunctionID = iPoolGoods
    End Sub

    Protected Overrides ReadOnly Property oEditForm() As Object
        Get
            Return oGoodsEditForm
        End Get
    End Property

End Class
