''' <summary>单据类型（值即 JBillType）</summary>
Public Enum eBillKind
    PurchIn = 1101                  '采购入库
    ClearCostPriceBill = 1106
    BadGoodsUploadBill = 1111
    ReturnBadGoodsBill = 1110
    GoodsSalesReturn = 1199         '销售退货
    Storager_Pick = 1202
    DepotIOBill = 1203              '调拨送货单
    GoodsGiveBackConfirm = 1204
    SurrogateSaleBill = 1206
    BadGoodsUploadConfirm = 1211
    P_SaleBill = 1216               '变价调拨单
    GoodsOrder = 1301
    GoodsPurcheck = 1303
    GoodsCheckIn = 1304
    GoodsCheckInConfirm = 1307
    GoodsPurcheckConfirm = 1309
    CostAdjBill = 1401              '成本调值单
    GoodsAdjBill = 1402
    InventoryBal = 1403             '盘存单
    GoodsInitBill = 1601
    CashInit = 1602
    AssetInitBill = 1704            '固定资产期初
    AssetIncreaseBill = 1701        '固定资产增加
End Enum

''' <summary>会员卡优惠方式（TMemberCardClass.JDiscID）</summary>
Public Enum eMemDisc
    Discount = 0                    '会员折扣
    Sale_1Price = 1                 '会员价
    MemSaleIntegral = 2             '消费金额折扣
    PointSale_Price = 3
    PuReturn_Price = 4
    Sale_4Price = 5
    Sale_5Price = 6
    Sale_6Price = 7
    Sale_7Price = 8
End Enum

''' <summary>返利方式（JReturnMethodType；0 为空行，4 为任务返利）</summary>
Public Enum ReturnMethodType
    Purch = 1
    Sale = 2
    Both = 3
End Enum

''' <summary>返利周期（JReturnTimeType）</summary>
Public Enum RebateTimeType
    Month = 1
    Quarter = 2
    Year = 3
End Enum

''' <summary>购销方式（JPurchSaleMethod）</summary>
Public Enum eSalesMethod
    SecurityImpresed = 4003
End Enum

''' <summary>商品主属性（JMainProductsMark）</summary>
Public Enum eMainProductsMark
    Combination_Goods = 12          '组合商品
End Enum

''' <summary>表格类型（JGridType）</summary>
Public Enum eGridType
    CheckGrid = 3003                '不含税价格表格
End Enum

''' <summary>单据操作（iOperationID）</summary>
Public Enum EnumBillOP
    ADD = 35010
End Enum

''' <summary>返回给客户端的错误号（负数为消息号）</summary>
Public Enum EnumErr
    ErrNotExistName = -25229
End Enum

''' <summary>窗体共用定义</summary>
Public Class frmClassDefine
    ''' <summary>刷卡器类型（ClientPara.iCardType）</summary>
    Public Enum CardTypeEnum
        NoCard = 0
        IC_HK90 = 1
        IC_Mifar = 2
        M2CardAndSFZ = 3
    End Enum
End Class
