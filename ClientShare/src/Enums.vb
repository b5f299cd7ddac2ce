''' <summary>货品是否使用辅助属性（TGoods.JUseAuxID）。</summary>
Public Enum UseAuxID
    Null = 0
    Use = 1
End Enum

''' <summary>菜单、报表下钻时的操作号：账簿明细按查询权限（35060）。</summary>
Public Enum MenuDisplayJID
    AccDayBookD = 35060
End Enum

''' <summary>操作权限号：打开业务单据按新增权限（35010）。</summary>
Public Enum AccPowerType
    iChk = 35010
End Enum
