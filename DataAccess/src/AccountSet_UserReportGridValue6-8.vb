Partial Public Class AccountSet

    ''' <summary>
    ''' Inserts the cells of report JBillID 1 for rows 35–41, columns 2–9. Columns 2 and 6 hold the
    ''' asset-side and liability/equity-side labels. Columns 3 and 7 hold their line numbers.
    ''' Columns 4–5 and 8–9 hold the formulas. Nothing here checks for or deletes existing records,
    ''' so calling it again inserts the same records again unless the table refuses them.
    ''' </summary>
    Private Sub PInsTUserReportGridValue6()
        ' mSQLstr holds one batch at a time: each later assignment replaces its text, so a batch
        ' must be sent with PRunTransCmd before the next one is built. Every statement lists the
        ' same nine columns, and JFormulatext carries labels, line numbers and formulas alike,
        ' while JDispText is '' throughout. In every PNC and PQM formula here, the second argument
        ' is 1 on the asset side (columns 4–5) and -1 on the other side (columns 8–9). Both
        ' columns of a row name the same account; for example, row 36 uses 1601 with 1 in D36 and
        ' in E36.
        Dim mSQLstr As String
        ' Formulas name cells by column letter plus JRowID, where A is JColID 1. So =PSum(D33:D36)
        ' in row 37, column 4 totals rows 33–36 of that same column. Inserting, removing or moving
        ' a row means rewriting every later reference to it, including the grand totals in row 47.
        ' The statements are joined with only a space, which relies on T-SQL accepting several
        ' INSERTs in one batch. Each value is a literal, so a label containing a single quote must
        ' have that quote doubled.
        mSQLstr = "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,35,7,'','72','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,35,8,'','=PNC(2231,-1,@Y)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,35,9,'','=PQM(2231,-1,@Y,@M,0)','C11122',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,36,2,'','　　固定资产清理','C11212',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,36,3,'','31','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,36,4,'','=PNC(1601,1,@Y)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,36,5,'','=PQM(1601,1,@Y,@M,0)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,36,6,'','','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,36,7,'','73','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,36,8,'','','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,36,9,'','','C11122',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,37,2,'','固定资产合计','C11212',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,37,3,'','32','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,37,4,'','=PSum(D33:D36)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,37,5,'','=PSum(E33:E36)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,37,6,'','负债合计','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,37,7,'','74','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,37,8,'','=PPlus(H22,H33,H35)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,37,9,'','=PPlus(I22,I33,I35)','C11122',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,38,2,'','无形资产及递延资产：','C11212',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,38,3,'','33','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,38,4,'','','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,38,5,'','','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,38,6,'','所有者权益(或股东权益)：','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,38,7,'','75','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,38,8,'','','C11111',0,0,0) "
        ' Sends the first batch. The split falls inside row 38, whose column 9 goes out in the
        ' next batch, so one row's cells can be spread over two calls.
        PRunTransCmd(mSQLstr)
        ' Row 41 gives the net of paid-in capital as PPlus(H39)-PPlus(H40): 500,000 paid in less
        ' 100,000 returned shows 400,000. The same pattern in column 9 uses I39 and I40.
        mSQLstr = "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,38,9,'','','C11122',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,39,2,'','　　无形资产','C11212',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,39,3,'','34','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,39,4,'','=PNC(1701,1,@Y)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,39,5,'','=PQM(1701,1,@Y,@M,0)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,39,6,'','　　实收资本(或股本)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,39,7,'','76','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,39,8,'','=PNC(3101,-1,@Y)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,39,9,'','=PQM(3101,-1,@Y,@M,0)','C11122',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,40,2,'','　　递延资产','C11212',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,40,3,'','35','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,40,4,'','=PNC(1702,1,@Y)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,40,5,'','=PQM(1702,1,@Y,@M,0)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,40,6,'','　　减：已归还投资','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,40,7,'','77','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,40,8,'','','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,40,9,'','','C11122',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,41,2,'','　　长期待摊费用','C11212',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,41,3,'','36','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,41,4,'','=PNC(1801,1,@Y)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,41,5,'','=PQM(1801,1,@Y,@M,0)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,41,6,'','　　实收资本(或股本)净额','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,41,7,'','78','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,41,8,'','=PPlus(H39)-PPlus(H40)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,41,9,'','=PPlus(I39)-PPlus(I40)','C11122',0,0,0) "
        ' This batch holds 25 statements: row 38's column 9 and all eight cells of rows 39, 40 and
        ' 41. The first batch held 26: row 35's columns 7–9, all of rows 36 and 37, and row 38's
        ' columns 2–8. A complete run therefore adds 51 records. Across both batches, column 2
        ' cells use style C11212, column 9 cells use C11122, and columns 3–8 use C11111. A new row
        ' should copy those names column by column to match its neighbours.
        PRunTransCmd(mSQLstr)
    End Sub

    ''' <summary>
    ''' Inserts the cells for rows 42–47. Row 47 totals the asset side as PPlus(D23,D27,D37,D43,D45)
    ''' and the other side as PPlus(H37,H46). Any change to the rows of a subtotal has to be carried
    ''' into these lists.
    ''' </summary>
    Private Sub PInsTUserReportGridValue7()
        ' Formulas here read cells that Value6 inserts, so both methods fill one grid for report
        ' 1. Row 43 sums D39:D42, so row 42's blank columns 4–5 fall inside that range, and row 47
        ' reads D37 and H37, which are Value6's subtotals. A trace with sample figures: H41 =
        ' 400,000, H42 = 50,000, H43 = 20,000 and H45 = 35,000 give H46 = 470,000 + 35,000 =
        ' 505,000, and with H37 = 200,000, H47 = 705,000. Rows 42–46 follow Value6's per-column
        ' style pattern, and the method adds 24 + 25 = 49 records.
        Dim mSQLstr As String
        ' Line numbers follow the row: asset-side number = JRowID − 5 (row 36 → 31, row 47 → 42),
        ' and liability/equity-side number = JRowID + 37 (row 35 → 72, row 47 → 84). Adding a row
        ' in the middle shifts every number after it on both sides. Blank cells, such as row 44
        ' columns 4, 5 and 8, are still inserted so that each cell in columns 2–9 carries a style
        ' name.
        mSQLstr = "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,42,2,'','　　其他长期资产','C11212',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,42,3,'','37','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,42,4,'','','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,42,5,'','','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,42,6,'','　　资本公积','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,42,7,'','79','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,42,8,'','=PNC(3111,-1,@Y)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,42,9,'','=PQM(3111,-1,@Y,@M,0)','C11122',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,43,2,'','无形资产及其他资产合计','C11212',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,43,3,'','38','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,43,4,'','=PSum(D39:D42)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,43,5,'','=PSum(E39:E42)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,43,6,'','　　盈余公积','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,43,7,'','80','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,43,8,'','=PNC(3121,-1,@Y)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,43,9,'','=PQM(3121,-1,@Y,@M,0)','C11122',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,44,2,'','递延税项：','C11212',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,44,3,'','39','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,44,4,'','','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,44,5,'','','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,44,6,'','　　　其中：法定公益金','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,44,7,'','81','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,44,8,'','','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,44,9,'','','C11122',0,0,0) "
        ' Sends rows 42–44; row 45 onward goes in the next batch.
        PRunTransCmd(mSQLstr)
        ' Row 45, column 8 adds two accounts, 3141 and 3131; a balance of 30,000 and one of 5,000
        ' show as 35,000. Row 46 takes PSum(H41:H43) plus PPlus(H45) and leaves H44 out, so a
        ' figure placed on the row 44 "of which" line is not added to total equity a second time.
        ' Row 47 is the grand-total row and uses its own style names for every cell. This batch
        ' ends with the first row-height record, for row 1; Value8 continues from row 2.
        mSQLstr = "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,45,2,'','　　递延税款借项','C11212',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,45,3,'','40','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,45,4,'','','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,45,5,'','','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,45,6,'','　　未分配利润','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,45,7,'','82','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,45,8,'','=PNC(3141,-1,@Y)+PNC(3131,-1,@Y)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,45,9,'','=PQM(3141,-1,@Y,@M,0)+PQM(3131,-1,@Y,@M,0)','C11122',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,46,2,'','','C11212',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,46,3,'','41','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,46,4,'','','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,46,5,'','','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,46,6,'','所有者权益(或股东权益)合计','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,46,7,'','83','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,46,8,'','=PSum(H41:H43)+PPlus(H45)','C11111',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,46,9,'','=PSum(I41:I43)+PPlus(I45)','C11122',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,47,2,'','资产总计','C12212',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,47,3,'','42','C12112',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,47,4,'','=PPlus(D23,D27,D37,D43,D45)','C12112',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,47,5,'','=PPlus(E23,E27,E37,E43,E45)','C12112',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,47,6,'','负债和所有者权益(或股东权益)总计','C12112',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,47,7,'','84','C12112',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,47,8,'','=PPlus(H37,H46)','C12112',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,47,9,'','=PPlus(I37,I46)','C12122',0,0,0) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,1,0,'','','',0,20,1) "
        ' Sends rows 45–47 together with the row 1 height record.
        PRunTransCmd(mSQLstr)
    End Sub

    ''' <summary>
    ''' Inserts row-height records for rows 2–48 and column-width records for columns 1–3. A height
    ''' record has JColID 0, a JHeight and JFunctionID 1. A width record has JRowID 0, a JWidth and
    ''' JFunctionID 2. Cell records have JFunctionID 0 and leave both sizes at 0. Rows 1–4 and 48
    ''' are 20 high, and rows 5–47 are 32 high.
    ''' </summary>
    Private Sub PInsTUserReportGridValue8()
        ' Value8 adds 50 records. The first batch holds height records for rows 2–25 (24 of them),
        ' and the second holds rows 26–48 (23) plus three width records. Together with the row 1
        ' height that ends Value7's last batch, each of rows 1–48 gets exactly one height record
        ' across the two methods. The three kinds of record never share a (JRowID, JColID) pair in
        ' these inserts: heights use column 0, widths use row 0, and cells lie within rows 35–47
        ' and columns 2–9.
        Dim mSQLstr As String
        ' Heights switch from 20 to 32 at row 5 and back to 20 at row 48, the row after the
        ' grand-total row 47. Each record repeats its own literal, so changing a band means
        ' editing every record in it across both batches. The 32-high run covers rows 5–25 here
        ' and rows 26–47 in the next string, 43 records in all. Adding a report row means adding a
        ' height record for it as well, because nothing here derives heights from the cell
        ' records.
        mSQLstr = "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,2,0,'','','',0,20,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,3,0,'','','',0,20,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,4,0,'','','',0,20,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,5,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,6,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,7,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,8,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,9,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,10,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,11,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,12,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,13,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,14,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,15,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,16,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,17,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,18,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,19,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,20,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,21,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,22,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,23,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,24,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,25,0,'','','',0,32,1) "
        ' Sends row heights 2–25; rows 26–48 and the widths go in the next batch.
        PRunTransCmd(mSQLstr)
        ' Column widths are 40, 200 and 40 for JColID 1–3, with the asset-side label column the
        ' widest. The row-height run ends at row 48, one row past the last cell row inserted in
        ' Value7.
        mSQLstr = "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,26,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,27,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,28,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,29,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,30,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,31,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,32,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,33,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,34,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,35,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,36,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,37,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,38,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,39,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,40,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,41,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,42,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,43,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,44,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,45,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,46,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,47,0,'','','',0,32,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,48,0,'','','',0,20,1) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,0,1,'','','',40,0,2) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,0,2,'','','',200,0,2) " & _
 "insert TUserReportGrid(JBillID,JRowID,JColID,JDispText,JFormulatext,JStyleName,JWidth,JHeight,JFunctionID) " & _
" values (1,0,3,'','','',40,0,2) "
        ' Sends the remaining row heights and the three column widths.
        PRunTransCmd(mSQLstr)
    End Sub

End Class
