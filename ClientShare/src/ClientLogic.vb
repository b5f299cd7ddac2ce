Imports System.IO

''' <summary>客户端本机的公共处理。</summary>
Public Class ClientLogic

    ''' <summary>
    ''' 读取客户端程序目录下的 XML 数据文件（如 CFixInfo.XML），sCondition 为空时返回全部记录，否则返回第一个表中符合条件的记录。
    ''' </summary>
    Public Shared Function PSelectFromHostXml(ByVal sFileName As String, ByVal sCondition As String) As DataSet
        Dim oReadDS As New DataSet
        oReadDS.ReadXml(Path.Combine(Application.StartupPath, sFileName), XmlReadMode.ReadSchema)
        If sCondition = "" Then Return oReadDS
        Dim oRetDS As DataSet = oReadDS.Clone
        oRetDS.Merge(oReadDS.Tables(0).Select(sCondition))
        Return oRetDS
    End Function

    ''' <summary>窗体及其菜单中的“颜色”“尺码”换成用户自定义的名称。</summary>
    Public Shared Sub PCustomField(ByVal oForm As Form, ByVal sColor As String, ByVal sSize As String)
        PCustomText(oForm, sColor, sSize)
        If oForm.Menu IsNot Nothing Then PCustomMenu(oForm.Menu.MenuItems, sColor, sSize)
    End Sub

    Private Shared Sub PCustomText(ByVal oControl As Control, ByVal sColor As String, ByVal sSize As String)
        oControl.Text = oControl.Text.Replace("颜色", sColor).Replace("尺码", sSize)
        For Each oChild As Control In oControl.Controls
            PCustomText(oChild, sColor, sSize)
        Next
    End Sub

    Private Shared Sub PCustomMenu(ByVal oItems As Menu.MenuItemCollection, ByVal sColor As String, ByVal sSize As String)
        For Each oItem As MenuItem In oItems
            oItem.Text = oItem.Text.Replace("颜色", sColor).Replace("尺码", sSize)
            PCustomMenu(oItem.MenuItems, sColor, sSize)
        Next
    End Sub

End Class
