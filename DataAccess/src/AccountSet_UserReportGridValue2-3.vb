' Seeds the cells of report 1 in TUserReportGrid by passing hard-coded SQL insert batches to
' PRunTransCmd. Each insert stores one cell: its row and column ids, an empty display text, a
' formula or literal text, a style name, and zero for width, height and function id.
' PInsTUserReportGridValue2 and PInsTUserReportGridValue3 cover consecutive stretches of the same
' grid, and the second starts at row 17 column 4, the cell right after the first one stops. Each
' method sends its cells in two PRunTransCmd calls. Nothing here reads or checks existing rows, so
' the only shared state is the table the statements write to.
Partial Public Class AccountSet

    ''' <summary>
    ''' Inserts the cells from row 11 column 2 through row 17 column 3. Every full row uses the same
    ''' eight-column layout. Column 2 holds a left-hand label indented with leading full-width
    ''' spaces, and column 3 a line number. Columns 4 and 5 hold a PNC and a PQM formula on one code
    ''' with sign argument 1. Column 6 holds a right-hand label and column 7 a second line number.
    ''' Columns 8 and 9 repeat the formula pair with sign -1. The line numbers follow the row id:
    ''' column 3 is row minus 5 and column 7 is row plus 37, so row 12 gets 7 and 49. Nothing checks
    ''' for existing cells, so running this twice inserts every cell again unless a table key
    ''' rejects the duplicates.
    ''' </summary>
    Private Sub PInsTUserReportGridValue2()
        ' The batch is one string joined with & and line continuations. The statements are
        ' separated only by the space at the end of each fragment, so an edited fragment must keep
        ' that trailing space or two inserts will run together. The statements use insert without
        ' INTO and no semicolons, which T-SQL accepts. The @Y and @M tokens sit inside quoted SQL
        ' literals, so the database stores them as plain text and never binds them as variables.
        ' Row 13 is the one left-hand row whose columns 4 and 5 pass -1, as in PNC(1132,-1,@Y),
        ' while row 12 passes 1 for code 1131.
        PRunTransCmd("insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,11,2,'','　　应收利息','C11212',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,11,3,'','6','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,11,4,'','=PNC(1122,1,@Y)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,11,5,'','=PQM(1122,1,@Y,@M,0)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,11,6,'','　　应付工资','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,11,7,'','48','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,11,8,'','=PNC(2151,-1,@Y)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,11,9,'','=PQM(2151,-1,@Y,@M,0)','C11122',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,12,2,'','　　应收账款','C11212',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,12,3,'','7','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,12,4,'','=PNC(1131,1,@Y)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,12,5,'','=PQM(1131,1,@Y,@M,0)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,12,6,'','　　应付福利费','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,12,7,'','49','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,12,8,'','=PNC(2153,-1,@Y)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,12,9,'','=PQM(2153,-1,@Y,@M,0)','C11122',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,13,2,'','　减：坏账准备','C11212',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,13,3,'','8','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,13,4,'','=PNC(1132,-1,@Y)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,13,5,'','=PQM(1132,-1,@Y,@M,0)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,13,6,'','　　应付股利','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,13,7,'','50','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,13,8,'','=PNC(2161,-1,@Y)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,13,9,'','=PQM(2161,-1,@Y,@M,0)','C11122',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,14,2,'','　　其他应收款','C11212',0,0,0) ")
        ' The second batch starts mid-row at row 14 column 3, right after the first batch stopped
        ' at row 14 column 2. Every insert carries its own row and column ids, so where a batch
        ' boundary falls does not change what is stored. Row 15 columns 8 and 9 get an empty
        ' formula string, so those cells exist with their styles but hold no expression. Any label
        ' or formula added here that contains a single quote must double it, or the quote would
        ' end the SQL literal early and break the rest of the batch. Column 2 always uses style
        ' C11212, column 9 uses C11122, and the other columns use C11111.
        PRunTransCmd("insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,14,3,'','9','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,14,4,'','=PNC(1191,1,@Y)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,14,5,'','=PQM(1191,1,@Y,@M,0)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,14,6,'','　　未交税金','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,14,7,'','51','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,14,8,'','=PNC(2171,-1,@Y)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,14,9,'','=PQM(2171,-1,@Y,@M,0)','C11122',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,15,2,'','　　预付账款','C11212',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,15,3,'','10','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,15,4,'','=PNC(1141,1,@Y)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,15,5,'','=PQM(1141,1,@Y,@M,0)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,15,6,'','　　未付利润','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,15,7,'','52','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,15,8,'','','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,15,9,'','','C11122',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,16,2,'','　　应收补贴款','C11212',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,16,3,'','11','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,16,4,'','=PNC(1161,1,@Y)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,16,5,'','=PQM(1161,1,@Y,@M,0)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,16,6,'','　　其他未交款','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,16,7,'','53','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,16,8,'','=PNC(2172,-1,@Y)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,16,9,'','=PQM(2172,-1,@Y,@M,0)','C11122',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,17,2,'','　　存货','C11212',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,17,3,'','12','C11111',0,0,0) ")
    End Sub
    Private Sub PInsTUserReportGridValue3()
        ' The first insert holds the longest formula in the batch, but it is still a single quoted
        ' literal. If it is ever split across fragments, the pieces must be joined with & without
        ' adding or dropping a space or quote inside the expression. Row 19 columns 8 and 9 are
        ' stored with empty formulas, as row 15 columns 8 and 9 were.
        PRunTransCmd("insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
        " values (1,17,4,'','=PNC(1201,1,@Y)+PNC(1211,1,@Y)+PNC(1221,1,@Y)+PNC(1231,1,@Y)+PNC(1241,1,@Y)+PNC(1251,1,@Y)+PNC(1261,1,@Y)-PNC(1271,1,@Y)-PNC(1281,-1,@Y)+PNC(1291,1,@Y)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,17,5,'','=PQM(1201,1,@Y,@M,0)+PQM(1211,1,@Y,@M,0)+PQM(1221,1,@Y,@M,0)+PQM(1231,1,@Y,@M,0)+PQM(1241,1,@Y,@M,0)+PQM(1251,1,@Y,@M,0)+PQM(1261,1,@Y,@M,0)-PQM(1271,1,@Y,@M,0)-PQM(1281,-1,@Y,@M,0)+PQM(1291,1,@Y,@M,0)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,17,6,'','　　其他应付款','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,17,7,'','54','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,17,8,'','=PNC(2181,-1,@Y)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,17,9,'','=PQM(2181,-1,@Y,@M,0)','C11122',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,18,2,'','　　待摊费用','C11212',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,18,3,'','13','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,18,4,'','=PNC(1301,1,@Y)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,18,5,'','=PQM(1301,1,@Y,@M,0)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,18,6,'','　　预提费用','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,18,7,'','55','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,18,8,'','=PNC(2191,-1,@Y)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,18,9,'','=PQM(2191,-1,@Y,@M,0)','C11122',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,19,2,'','　　待处理流动资产净损失','C11212',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,19,3,'','14','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,19,4,'','=PNC(1901,1,@Y)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,19,5,'','=PQM(1901,1,@Y,@M,0)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,19,6,'','　　预计负债','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,19,7,'','56','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,19,8,'','','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,19,9,'','','C11122',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,20,2,'','　　一年内到期的长期债券投资','C11212',0,0,0) ")
        PRunTransCmd("insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,20,3,'','15','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,20,4,'','','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,20,5,'','','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,20,6,'','　　一年内到期的长期负债','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,20,7,'','57','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,20,8,'','','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,20,9,'','','C11122',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,21,2,'','　　其他流动资产','C11212',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,21,3,'','16','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,21,4,'','','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,21,5,'','','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,21,6,'','　　其他流动负债','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,21,7,'','58','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,21,8,'','','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,21,9,'','','C11122',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,22,2,'','','C11212',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,22,3,'','17','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,22,4,'','','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,22,5,'','','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,22,6,'','流动负债合计','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,22,7,'','59','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,22,8,'','=PSum(H7:H21)','C11111',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,22,9,'','=PSum(I7:I21)','C11122',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,23,2,'','流动资产合计','C11212',0,0,0) " & _
       "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
       " values (1,23,3,'','18','C11111',0,0,0) ")
    End Sub


End Class
