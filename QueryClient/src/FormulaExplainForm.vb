''' <summary>
''' Shows a help window for the spreadsheet formula functions and lets the user insert one. On load,
''' a string array is filled with one explanation per function, and the first list item is selected.
''' After that, each change of selection copies the matching text into the text box. A double-click
''' builds a formula from the first line of the selected explanation. It puts an account code in
''' place of 科目编码 when PPickAccount returns one, stores the result in Formula and closes the window.
''' The caller reads Formula only after the window closes.
''' </summary>
Public Class FormulaExplainForm

    ' 定义模块级别的数组。
    Private sFormulaExplain(20) As String

    ''' <summary>
    ''' The table has to be filled before SelectedIndex is set at the end, because setting it raises
    ''' SelectedIndexChanged, which reads the table.
    ''' </summary>
    Private Sub FormulaExplainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Array position i is the text for list item i, so list items must stay in this order. The
        ' first line of each entry must be "格式：" followed by the call syntax, because the
        ' double-click handler parses that line.
        sFormulaExplain(0) = "格式：PNC(科目编码,科目方向,年度)" + vbCrLf + vbCrLf + _
                             "功能：显示该科目所指定年度的年初余额；" + vbCrLf + vbCrLf + _
                             "示例：PNC(1001,1,2006)表示2006年的现金账户借方年初余额是多少" + vbCrLf + vbCrLf + _
                             "说明：科目方向=1时代表借方，=-1时代表贷方；" + vbCrLf + _
                             "　　　如果所指定科目方向跟本位方向相反，则余额显示相反数；" + vbCrLf + _
                             "　　　当年度=@Y时，表示获取当前会计年度的年初余额；" + vbCrLf + _
                             "　　　当年度=@Y1时，表示获取查询条件中起始年的年初余额；"
        sFormulaExplain(1) = "格式：PQC(科目编码,科目方向,年度,月份)" + vbCrLf + vbCrLf + _
                             "功能：显示该科目所指定年月的期初余额；" + vbCrLf + vbCrLf + _
                             "示例：PQC(1001,1,2006,3)表示2006年3月的现金账户借方期初余额是多少" + vbCrLf + vbCrLf + _
                             "说明：科目方向=1时代表借方，=-1时代表贷方；" + vbCrLf + _
                             "　　　如果所指定科目方向跟本位方向相反，则余额显示相反数；" + vbCrLf + _
                             "　　　当年度=@Y和月份=@M时，表示获取当前会计期间的期初余额；" + vbCrLf + _
                             "　　　当年度=@Y1和月份=@M1时，表示获取查询条件中起始月份的期初余额；"
        sFormulaExplain(2) = "格式：PQM(科目编码,科目方向,年度,月份,包含未记账凭证)" + vbCrLf + vbCrLf + _
                             "功能：显示该科目所指定年月的期末余额；" + vbCrLf + vbCrLf + _
                             "示例：PQM(1001,1,2006,3,1)表示2006年3月的现金账户借方期末余额是多少(包含未记账凭证)" + vbCrLf + vbCrLf + _
                             "说明：科目方向=1时代表借方，=-1时代表贷方；" + vbCrLf + _
                             "　　　如果所指定科目方向跟本位方向相反,则余额显示相反数；" + vbCrLf + _
                             "　　　当年度=@Y和月份=@M时，表示当前会计期间的期末余额；" + vbCrLf + _
                             "　　　当年度=@Y2和月份=@M2时，表示获取查询条件中结束月份的期末余额；" + vbCrLf + _
                             "　　　当包含未记账凭证=1时，表示包含未记账凭证，=0时则不包含；"
        sFormulaExplain(3) = "格式：PNFS(科目编码,科目方向,年度,包含未记账凭证)" + vbCrLf + vbCrLf + _
                             "功能：显示该科目所指定年度的累计发生额；" + vbCrLf + vbCrLf + _
                             "示例：PNFS(1001,1,2006,1)表示2006年现金账户借方累计发生金额是多少(包含未记账凭证)" + vbCrLf + vbCrLf + _
                             "说明：科目方向=1时代表借方，=-1时代表贷方；" + vbCrLf + _
                             "　　　如果所指定科目方向跟本位方向相反，仍显示所指定方向的累计发生额；" + vbCrLf + _
                             "　　　当年度=@Y时，表示当期会计年度累计发生额；" + vbCrLf + _
                             "　　　当年度=@Y1时，表示获取查询条件中起始年的累计发生额；" + vbCrLf + _
                             "　　　当包含未记账凭证=1时，包含未记账凭证，=0时则不包含；"
        sFormulaExplain(4) = "格式：PFS(科目编码,科目方向,起始年度,起始月份,结束年度,结束月份,包含未记账凭证)" + vbCrLf + vbCrLf + _
                             "功能：显示该科目所指定期间的累计发生额；" + vbCrLf + vbCrLf + _
                             "示例：PFS(1001,1,2006,3,2006,10,1)表示2006年3月至2006年10月现金账户借方累计发生金额是多少(包含未记账凭证)" + vbCrLf + vbCrLf + _
                             "说明：科目方向=1时代表借方，=-1时代表贷方；" + vbCrLf + _
                             "　　　如果所指定科目方向跟本位方向相反，仍显示所指定方向的累计发生额；" + vbCrLf + _
                             "　　　当年度=@Y和月份=@M时，表示包含当期会计期间在内的累计发生额；" + vbCrLf + _
                             "　　　当起始年度=@Y1，起始月份=@M1，结束年度=@Y2和结束月份=@M2时,表示所选择期间的累计发生额；"
        ' The PSum and PPlus format lines have no 科目编码, so double-clicking them inserts the syntax
        ' as written and never opens an account pick.
        sFormulaExplain(5) = "格式：PSum(起始单元格:结束单元格)" + vbCrLf + vbCrLf + _
                             "功能：显示所选区域数据的总和；" + vbCrLf + vbCrLf + _
                             "示例：PSum(A6:C8)表示单元格A6和C8所形成矩形区域数据的总和是多少" + vbCrLf + vbCrLf + _
                             "说明：如果所指定区域不存在或数据不是数值，则忽略不计；"
        sFormulaExplain(6) = "格式：PPlus(单元格1,单元格2,…,单元格n)" + vbCrLf + vbCrLf + _
                             "功能：显示所选单元格数据的总和；" + vbCrLf + vbCrLf + _
                             "示例：PPlus(A6,C8,N9)表示单元格A6、C8和N9的数据总和是多少" + vbCrLf + vbCrLf + _
                             "说明：如果所指定单元格不存在或数据不是数值，则忽略不计；"
        ' Entries 7 to 15 have only a format line and empty headings, but that format line is
        ' still enough for the double-click to insert them.
        sFormulaExplain(7) = "格式：PNCSL(科目编码,科目方向,年度)" + vbCrLf + vbCrLf + _
                             "功能：" + vbCrLf + vbCrLf + _
                             "示例：" + vbCrLf + vbCrLf + _
                             "说明："
        sFormulaExplain(8) = "格式：PQCSL(科目编码,科目方向,年度,月份)" + vbCrLf + vbCrLf + _
                             "功能：" + vbCrLf + vbCrLf + _
                             "示例：" + vbCrLf + vbCrLf + _
                             "说明："
        sFormulaExplain(9) = "格式：PQMSL(科目编码,科目方向,年度,月份) " + vbCrLf + vbCrLf + _
                             "功能：" + vbCrLf + vbCrLf + _
                             "示例：" + vbCrLf + vbCrLf + _
                             "说明："
        sFormulaExplain(10) = "格式：PNFSSL(科目编码,科目方向,年度)" + vbCrLf + vbCrLf + _
                             "功能：" + vbCrLf + vbCrLf + _
                             "示例：" + vbCrLf + vbCrLf + _
                             "说明："
        sFormulaExplain(11) = "格式：PFSSL(科目编码,科目方向,起始年度,起始月份,结束年度,结束月份)" + vbCrLf + vbCrLf + _
                             "功能：" + vbCrLf + vbCrLf + _
                             "示例：" + vbCrLf + vbCrLf + _
                             "说明："
        sFormulaExplain(12) = "格式：PJYH(科目编码,年度,月份,包含未记账凭证)" + vbCrLf + vbCrLf + _
                             "功能：" + vbCrLf + vbCrLf + _
                             "示例：" + vbCrLf + vbCrLf + _
                             "说明："
        sFormulaExplain(13) = "格式：PDYH(科目编码,年度,月份,包含未记账凭证)" + vbCrLf + vbCrLf + _
                             "功能：" + vbCrLf + vbCrLf + _
                             "示例：" + vbCrLf + vbCrLf + _
                             "说明："
        sFormulaExplain(14) = "格式：PJYHSL(科目编码,年度,月份,包含未记账凭证)" + vbCrLf + vbCrLf + _
                             "功能：" + vbCrLf + vbCrLf + _
                             "示例：" + vbCrLf + vbCrLf + _
                             "说明："
        sFormulaExplain(15) = "格式：PDYHSL(科目编码,年度,月份,包含未记账凭证)" + vbCrLf + vbCrLf + _
                             "功能：" + vbCrLf + vbCrLf + _
                             "示例：" + vbCrLf + vbCrLf + _
                             "说明："

        ' Setting the index raises SelectedIndexChanged, so the first explanation appears when the
        ' window opens.
        lstFormulaName.SelectedIndex = 0

    End Sub

    Private Sub lstFormulaName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFormulaName.SelectedIndexChanged
        ' The selected index is used directly as the array index, so list position and array
        ' position must match.
        txtFormulaExplain.Text = sFormulaExplain(lstFormulaName.SelectedIndex)
    End Sub


    ''' <summary>The formula picked, "" when the window is closed without one; the caller (the workbook) clears it after use.</summary>
    Public Formula As String = ""
    ''' <summary>The account tree (JID, JParentID, JAccCode, JAccName, JClassID) the account is picked from.</summary>
    Public objTreeDS As DataSet

    ''' <summary>
    ''' A double-click takes the function's format line, e.g. "格式：PNC(科目编码,科目方向,年度)" gives
    ''' "=PNC(科目编码,科目方向,年度)". An account picked from the tree (PPickAccount) takes the place of 科目编码.
    ''' </summary>
    Private Sub lstFormulaName_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFormulaName.DoubleClick
        ' A double-click on empty space leaves SelectedIndex at -1. Exiting here leaves Formula
        ' unchanged.
        If lstFormulaName.SelectedIndex < 0 Then Exit Sub
        ' Taking element 0 of the split keeps only the format line. Substring(3) then removes the
        ' three characters of "格式：". For example, "格式：PQMSL(科目编码,科目方向,年度,月份) " gives
        ' "PQMSL(科目编码,科目方向,年度,月份)" after Trim drops the trailing space.
        Dim sFormat As String = Split(sFormulaExplain(lstFormulaName.SelectedIndex), vbCrLf)(0).Substring(3).Trim
        ' An account is asked for only when the syntax has an account-code parameter and an
        ' account tree has been supplied. Otherwise the placeholder text stays in the formula.
        If sFormat.Contains("科目编码") AndAlso Not objTreeDS Is Nothing Then
            ' In this class PPickAccount always returns "", so a replacement happens only when a
            ' derived form overrides it.
            Dim sAccNo As String = PPickAccount()
            ' Replace swaps every occurrence of the placeholder, though each format line shown has
            ' just one.
            If sAccNo <> "" Then sFormat = sFormat.Replace("科目编码", sAccNo)
        End If
        ' The leading "=" is added here. For example, PFS with account 1001 becomes
        ' "=PFS(1001,科目方向,起始年度,起始月份,结束年度,结束月份,包含未记账凭证)".
        Formula = "=" & sFormat
        ' Formula is set only on this path. Closing the window any other way leaves Formula at its
        ' previous value.
        Me.Close()
    End Sub

    ''' <summary>The account code picked from objTreeDS; "" leaves 科目编码 in the formula. The workbook shows its account tree.</summary>
    Protected Overridable Function PPickAccount() As String
        ' An empty result tells the double-click handler to keep the 科目编码 placeholder.
        Return ""
    End Function

End Class
