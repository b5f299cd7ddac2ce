' Reads a rectangular cell range from one worksheet of an Excel workbook into a DataSet through
' OLE DB, and lists a workbook's worksheet names. Both methods pick the Ace provider for .xlsx
' paths and Jet otherwise, open a connection and always close it in Finally. PGetWholeSheetName
' returns names without the trailing "$", which is the form PImportDataFromExcel expects because
' it appends "$" itself. On any exception both methods show the exception text in a message box
' and return Nothing.
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Data
Public Class ExcelOperate
    ''' <summary>
    ''' Fills the result one row at a time, with a separate OLE DB query for each two-row slice of
    ''' the range; sStartToEnd must look like "A1:C4", a single column letter followed by a row
    ''' number on each side of the colon.
    ''' </summary>
    Public Function PImportDataFromExcel(ByVal sSheetName As String, ByVal sStartToEnd As String, ByVal sFilePathAndName As String) As DataSet
        Dim Conn As OleDbConnection
        Dim myDSet As DataSet, myDSetPartTwo As DataSet
        Dim resultDSet As DataSet
        Dim resultDTable As DataTable
        Dim myOleDbDataAdapter As New OleDbDataAdapter
        Conn = New OleDbConnection
        PImportDataFromExcel = New DataSet
        myDSetPartTwo = New DataSet
        resultDSet = New DataSet
        ' The table is named after the sheet, and the caller gets a copy of the DataSet that holds
        ' it.
        resultDTable = New DataTable(sSheetName)
        resultDSet.Tables.Add(resultDTable)
        Try
            Dim connStr As String
            Dim sSQL As String
            ' The match ignores case, so ".XLSX" also opens through Ace; any other name opens
            ' through Jet.
            If sFilePathAndName.EndsWith(".xlsx", System.StringComparison.OrdinalIgnoreCase) = True Then
                connStr = "Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & sFilePathAndName & ";Extended Properties=Excel 8.0"
            Else
                connStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sFilePathAndName & ";Extended Properties=Excel 8.0"
            End If
            Dim iStart As Integer
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim startArrangeNum As Integer
            Dim endArrangeNum As Integer
            Dim iStartRow As Integer
            Dim iEndRow As Integer
            Dim tempRow As DataRow
            ' The lowercase character codes of the two column letters give the column span, so
            ' "a1:C4" yields 99 - 97 = 2 and the loops run k = 0 to 2, which is three columns.
            startArrangeNum = Asc(StrConv(Mid(sStartToEnd, 1, 1), VbStrConv.Lowercase))
            iStart = sStartToEnd.IndexOf(":")
            endArrangeNum = Asc(StrConv(Mid(sStartToEnd, iStart + 2, 1), VbStrConv.Lowercase))
            Dim sStartCell As String
            ' IndexOf is zero-based, so taking iStart characters from position 1 returns
            ' everything before the colon.
            sStartCell = Mid(sStartToEnd, 1, iStart)
            sStartCell = Trim(sStartCell)
            Dim sStartColLetter As String
            sStartColLetter = Mid(sStartCell, 1, 1)
            iStartRow = CInt(Mid(sStartCell, 2))
            Dim sEndCell As String
            Dim sEndColLetter As String
            sEndCell = Mid(sStartToEnd, iStart + 2)
            sEndCell = Trim(sEndCell)
            sEndColLetter = Mid(sEndCell, 1, 1)
            iEndRow = CInt(Mid(sEndCell, 2))
            Conn.ConnectionString = connStr
            Conn.Open()
            ' This two-row query is used only to read column captions, because the provider takes
            ' the first row of a queried range as headers.
            sStartToEnd = sStartColLetter & iStartRow.ToString & ":" & sEndColLetter & (iStartRow + 1).ToString
            sSQL = "SELECT * FROM [" & sSheetName & "$" & sStartToEnd & "]"
            myOleDbDataAdapter = New OleDbDataAdapter(sSQL, Conn)
            myDSet = New DataSet
            myOleDbDataAdapter.Fill(myDSetPartTwo, sSheetName)
            For i = 0 To endArrangeNum - startArrangeNum  ' 多少列
                resultDTable.Columns.Add(myDSetPartTwo.Tables(0).Columns(i).Caption)
            Next
            ' Each query spans rows j and j+1, and row j becomes headers, so each pass reads row
            ' j+1. For "A1:C4" the passes read rows 2, 3 and 4.
            For j = iStartRow To iEndRow - 1  '多少行
                sStartToEnd = sStartColLetter & j.ToString & ":" & sEndColLetter & (j + 1).ToString
                sSQL = "SELECT * FROM [" & sSheetName & "$" & sStartToEnd & "]"
                myOleDbDataAdapter = New OleDbDataAdapter(sSQL, Conn)
                myDSet = New DataSet
                myOleDbDataAdapter.Fill(myDSet, sSheetName)
                tempRow = resultDTable.NewRow
                For k = 0 To endArrangeNum - startArrangeNum
                    ' Null cells are left unassigned in the new row.
                    If myDSet.Tables(0).Rows(0).Item(k) IsNot System.DBNull.Value Then
                        tempRow(k) = myDSet.Tables(0).Rows(0).Item(k)
                    End If
                Next
                resultDTable.Rows.Add(tempRow)
                myDSet.Tables(0).Rows.Remove(myDSet.Tables(0).Rows(0))
            Next
            PImportDataFromExcel = resultDSet.Copy
        Catch ex As Exception
            ' Nothing signals failure to the caller, since the exception itself is only displayed.
            PImportDataFromExcel = Nothing
            MessageBox.Show(ex.ToString)
        Finally
            Conn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Reads the provider's table schema and keeps only the worksheet entries, whose names end in
    ''' "$".
    ''' </summary>
    Function PGetWholeSheetName(ByVal sFilePathAndName As String) As String()
        Dim objConnection As New OleDbConnection
        Dim i As Integer
        Dim connStr As String
        Dim OleDbSchemaTable As DataTable = New DataTable()
        Dim RestrictionValues() As Object
        Dim objRow As DataRow
        Dim Params() As String
        Try
            If sFilePathAndName.EndsWith(".xlsx", System.StringComparison.OrdinalIgnoreCase) = True Then
                connStr = "Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & sFilePathAndName & ";Extended Properties=Excel 8.0"
            Else
                connStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sFilePathAndName & ";Extended Properties=Excel 8.0"
            End If
            objConnection.ConnectionString = connStr
            objConnection.Open()
            OleDbSchemaTable = objConnection.GetOleDbSchemaTable( _
               OleDbSchemaGuid.Tables, RestrictionValues)
            ' The array starts with one slot per schema row and is shrunk once the worksheets have
            ' been counted.
            ReDim Params(OleDbSchemaTable.Rows.Count - 1)
            For Each objRow In OleDbSchemaTable.Rows
                ' Quoted names lose the quote, "$" and quote at each end, so "'My Sheet$'" becomes
                ' "My Sheet".
                If Mid(objRow("TABLE_NAME"), 1, 1) = "'" AndAlso CStr(objRow("TABLE_NAME")).EndsWith("$'") Then
                    Params(i) = Mid(objRow("TABLE_NAME"), 2, Len(objRow("TABLE_NAME")) - 3)
                    i += 1
                ElseIf CStr(objRow("TABLE_NAME")).EndsWith("$") Then
                    Params(i) = Mid(objRow("TABLE_NAME"), 1, Len(objRow("TABLE_NAME")) - 1)
                    i += 1
                End If
            Next
            ' If no worksheet matched, i is 0 and this leaves an empty array.
            ReDim Preserve Params(i - 1)
            PGetWholeSheetName = Params
        Catch ex As Exception
            PGetWholeSheetName = Nothing
            MessageBox.Show(ex.ToString)
        Finally
            objConnection.Close()
        End Try
        Return PGetWholeSheetName
    End Function
End Class
