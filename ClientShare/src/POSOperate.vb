Imports System.IO.Ports

''' <summary>
''' 前台（POS）的小票打印与顾客显示屏：报表数据逐行打成小票（默认打印机，Windows 窗体打印）。
''' </summary>
Public Class POSOperate

    Private WithEvents oDocument As PrintDocument
    Private oLines As List(Of String)
    Private iNextLine As Integer
    ' 顾客显示屏串口
    Private oDispPort As SerialPort

    ''' <summary>本机收款汇总（61909 未上传单据、61911 日收款汇总等）。</summary>
    Public Sub PPrintLocalCollectedData(ByVal oTable As DataTable, ByVal iReportID As Integer)
        Dim sTitle As String
        Select Case iReportID
            Case 61909 : sTitle = "未上传单据收款汇总"
            Case 61904 : sTitle = "收款员日报"
            Case Else : sTitle = "收款汇总"
        End Select
        PPrintTable(sTitle, "", oTable)
    End Sub

    ''' <summary>营业员日报。</summary>
    Public Sub PPrintHandleDailyReport(ByVal oTable As DataTable)
        PPrintTable("营业员日报", "", oTable)
    End Sub

    ''' <summary>交班收款单：日期、收款员。</summary>
    Public Sub PPrnReliefsReport(ByVal oTable As DataTable, ByVal sDate As String, ByVal sInputrID As String)
        PPrintTable("交班收款", sDate & " 收款员:" & sInputrID, oTable)
    End Sub

    ''' <summary>销售明细。</summary>
    Public Sub PPrintSaleReport(ByVal oTable As DataTable, ByVal sDate As String)
        PPrintTable("销售明细", sDate, oTable)
    End Sub

    ''' <summary>启用顾客显示屏时，按设定的串口打开显示屏（2400 波特）；没有设备时不显示。</summary>
    Public Sub PSetDispRate()
        If Not ClientPara.iBuyerDisplay OrElse ClientPara.iComID <= 0 Then Exit Sub
        Try
            If oDispPort Is Nothing Then oDispPort = New SerialPort("COM" & ClientPara.iComID, 2400, Parity.None, 8, StopBits.One)
            If Not oDispPort.IsOpen Then oDispPort.Open()
        Catch ex As Exception
            oDispPort = Nothing
        End Try
    End Sub

    ''' <summary>小票：抬头（窗口标题）、标题、副标题、每行一条记录（各列标题:值）、收款员与打印时间。</summary>
    Private Sub PPrintTable(ByVal sTitle As String, ByVal sSubTitle As String, ByVal oTable As DataTable)
        oLines = New List(Of String)
        If ClientPara.sWindowsCaption <> "" Then oLines.Add(ClientPara.sWindowsCaption)
        oLines.Add(sTitle)
        If sSubTitle <> "" Then oLines.Add(sSubTitle)
        oLines.Add(New String("-"c, 32))
        For Each oRow As DataRow In oTable.Rows
            Dim oItems As New List(Of String)
            For Each oCol As DataColumn In oTable.Columns
                If Not IsDBNull(oRow(oCol)) AndAlso Not (oCol.ColumnName Like "*ID") AndAlso oRow(oCol).ToString <> "" Then oItems.Add(oCol.Caption & ":" & PText(oRow(oCol)))
            Next
            oLines.Add(String.Join(" ", oItems))
        Next
        oLines.Add(New String("-"c, 32))
        oLines.Add("收款员:" & ClientPara.sUserName & "  " & Now.ToString("yyyy-MM-dd HH:mm"))
        oDocument = New PrintDocument
        iNextLine = 0
        oDocument.Print()
    End Sub

    Private Function PText(ByVal oValue As Object) As String
        If TypeOf oValue Is Decimal OrElse TypeOf oValue Is Double Then Return Format(oValue, "0.00")
        If TypeOf oValue Is Date Then Return CDate(oValue).ToString("yyyy-MM-dd HH:mm")
        Return oValue.ToString
    End Function

    Private Sub oDocument_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles oDocument.PrintPage
        Using oFont As New Font("宋体", 9)
            Dim sngY As Single = e.MarginBounds.Top
            Dim oArea As New RectangleF(e.MarginBounds.Left, 0, e.MarginBounds.Width, e.MarginBounds.Height)
            Do While iNextLine < oLines.Count
                Dim sngHeight As Single = e.Graphics.MeasureString(oLines(iNextLine), oFont, CInt(oArea.Width)).Height
                If sngY + sngHeight > e.MarginBounds.Bottom AndAlso sngY > e.MarginBounds.Top Then Exit Do
                e.Graphics.DrawString(oLines(iNextLine), oFont, Brushes.Black, New RectangleF(oArea.Left, sngY, oArea.Width, sngHeight))
                sngY += sngHeight
                iNextLine += 1
            Loop
        End Using
        e.HasMorePages = iNextLine < oLines.Count
    End Sub

End Class
