''' <summary>Excel 打印模板：文件名及文件内容（服务器与客户端之间传送）</summary>
<Serializable()> Public Structure ExcelStyle
    Public Name As String
    Public File() As Byte
End Structure

''' <summary>Excel 打印模板列表项：文件名及模板名</summary>
<Serializable()> Public Structure ExcelStyleFile
    Public FileName As String
    Public StyleName As String
End Structure
