''' <summary>货品（30900、30901）；iPoolGoodsID 为货品池，oGoodsForm 为配对的货品浏览窗体。</summary>
Public Class GoodsForm
    Inherits RecordEditForm

    Public iPoolGoodsID As Integer
    Public oGoodsForm As Object
    ' 货品照片（TGoods.JPhoto）：右边的图片框显示，“图片”按钮选图片文件读入
    Protected WithEvents picJPhoto As New PictureBox
    Protected WithEvents btnPPhoto As New Button

    Public Sub New()
        MyBase.New()
        PSetTables("货品", "TGoods", "")
        ' 照片不列在字段中（新记录为空）
        oNewValues("JPhoto") = DBNull.Value
        Dim pnlPhoto As New Panel With {.Dock = DockStyle.Right, .Width = 170}
        picJPhoto.Dock = DockStyle.Fill
        picJPhoto.SizeMode = PictureBoxSizeMode.Zoom
        btnPPhoto.Text = "图片..."
        btnPPhoto.Dock = DockStyle.Bottom
        pnlPhoto.Controls.AddRange(New Control() {picJPhoto, btnPPhoto})
        Controls.Add(pnlPhoto)
        Controls.SetChildIndex(pnlPhoto, Controls.GetChildIndex(pnlHead) + 1)
    End Sub

    Protected Overrides Sub PLoadRecord()
        MyBase.PLoadRecord()
        picJPhoto.Image = Nothing
        If objDataSet Is Nothing OrElse Not objDataSet.Tables(0).Columns.Contains("JPhoto") Then Exit Sub
        If Not IsDBNull(objDataSet.Tables(0).Rows(0)("JPhoto")) Then picJPhoto.Image = Image.FromStream(New IO.MemoryStream(CType(objDataSet.Tables(0).Rows(0)("JPhoto"), Byte())))
    End Sub

    Private Sub btnPPhoto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPPhoto.Click
        If objDataSet Is Nothing OrElse Not objDataSet.Tables(0).Columns.Contains("JPhoto") Then Exit Sub
        Using oDialog As New OpenFileDialog With {.Filter = "图片文件|*.jpg;*.jpeg;*.png;*.bmp;*.gif"}
            If oDialog.ShowDialog(Me) = DialogResult.OK Then PLoadPhoto(oDialog.FileName)
        End Using
    End Sub

    ''' <summary>图片文件读入 JPhoto 并显示。</summary>
    Private Sub PLoadPhoto(ByVal sFile As String)
        objDataSet.Tables(0).Rows(0)("JPhoto") = IO.File.ReadAllBytes(sFile)
        picJPhoto.Image = Image.FromStream(New IO.MemoryStream(CType(objDataSet.Tables(0).Rows(0)("JPhoto"), Byte())))
    End Sub

End Class

''' <summary>供应商、客户（30700、30701、30750、30800）；oSupCliEditForm 为配对的浏览窗体。</summary>
Public Class SuppplyForm
    Inherits RecordEditForm

    Public oSupCliEditForm As Object

    Public Sub New()
        MyBase.New()
        PSetTables("往来单位", "TSupClient", "")
    End Sub

    ''' <summary>新记录的 JFunctionID 为功能号（30700 客户、30800 供应商），浏览窗体按它分开列出。</summary>
    Protected Overrides Sub PLoadRecord()
        oNewValues("JFunctionID") = iFunctionID
        MyBase.PLoadRecord()
    End Sub

End Class

''' <summary>职员（31200）；oEmpEditForm 为配对的浏览窗体。</summary>
Public Class EmployeeForm
    Inherits RecordEditForm

    Public oEmpEditForm As Object

    Public Sub New()
        MyBase.New()
        PSetTables("职员", "TEmployee", "")
    End Sub

End Class

''' <summary>银行账户（30710）；oBankEditForm 为配对的浏览窗体。</summary>
Public Class BankEditForm
    Inherits RecordEditForm

    Public oBankEditForm As Object

    Public Sub New()
        MyBase.New()
        PSetTables("银行账户", "TBank", "")
    End Sub

End Class

''' <summary>电子券（85045）；oEleTicketBrowForm 为配对的浏览窗体。</summary>
Public Class EleTicketForm
    Inherits RecordEditForm

    Public oEleTicketBrowForm As Object

    Public Sub New()
        MyBase.New()
        PSetTables("电子券", "TEleTicket", "")
    End Sub

End Class

''' <summary>会员卡（31201）；oMerberCardForm 为配对的浏览窗体。</summary>
Public Class MerberCardForm
    Inherits RecordEditForm

    Public oMerberCardForm As Object

    Public Sub New()
        MyBase.New()
        PSetTables("会员卡", "TMemberCard", "")
    End Sub

End Class

''' <summary>固定资产、待摊费用项目（30720、30730）；oInOneAccItemBrowFrom 为配对的浏览窗体。</summary>
Public Class InOneAccItemForm
    Inherits RecordEditForm

    Public oInOneAccItemBrowFrom As Object

    Public Sub New()
        MyBase.New()
        PSetTables("费用项目", "TInOneAccount", "")
    End Sub

End Class

''' <summary>卖场促销方案（31202、31206）；oPromoSaleEditForm 为配对的浏览窗体。</summary>
Public Class PromoSaleEditForm
    Inherits RecordEditForm

    Public oPromoSaleEditForm As Object

    Public Sub New()
        MyBase.New()
        PSetTables("促销方案", "TPromoSale", "")
    End Sub

End Class

''' <summary>服务项目；oServiceItem 为配对的浏览窗体。</summary>
Public Class ServiceItem
    Inherits RecordEditForm

    Public oServiceItem As Object

    Public Sub New()
        MyBase.New()
        PSetTables("服务项目", "TGoods", "")
    End Sub

End Class

''' <summary>货品组成关系（31220、30909）。</summary>
Public Class ConstructionForm
    Inherits RecordEditForm

    Public Sub New()
        MyBase.New()
        PSetTables("组成关系", "TConstruction", "")
    End Sub

End Class

''' <summary>固定资产、待摊费用项目浏览（30720、30730）；oInOneAccItemForm 为配对的编辑窗体。</summary>
Public Class InOneAccItemBrowseForm
    Inherits BrowseListForm

    Public oInOneAccItemForm As Object

    Public Sub New()
        MyBase.New()
        Text = "费用项目"
        sVTableName = "TInOneAccount"
    End Sub

    Protected Overrides ReadOnly Property oEditForm() As Object
        Get
            Return oInOneAccItemForm
        End Get
    End Property

End Class

''' <summary>卖场促销方案浏览（31202、31206）；oPromoSaleBrowseForm 为配对的编辑窗体。</summary>
Public Class PromoSaleBrowseForm
    Inherits BrowseListForm

    Public oPromoSaleBrowseForm As Object

    Public Sub New()
        MyBase.New()
        Text = "促销方案"
        sVTableName = "TPromoSale"
    End Sub

    Protected Overrides ReadOnly Property oEditForm() As Object
        Get
            Return oPromoSaleBrowseForm
        End Get
    End Property

End Class
