Imports System.IO
Imports System.Xml

''' <summary>打印页面设置（纸张、边距取自 TPageSetup）与表格输出到 Excel 文件。</summary>
Public Class Print

    ' 自动刷新的预警窗口输出时不弹对话框，直接写到临时目录
    Public bThreadWaning As Boolean
    Private Const sNs As String = "urn:schemas-microsoft-com:office:spreadsheet"

    ''' <summary>选用名称为 sPaperName 的纸张（打印机没有此纸张时不变）。</summary>
    Public Sub PChoosePaperSize(ByVal oDocument As PrintDocument, ByVal sPaperName As String)
        If Not oDocument.PrinterSettings.IsValid Then Exit Sub ' 没有打印机：没有此纸张
        For Each oPaper As PaperSize In oDocument.PrinterSettings.PaperSizes
            If String.Equals(oPaper.PaperName, sPaperName, StringComparison.OrdinalIgnoreCase) OrElse oPaper.Kind.ToString = sPaperName Then
                oDocument.DefaultPageSettings.PaperSize = oPaper
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>TPageSetup 第一行：JLandscape，边距 JMarginLeft/Right/Top/Bottom（单位 0.1 毫米）。</summary>
    Public Sub PMarginSetup(ByVal oDocument As PrintDocument, ByVal oPageSetupDS As DataSet)
        If oPageSetupDS.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim oRow As DataRow = oPageSetupDS.Tables(0).Rows(0)
        oDocument.DefaultPageSettings.Landscape = CBool(oRow("JLandscape"))
        oDocument.DefaultPageSettings.Margins = New Margins(PToInch(oRow("JMarginLeft")), PToInch(oRow("JMarginRight")), PToInch(oRow("JMarginTop")), PToInch(oRow("JMarginBottom")))
    End Sub

    ''' <summary>0.1 毫米换成 1/100 英寸。</summary>
    Private Function PToInch(ByVal oValue As Object) As Integer
        Return CInt(Math.Round(CDec(oValue) * 100 / 254))
    End Function

    ''' <summary>输出到 Excel：表名、条件控件的文字、表格（iFixRows 为报表表头行数，表格的固定行即表头）。</summary>
    Public Sub PExportExcelByReport(ByVal oGrid As C1FlexGrid, ByVal sTitle As String, ByVal oControls() As Control, ByVal iFixRows As Integer)
        Dim sFile As String
        If bThreadWaning Then
            sFile = Path.Combine(Path.GetTempPath, PSafeName(sTitle) & ".xls")
        Else
            Dim oDialog As New SaveFileDialog
            oDialog.Filter = "Excel 文件 (*.xls)|*.xls"
            oDialog.FileName = PSafeName(sTitle) & ".xls"
            If oDialog.ShowDialog <> DialogResult.OK Then Exit Sub
            sFile = oDialog.FileName
        End If
        PWriteSheet(oGrid, sTitle, oControls, sFile)
        If Not bThreadWaning Then MessageBox.Show("已输出到 " & sFile, "提示")
    End Sub

    Public Sub PLoadToExcel(ByVal oGrid As C1FlexGrid, ByVal oControls() As Control, ByVal sTitle As String)
        PExportExcelByReport(oGrid, sTitle, oControls, oGrid.Rows.Fixed)
    End Sub

    Private Function PSafeName(ByVal sName As String) As String
        For Each c As Char In Path.GetInvalidFileNameChars
            sName = sName.Replace(c, "_"c)
        Next
        Return IIf(sName = "", "Report", sName)
    End Function

    ''' <summary>Excel 2003 XML 表格：标题行、条件行、表头行（取固定行，空时取列标题）、各数据行（只含可见列）。</summary>
    Private Sub PWriteSheet(ByVal oGrid As C1FlexGrid, ByVal sTitle As String, ByVal oControls() As Control, ByVal sFile As String)
        Dim oSettings As New XmlWriterSettings
        oSettings.Indent = True
        Using oWriter As XmlWriter = XmlWriter.Create(sFile, oSettings)
            oWriter.WriteProcessingInstruction("mso-application", "progid=""Excel.Sheet""")
            oWriter.WriteStartElement("Workbook", sNs)
            oWriter.WriteStartElement("Worksheet", sNs)
            oWriter.WriteAttributeString("ss", "Name", sNs, "Sheet1")
            oWriter.WriteStartElement("Table", sNs)
            PWriteRow(oWriter, New Object() {sTitle})
            Dim oTexts As New List(Of Object)
            For Each oControl As Control In oControls
                If oControl IsNot Nothing AndAlso oControl.Text <> "" Then oTexts.Add(oControl.Text)
            Next
            If oTexts.Count > 0 Then PWriteRow(oWriter, oTexts.ToArray)
            Dim oCols As New List(Of Integer)
            For c As Integer = oGrid.Cols.Fixed To oGrid.Cols.Count - 1
                If oGrid.Cols(c).Visible Then oCols.Add(c)
            Next
            For r As Integer = 0 To oGrid.Rows.Count - 1
                Dim oValues As New List(Of Object)
                For Each c As Integer In oCols
                    Dim oValue As Object = oGrid(r, c)
                    If r < oGrid.Rows.Fixed AndAlso (oValue Is Nothing OrElse oValue.ToString = "") Then oValue = oGrid.Cols(c).Caption
                    oValues.Add(oValue)
                Next
                PWriteRow(oWriter, oValues.ToArray)
            Next
            oWriter.WriteEndElement()
            oWriter.WriteEndElement()
            oWriter.WriteEndElement()
        End Using
    End Sub

    Private Sub PWriteRow(ByVal oWriter As XmlWriter, ByVal oValues() As Object)
        oWriter.WriteStartElement("Row", sNs)
        For Each oValue As Object In oValues
            oWriter.WriteStartElement("Cell", sNs)
            oWriter.WriteStartElement("Data", sNs)
            ' 是否字段（bit）写成 1/0，同数据库
            If TypeOf oValue Is Boolean Then oValue = IIf(CBool(oValue), 1, 0)
            If oValue IsNot Nothing AndAlso Not IsDBNull(oValue) AndAlso Not TypeOf oValue Is String AndAlso IsNumeric(oValue) Then
                oWriter.WriteAttributeString("ss", "Type", sNs, "Number")
                oWriter.WriteString(Convert.ToString(oValue, Globalization.CultureInfo.InvariantCulture))
            Else
                oWriter.WriteAttributeString("ss", "Type", sNs, "String")
                oWriter.WriteString(IIf(oValue Is Nothing OrElse IsDBNull(oValue), "", Convert.ToString(oValue)))
            End If
            oWriter.WriteEndElement()
            oWriter.WriteEndElement()
        Next
        oWriter.WriteEndElement()
    End Sub

End Class
