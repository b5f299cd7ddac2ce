' Evaluates report-cell formulas against account balance rows, and resolves cross-report PBB
' references through Excel. PFillFormula takes a cell text starting with '=' and replaces each
' finance function call (PQC, PFS, PDATE and the others in the pattern the constructor builds)
' with a value that PGetFormulaResult sums from objFillDS. DataTable.Compute then reduces the
' remaining arithmetic. PGetValueWithExcel collects PBB(report,expression) references from the
' JAmtFormula and JQtyFormula columns of oAutoAccBillDS, hands each distinct report to
' ExcelOperate, and evaluates the expressions in a scratch cell; PReplaceReportFormula then writes
' the values back into those columns. Callers set objFillDS, and for the PBB path also oExcelDS
' and oAutoAccBillDS, before calling; sDept and sDate are returned verbatim for PDEPT() and
' PDATE().
Imports System.Windows.Forms
Imports System.Text.RegularExpressions

Public Class FillReportFormula
    ''' <summary>
    ''' Balance rows read by the account functions: PGetResult1 filters Tables(0) by JAccCode prefix
    ''' and sums one column. PFillFormula and PReplaceFormulaYM also use its Compute to evaluate
    ''' arithmetic.
    ''' </summary>
    Public objFillDS As DataSet
    ''' <summary>
    ''' Slots 0 to 15 receive one function prefix each in PGetFinanceRegexText; the remaining slots
    ''' stay Nothing and are skipped when the pattern is assembled.
    ''' </summary>
    Private sRegexTexts(50) As String
    ''' <summary>
    ''' Combined pattern built once in the constructor and used by PFillFormula; the PBB methods
    ''' declare their own local pattern under the same name.
    ''' </summary>
    Private sRegexText As String
    Public sDept As String
    Public sDate As String
    ''' <summary>
    ''' Report definitions looked up by JCode when a PBB reference names a report; the first
    ''' matching row is passed to ExcelOperate.
    ''' </summary>
    Public oExcelDS As DataSet
    ''' <summary>
    ''' Rows whose JAmtFormula and JQtyFormula text may hold PBB references; PGetValueWithExcel
    ''' reads them and PReplaceReportFormula rewrites them in place.
    ''' </summary>
    Public oAutoAccBillDS As DataSet

    Public Sub New()
        ' The pattern is built from constant text alone, so building it once here serves all later
        ' PFillFormula calls.
        sRegexText = PGetFinanceRegexText()
    End Sub

    ''' <summary>
    ''' Adds one formula-table row per PBB match in sMatche and records each distinct report name in
    ''' arrList, in first-seen order. The name is the text between 'PBB(' (four characters) and the
    ''' first comma, so 'PBB(R1,SUM(A1:A3))+' gives R1. Identical references add duplicate rows.
    ''' </summary>
    Private Sub PGetAcccBillDSFormula(ByRef oFormulaDT As DataTable, ByVal oRegex As Regex, ByVal sMatche As String, ByRef arrList As ArrayList)
        Dim oMatchs As MatchCollection = oRegex.Matches(sMatche)
        Dim sReportName As String = ""
        For i = 0 To oMatchs.Count - 1
            Dim sFormula As String = oMatchs(i).Value.ToUpper
            sReportName = sFormula.ToUpper.Substring(4, oMatchs(i).Value.ToUpper.IndexOf(",") - 4)
            If arrList.Contains(sReportName) = False Then
                arrList.Add(sReportName)
            End If
            ' The pattern ends with an optional operator; dropping it makes 'PBB(R1,A1)+' and
            ' 'PBB(R1,A1)' the same key, which PReplaceReportFormula later searches for by exact
            ' text.
            If Right(sFormula, 1) = "+" Or Right(sFormula, 1) = "-" Or Right(sFormula, 1) = "*" Or Right(sFormula, 1) = "/" Then
                sFormula = sFormula.Substring(0, sFormula.Length - 1)
            End If

            Dim oReportFormulaDR As DataRow = oFormulaDT.NewRow
            oReportFormulaDR("JReprotName") = sReportName
            oReportFormulaDR("JReprotFormula") = sFormula
            oFormulaDT.Rows.Add(oReportFormulaDR)
        Next
    End Sub

    ''' <summary>
    ''' Second half of the PBB path. For every bill row, each reference in JAmtFormula and
    ''' JQtyFormula is trimmed the same way as when it was collected, looked up by exact text in
    ''' oFormulaDT, and replaced by its value. Rows whose value is still DBNull, because the Excel
    ''' step did not fill them, are skipped, so that reference text stays in the formula. The whole
    ''' column text becomes upper-case, since the replacement works on the upper-cased string to
    ''' match the upper-case keys.
    ''' </summary>
    Private Sub PReplaceReportFormula(ByVal oRegex As Regex, ByVal oFormulaDT As DataTable)
        Dim oMatchs As MatchCollection
        Dim sFormula As String
        Dim oReportFormulaDRS() As DataRow
        For Each oDR As DataRow In oAutoAccBillDS.Tables(0).Rows
            oMatchs = oRegex.Matches(oDR("JAmtFormula"))
            For i = 0 To oMatchs.Count - 1
                sFormula = oMatchs(i).Value.ToUpper
                If Right(sFormula, 1) = "+" Or Right(sFormula, 1) = "-" Or Right(sFormula, 1) = "*" Or Right(sFormula, 1) = "/" Then
                    sFormula = sFormula.Substring(0, sFormula.Length - 1)
                End If
                oReportFormulaDRS = oFormulaDT.Select("JReprotFormula='" & sFormula & "'")
                For j As Integer = 0 To oReportFormulaDRS.Length - 1
                    Dim oReportFormulaDR As DataRow = oReportFormulaDRS(j)
                    If IsDBNull(oReportFormulaDR("JReprotFormulaValue")) Then Continue For
                    oDR("JAmtFormula") = oDR("JAmtFormula").ToString.ToUpper.Replace(sFormula, oReportFormulaDR("JReprotFormulaValue"))
                Next
            Next

            ' Same substitution for the quantity formula.
            oMatchs = oRegex.Matches(oDR("JQtyFormula"))
            For i = 0 To oMatchs.Count - 1
                sFormula = oMatchs(i).Value.ToUpper
                If Right(sFormula, 1) = "+" Or Right(sFormula, 1) = "-" Or Right(sFormula, 1) = "*" Or Right(sFormula, 1) = "/" Then
                    sFormula = sFormula.Substring(0, sFormula.Length - 1)
                End If
                oReportFormulaDRS = oFormulaDT.Select("JReprotFormula='" & sFormula & "'")
                For j As Integer = 0 To oReportFormulaDRS.Length - 1
                    Dim oReportFormulaDR As DataRow = oReportFormulaDRS(j)
                    If IsDBNull(oReportFormulaDR("JReprotFormulaValue")) Then Continue For
                    oDR("JQtyFormula") = oDR("JQtyFormula").ToString.ToUpper.Replace(sFormula, oReportFormulaDR("JReprotFormulaValue"))
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Finds PBB references in sFormul after dropping one trailing operator; with none, the trimmed
    ''' text is returned as is. Otherwise it starts an Excel instance and walks the references,
    ''' closing the first open workbook each time the report name differs from the previous one. It
    ''' then kills the Excel process it identified and returns the '0' held in sFormulReturn.
    ''' </summary>
    Public Function PGetValueInOtherReport(ByVal sFormul As String) As String
        ' Unlike the pattern in PGetValueWithExcel, this one extends each match over the following
        ' run of characters other than uppercase 'P' and 'B', so a match can run up to the next
        ' PBB call.
        Dim sRegexText As String = "[Pp][Bb][Bb]\(\w+,([Ss][Uu][Mm]\([a-zA-Z]+[1-9]\d*:[a-zA-Z]+[1-9]\d*\)|[^s\)])*\)+[\+\-\*\/]?[^PBB]*"
        Dim oRegex As Regex = New Regex(sRegexText)
        If Right(sFormul, 1) = "+" Or Right(sFormul, 1) = "-" Or Right(sFormul, 1) = "*" Or Right(sFormul, 1) = "/" Then
            sFormul = sFormul.Substring(0, sFormul.Length - 1)
        End If
        Dim oMatchs As MatchCollection = oRegex.Matches(sFormul)
        Dim sBeforePBB As String
        Dim sFormulReturn As String = "0"

        If oMatchs.Count = 0 Then
            Return sFormul
        Else
            Dim oSysLogic As New SystemLogic
            ' The EXCEL process list is taken before and after the Excel.Application is created,
            ' and both lists go to SystemLogic.PGetProcess; the process it returns is the one
            ' killed at the end.
            Dim processList As System.Diagnostics.Process() = System.Diagnostics.Process.GetProcessesByName("EXCEL")
            Dim xls As New Excel.Application
            Dim processList2 As System.Diagnostics.Process() = System.Diagnostics.Process.GetProcessesByName("EXCEL")
            Dim nowProcess2 As System.Diagnostics.Process = oSysLogic.PGetProcess(processList2, processList)
            Dim sBillName As String = ""

            For i = 0 To oMatchs.Count - 1
                Dim sReportName1 As String

                sReportName1 = oMatchs(i).Value.ToUpper.Substring(4, oMatchs(i).Value.ToUpper.IndexOf(",") - 4)
                sBeforePBB = sFormul.Substring(0, sFormul.Length - 1)
                ' The first reference and repeats of the same report keep the workbook open; a
                ' change of report closes workbook 1.
                If sBillName = sReportName1 Or sBillName = "" Then
                Else
                    If xls.Workbooks.Count > 0 Then xls.Workbooks(1).Close()
                End If
                sBillName = sReportName1
            Next
            If nowProcess2 Is Nothing = False Then nowProcess2.Kill()
            Return sFormulReturn

        End If
    End Function


    ''' <summary>
    ''' Resolves all PBB(report,expression) references in oAutoAccBillDS: collect them into a
    ''' three-column table, evaluate each report's expressions in Excel, then substitute the
    ''' results. Each report runs in its own Try, so a failure (no JCode row, an Excel error) leaves
    ''' that report's values DBNull and the loop moves on.
    ''' </summary>
    Public Sub PGetValueWithExcel()
        Dim oExcelOper As New ExcelOperate
        ' Case-insensitive letters are spelled out as bracket pairs. The argument may contain
        ' SUM(range) calls or any character except lowercase 's' and ')', followed by one or more
        ' ')' and an optional operator.
        Dim sRegexText As String = "[Pp][Bb][Bb]\(\w+,([Ss][Uu][Mm]\([a-zA-Z]+[1-9]\d*:[a-zA-Z]+[1-9]\d*\)|[^s\)])*\)+[\+\-\*\/]?"
        Dim oRegex As Regex = New Regex(sRegexText)

        Dim arrList As New ArrayList
        Dim oFormulaDT As New DataTable
        oFormulaDT.Columns.Add(New DataColumn("JReprotName", GetType(String)))
        oFormulaDT.Columns.Add(New DataColumn("JReprotFormula", GetType(String)))
        oFormulaDT.Columns.Add(New DataColumn("JReprotFormulaValue", GetType(String)))

        ' Both columns feed one table and one name list, so a report referenced from both amount
        ' and quantity formulas is handled in a single pass.
        For Each oAutoAccBillDR As DataRow In oAutoAccBillDS.Tables(0).Rows
            PGetAcccBillDSFormula(oFormulaDT, oRegex, oAutoAccBillDR("JAmtFormula").ToString, arrList)
            PGetAcccBillDSFormula(oFormulaDT, oRegex, oAutoAccBillDR("JQtyFormula").ToString, arrList)
        Next

        For i As Integer = 0 To arrList.Count - 1
            ' These start empty for each report; the code after the call uses the worksheet,
            ' process and file name left in them by PReplaceExcelCell, and if xls stays Nothing
            ' its use throws into the Catch.
            Dim xls As Excel.Worksheet = Nothing
            Dim nowProcess As System.Diagnostics.Process = Nothing
            Dim sFileName As String = ""
            Try
                ' Select(...)(0) throws when no oExcelDS row has this JCode, and the Catch below
                ' absorbs it.
                oExcelOper.PReplaceExcelCell(oExcelDS.Tables(0).Select("JCode='" & arrList(i) & "'")(0), objFillDS, 2, xls, nowProcess, sFileName, False, 0, 0, 0, 0, Nothing, "")
                Dim oRowDr As DataRow
                For Each oReportFormulaRowDR As DataRow In oFormulaDT.Select("JReprotName='" & arrList(i) & "'")
                    oRowDr = oReportFormulaRowDR
                    Dim oMyRange As String = xls.UsedRange.Address.Replace("$", "")
                    Dim spArr As String() = oMyRange.Split(":")
                    ' Dropping the column letters leaves only the row number, e.g. "A1:H40"
                    ' gives 40. Row 41 then serves as the scratch cell below the report's data.
                    spArr(spArr.Length - 1) = Regex.Replace(spArr(spArr.Length - 1), "^[A-Za-z]+", "")
                    Dim oTmpRange As Excel.Range = xls.Range("A" & CInt(spArr(spArr.Length - 1)) + 1)
                    ' Strips 'PBB(name,' and the closing parenthesis. For 'PBB(R1,SUM(A1:A3))' the
                    ' comma is at 6 and the length is 18, so Substring(7, 10) gives 'SUM(A1:A3)'
                    ' and the cell formula becomes '=SUM(A1:A3)'. The trailing operator was
                    ' removed when the row was created, so the last character is that parenthesis.
                    Dim sTmpStr As String = "=" & oRowDr("JReprotFormula").ToUpper.Substring(oRowDr("JReprotFormula").ToString.ToUpper.IndexOf(",") + 1, oRowDr("JReprotFormula").ToString.Length - 2 - oRowDr("JReprotFormula").ToString.ToUpper.IndexOf(","))
                    oTmpRange.Formula = sTmpStr
                    ' Value2 is Excel's computed result; the same scratch cell is overwritten by
                    ' each formula of this report.
                    oRowDr("JReprotFormulaValue") = oTmpRange.Value2
                Next
            Catch ex As Exception
            Finally
                ' Cleanup runs even after a failure: the workbook is saved and closed, the Excel
                ' process is killed and the temporary file under Tmp is deleted. Any error here is
                ' swallowed so the loop continues.
                If xls Is Nothing = False Then
                    Try
                        xls.Application.Workbooks.Item(1).Save()
                        xls.Application.Workbooks.Item(1).Close()
                        nowProcess.Kill()
                        My.Computer.FileSystem.DeleteFile(Application.StartupPath & "\Tmp\" & sFileName)
                    Catch ex As Exception
                    End Try

                End If

            End Try
        Next

        ' Runs once after all reports and uses the same pattern, so each reference is matched and
        ' trimmed exactly as it was for the lookup keys.
        PReplaceReportFormula(oRegex, oFormulaDT)


    End Sub

    ''' <summary>
    ''' Evaluates one cell's text. Text of one character, or text not starting with '=', is returned
    ''' unchanged. Each finance call must be preceded by an operator, '(' or the leading '=',
    ''' otherwise the original text comes back. Every occurrence of each call is replaced by its
    ''' value, and Compute reduces the rest: '=PQC(1001)+1' with a JOpenAmt sum of 250 becomes
    ''' '=250+1', then '=251'.
    ''' </summary>
    Public Function PFillFormula(ByVal sCellValue As String, Optional ByVal iBeginYear As Integer = 0, Optional ByVal iBeginMonth As Integer = 0, _
                                 Optional ByVal iEndYear As Integer = 0, Optional ByVal iEndMonth As Integer = 0, Optional ByVal sExtendCon As String = "") As String
        Dim sTempCellValue As String = sCellValue
        Dim sFormulStr As String = sCellValue
        If Len(sTempCellValue) <= 1 Then
            Return sFormulStr
        End If

        If Not sTempCellValue.Substring(0, 1).Equals("=") Then
            Return sFormulStr
        End If

        Dim oRegEx As Regex = New Regex(sRegexText)
        Dim oMatchs As MatchCollection = oRegEx.Matches(sTempCellValue)

        Dim iBeginIndex As Integer
        Dim iEndIndex As Integer
        Dim sTempStr As String
        For i As Integer = 0 To oMatchs.Count - 1
            ' Index-1 is the character just before the call; at position 0 it is the leading '=',
            ' which is allowed.
            iBeginIndex = oMatchs(i).Index - 1
            sTempStr = sTempCellValue.Substring(iBeginIndex, 1)
            If sTempStr = "+" Or sTempStr = "-" Or sTempStr = "*" Or sTempStr = "/" Or sTempStr = "(" Then
            Else
                If iBeginIndex > 0 Then
                    Return sFormulStr
                End If
            End If
            ' iBeginIndex + Length is the position of the call's last character. In '=PQC(1001)+1'
            ' the call starts at 1 with length 9, giving indices 0 and 9, and position 9 holds
            ' ')'.
            iEndIndex = iBeginIndex + oMatchs(i).Length
            sTempStr = sTempCellValue.Substring(iEndIndex, 1)
            If sTempStr = "+" Or sTempStr = "-" Or sTempStr = "*" Or sTempStr = "/" Or sTempStr = ")" Then
            Else
                Return sFormulStr
            End If
            ' The call text is upper-cased for PGetFormulaResult, whose prefix checks are
            ' upper-case, while the original spelling is what gets replaced.
            sFormulStr = sFormulStr.Replace(oMatchs(i).Value, PGetFormulaResult(oMatchs(i).Value.ToUpper, iBeginYear, iBeginMonth, iEndYear, iEndMonth, sExtendCon))
        Next

        ' Date and department are text values, so they bypass Compute and lose the '='.
        If oMatchs.Count > 0 AndAlso (oMatchs(0).Value.ToUpper = "PDATE()" OrElse oMatchs(0).Value.ToUpper = "PDEPT()") Then
            sFormulStr = sFormulStr.Substring(1)
            PFillFormula = sFormulStr
            Exit Function
        End If

        Dim myResult As Object
        Try
            ' Compute evaluates the text after '='; any parse or evaluation error returns the
            ' substituted text with its '='.
            myResult = objFillDS.Tables(0).Compute(sFormulStr.Substring(1), Nothing)
        Catch ex As Exception
            PFillFormula = sFormulStr
            Exit Function
        End Try
        ' Nothing or DBNull leaves the substituted text as the result.
        If myResult Is Nothing = False AndAlso myResult Is DBNull.Value = False Then
            sFormulStr = "=" & myResult
        End If

        Return sFormulStr
    End Function

    Private Function PGetFormulaResult(ByVal sFormula As String, Optional ByVal iBeginYear As Integer = 0, Optional ByVal iBeginMonth As Integer = 0, _
                                       Optional ByVal iEndYear As Integer = 0, Optional ByVal iEndMonth As Integer = 0, Optional ByVal sExtendCon As String = "") As String
        Dim sAccCode As String
        Dim sFormulResult As String = "0"
        sAccCode = ""
        Dim sFormulaDC As String
        If iEndYear = 0 Then iEndYear = iBeginYear
        If iEndMonth = 0 Then iEndMonth = iBeginMonth

        PReplaceFormulaYM(sFormula, iBeginYear, iBeginMonth, iEndYear, iEndMonth)

        ' sExtendCon is appended as is, so it must begin with its own ' and ' for the filter to
        ' stay valid.
        Dim sYM As String = "JYear = " & iBeginYear & " and JMonth =" & iBeginMonth & sExtendCon
        Dim sBYM As String = "JYear = " & iEndYear & " and JMonth =" & iEndMonth & sExtendCon
        ' Year*100+month turns a period into one ordered number, so month 12 of one year sorts
        ' below month 1 of the next and a span can cross a year end.
        Dim sTermBYM As String = "JYear*100+JMonth >=" & iBeginYear * 100 + iBeginMonth & " and JYear*100+JMonth <=" & iEndYear * 100 + iEndMonth & sExtendCon

        If sFormula.StartsWith("PNC(") Then '1
            sAccCode = PGetAccCode(sFormula, "PNC(")
            If sAccCode <> "" Then
                ' PNC rebuilds the begin-month filter without sExtendCon.
                sYM = "JYear = " & iBeginYear & " and JMonth =" & iBeginMonth
                sFormulResult = PGetResult1(sAccCode, "sum(JYearOpenAmt)", sYM)
            End If
        ElseIf sFormula.StartsWith("PQC(") Then '2
            sAccCode = PGetAccCode(sFormula, "PQC(")
            If sAccCode <> "" Then
                sFormulResult = PGetResult1(sAccCode, "sum(JOpenAmt)", sYM)
            End If
        ElseIf sFormula.StartsWith("PQM(") Then '3  
            sAccCode = PGetAccCode(sFormula, "PQM(")
            If sAccCode <> "" Then
                sFormulResult = PGetResult1(sAccCode, "sum(JEndAmt)", sBYM)
            End If
        ElseIf sFormula.StartsWith("PNFS(") Then '4 
            sAccCode = PGetAccCode(sFormula, "PNFS(")
            If sAccCode <> "" Then
                ' The third argument chooses the side: exactly 1 sums the debit column, any other
                ' number the credit column.
                sFormulaDC = PGetFormulaDCValue(sFormula)
                If IsNumeric(sFormulaDC) Then
                    If CDbl(sFormulaDC) = 1 Then
                        sFormulResult = PGetResult1(sAccCode, "sum(JYearDebitAmt)", sBYM)
                    Else
                        sFormulResult = PGetResult1(sAccCode, "sum(JYearCreditAmt)", sBYM)
                    End If

                End If
            End If
        ElseIf sFormula.StartsWith("PFS(") Then '5
            sAccCode = PGetAccCode(sFormula, "PFS(")
            If sAccCode <> "" Then
                sFormulaDC = PGetFormulaDCValue(sFormula)
                If IsNumeric(sFormulaDC) Then
                    If CDbl(sFormulaDC) = 1 Then
                        sFormulResult = PGetResult1(sAccCode, "sum(JDebitAmt)", sTermBYM)
                    Else
                        sFormulResult = PGetResult1(sAccCode, "sum(JCreditAmt)", sTermBYM)
                    End If


                End If
            End If
        ElseIf sFormula.StartsWith("PNCSL(") Then '6
            sAccCode = PGetAccCode(sFormula, "PNCSL(")
            If sAccCode <> "" Then
                sFormulResult = PGetResult1(sAccCode, "sum(JYearOpenQty)", sYM)
            End If
        ElseIf sFormula.StartsWith("PQCSL(") Then '7
            sAccCode = PGetAccCode(sFormula, "PQCSL(")
            If sAccCode <> "" Then
                sFormulResult = PGetResult1(sAccCode, "sum(JOpenQty)", sYM)
            End If
        ElseIf sFormula.StartsWith("PQMSL(") Then '8
            sAccCode = PGetAccCode(sFormula, "PQMSL(")
            If sAccCode <> "" Then
                sFormulResult = PGetResult1(sAccCode, "sum(JEndQty)", sBYM)
            End If
        ElseIf sFormula.StartsWith("PNFSSL(") Then '9
            sAccCode = PGetAccCode(sFormula, "PNFSSL(")
            If sAccCode <> "" Then
                sFormulaDC = PGetFormulaDCValue(sFormula)
                If IsNumeric(sFormulaDC) Then
                    If CDbl(sFormulaDC) = 1 Then
                        sFormulResult = PGetResult1(sAccCode, "sum(JYearDebitQty)", sBYM)
                    Else
                        sFormulResult = PGetResult1(sAccCode, "sum(JYearCreditQty)", sBYM)
                    End If

                End If
            End If
        ElseIf sFormula.StartsWith("PFSSL(") Then '10
            sAccCode = PGetAccCode(sFormula, "PFSSL(")
            If sAccCode <> "" Then
                sFormulaDC = PGetFormulaDCValue(sFormula)
                If IsNumeric(sFormulaDC) Then
                    If CDbl(sFormulaDC) = 1 Then
                        sFormulResult = PGetResult1(sAccCode, "sum(JDebitQty)", sTermBYM)
                    Else
                        sFormulResult = PGetResult1(sAccCode, "sum(JCreditQty)", sTermBYM)
                    End If

                End If
            End If
        ElseIf sFormula.StartsWith("PJYH(") Then '11
            sAccCode = PGetAccCode(sFormula, "PJYH(")
            If sAccCode <> "" Then
                ' JEndDCID picks rows with a debit (1) or credit (-1) closing balance, and the sum
                ' is reported as a positive amount.
                sFormulResult = Math.Abs(PGetResult1(sAccCode, "sum(JEndAmt)", "JEndDCID=1 and " & sBYM))
            End If
        ElseIf sFormula.StartsWith("PDYH(") Then '12
            sAccCode = PGetAccCode(sFormula, "PDYH(")
            If sAccCode <> "" Then
                sFormulResult = Math.Abs(PGetResult1(sAccCode, "sum(JEndAmt)", "JEndDCID=-1 and " & sBYM))
            End If
        ElseIf sFormula.StartsWith("PJYHSL(") Then '13
            sAccCode = PGetAccCode(sFormula, "PJYHSL(")
            If sAccCode <> "" Then
                sFormulResult = Math.Abs(PGetResult1(sAccCode, "sum(JEndQty)", "JEndDCID=1 and " & sBYM))
            End If
        ElseIf sFormula.StartsWith("PDYHSL(") Then '14
            sAccCode = PGetAccCode(sFormula, "PDYHSL(")
            If sAccCode <> "" Then
                sFormulResult = Math.Abs(PGetResult1(sAccCode, "sum(JEndQty)", "JEndDCID=-1 and " & sBYM))
            End If
        ElseIf sFormula.StartsWith("PDATE()") Then '15
            sFormulResult = PGetDATE()
        ElseIf sFormula.StartsWith("PDEPT()") Then '16
            sFormulResult = PGetDEPT()
        End If
        Return sFormulResult
    End Function

    Private Sub PReplaceFormulaYM(ByRef sFormula As String, ByRef iBeginYear As Integer, ByRef iBeginMonth As Integer, ByRef iEndYear As Integer, ByRef iEndMonth As Integer)
        Try
            Dim sFormulaParames() As String = sFormula.Split(New Char() {"(", ",", ")"})
            For i As Integer = 0 To sFormulaParames.Length - 1
                If sFormulaParames(i).Contains("@Y1") Then
                    iBeginYear = objFillDS.Tables(0).Compute(Replace(sFormulaParames(i), "@Y1", iBeginYear), "")
                ElseIf sFormulaParames(i).Contains("@Y2") Then
                    iEndYear = objFillDS.Tables(0).Compute(Replace(sFormulaParames(i), "@Y2", iEndYear), "")
                ElseIf sFormulaParames(i).Contains("@Y") Then
                    iBeginYear = objFillDS.Tables(0).Compute(Replace(sFormulaParames(i), "@Y", iBeginYear), "")
                End If
                If sFormulaParames(i).Contains("@M1") Then
                    iBeginMonth = objFillDS.Tables(0).Compute(Replace(sFormulaParames(i), "@M1", iBeginMonth), "")
                ElseIf sFormulaParames(i).Contains("@M2") Then
                    iEndMonth = objFillDS.Tables(0).Compute(Replace(sFormulaParames(i), "@M2", iEndMonth), "")
                ElseIf sFormulaParames(i).Contains("@M") Then
                    iBeginMonth = objFillDS.Tables(0).Compute(Replace(sFormulaParames(i), "@M", iBeginMonth), "")
                End If
            Next
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Returns the third piece after splitting on '(', ',' and ')': 'PNFS(1001,1)' gives '1', while
    ''' 'PNFS(1001)' gives an empty string, which the callers treat as non-numeric.
    ''' </summary>
    Private Function PGetFormulaDCValue(ByVal sFormula As String) As String
        Dim sFormulaParames() As String
        Dim sFormulaDC As String = ""
        Try
            sFormulaParames = sFormula.Split(New Char() {"(", ",", ")"})
            If sFormulaParames.Length > 1 Then
                sFormulaDC = sFormulaParames(2)
            End If
        Catch ex As Exception

        End Try
        Return sFormulaDC
    End Function

    'PQC(1001,-1,1)
    Private Function PGetResult1(ByVal sMyAccIDs As String, ByVal sFiled As String, ByVal sConditoin As String) As Decimal
        PGetResult1 = 0
        Dim mydrs As DataRow() = objFillDS.Tables(0).Select("JAccCode like '" & sMyAccIDs & "%'", "JYear,JMonth")
        If mydrs.Length > 0 Then
            Dim t_ds As New DataSet   ' 临时数据集
            t_ds.Merge(mydrs)         '将数组转为数据集
            Dim myResult As Object = t_ds.Tables(0).Compute(sFiled, sConditoin)
            If IsDBNull(myResult) = False Then
                PGetResult1 = CDec(myResult)
            End If
        End If
    End Function

    ''' <summary>
    ''' Same prefix selection as PGetResult1, but iMyDCID = 1 uses the first field and condition
    ''' pair and any other value the second.
    ''' </summary>
    Private Function PGetResult2(ByVal sMyAccIDs As String, ByVal sFiled1 As String, ByVal sConditoin1 As String, ByVal sFiled2 As String, ByVal sConditoin2 As String, ByVal iMyDCID As Integer) As Decimal
        PGetResult2 = 0
        Dim mydrs As DataRow() = objFillDS.Tables(0).Select("JAccCode like '" & sMyAccIDs & "%'", "JYear,JMonth")
        If mydrs.Length > 0 Then
            Dim t_ds As New DataSet   ' 临时数据集
            t_ds.Merge(mydrs)         '将数组转为数据集、
            Dim myResult As Object
            If iMyDCID = 1 Then
                myResult = t_ds.Tables(0).Compute(sFiled1, sConditoin1)
            Else
                myResult = t_ds.Tables(0).Compute(sFiled2, sConditoin2)
            End If

            If IsDBNull(myResult) = False Then
                PGetResult2 = CDec(myResult)
            End If
        End If
    End Function

    Private Function PGetDEPT() As String
        Return sDept
    End Function

    Private Function PGetDATE() As String
        Return sDate
    End Function

    ''' <summary>
    ''' Cuts the text between sFormulaName and the first comma, or the first ')' when there is no
    ''' comma: 'PQC(1001,1)' and 'PQC(1001)' both give '1001'. The length is the delimiter index
    ''' minus the prefix length, which fits only when the prefix starts at 0, as the StartsWith
    ''' checks in PGetFormulaResult ensure.
    ''' </summary>
    Private Function PGetAccCode(ByVal sFormula As String, Optional ByVal sFormulaName As String = "") As String
        Dim sAccCode As String
        sAccCode = ""
        If sFormula.IndexOf(",") = -1 Then
            sAccCode = sFormula.Substring(sFormula.IndexOf(sFormulaName) + sFormulaName.Length, sFormula.IndexOf(")") - sFormulaName.Length)
        Else
            sAccCode = sFormula.Substring(sFormula.IndexOf(sFormulaName) + sFormulaName.Length, sFormula.IndexOf(",") - sFormulaName.Length)
        End If

        Return sAccCode
    End Function

    ''' <summary>
    ''' Builds one alternation of all function calls. Each entry opens a group with the
    ''' case-insensitive name and '('; entries 14 and 15 (PDATE, PDEPT) close at once with ')',
    ''' while the others take the argument pattern first. Every alternative requires '(' right after
    ''' the name, so PQC cannot match the start of PQCSL.
    ''' </summary>
    Private Function PGetFinanceRegexText() As String
        Dim iCound As Integer
        '以下一部分为函数的样式 该形式用于验证函数的正确性以及和加减乘除等运算符的部合程度
        ' 如'PQMSL(100,2,6)-PJYHSL(2,6)'
        Dim sFinanceRegexText As String = ""
        ' Arguments: an account code, an optional ',1' or ',-1', then any number of ',' plus an
        ' @-token or a digit, each optionally followed by an operator and one character from the
        ' bracket set.
        Dim sFinanceRegexTextCode As String = "\w+(\,-?1)?(\,((\@\w+)|\d)([\+\-\*\/][((\@\w+)|\d)])*)*"
        Dim sFinanceRegexTextCode_1_15 As String = "\))|"

        sRegexTexts(0) = "([Pp][Qq][Cc]\("
        sRegexTexts(1) = "([Pp][Qq][Mm]\("
        sRegexTexts(2) = "([Pp][Nn][Ff][Ss]\("
        sRegexTexts(3) = "([Pp][Ff][Ss]\("
        sRegexTexts(4) = "([Pp][Nn][Cc]\("
        sRegexTexts(5) = "([Pp][Nn][Cc][Ss][Ll]\("
        sRegexTexts(6) = "([Pp][Qq][Cc][Ss][Ll]\("
        sRegexTexts(7) = "([Pp][Qq][Mm][Ss][Ll]\("
        sRegexTexts(8) = "([Pp][Nn][Ff][Ss][Ss][Ll]\("
        sRegexTexts(9) = "([Pp][Ff][Ss][Ss][Ll]\("
        sRegexTexts(10) = "([Pp][Jj][Yy][Hh]\("
        sRegexTexts(11) = "([Pp][Dd][Yy][Hh]\("
        sRegexTexts(12) = "([Pp][Jj][Yy][Hh][Ss][Ll]\("
        sRegexTexts(13) = "([Pp][Dd][Yy][Hh][Ss][Ll]\("
        sRegexTexts(14) = "([Pp][Dd][Aa][Tt][Ee]\("
        sRegexTexts(15) = "([Pp][Dd][Ee][Pp][Tt]\("

        ' Iterates all 51 slots; unset ones are skipped.
        For iCound = 0 To sRegexTexts.Length - 1
            If sRegexTexts(iCound) Is Nothing = False Then
                If iCound = 14 Or iCound = 15 Then
                    sFinanceRegexText = sFinanceRegexText & sRegexTexts(iCound) & sFinanceRegexTextCode_1_15
                Else
                    sFinanceRegexText = sFinanceRegexText & sRegexTexts(iCound) & sFinanceRegexTextCode & sFinanceRegexTextCode_1_15
                End If


            End If
        Next
        ' Removes the final '|' so the pattern does not end with an empty alternative, which would
        ' match everywhere.
        sFinanceRegexText = Mid(sFinanceRegexText, 1, Len(sFinanceRegexText) - 1)
        Return sFinanceRegexText
    End Function

End Class
