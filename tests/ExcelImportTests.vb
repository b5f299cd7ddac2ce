Imports Xunit
Imports NPOI.HSSF.UserModel

' The Excel imports read a workbook over OleDb (the Jet stand-in stubs/OleDb): the sheets listed, a range
' read with its first row as the captions, by 012's ExcelOperate (015 导入Excel基础资料, through to the goods in
' the account set) and 009's (the wizard).
Public Class ExcelImportTests

    ' Sheet "Goods": a title row, the captions in row 2, two goods (their class code, column D, holds an apostrophe); and
    ' an empty sheet with a space in its name.
    Private Shared Function PWorkbook() As String
        Dim b As New HSSFWorkbook
        Dim s = b.CreateSheet("Goods")
        b.CreateSheet("My Sheet")
        s.CreateRow(0).CreateCell(0).SetCellValue("货品资料")
        Dim aRows = {New Object() {"JGoodsCode", "JGoodsName", "JPointSalePrice", "JClassCode"}, New Object() {"G01", "苹果", 2.5, "A'1"}, New Object() {"G02", "梨", 3.0, "A'1"}}
        For i = 0 To aRows.Length - 1
            Dim r = s.CreateRow(i + 1)
            For j = 0 To 3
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

    ' 015 账套管理 → 导入Excel基础资料 as a user goes through it: account set, goods, workbook, sheet and
    ' range, code/name/price and the class code (one with an apostrophe) matched; the goods land in the account set (9961).
    <Fact>
    Public Sub ServerImportPutsTheGoodsIntoTheAccountSet()
        Dim oServer = TestServer.PStartStandIn(), sError = "", iAcc = 9961
        Assert.True(TestServer.PCreateAccountSet("MELVARIX" & iAcc, sError) = 1, sError)
        Dim sList = IO.Path.Combine(Windows.Forms.Application.StartupPath, "SAccUnitSet.xml"), sOldList = IO.File.ReadAllText(sList)
        Dim oList As New DataSet : oList.ReadXml(sList) : oList.Tables(0).Rows.Add(iAcc, "Import", "MELVARIX" & iAcc, 0) : oList.WriteXml(sList, XmlWriteMode.WriteSchema)
        Dim oTimer As New Windows.Forms.Timer With {.Interval = 500} ' the result message is answered
        AddHandler oTimer.Tick, Sub()
                                    For Each f In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(x) x.Modal).ToArray : f.Close() : Next
                                End Sub
        Try
            Dim f As New RalraRix.ImportBasicData
            Dim c = Function(sName As String) CType(f.GetType().GetProperty(sName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f), Windows.Forms.Control)
            Dim bNext = Sub() CType(c("btnNext"), Windows.Forms.Button).PerformClick()
            f.Show()
            CType(c("cmbSeleAccUnit"), Windows.Forms.ComboBox).SelectedValue = iAcc
            CType(c("cmbSeleStock"), Windows.Forms.ComboBox).SelectedIndex = 2 ' 货品资料
            bNext()
            c("txtExcelPathAndName").Text = PWorkbook()
            bNext()
            Assert.Equal({"My Sheet", "Goods"}, CType(c("cmbSheetName"), Windows.Forms.ComboBox).Items.Cast(Of String))
            CType(c("cmbSheetName"), Windows.Forms.ComboBox).SelectedItem = "Goods"
            c("txtStartToEnd").Text = "A2:D4"
            bNext()
            For Each sField In {"JGoodsCode", "JGoodsName", "JPointSalePrice"}
                CType(c(sField), Windows.Forms.ComboBox).SelectedItem = sField
            Next
            CType(c("JClassCode1"), Windows.Forms.ComboBox).SelectedItem = "JClassCode"
            oTimer.Start()
            bNext()
            Using s As New Data.SqlClient.SqlConnection("data source=127.0.0.1," & oServer.iPort & ";initial Catalog=MELVARIX" & iAcc & ";user id=sa;password=sa")
                Dim t As New DataTable
                Call New Data.SqlClient.SqlDataAdapter("select JGoodsCode, JGoodsName, JPointSalePrice from TGoods order by JGoodsCode", s).Fill(t)
                Assert.Equal({"G01", "G02"}, t.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("JGoodsCode"))))
                Assert.Equal("梨", t.Rows(1)("JGoodsName"))
                Assert.Equal(3D, CDec(t.Rows(1)("JPointSalePrice")))
            End Using
        Finally
            oTimer.Stop()
            IO.File.WriteAllText(sList, sOldList)
            Call New DataAccess.AccountSet().PDropDataBase("MELVARIX" & iAcc)
        End Try
    End Sub

End Class
