''' <summary>辅助属性分类（颜色、尺码等，30011、30031）。</summary>
Public Class TAuxClassForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("辅助属性", "TAuxClass")
    End Sub

End Class

''' <summary>会员等级体系（30052）。</summary>
Public Class IntegralGradeForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("会员等级", "TMemberLevel")
    End Sub

End Class

''' <summary>会员等级积分设置。</summary>
Public Class SetMemberLevel
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("会员等级积分", "TMemberLevelIntegral")
    End Sub

End Class

''' <summary>往来资金调整（33300、33200、33201）。</summary>
Public Class PayCollectAccForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("资金调整", "TPayCollectAcc")
    End Sub

End Class

''' <summary>柜台（POS）参数设置（20001）。</summary>
Public Class SetPosParaForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("柜台设置", "TPosPara")
    End Sub

End Class

''' <summary>自定义字段名称（30186）。</summary>
Public Class CustomFieldsName
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("自定义字段", "TCustomFieldsName")
    End Sub

End Class

''' <summary>货品分类折扣（30061）。</summary>
Public Class GoodsClassDiscForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("分类折扣", "TGoodsClassDisc")
    End Sub

End Class

''' <summary>往来单位货品价格（20021）。</summary>
Public Class SetSupClientPriceForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("往来单位价格", "TSupClientGoodsPrice")
    End Sub

End Class

''' <summary>部门价格（20004）。</summary>
Public Class SetDeptPriceForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("部门价格", "TGoodsPrice")
    End Sub

End Class

''' <summary>供应商采购周期（30080）。</summary>
Public Class SupPurcherPeriodForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("采购周期", "TPurcherPeriod")
    End Sub

End Class

''' <summary>部门配货设置（30070）。</summary>
Public Class DeptAllotOrderForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("部门配货", "TDeptAllotGoods")
    End Sub

End Class

''' <summary>自动配货参数（30090）。</summary>
Public Class AutoAllotParaForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("配货参数", "TAutoAllotPara")
    End Sub

End Class

''' <summary>业务通知设置（80011）：哪些单据操作通知哪些用户。</summary>
Public Class SetInformBasicForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("业务通知设置", "TInformBasic")
    End Sub

End Class

''' <summary>预警设置（80112）。</summary>
Public Class WarningInform
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("预警设置", "TWarningInform")
    End Sub

End Class

''' <summary>会员卡期初信息（30672）。</summary>
Public Class MemberCardIniForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("会员卡期初", "TMemberCard")
    End Sub

End Class

''' <summary>储值卡期初信息（30670）。</summary>
Public Class SaveCardIniForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("储值卡期初", "TSaveCard")
    End Sub

End Class

''' <summary>积分兑现货品（30625）。</summary>
Public Class IntegralCash
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("积分兑现", "TIntegralGoods")
    End Sub

End Class

''' <summary>重设成本价。</summary>
Public Class ReSetCostPrice
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("重设成本价", "TCurCostPrice")
    End Sub

End Class

''' <summary>结算方式（31100、31110、30630、30640、30660、30301、31010、30020、30628）。</summary>
Public Class SettlementForm
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("结算方式", "TSettlement")
    End Sub

End Class

''' <summary>服务项目与货品关系（30198）。</summary>
Public Class ServiceProduct
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("服务项目关系", "TServiceProductRelation")
    End Sub

End Class

''' <summary>货品套装（30902）。</summary>
Public Class frmGoodsSuitList
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("货品套装", "TGoodsSuitList")
    End Sub

End Class

''' <summary>导入单据的 Excel 格式（80110）。</summary>
Public Class TInComeExcelBillSet
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("导入格式设置", "TIncomeExcelBillSet")
    End Sub

End Class

''' <summary>Excel 报表设置（80131）。</summary>
Public Class ExcelReport
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("Excel报表", "TExcelReport")
    End Sub

End Class

''' <summary>短信格式（80134）。</summary>
Public Class SMFormat
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("短信格式", "TSMFormat")
    End Sub

End Class

''' <summary>门店资料（30903）：部门表，如自营机构资料（BasicSortForm）新门店取上级与类型，新增、改过的行逐行保存。</summary>
Public Class JalnoroShopEdit
    Inherits BasicSortForm

    Public Sub New()
        MyBase.New()
        PSetTable("门店", "TDepartment")
    End Sub

End Class

''' <summary>电子秤货品（30602）。</summary>
Public Class RlElectWeight
    Inherits BasicGridForm

    Public Sub New()
        MyBase.New()
        PSetTable("电子秤", "TGoods")
    End Sub

End Class
