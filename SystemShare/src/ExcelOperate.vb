' Reads sheet data from .xls workbooks through the Jet OLE DB provider, and fills Excel report
' templates through Excel automation. PImportDataFromExcel and PImportDataFromExcel2 load a sheet
' range into a DataSet, and PGetWholeSheetName lists a workbook's sheets. PReplaceExcelCell writes
' a template's bytes to a file under Tmp and opens it in a hidden Excel instance. It fills the
' first sheet with PFillDataByReport3, or with PFillDetailData followed by PFillData. Depending on
' its arguments, it then returns the saved bytes, returns a one-byte marker, or hands the open
' sheet and process back to the caller. Those fill steps share objFillDS, arrExteriorBooks and the
' formula filler; PReplaceExcelCell resets the first two on each call, and callers set the public
' sDept and sDate beforehand.
Imports System
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports System.Data.OleDb
Imports System.Collections
Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.Text.RegularExpressions

Public Class ExcelOperate

    ''' <summary>
    ''' Reads one range of one sheet, such as sheet "Sheet1" and range "A1:D20", with the query
    ''' "SELECT * FROM [Sheet1$A1:D20]" into a table named after the sheet. By the provider's
    ''' default, the range's first row supplies the column names. Any failure returns Nothing rather
    ''' than throwing.
    ''' </summary>
    Function PImportDataFromExcel(ByVal sSheetName As String, ByVal sStartToEnd As String, ByVal sFilePathAndName As String) As DataSet
        Dim adapter As New OleDbDataAdapter
        Dim conn As New OleDbConnection
        Dim ds As New DataSet
        Dim strConn As String
        Dim stxtSelect As String

        Try
            strConn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sFilePathAndName & ";Extended Properties=Excel 8.0"
            stxtSelect = "SELECT * FROM [" & sSheetName & "$" & sStartToEnd & "]"

            conn.ConnectionString = strConn
            conn.Open()
            adapter = New OleDbDataAdapter(stxtSelect, conn)
            adapter.Fill(ds, sSheetName)
        Catch ex As Exception
            ' The partly filled DataSet is dropped, so callers must test for Nothing.
            ds = Nothing
        Finally
            conn.Close()
        End Try

        Return ds
    End Function

    ''' <summary>
    ''' Reads the range one row at a time, and only handles single-letter columns. For "B3:E10", row
    ''' 3 gives the column names, and the loop copies rows 4 to 10 as data. Each query covers two
    ''' rows: the first is taken as the header, so row i+1 is the data row. Parse or query errors
    ''' return Nothing.
    ''' </summary>
    Function PImportDataFromExcel2(ByVal sSheetName As String, ByVal sStartToEnd As String, ByVal sFilePathAndName As String) As DataSet
        Dim adapter As New OleDbDataAdapter
        Dim conn As New OleDbConnection
        Dim ds As New DataSet
        Dim strConn As String
        Dim stxt, sBeginCol, sEndCol, stxt1, sBeginRow, sEndRow As String
        Dim iBeginCol, iEndCol, iBeginRow, iEndRow As Integer
        Dim i, j As Integer
        Dim drAddNewRow As DataRow
        Dim dt As DataTable
        Dim dsTemp2 As DataSet
        dsTemp2 = New DataSet

        Try
            strConn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sFilePathAndName & ";Extended Properties=Excel 8.0"
            ' Column letters are compared as lower-case character codes, so "B" gives 98 and "E"
            ' gives 101; the difference gives the column count.
            iBeginCol = Asc(StrConv(Mid(sStartToEnd, 1, 1), vbLowerCase))
            ' This briefly holds the 0-based index of the colon. Mid is 1-based, so +2 points at
            ' the first character after the colon. The variable is reused as the end row number
            ' further down.
            iEndRow = sStartToEnd.IndexOf(":")
            iEndCol = Asc(StrConv(Mid(sStartToEnd, iEndRow + 2, 1), vbLowerCase))
            stxt = Mid(sStartToEnd, 1, iEndRow)
            stxt = Trim(stxt)
            sBeginCol = Mid(stxt, 1, 1)
            ' The row number is everything after the column letter; a non-numeric part makes CInt
            ' throw, which ends in Nothing.
            iBeginRow = CInt(Mid(stxt, 2))
            stxt = Mid(sStartToEnd, iEndRow + 2)
            stxt = Trim(stxt)
            sEndCol = Mid(stxt, 1, 1)
            iEndRow = CInt(Mid(stxt, 2))

            conn.ConnectionString = strConn
            conn.Open()

            ' This first query covers only the begin row and the one below it; only its column
            ' captions are used.
            sStartToEnd = sBeginCol & iBeginRow.ToString & ":" & sEndCol & (iBeginRow + 1).ToString
            stxt = "SELECT * FROM [" & sSheetName & "$" & sStartToEnd & "]"
            adapter = New OleDbDataAdapter(stxt, conn)
            Dim dtSet As New DataSet
            adapter.Fill(dsTemp2, sSheetName)

            Dim dtTemp As New DataSet
            dt = New DataTable(sSheetName)
            dtTemp.Tables.Add(dt)

            ' Column count is iEndCol - iBeginCol + 1, so B..E gives 4 columns named from the
            ' begin row.
            For i = 0 To iEndCol - iBeginCol
                dt.Columns.Add(dsTemp2.Tables(0).Columns(i).Caption)
            Next

            ' For B3:E10, i runs from 3 to 9, adding 7 rows (sheet rows 4 to 10).
            For i = iBeginRow To iEndRow - 1
                sStartToEnd = sBeginCol & i.ToString & ":" & sEndCol & (i + 1).ToString
                stxt = "SELECT * FROM [" & sSheetName & "$" & sStartToEnd & "]"
                adapter = New OleDbDataAdapter(stxt, conn)

                dtSet = New DataSet
                adapter.Fill(dtSet, sSheetName)

                drAddNewRow = dt.NewRow
                For j = 0 To iEndCol - iBeginCol
                    ' Empty cells are skipped, so those columns keep the new row's default value.
                    If Not dtSet.Tables(0).Rows(0)(j) Is DBNull.Value Then
                        drAddNewRow(j) = dtSet.Tables(0).Rows(0)(j)
                    End If
                Next
                dt.Rows.Add(drAddNewRow)
                dtSet.Tables(0).Rows.Remove(dtSet.Tables(0).Rows(0))
            Next
            ' The copy carries the built table's schema and rows into the returned DataSet.
            ds = dtTemp.Copy

        Catch ex As Exception
            ds = Nothing
        Finally
            conn.Close()
        End Try

        Return ds

    End Function

    ''' <summary>
    ''' Lists sheet names from the provider's Tables schema. Only names ending in "$", or quoted
    ''' names ending in "$'", count as sheets; other entries are skipped. A workbook with no sheets
    ''' gives an empty array, and any failure gives Nothing.
    ''' </summary>
    Function PGetWholeSheetName(ByVal sFilePathAndName As String) As String()
        Dim conn As New OleDbConnection
        Dim dr As DataRow
        Dim dt As New DataTable
        Dim schemaName As Object() = Nothing
        Dim strConn As String
        Dim sSheetName As String()

        Try
            strConn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sFilePathAndName & ";Extended Properties=Excel 8.0"
            conn.ConnectionString = strConn
            conn.Open()

            dt = conn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, schemaName)
            ' The array is sized for every schema row first, then shrunk to the kept count.
            ReDim sSheetName(dt.Rows.Count - 1)
            Dim i As Integer
            For Each dr In dt.Rows
                If Mid(dr("TABLE_NAME"), 1, 1) = "'" AndAlso CStr(dr("TABLE_NAME")).EndsWith("$'") Then
                    ' Strips the quotes and the "$": "'My Sheet$'" (11 characters) becomes Mid
                    ' from 2 for 8, which is "My Sheet".
                    sSheetName(i) = Mid(dr("TABLE_NAME"), 2, Len(dr("TABLE_NAME")) - 3)
                    i = i + 1
                ElseIf CStr(dr("TABLE_NAME")).EndsWith("$") Then
                    ' "Sheet1$" (7 characters) becomes Mid from 1 for 6, which is "Sheet1".
                    sSheetName(i) = Mid(dr("TABLE_NAME"), 1, Len(dr("TABLE_NAME")) - 1)
                    i = i + 1
                End If
            Next
            ' With no kept names, i is 0 and this makes a zero-length array.
            ReDim Preserve sSheetName(i - 1)
        Catch ex As Exception
            sSheetName = Nothing
        Finally
            conn.Close()
        End Try

        Return sSheetName
    End Function

    ''' <summary>
    ''' The row must hold the template bytes in JExcel and the report type in JReportType, plus
    ''' JCode when bExportServer is set. With iReplaceType 2, the workbook stays open and the sheet,
    ''' process and temp file name go out through the ByRef parameters; the result is then Nothing,
    ''' and the caller must close Excel. With bExportServer, the filled file stays in Tmp. Otherwise
    ''' the saved file is read back, deleted and returned as bytes.
    ''' </summary>
    <CLSCompliant(False)> _
    Function PReplaceExcelCell(ByVal oExcelRow As DataRow, _
                               ByVal objFillDataSet As DataSet, _
                               Optional ByVal iReplaceType As Integer = 1, _
                               Optional ByRef oRefSheet As Excel.Worksheet = Nothing, _
                               Optional ByRef oRefProcess As Process = Nothing, _
                               Optional ByRef sRefFileName As String = Nothing, _
                               Optional ByVal bExportServer As Boolean = False, _
                               Optional ByVal iBeginYear As Integer = 0, _
                               Optional ByVal iBeginMonth As Integer = 0, _
                               Optional ByVal iEndYear As Integer = 0, _
                               Optional ByVal iEndMonth As Integer = 0, _
                               Optional ByVal objDetailDS As DataSet = Nothing, _
                               Optional ByVal sGroupByID As String = "") As Byte()
        ' Clearing the list makes PAddBookName open referenced workbooks again for this report.
        arrExteriorBooks.Clear()
        objFillDS = Nothing
        Dim oExcel As Excel.Application 'Excel
        Dim obook As Excel.Workbook     'Excel工作薄
        Dim oSheet As Excel.Worksheet   'Excel工作表
        Dim bExcel() As Byte
        bExcel = Nothing
        ' PFillData and PFillDataByReport3 read the fill data from this field, not from a
        ' parameter.
        objFillDS = objFillDataSet
        Dim fsSteam As FileStream
        Dim binreader As BinaryReader
        Dim binwriter As BinaryWriter
        ' For a long time such as 14:05:09, the temp name is "140509". Calls in the same second
        ' produce the same name.
        Dim sExcelFileName As String = Now.ToLongTimeString.Replace(":", "")
        If bExportServer Then       '如果导出到服务器则设置文件名
            sExcelFileName = oExcelRow("JCode")
        End If

        Dim iExcel(), ExcelBef() As Process
        Dim sLogic As SystemLogic
        Dim iProcess As Process

        ' PAddBookName also looks in this Tmp folder for referenced workbooks.
        If Not IO.Directory.Exists(Application.StartupPath & "\Tmp") Then
            IO.Directory.CreateDirectory(Application.StartupPath & "\Tmp")
        End If

        fsSteam = Nothing
        binwriter = Nothing
        Try
            ' FileMode.Create overwrites any earlier file with the same name.
            fsSteam = New FileStream(Application.StartupPath & "\Tmp\" & sExcelFileName & ".xls", FileMode.Create, FileAccess.ReadWrite)
            binwriter = New BinaryWriter(fsSteam)
            ' JExcel is used late-bound as a byte array, through its Length.
            binwriter.Write(oExcelRow("JExcel"), 0, oExcelRow("JExcel").Length)
        Catch ex As Exception
            ' A failed write returns Nothing; the Finally block still closes the stream.
            Return bExcel
        Finally
            If Not fsSteam Is Nothing Then
                fsSteam.Close()
            End If
            If Not binwriter Is Nothing Then
                binwriter.Close()
            End If
        End Try

        '操作Excel
        sLogic = New SystemLogic
        oExcel = Nothing
        iProcess = Nothing
        Try
            ' Excel process lists taken before and after creating the instance are passed to
            ' PGetProcess. The process it returns is the one killed on failure and after closing.
            ExcelBef = Process.GetProcessesByName("EXCEL")      '获取已打开Excel进程
            oExcel = New Excel.ApplicationClass                '建立Excel对象
            iExcel = Process.GetProcessesByName("EXCEL")        '获取此时Excel进程
            iProcess = sLogic.PGetProcess(iExcel, ExcelBef)     '返回新打开的Excel进程
            ' These settings keep the hidden instance from stopping on prompts or link-update
            ' questions.
            oExcel.DisplayAlerts = False
            oExcel.AskToUpdateLinks = False
            oExcel.Visible = False                              '设置Excel不可见
            obook = oExcel.Workbooks.Open(Application.StartupPath & "\Tmp\" & sExcelFileName & ".xls")       '打开指定Excel模板文件
            ' Only the first worksheet is filled.
            oSheet = obook.Worksheets(1)                       '设置为表一
            ' Type 3 reports expand one row per group. Other reports expand detail rows first, so
            ' PFillData's later scan of UsedRange also covers the inserted rows.
            If oExcelRow("JReportType") = 3 Then
                PFillDataByReport3(oSheet, objDetailDS, iBeginYear, iBeginMonth, iEndYear, iEndMonth, sGroupByID)
            Else
                PFillDetailData(oSheet, objDetailDS)                 '用指定的数据填充含有明细行的Excel表
                PFillData(oSheet, iBeginYear, iBeginMonth, iEndYear, iEndMonth) '用指定的数据填充Excel表
            End If

            ' Saving writes the filled sheet back to the same temp file, which is read or kept
            ' below.
            obook.Save()
        Catch ex As Exception
            ' Quit is guarded so that a failing Quit still lets the process kill and the file
            ' delete run before the error is rethrown.
            Try
                If Not oExcel Is Nothing Then
                    oExcel.Quit()
                End If
            Catch exQuit As Exception
            End Try
            If Not iProcess Is Nothing Then
                iProcess.Kill()                                 '销毁新打开的Excel进程
            End If
            If IO.File.Exists(Application.StartupPath & "\Tmp\" & sExcelFileName & ".xls") Then
                IO.File.Delete(Application.StartupPath & "\Tmp\" & sExcelFileName & ".xls")
            End If
            ' The original exception is rethrown after cleanup.
            Throw
        End Try
        If iReplaceType = 2 Then
            oRefSheet = oSheet
            oRefProcess = iProcess
            sRefFileName = sExcelFileName & ".xls"
            Return Nothing
        End If
        ' Killing the process found earlier ends the instance even if Quit left it running.
        obook.Close()
        oExcel.Quit()
        If Not iProcess Is Nothing Then
            iProcess.Kill()                                 '销毁新打开的Excel进程
        End If
        '########此处为导出到服务器代码##########
        If bExportServer Then
            ' A single zero byte tells the caller the file was exported; the file under the JCode
            ' name is not deleted.
            Dim bCurrent(0) As Byte
            bCurrent(0) = 0
            Return bCurrent
        End If
        '########此处为导出到服务器代码##########
        binreader = Nothing
        ' Read errors are swallowed, so the result can be Nothing; the temp file is deleted either
        ' way.
        Try
            fsSteam = New FileStream(Application.StartupPath & "\Tmp\" & sExcelFileName & ".xls", FileMode.Open, FileAccess.Read)
            binreader = New BinaryReader(fsSteam)
            bExcel = binreader.ReadBytes(fsSteam.Length)
        Catch ex As Exception
        Finally
            If Not fsSteam Is Nothing Then
                fsSteam.Close()
            End If
            If Not binreader Is Nothing Then
                binreader.Close()
            End If
        End Try

        If IO.File.Exists(Application.StartupPath & "\Tmp\" & sExcelFileName & ".xls") Then
            IO.File.Delete(Application.StartupPath & "\Tmp\" & sExcelFileName & ".xls")
        End If

        Return bExcel
    End Function

    '将DataSet的数据填充到明细行（标红行）
    Private Sub PFillDetailData(ByVal Sheet As Excel.Worksheet, ByVal objDetailDS As DataSet)
        ' The template row is the one carrying a comment with the marker text. Each data row gets
        ' a copy of it with placeholders replaced. With the marker at row 5 and three data rows,
        ' copies fill rows 5 to 7. The template, pushed down to row 8, becomes the totals row.
        ' Nothing happens without a DataSet or a marker.
        If Not objDetailDS Is Nothing Then
            Dim rgExcel As Excel.Range
            Dim rgInsert As Excel.Range
            Dim comDetailCell As Excel.Comment = Nothing
            '循环查找含有标记的单元格
            For Each comTemp As Excel.Comment In Sheet.Comments
                If comTemp.Text = "该行为明细行！" Then
                    comDetailCell = comTemp
                    Exit For
                End If
            Next
            If Not comDetailCell Is Nothing Then
                ' The range runs from column A to the marker's column, so a marker in D5 gives
                ' "A5:D5"; it is deleted when there are no rows.
                rgExcel = Sheet.Range("A" & comDetailCell.Parent.row & ":" & PGetColumnText(comDetailCell.Parent.column) & comDetailCell.Parent.row)
                '先判断是否有数据，如果没有则删除
                If objDetailDS.Tables(0).Rows.Count = 0 Then
                    rgExcel.Delete()
                    Exit Sub
                End If
                Dim temp As String = "A"
                ' This is the last used column: a used range starting at column 1 with 8 columns
                ' gives column 8, "H".
                Dim temp2 As String = PGetColumnText((Sheet.UsedRange().Columns.Count - 1) + Sheet.UsedRange.Column)
                Dim row As String = comDetailCell.Parent.row

                ' The whole template row, A to IV, is inserted each time, so the template shifts
                ' down one row per data row.
                rgInsert = Sheet.Range(temp & rgExcel.Row & ":IV" & rgExcel.Row)

                ' Removing the marker before copying keeps it out of every copied row.
                comDetailCell.Delete()
                Dim j As Integer = 0
                For Each drInsert As DataRow In objDetailDS.Tables(0).Rows
                    j = j + 1
                    ' A failure on one data row is ignored, which can leave that row partly
                    ' filled.
                    Try
                        rgInsert.Insert()
                        ' row is a string; adding numbers converts it, so "5" with j = 2 gives row
                        ' 6.
                        Dim rgcopy As Excel.Range = Sheet.Range(temp & (row + j - 1) & ":" & temp2 & (row + j - 1))
                        rgInsert.Copy(rgcopy)
                        For Each rgValueRange As Excel.Range In rgcopy.Cells                  '循环遍历单元格
                            If Not IsNothing(rgValueRange.Value2) Then                        '判断单元格是否有值
                                Dim sCellValue As String = rgValueRange.Value2.ToString
                                If sCellValue = "=P_DDEPTCODE()" Then                        '应收/应付部门代码
                                    ' The leading apostrophe makes Excel store the value as text,
                                    ' so codes and dates stay exactly as given.
                                    rgValueRange.Value2 = "'" & drInsert("JClassCode")
                                ElseIf sCellValue = "=P_DDEPTNAME()" Then                    '应收/应付部门名称
                                    rgValueRange.Value2 = "'" & drInsert("JClassName")
                                ElseIf sCellValue = "=P_DBILLDATE()" Then                    '业务日期
                                    rgValueRange.Value2 = "'" & drInsert("JBillDate")
                                ElseIf sCellValue = "=P_DBILLCODE()" Then                    '单据编号
                                    rgValueRange.Value2 = "'" & drInsert("JBillCode")
                                ElseIf sCellValue = "=P_DMEMO()" Then                        '摘要    
                                    rgValueRange.Value2 = "'" & drInsert("JMemo")
                                ElseIf sCellValue = "=P_DACCCODE()" Then                     '科目代码
                                    rgValueRange.Value2 = "'" & drInsert("JAccCode")
                                ElseIf sCellValue = "=P_DACCNAME()" Then                     '科目名称
                                    rgValueRange.Value2 = "'" & drInsert("JAccName")
                                ElseIf sCellValue = "=P_DDQTY()" Then                        '借方数量
                                    rgValueRange.Value2 = "'" & drInsert("JDebitQty")
                                ElseIf sCellValue = "=P_DCQTY()" Then                        '贷方数量
                                    rgValueRange.Value2 = "'" & drInsert("JCreditQty")
                                ElseIf sCellValue = "=P_DDAMT()" Then                        '借方金额
                                    rgValueRange.Value2 = "'" & drInsert("JDebitAmt")
                                ElseIf sCellValue = "=P_DCAMT()" Then                        '贷方金额
                                    rgValueRange.Value2 = "'" & drInsert("JCreditAmt")
                                ElseIf sCellValue = "=P_DACCTYPE()" Then                     '单据类型
                                    rgValueRange.Value2 = "'" & drInsert("JBillTypeName")
                                ElseIf sCellValue = "=P_DINPUTER()" Then                     '制单人
                                    rgValueRange.Value2 = "'" & drInsert("JInputrName")
                                ElseIf sCellValue = "=P_DCHKER()" Then                       '审核人
                                    rgValueRange.Value2 = "'" & drInsert("JChkrName")
                                ElseIf sCellValue = "=P_DMAKER()" Then                       '制单人
                                    rgValueRange.Value2 = "'" & drInsert("JMakerName")
                                ElseIf sCellValue = "=P_DCLIPPAGES()" Then                            '附件
                                    rgValueRange.Value2 = "'" & drInsert("JClipPages")
                                ElseIf sCellValue = "=P_DSETTLEMENTNAME()" Then              '结算方式
                                    rgValueRange.Value2 = "'" & drInsert("JSettlementName")
                                ElseIf sCellValue = "=P_DSETTLEMENTDATE()" Then              '结算日期
                                    rgValueRange.Value2 = "'" & drInsert("JSettlementDate")
                                ElseIf sCellValue = "=P_DPRICE()" Then              '单价
                                    rgValueRange.Value2 = "'" & drInsert("JPrice")
                                End If
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                Next

                ' The shifted template row becomes the totals row. Amount and quantity
                ' placeholders get column sums, the memo cell gets the total label, and other
                ' non-empty cells are cleared.
                Try
                    For Each rgValueRange As Excel.Range In rgInsert.Cells                  '循环遍历单元格
                        If Not IsNothing(rgValueRange.Value2) Then
                            Dim sCellValue As String = rgValueRange.Value2.ToString
                            If sCellValue = "=P_DMEMO()" Then                        '摘要    
                                rgValueRange.Value2 = "'合计"
                            ElseIf sCellValue = "=P_DDQTY()" Then                        '借方数量
                                ' Compute sums the whole column, for example debits of 10 and 20.5
                                ' give "'30.5".
                                rgValueRange.Value2 = "'" & objDetailDS.Tables(0).Compute("sum(JDebitQty)", "")
                            ElseIf sCellValue = "=P_DCQTY()" Then                        '贷方数量
                                rgValueRange.Value2 = "'" & objDetailDS.Tables(0).Compute("sum(JCreditQty)", "")
                            ElseIf sCellValue = "=P_DDAMT()" Then                        '借方金额
                                rgValueRange.Value2 = "'" & objDetailDS.Tables(0).Compute("sum(JDebitAmt)", "")
                            ElseIf sCellValue = "=P_DCAMT()" Then                        '贷方金额
                                rgValueRange.Value2 = "'" & objDetailDS.Tables(0).Compute("sum(JCreditAmt)", "")
                            Else
                                rgValueRange.Value2 = ""
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try

            End If
        End If
    End Sub

    Private sRegexText As String
    ''' <summary>
    ''' Shared by PFillData and PFillDataByReport3. Its data, date and department are copied in
    ''' before each use.
    ''' </summary>
    Private objFillRpeortFormula As New FillReportFormula
    Private sRegexTexts(50) As String

    ''' <summary>
    ''' Set by PReplaceExcelCell for each report.
    ''' </summary>
    Private objFillDS As DataSet

    '填充日期和部门
    '如果DataSet不为空，则说明有数据源则用账套返回的数据填充，否则用当前系统日期填充
    '如果返回的部门为空字符串，那么用当前所有部门的汇总数填充，包括新增的
    Private Sub PFillData(ByVal Sheet As Excel.Worksheet, Optional ByVal iBeginYear As Integer = 0, _
                         Optional ByVal iBeginMonth As Integer = 0, Optional ByVal iEndYear As Integer = 0, _
                         Optional ByVal iEndMonth As Integer = 0)

        ' Runs only when fill data with at least one table is present. Every non-empty cell in the
        ' used range is passed through PFillFormula with an empty filter. Errors on a cell are
        ' ignored, and the cell keeps its old value.
        If Not IsNothing(objFillDS) AndAlso objFillDS.Tables.Count > 0 Then
            objFillRpeortFormula.objFillDS = objFillDS
            ' sDate and sDept must be set on this instance before PReplaceExcelCell is called.
            objFillRpeortFormula.sDate = sDate
            objFillRpeortFormula.sDept = sDept
            Dim rgChange As Excel.Range
            rgChange = Sheet.UsedRange
            For Each rgValueRange As Excel.Range In rgChange.Cells                  '循环遍历单元格
                Try
                    If Not IsNothing(rgValueRange.Value2) Then                        '判断单元格是否有值
                        Dim bIsExterial As Boolean
                        ' Any external workbooks named in the cell are opened first, so the
                        ' rewritten link can resolve.
                        bIsExterial = PAddBookName(rgValueRange.Value2, Sheet)       '如果有跨账套则先添加账套
                        rgValueRange.Value2 = objFillRpeortFormula.PFillFormula(rgValueRange.Value2, iBeginYear, iBeginMonth, iEndYear, iEndMonth, "")
                        If bIsExterial Then
                            ' For cells that point to another workbook, the result is written as a
                            ' formula so Excel evaluates the link.
                            rgValueRange.Formula = rgValueRange.Value2
                        End If

                    End If
                Catch ex As Exception

                End Try
            Next
        End If

    End Sub

    ''' <summary>
    ''' Workbook names already handled in this report; each referenced workbook is opened at most
    ''' once.
    ''' </summary>
    Private arrExteriorBooks As New ArrayList
    ''' <summary>
    ''' Matches the start of an external reference, such as "='[Budget.xls]" in
    ''' "='[Budget.xls]Sheet1'!A1", with any case of the "xls" extension.
    ''' </summary>
    Private objRegex As New System.Text.RegularExpressions.Regex("\='\[.+\.[Xx][Ll][Ss]\]")
    Private Function PAddBookName(ByVal sCellValue As String, ByVal oSheet As Excel.Worksheet) As Boolean
        Dim bIsExterior As Boolean
        ' Only formulas (text starting with "=" and longer than one character) are checked;
        ' anything else returns False.
        If Not (Len(sCellValue) > 1 AndAlso sCellValue.Substring(0, 1).Equals("=")) Then
            Exit Function
        End If
        Dim objMatchCollection As System.Text.RegularExpressions.MatchCollection
        objMatchCollection = objRegex.Matches(sCellValue)
        Dim sBookName As String
        Dim sBookPath As String
        For x As Integer = 0 To objMatchCollection.Count - 1
            ' Removes the 3-character "='[" and the closing "]": "='[Budget.xls]" (14 characters)
            ' gives Substring(3, 10), which is "Budget.xls".
            sBookName = objMatchCollection.Item(x).Value.ToString.Substring(3, objMatchCollection.Item(x).Value.ToString.Length - 4)
            If Not arrExteriorBooks.Contains(sBookName) Then
                arrExteriorBooks.Add(sBookName)
                sBookPath = Application.StartupPath & "\Tmp\" & sBookName
                ' A workbook is opened only if a file with that name is in Tmp. The name is
                ' recorded either way, so it is not looked up again.
                If IO.File.Exists(sBookPath) Then
                    oSheet.Application.Workbooks.Open(sBookPath)
                End If
            End If

            ' True as soon as there is a match, even if no file was opened.
            bIsExterior = True
        Next

        Return bIsExterior
    End Function

    ''' <summary>
    ''' Turns a 1-based column number into letters, covering A to ZZ (1 to 702). For example, 27
    ''' gives "AA", 52 gives "AZ" and 53 gives "BA". Values below 1 make Mid throw.
    ''' </summary>
    Private Function PGetColumnText(ByVal iCol As Integer) As String
        Dim sTemp As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        If iCol <= 26 Then
            Return Mid(sTemp, iCol, 1)
        Else
            Dim dDivisor As Double = iCol / 26
            Dim icolRemainder As Integer
            ' For exact multiples of 26 the first letter moves back one: 52 gives 2-1 = 1 ("A")
            ' with remainder 0 mapped to 26 ("Z").
            If dDivisor = iCol \ 26 Then
                dDivisor = dDivisor - 1
            Else
                dDivisor = iCol \ 26
            End If
            icolRemainder = iCol Mod 26
            If icolRemainder = 0 Then
                icolRemainder = 26
            End If
            Return Mid(sTemp, CInt(dDivisor), 1) & Mid(sTemp, icolRemainder, 1)
        End If
    End Function

    ''' <summary>
    ''' Public values copied into the formula filler; report type 3 also puts them in place of
    ''' =PDATE() and =PDEPT().
    ''' </summary>
    Public sDept As String
    Public sDate As String

    '将DataSet的汇总数据填充到部门行
    Private Sub PFillDataByReport3(ByVal Sheet As Excel.Worksheet, ByVal oGroupDS As DataSet, ByVal iBeginYear As Integer, _
                                   ByVal iBeginMonth As Integer, ByVal iEndYear As Integer, ByVal iEndMonth As Integer, _
                                   ByVal sGroupByID As String)
        ' The marked row is repeated once per group row. Department placeholders get the group's
        ' code and name. Every other non-empty cell goes through PFillFormula with a filter for
        ' that group. Unlike detail reports, the template row is removed afterwards instead of
        ' becoming a totals row.
        Dim sWhere As String = ""
        If Not oGroupDS Is Nothing Then
            Dim rgExcel As Excel.Range
            Dim rgInsert As Excel.Range
            Dim comDetailCell As Excel.Comment = Nothing
            '循环查找含有标记的单元格
            For Each comTemp As Excel.Comment In Sheet.Comments
                If comTemp.Text = "该行为明细行！" Then
                    comDetailCell = comTemp
                    Exit For
                End If
            Next
            If Not comDetailCell Is Nothing Then
                ' Without fill data, the formula filler keeps whatever data, date and department
                ' it held before.
                If Not IsNothing(objFillDS) AndAlso objFillDS.Tables.Count > 0 Then
                    objFillRpeortFormula.objFillDS = objFillDS
                    objFillRpeortFormula.sDate = sDate
                    objFillRpeortFormula.sDept = sDept
                End If
                rgExcel = Sheet.Range("A" & comDetailCell.Parent.row & ":" & PGetColumnText(comDetailCell.Parent.column) & comDetailCell.Parent.row)
                '先判断是否有数据，如果没有则删除
                If oGroupDS.Tables(0).Rows.Count = 0 Then
                    rgExcel.Delete()
                    Exit Sub
                End If
                Dim temp As String = "A"
                Dim temp2 As String = PGetColumnText((Sheet.UsedRange().Columns.Count - 1) + Sheet.UsedRange.Column)
                Dim row As String = comDetailCell.Parent.row

                rgInsert = Sheet.Range(temp & rgExcel.Row & ":IV" & rgExcel.Row)

                comDetailCell.Delete()
                Dim it As Integer = 0

                For Each drInsert As DataRow In oGroupDS.Tables(0).Rows
                    it = it + 1
                    ' The value is appended unquoted: sGroupByID "JDeptID" with value 12 gives "
                    ' and JDeptID =12".
                    sWhere = " and " & sGroupByID & " =" & drInsert(sGroupByID)
                    Try
                        rgInsert.Insert()
                        Dim rgcopy As Excel.Range = Sheet.Range(temp & (row + it - 1) & ":" & temp2 & (row + it - 1))
                        rgInsert.Copy(rgcopy)
                        For Each rgValueRange As Excel.Range In rgcopy.Cells                  '循环遍历单元格
                            If Not IsNothing(rgValueRange.Value2) Then                        '判断单元格是否有值
                                Dim sCellValue As String = rgValueRange.Value2.ToString
                                If sCellValue = "=P_DDEPTCODE()" Then                        '应收/应付部门代码
                                    rgValueRange.Value2 = "'" & drInsert("JDeptCode")
                                ElseIf sCellValue = "=P_DDEPTNAME()" Then                    '应收/应付部门名称
                                    rgValueRange.Value2 = "'" & drInsert("JDeptName")
                                Else
                                    ' Each cell's formula is filled using the current group's
                                    ' filter.
                                    rgValueRange.Value2 = objFillRpeortFormula.PFillFormula(rgValueRange.Value2, iBeginYear, iBeginMonth, iEndYear, iEndMonth, sWhere) '变更参数
                                End If
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                Next

                ' After the loop the template row has been pushed below all inserted rows, so this
                ' removes only the template.
                rgInsert.Delete()

                ' Date and department placeholders anywhere in the used range are replaced after
                ' the group rows are filled.
                Sheet.UsedRange.Replace("=PDATE()", sDate)
                Sheet.UsedRange.Replace("=PDEPT()", sDept)
            End If
        End If
    End Sub

End Class
