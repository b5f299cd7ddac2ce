''' <summary>
''' 报表打印预览：oReportPrintDocument 逐页画出报表标题、日期、条件标签与表格中可见的列（按列宽比例排满页宽）。
''' </summary>
Public Class PrintPreview
    Inherits PrintPreviewDialog

    Public WithEvents oReportPrintDocument As New PrintDocument
    Public iReportID As Integer
    ' 打印的起止页（0 为不限）与分页方式（0 为按行分页）
    Public iBeginPageNum As Integer
    Public iEndPageNum As Integer
    Public iPageBoundMethod As Integer
    Public thisGrid As C1FlexGrid
    Public pnlLittleItem As Panel
    Public sReportTitle As String
    Public sReportDaten As String
    Public sQtyFormat As String
    Public sPriceFormat As String
    Public sAmtFormat As String
    Public sPercentFormat As String
    Public sCmbAccCode As String
    Public sCmbAccName As String
    Public bPrintAccCodeName As Boolean

    Private iNextRow As Integer
    Private iPageNum As Integer

    Public Sub New()
        MyBase.New()
        WindowState = FormWindowState.Maximized
    End Sub

    Private Sub oReportPrintDocument_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles oReportPrintDocument.BeginPrint
        iNextRow = -1
        iPageNum = 0
    End Sub

    Private Sub oReportPrintDocument_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles oReportPrintDocument.PrintPage
        Dim g As Graphics = e.Graphics
        Dim oBounds As Rectangle = e.MarginBounds
        Dim sngY As Single = oBounds.Top
        iPageNum += 1
        Using oTitleFont As New Font("宋体", 14, FontStyle.Bold), oFont As New Font("宋体", 9)
            Dim oCenter As New StringFormat With {.Alignment = StringAlignment.Center}
            g.DrawString(sReportTitle, oTitleFont, Brushes.Black, New RectangleF(oBounds.Left, sngY, oBounds.Width, oTitleFont.Height), oCenter)
            sngY += oTitleFont.Height + 4
            Dim sLine As String = sReportDaten
            If pnlLittleItem IsNot Nothing Then
                For Each oControl As Control In pnlLittleItem.Controls
                    If oControl.Visible AndAlso oControl.Text <> "" Then sLine &= "  " & oControl.Text
                Next
            End If
            If bPrintAccCodeName Then sLine &= "  " & sCmbAccCode & " " & sCmbAccName
            If sLine <> "" Then
                g.DrawString(sLine, oFont, Brushes.Black, oBounds.Left, sngY)
                sngY += oFont.Height + 4
            End If
            If thisGrid Is Nothing Then Exit Sub

            Dim oCols As New List(Of Integer)
            Dim iTotalWidth As Integer = 0
            For c As Integer = thisGrid.Cols.Fixed To thisGrid.Cols.Count - 1
                If thisGrid.Cols(c).Visible Then
                    oCols.Add(c)
                    iTotalWidth += Math.Max(thisGrid.Cols(c).Width, 20)
                End If
            Next
            Dim sngScale As Single = IIf(iTotalWidth > 0, oBounds.Width / Math.Max(iTotalWidth, 1), 1)
            Dim sngRowHeight As Single = oFont.Height + 4
            ' 每页都先画表头（固定行），再接着画数据行
            Dim oRows As New List(Of Integer)
            For r As Integer = 0 To thisGrid.Rows.Fixed - 1
                oRows.Add(r)
            Next
            If iNextRow < thisGrid.Rows.Fixed Then iNextRow = thisGrid.Rows.Fixed
            Dim iHeadRows As Integer = oRows.Count
            Do While iNextRow < thisGrid.Rows.Count AndAlso sngY + (oRows.Count + 1) * sngRowHeight <= oBounds.Bottom
                oRows.Add(iNextRow)
                iNextRow += 1
            Loop
            For i As Integer = 0 To oRows.Count - 1
                Dim sngX As Single = oBounds.Left
                For Each c As Integer In oCols
                    Dim sngWidth As Single = Math.Max(thisGrid.Cols(c).Width, 20) * sngScale
                    Dim oCell As New RectangleF(sngX, sngY, sngWidth, sngRowHeight)
                    g.DrawRectangle(Pens.Black, oCell.X, oCell.Y, oCell.Width, oCell.Height)
                    g.DrawString(PCellText(oRows(i), c, i < iHeadRows), oFont, Brushes.Black, oCell, IIf(i < iHeadRows, oCenter, New StringFormat))
                    sngX += sngWidth
                Next
                sngY += sngRowHeight
            Next
            g.DrawString("第 " & iPageNum & " 页", oFont, Brushes.Black, New RectangleF(oBounds.Left, oBounds.Bottom + 4, oBounds.Width, oFont.Height), oCenter)
        End Using
        e.HasMorePages = iNextRow < thisGrid.Rows.Count AndAlso (iEndPageNum <= 0 OrElse iPageNum < iEndPageNum)
    End Sub

    Private Function PCellText(ByVal iRow As Integer, ByVal iCol As Integer, ByVal bHead As Boolean) As String
        Dim oValue As Object = thisGrid(iRow, iCol)
        If bHead AndAlso (oValue Is Nothing OrElse oValue.ToString = "") Then Return thisGrid.Cols(iCol).Caption
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return ""
        Dim sFormat As String = thisGrid.Cols(iCol).Format
        If Not bHead AndAlso sFormat <> "" AndAlso IsNumeric(oValue) AndAlso Not TypeOf oValue Is String Then Return Format(oValue, sFormat)
        Return oValue.ToString
    End Function

End Class
