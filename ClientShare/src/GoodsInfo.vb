''' <summary>货品库存信息查询。</summary>
Public Class GoodsInfo
    Inherits BrowseListForm

    Public Sub New()
        MyBase.New()
        sVTableName = "VGoodsStock"
        sVSelectCondition = ""
        tbbPAdding.Visible = False
        tbbPModify.Visible = False
        tbbPDelete.Visible = False
    End Sub

End Class
