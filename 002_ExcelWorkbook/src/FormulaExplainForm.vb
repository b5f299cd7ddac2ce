''' <summary>
''' What the workbook adds to 011's formula list (FormulaExplainForm.vb and .Designer.vb of 011, built in
''' here): picking a function fills the active cell with it.
''' </summary>
Partial Class FormulaExplainForm

    ''' <summary>The formula picked, "" when the window is closed without one; the workbook clears it after use.</summary>
    Public Formula As String = ""
    ''' <summary>The account tree (JID, JParentID, JAccCode, JAccName, JClassID) the account is picked from.</summary>
    Public objTreeDS As DataSet

    ''' <summary>
    ''' A double-click takes the function's format line, e.g. "格式：PNC(科目编码,科目方向,年度)" gives
    ''' "=PNC(科目编码,科目方向,年度)". An account picked from the tree takes the place of 科目编码.
    ''' </summary>
    Private Sub lstFormulaName_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFormulaName.DoubleClick
        If lstFormulaName.SelectedIndex < 0 Then Exit Sub
        Dim sFormat As String = Split(sFormulaExplain(lstFormulaName.SelectedIndex), vbCrLf)(0).Substring(3).Trim
        If sFormat.Contains("科目编码") AndAlso Not objTreeDS Is Nothing Then
            Dim oAccBrowse As New AccBrowse
            oAccBrowse.objTreeDS = objTreeDS
            oAccBrowse.ShowDialog()
            If oAccBrowse.sAccNo <> "" Then sFormat = sFormat.Replace("科目编码", oAccBrowse.sAccNo)
        End If
        Formula = "=" & sFormat
        Me.Close()
    End Sub

End Class
