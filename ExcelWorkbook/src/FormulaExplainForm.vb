''' <summary>
''' The workbook's formula list: 011's FormulaExplainForm (QueryClient), with the account for 科目编码 picked
''' from the workbook's account tree.
''' </summary>
Public Class FormulaExplainForm
    Inherits QueryClient.FormulaExplainForm

    Protected Overrides Function PPickAccount() As String
        Dim oAccBrowse As New AccBrowse
        oAccBrowse.objTreeDS = objTreeDS
        oAccBrowse.ShowDialog()
        Return oAccBrowse.sAccNo
    End Function

End Class
