Namespace Global.SystemShare
    ''' <summary>
    ''' 权限检查用的操作号与固定功能号（MDIForm3_ShowForms 经 Imports SystemShare.CommonMethod 使用），
    ''' 值与其它主窗体直接写的数字相同：查询/打开 35010，修改 35020，自定义字段名 30186。
    ''' </summary>
    Public Class CommonMethod
        Public Enum EnumOprNo
            iQuery = 35010
            iUpdate = 35020
        End Enum
        Public Enum EnumFunNo
            iCustomField = 30186
        End Enum
    End Class
End Namespace
