' Sets up the import form's state and releases its designer components. The constructor creates
' the Excel and data-access helpers and empty datasets, fills three parallel name tables, then
' calls InitializeComponent; Dispose frees the components before the base form disposes.
Imports System.Data.OleDb
Imports System.Windows.Forms
Partial Public Class ImportBasicData
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Me.oExcelOperate = New ExcelOperate
        Me.oDataAccess = New DataAccess

        Me.oImportDataSet = New DataSet
        Me.oImportDSCopy = New DataSet
        Me.oTargetDataSet = New DataSet
        Me.sMsg = ""
        Me.sTip = ""

        Me.oSeleStockDT = New DataTable
        ' Row 0 holds the 14 import category names and row 1 their positions 0 to 13, stored as
        ' strings; the other two tables keep the same order, so one index finds a category in any
        ' language.
        sChrField = New String(1, 13) {{"货品分类", "供应商资料", "客户资料", "货品资料", "会员卡分类", "会员资料", "颜色组", "颜色资料", "尺码组", "尺码资料", "颜色组颜色关联", "尺码组尺码关联", "手工条码", "品牌资料"}, {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13}}
        ' StrConv with locale 2052 turns each simplified name into traditional Chinese, keeping
        ' the column order of sChrField.
        sTraField = New String(1, 13) {{StrConv("货品分类", VbStrConv.TraditionalChinese, 2052), StrConv("供应商资料", VbStrConv.TraditionalChinese, 2052), StrConv("客户资料", VbStrConv.TraditionalChinese, 2052), StrConv("货品资料", VbStrConv.TraditionalChinese, 2052), StrConv("会员卡分类", VbStrConv.TraditionalChinese, 2052), StrConv("会员资料", VbStrConv.TraditionalChinese, 2052), StrConv("颜色组", VbStrConv.TraditionalChinese, 2052), StrConv("颜色资料", VbStrConv.TraditionalChinese, 2052), StrConv("尺码组", VbStrConv.TraditionalChinese, 2052), StrConv("尺码资料", VbStrConv.TraditionalChinese, 2052), StrConv("颜色组颜色关联", VbStrConv.TraditionalChinese, 2052), StrConv("尺码组尺码关联", VbStrConv.TraditionalChinese, 2052), StrConv("手工条码", VbStrConv.TraditionalChinese, 2052), StrConv("品牌资料", VbStrConv.TraditionalChinese, 2052)}, {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13}}
        sEnField = New String(1, 13) {{"Goods sort", "upplier info", "Client info", "Goods info", "MemberCard sort", "Member info", "ColorGroup info", "Color info", "SizeGroup info", "Size info", "ColorGroup&ColorRelation", "SizeGroup&SizeRelation", "HandworkBarCode", "Brand info"}, {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13}}

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose call, not during finalization.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

End Class
