Imports Xunit
Imports NPOI.HSSF.UserModel

' The Excel imports read a workbook over OleDb (the Jet stand-in stubs/OleDb): the sheets listed, a range
' read with its first row as the captions, by 012's ExcelOperate (015 导入Excel基础资料) and 009's (the wizard).
Public Class ExcelImportTests

    ' Sheet "Goods": a title row, the captions in row 2, two goods; and an empty sheet with a space in its name.
    Private Shared Function PWorkbook() As String
        Dim b As New HSSFWorkbook
        Dim s = b.CreateSheet("Goods")
        b.CreateSheet("My Sheet")
        s.CreateRow(0).CreateCell(0).SetCellValue("货品资料")
        Dim aRows = {New Object() {"JGoodsCode", "JGoodsName", "JPointSalePrice"}, New Object() {"G01", "苹果", 2.5}, New Object() {"G02", "梨", 3.0}}
        For i = 0 To aRows.Length - 1
            Dim r = s.CreateRow(i + 1)
            For j = 0 To 2
                If TypeOf aRows(i)(j) Is String Then r.CreateCell(j).SetCellValue(CStr(aRows(i)(j))) Else r.CreateCell(j).SetCellValue(CDbl(aRows(i)(j)))
            Next
        Next
        Dim sFile = IO.Path.Combine(IO.Path.GetTempPath(), "ExcelImportTests.xls")
        Using f As New IO.FileStream(sFile, IO.FileMode.Create) : b.Write(f) : End Using
        Return sFile
    End Function

    <Fact>
    Public Sub ServerImportListsSheetsAndReadsARange()
        Dim sFile = PWorkbook(), o As New SystemShare.ExcelOperate
        Assert.Equal({"My Sheet", "Goods"}, o.PGetWholeSheetName(sFile)) ' in Jet's order of the names, 'My Sheet$' quoted
        Dim t = o.PImportDataFromExcel2("Goods", "A2:C4", sFile).Tables(0)
        Assert.Equal("JGoodsName", t.Columns(1).ColumnName)
        Assert.Equal(2, t.Rows.Count)
        Assert.Equal("梨", t.Rows(1)("JGoodsName"))
        Assert.Equal("3", t.Rows(1)("JPointSalePrice").ToString)
    End Sub

    <Fact>
    Public Sub WizardListsSheetsAndReadsARange()
        Dim sFile = PWorkbook(), o As New ExcelDataImport.ExcelOperate
        Assert.Equal({"My Sheet", "Goods"}, o.PGetWholeSheetName(sFile)) ' in Jet's order of the names, 'My Sheet$' quoted
        Dim t = o.PImportDataFromExcel("Goods", "A2:C4", sFile).Tables("Goods")
        Assert.Equal({"JGoodsCode", "JGoodsName", "JPointSalePrice"}, t.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal({"G01", "G02"}, t.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("JGoodsCode"))))
        Assert.Equal("2.5", t.Rows(0)("JPointSalePrice").ToString)
    End Sub

End Class
