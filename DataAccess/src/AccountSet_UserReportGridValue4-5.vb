' Seeds a report layout for report 1 (JBillID 1), one TUserReportGrid row per grid cell, covering
' grid rows 23 through 35 across columns 2 to 9. Each method builds two batches of literal insert
' statements and passes each batch to PRunTransCmd. Cells are written row by row and column by
' column. PInsTUserReportGridValue5 starts at row 29 column 7, the cell right after the last one
' PInsTUserReportGridValue4 writes, so both must run to fill the stretch. Labels and formulas both
' go into JFormulatext, while JDispText is always empty and JWidth, JHeight and JFunctionID are
' always zero.
Partial Public Class AccountSet

    Private Sub PInsTUserReportGridValue4()
        ' strSQL is reassigned for each batch, so each batch has to be passed to PRunTransCmd
        ' before the next assignment replaces it.
        Dim strSQL As String


        ' Every fragment starts with a space. That space is the only separator between a closing
        ' parenthesis and the next keyword, and there are no semicolons, so the batch relies on
        ' the database accepting several whitespace-separated statements in one command. Formula
        ' cell letters match JColID by alphabet position (D is 4, E is 5) and their numbers match
        ' JRowID. For example, the row 23 column 4 formula adds rows 7–12 of column 4, subtracts
        ' row 13 and adds rows 14–21. Column 5 repeats this with E.
        strSQL = "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,23,4,'','=PSum(D7:D12)-PPlus(D13)+PSum(D14:D21)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,23,5,'','=PSum(E7:E12)-PPlus(E13)+PSum(E14:E21)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,23,6,'','" & "长期负债：" & "','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,23,7,'','60','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,23,8,'','','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,23,9,'','','C11122',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,24,2,'','" & "长期投资：" & "','C11212',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,24,3,'','19','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,24,4,'','','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,24,5,'','','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,24,6,'','','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,24,7,'','61','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,24,8,'','','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,24,9,'','','C11122',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,25,2,'','" & "　　长期股权投资" & "','C11212',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,25,3,'','20','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,25,4,'','=PNC(1401,1,@Y)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,25,5,'','=PQM(1401,1,@Y,@M,0)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,25,6,'','" & "　　长期借款" & "','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,25,7,'','62','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,25,8,'','=PNC(2201,-1,@Y)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,25,9,'','=PQM(2201,-1,@Y,@M,0)','C11122',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,26,2,'','" & "　　长期债权投资" & "','C11212',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,26,3,'','21','C11111',0,0,0)" & _
                 " "

        ' Blank cells are still inserted with '' rather than skipped, so each row gets a record
        ' for every column it covers, as with the empty value cells of heading row 24. Labels are
        ' placed between single quotes, so a label containing an apostrophe would end the string
        ' early and break the statement.
        PRunTransCmd(strSQL)


        ' This batch covers row 26 column 4 through row 29 column 6. Row 27 is a subtotal row. Its
        ' formula =PSum(D25:D26) adds the PNC cells of rows 25 and 26 (codes 1401 and 1411), and
        ' column 5 does the same for the PQM cells in column E. Like row 24, heading row 28 gets a
        ' line number (23 and 65) but empty value cells.
        strSQL = "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,26,4,'','=PNC(1411,1,@Y)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,26,5,'','=PQM(1411,1,@Y,@M,0)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,26,6,'','" & "　　应付债券" & "','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,26,7,'','63','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,26,8,'','=PNC(2211,-1,@Y)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,26,9,'','=PQM(2211,-1,@Y,@M,0)','C11122',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,27,2,'','" & "长期投资合计" & "','C11212',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,27,3,'','22','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,27,4,'','=PSum(D25:D26)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,27,5,'','=PSum(E25:E26)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,27,6,'','" & "　　长期应付款" & "','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,27,7,'','64','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,27,8,'','=PNC(2221,-1,@Y)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,27,9,'','=PQM(2221,-1,@Y,@M,0)','C11122',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,28,2,'','" & "固定资产：" & "','C11212',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,28,3,'','23','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,28,4,'','','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,28,5,'','','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,28,6,'','" & "　　专项应付款" & "','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,28,7,'','65','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,28,8,'','','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,28,9,'','','C11122',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,29,2,'','" & "　　固定资产原价" & "','C11212',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,29,3,'','24','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,29,4,'','=PNC(1501,1,@Y)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,29,5,'','=PQM(1501,1,@Y,@M,0)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,29,6,'','','C11111',0,0,0)" & _
                 " "
        ' After this call row 29 stops at column 6. Its columns 7 to 9 are written only by
        ' PInsTUserReportGridValue5, so running this method alone leaves row 29 without its
        ' right-hand line number and values.
        PRunTransCmd(strSQL)


    End Sub

    ''' <summary>
    ''' Continues from row 29 column 7 through row 35 column 6. Neither method checks for existing
    ''' cells. Calling either one again inserts the same (JBillID, JRowID, JColID) positions a
    ''' second time unless the table itself rejects duplicates.
    ''' </summary>
    Private Sub PInsTUserReportGridValue5()
        ' As in the previous method, this one variable holds each batch in turn and is overwritten
        ' by the next assignment.
        Dim strSQL As String


        ' This batch covers row 29 column 7 through row 32 column 6. Most left-side accounts pass
        ' sign 1 and right-side ones pass -1. Row 30, the deduction line, is an exception: it
        ' passes -1 on the left (PNC(1502,-1,@Y)). Row 31 then computes =PPlus(D29)-PPlus(D30),
        ' which is row 29's amount minus row 30's amount in the same column. For example, 500 in
        ' D29 and 120 in D30 give 380.
        strSQL = "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,29,7,'','66','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,29,8,'','','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,29,9,'','','C11122',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,30,2,'','" & "　减：累计折旧" & "','C11212',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,30,3,'','25','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,30,4,'','=PNC(1502,-1,@Y)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,30,5,'','=PQM(1502,-1,@Y,@M,0)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,30,6,'','" & "　　其他长期负债" & "','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,30,7,'','67','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,30,8,'','','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,30,9,'','','C11122',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,31,2,'','" & "　　固定资产净值" & "','C11212',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,31,3,'','26','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,31,4,'','=PPlus(D29)-PPlus(D30)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,31,5,'','=PPlus(E29)-PPlus(E30)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,31,6,'','" & "　　　其中：住房周转金" & "','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,31,7,'','68','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,31,8,'','=PNC(2241,-1,@Y)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,31,9,'','=PQM(2241,-1,@Y,@M,0)','C11122',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,32,2,'','" & "　减：固定资产减值准备" & "','C11212',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,32,3,'','27','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,32,4,'','','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,32,5,'','','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,32,6,'','','C11111',0,0,0)" & _
                 " "
        ' Row 32, the impairment deduction line, is written with empty value cells in columns 4
        ' and 5. Row 33 still subtracts it, so it contributes whatever PPlus yields for a blank
        ' cell.
        PRunTransCmd(strSQL)


        ' This batch covers row 32 column 7 through row 35 column 6. Row 33 column 4 chains the
        ' earlier result: =PPlus(D31)-PPlus(D32) takes row 31's net value and subtracts row 32.
        ' Row 33 column 8, =PSum(H25:H30), adds right-side rows 25 to 30. Row 31's right label is
        ' an "of which" sub-item, and it falls outside that range, so it is not counted twice.
        ' Extending the right-side list past row 30 would mean widening these ranges.
        strSQL = "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,32,7,'','69','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,32,8,'','','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,32,9,'','','C11122',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,33,2,'','" & "　　固定资产净额" & "','C11212',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,33,3,'','28','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,33,4,'','=PPlus(D31)-PPlus(D32)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,33,5,'','=PPlus(E31)-PPlus(E32)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,33,6,'','" & "长期负债合计" & "','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,33,7,'','70','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,33,8,'','=PSum(H25:H30)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,33,9,'','=PSum(I25:I30)','C11122',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,34,2,'','" & "　　待处理固定资产损失" & "','C11212',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,34,3,'','29','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,34,4,'','','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,34,5,'','','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,34,6,'','" & "递延税项：" & "','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,34,7,'','71','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,34,8,'','','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,34,9,'','','C11122',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,35,2,'','" & "　　在建工程" & "','C11212',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,35,3,'','30','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,35,4,'','=PNC(1506,1,@Y)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,35,5,'','=PQM(1506,1,@Y,@M,0)','C11111',0,0,0)" & _
                 " insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
                 " values (1,35,6,'','" & "　　递延税款贷项" & "','C11111',0,0,0)" & _
                 " "
        ' This last batch ends with the right label of row 35 in column 6, so row 35 columns 7 to
        ' 9 are not written by either method.
        PRunTransCmd(strSQL)


    End Sub

End Class
