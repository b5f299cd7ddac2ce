' Upgrades an existing account database in three steps, each a private Sub of the partial
' AccountSet class. The steps grant operation rights, either through PInsUserFuncValue and
' PInsUserGroupFuncValue or through direct inserts. They also run T-SQL through PRunTransCmd and
' register grid column rows with PInsTBodyColValue. The argument arrays (iArr1 to iArr8, sArr3 to
' sArr5) are shared class fields, so every block ReDims each array it passes before filling it.
' ALTER TABLE and CREATE INDEX statements check sysobjects, syscolumns or sysindexes first, so a
' repeated run skips objects that already exist.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports AdoRdoMD
Partial Public Class AccountSet
#Region "Cashcow401流程变动"

    '----------------授权人管理---------------------------------
    Private Sub PAfterCreate5_2_20051224()
        Dim sSql As String


        ' One user row: element 0 of iArr1, iArr2 and iArr3 together form the single entry (1,
        ' 31220, 35060). The ReDim discards whatever an earlier step left in the shared arrays.
        ReDim iArr1(0)
        iArr1(0) = 1
        ReDim iArr2(0)
        iArr2(0) = 31220
        ReDim iArr3(0)
        iArr3(0) = 35060
        Me.PInsUserFuncValue(iArr1, iArr2, iArr3)

        ' The same function and operation pair is given to user groups 1 and 2, so all three
        ' arrays have upper bound 1 and index i of each describes group iArr1(i).
        ReDim iArr1(1)
        iArr1(0) = 1
        iArr1(1) = 2
        ReDim iArr2(1)
        iArr2(0) = 31220
        iArr2(1) = 31220
        ReDim iArr3(1)
        iArr3(0) = 35060
        iArr3(1) = 35060
        Me.PInsUserGroupFuncValue(iArr1, iArr2, iArr3)
        ' Points column 75 of function 30900 at the field JMinInPrice. The exists test turns this
        ' into a no-op when that row is absent.
        sSql = "if exists(Select * from TBodyCol Where jfunctionID=30900 and JNameNumber=75) update tbodycol set jfieldname='JMinInPrice' where jfunctionID=30900 and JNameNumber=75"

        Me.PRunTransCmd(sSql)

        ' Adds JIsDisp only when TBodycol exists and lacks that column, so running the upgrade
        ' again does not fail on a duplicate column.
        sSql = "if exists (Select * From sysobjects where name ='TBodycol') If Not Exists (SELECT * FROM syscolumns WHERE name = 'JIsDisp' and id = (Select id From sysobjects where name ='TBodycol')) ALTER TABLE TBodycol ADD JIsDisp  bit default 0"
        Me.PRunTransCmd(sSql)

        ' SQL Server fills a newly added nullable column with NULL on existing rows even when it
        ' has a default. This update therefore sets every current row to 1, while rows later
        ' inserted without a value get the default 0.
        sSql = "update TBodycol set JIsDisp =1"
        Me.PRunTransCmd(sSql)

        ' Twenty-nine function IDs (upper bound 28) each get one barcode column. Every array
        ' through iArr8 below must also be ReDim'd to 28, or the parallel indexes will not line
        ' up.
        ReDim iArr1(28)
        iArr1(0) = 1101
        iArr1(1) = 1201
        iArr1(2) = 1301
        iArr1(3) = 1302
        iArr1(4) = 1303
        iArr1(5) = 1199
        iArr1(6) = 1299
        iArr1(7) = 1106
        iArr1(8) = 1206
        iArr1(9) = 1109
        iArr1(10) = 1209
        iArr1(11) = 1401
        iArr1(12) = 1402
        iArr1(13) = 1405
        iArr1(14) = 1406
        iArr1(15) = 1404
        iArr1(16) = 1103
        iArr1(17) = 1203
        iArr1(18) = 1102
        iArr1(19) = 1202
        iArr1(20) = 1104
        iArr1(21) = 1204
        iArr1(22) = 1108
        iArr1(23) = 1208
        iArr1(24) = 1205
        iArr1(25) = 1403
        iArr1(26) = 1407
        iArr1(27) = 1110
        iArr1(28) = 1210


        ' Column number 15 for every function, so the barcode column takes the same slot in each
        ' of the 29 grids.
        ReDim iArr2(28)
        iArr2(0) = 15
        iArr2(1) = 15
        iArr2(2) = 15
        iArr2(3) = 15
        iArr2(4) = 15
        iArr2(5) = 15
        iArr2(6) = 15
        iArr2(7) = 15
        iArr2(8) = 15
        iArr2(9) = 15
        iArr2(10) = 15
        iArr2(11) = 15
        iArr2(12) = 15
        iArr2(13) = 15
        iArr2(14) = 15
        iArr2(15) = 15
        iArr2(16) = 15
        iArr2(17) = 15
        iArr2(18) = 15
        iArr2(19) = 15
        iArr2(20) = 15
        iArr2(21) = 15
        iArr2(22) = 15
        iArr2(23) = 15
        iArr2(24) = 15
        iArr2(25) = 15
        iArr2(26) = 15
        iArr2(27) = 15
        iArr2(28) = 15

        ' Unlike the numeric arrays, the string values already include their own single quote
        ' characters. Each element here is the field name JBarCode.
        ReDim sArr3(28)
        sArr3(0) = "'JBarCode'"
        sArr3(1) = "'JBarCode'"
        sArr3(2) = "'JBarCode'"
        sArr3(3) = "'JBarCode'"
        sArr3(4) = "'JBarCode'"
        sArr3(5) = "'JBarCode'"
        sArr3(6) = "'JBarCode'"
        sArr3(7) = "'JBarCode'"
        sArr3(8) = "'JBarCode'"
        sArr3(9) = "'JBarCode'"
        sArr3(10) = "'JBarCode'"
        sArr3(11) = "'JBarCode'"
        sArr3(12) = "'JBarCode'"
        sArr3(13) = "'JBarCode'"
        sArr3(14) = "'JBarCode'"
        sArr3(15) = "'JBarCode'"
        sArr3(16) = "'JBarCode'"
        sArr3(17) = "'JBarCode'"
        sArr3(18) = "'JBarCode'"
        sArr3(19) = "'JBarCode'"
        sArr3(20) = "'JBarCode'"
        sArr3(21) = "'JBarCode'"
        sArr3(22) = "'JBarCode'"
        sArr3(23) = "'JBarCode'"
        sArr3(24) = "'JBarCode'"
        sArr3(25) = "'JBarCode'"
        sArr3(26) = "'JBarCode'"
        sArr3(27) = "'JBarCode'"
        sArr3(28) = "'JBarCode'"

        ' sArr4 and sArr5 are two caption arrays. In this batch they hold the same Chinese barcode
        ' label in every row.
        ReDim sArr4(28)
        sArr4(0) = "'条形码'"
        sArr4(1) = "'条形码'"
        sArr4(2) = "'条形码'"
        sArr4(3) = "'条形码'"
        sArr4(4) = "'条形码'"
        sArr4(5) = "'条形码'"
        sArr4(6) = "'条形码'"
        sArr4(7) = "'条形码'"
        sArr4(8) = "'条形码'"
        sArr4(9) = "'条形码'"
        sArr4(10) = "'条形码'"
        sArr4(11) = "'条形码'"
        sArr4(12) = "'条形码'"
        sArr4(13) = "'条形码'"
        sArr4(14) = "'条形码'"
        sArr4(15) = "'条形码'"
        sArr4(16) = "'条形码'"
        sArr4(17) = "'条形码'"
        sArr4(18) = "'条形码'"
        sArr4(19) = "'条形码'"
        sArr4(20) = "'条形码'"
        sArr4(21) = "'条形码'"
        sArr4(22) = "'条形码'"
        sArr4(23) = "'条形码'"
        sArr4(24) = "'条形码'"
        sArr4(25) = "'条形码'"
        sArr4(26) = "'条形码'"
        sArr4(27) = "'条形码'"
        sArr4(28) = "'条形码'"

        ReDim sArr5(28)
        sArr5(0) = "'条形码'"
        sArr5(1) = "'条形码'"
        sArr5(2) = "'条形码'"
        sArr5(3) = "'条形码'"
        sArr5(4) = "'条形码'"
        sArr5(5) = "'条形码'"
        sArr5(6) = "'条形码'"
        sArr5(7) = "'条形码'"
        sArr5(8) = "'条形码'"
        sArr5(9) = "'条形码'"
        sArr5(10) = "'条形码'"
        sArr5(11) = "'条形码'"
        sArr5(12) = "'条形码'"
        sArr5(13) = "'条形码'"
        sArr5(14) = "'条形码'"
        sArr5(15) = "'条形码'"
        sArr5(16) = "'条形码'"
        sArr5(17) = "'条形码'"
        sArr5(18) = "'条形码'"
        sArr5(19) = "'条形码'"
        sArr5(20) = "'条形码'"
        sArr5(21) = "'条形码'"
        sArr5(22) = "'条形码'"
        sArr5(23) = "'条形码'"
        sArr5(24) = "'条形码'"
        sArr5(25) = "'条形码'"
        sArr5(26) = "'条形码'"
        sArr5(27) = "'条形码'"
        sArr5(28) = "'条形码'"

        ' Every barcode row gets 40 in iArr6 and 0 in iArr7 and iArr8. The function 1408 block
        ' below uses other values for these arrays.
        ReDim iArr6(28)
        iArr6(0) = 40
        iArr6(1) = 40
        iArr6(2) = 40
        iArr6(3) = 40
        iArr6(4) = 40
        iArr6(5) = 40
        iArr6(6) = 40
        iArr6(7) = 40
        iArr6(8) = 40
        iArr6(9) = 40
        iArr6(10) = 40
        iArr6(11) = 40
        iArr6(12) = 40
        iArr6(13) = 40
        iArr6(14) = 40
        iArr6(15) = 40
        iArr6(16) = 40
        iArr6(17) = 40
        iArr6(18) = 40
        iArr6(19) = 40
        iArr6(20) = 40
        iArr6(21) = 40
        iArr6(22) = 40
        iArr6(23) = 40
        iArr6(24) = 40
        iArr6(25) = 40
        iArr6(26) = 40
        iArr6(27) = 40
        iArr6(28) = 40


        ReDim iArr7(28)
        iArr7(0) = 0
        iArr7(1) = 0
        iArr7(2) = 0
        iArr7(3) = 0
        iArr7(4) = 0
        iArr7(5) = 0
        iArr7(6) = 0
        iArr7(7) = 0
        iArr7(8) = 0
        iArr7(9) = 0
        iArr7(10) = 0
        iArr7(11) = 0
        iArr7(12) = 0
        iArr7(13) = 0
        iArr7(14) = 0
        iArr7(15) = 0
        iArr7(16) = 0
        iArr7(17) = 0
        iArr7(18) = 0
        iArr7(19) = 0
        iArr7(20) = 0
        iArr7(21) = 0
        iArr7(22) = 0
        iArr7(23) = 0
        iArr7(24) = 0
        iArr7(25) = 0
        iArr7(26) = 0
        iArr7(27) = 0
        iArr7(28) = 0


        ReDim iArr8(28)
        iArr8(0) = 0
        iArr8(1) = 0
        iArr8(2) = 0
        iArr8(3) = 0
        iArr8(4) = 0
        iArr8(5) = 0
        iArr8(6) = 0
        iArr8(7) = 0
        iArr8(8) = 0
        iArr8(9) = 0
        iArr8(10) = 0
        iArr8(11) = 0
        iArr8(12) = 0
        iArr8(13) = 0
        iArr8(14) = 0
        iArr8(15) = 0
        iArr8(16) = 0
        iArr8(17) = 0
        iArr8(18) = 0
        iArr8(19) = 0
        iArr8(20) = 0
        iArr8(21) = 0
        iArr8(22) = 0
        iArr8(23) = 0
        iArr8(24) = 0
        iArr8(25) = 0
        iArr8(26) = 0
        iArr8(27) = 0
        iArr8(28) = 0

        ' Row i is built from element i of all eight arrays. For example, row 0 is function 1101,
        ' number 15, 'JBarCode', the two barcode captions, 40, 0, 0.
        Me.PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)
        '初始化TbodyCol商品选择条码，库存查询Start
        ReDim iArr1(7)
        ' The second batch reuses the same shared arrays, now with upper bound 7: eight columns,
        ' all under function 1408.
        iArr1(0) = 1408
        iArr1(1) = 1408
        iArr1(2) = 1408
        iArr1(3) = 1408
        iArr1(4) = 1408
        iArr1(5) = 1408
        iArr1(6) = 1408
        iArr1(7) = 1408

        ' The values rise by 10 from 0 to 70 in the same order as the fields in sArr3, so index 1
        ' pairs 10 with JBarCode and index 7 pairs 70 with JOverOrShortQty.
        ReDim iArr2(7)
        iArr2(0) = 0
        iArr2(1) = 10
        iArr2(2) = 20
        iArr2(3) = 30
        iArr2(4) = 40
        iArr2(5) = 50
        iArr2(6) = 60
        iArr2(7) = 70


        ReDim sArr3(7)
        sArr3(0) = "'JGoodsCode'"
        sArr3(1) = "'JBarCode'"
        sArr3(2) = "'JGoodsName'"
        sArr3(3) = "'JModel'"
        sArr3(4) = "'JUnit'"
        sArr3(5) = "'JStockQty'"
        sArr3(6) = "'JGridQty'"
        sArr3(7) = "'JOverOrShortQty'"


        ' The Chinese captions pair index by index with the fields above; for example, index 5
        ' (JStockQty) carries the book-quantity label, and index 6 (JGridQty) carries the
        ' counted-quantity label.
        ReDim sArr4(7)
        sArr4(0) = "'货品编码'"
        sArr4(1) = "'条形码'"
        sArr4(2) = "'货品名称'"
        sArr4(3) = "'规格'"
        sArr4(4) = "'单位'"
        sArr4(5) = "'账面数量'"
        sArr4(6) = "'盘点数量'"
        sArr4(7) = "'盈亏数量'"

        ReDim sArr5(7)
        sArr5(0) = "'货品编码'"
        sArr5(1) = "'条形码'"
        sArr5(2) = "'货品名称'"
        sArr5(3) = "'规格'"
        sArr5(4) = "'单位'"
        sArr5(5) = "'账面数量'"
        sArr5(6) = "'盘点数量'"
        sArr5(7) = "'盈亏数量'"

        ' iArr6 is not uniform here: 70 for JModel, 40 for JUnit and 90 for the other six columns.
        ReDim iArr6(7)
        iArr6(0) = 90
        iArr6(1) = 90
        iArr6(2) = 90
        iArr6(3) = 70
        iArr6(4) = 40
        iArr6(5) = 90
        iArr6(6) = 90
        iArr6(7) = 90

        ReDim iArr7(7)
        iArr7(0) = 0
        iArr7(1) = 0
        iArr7(2) = 0
        iArr7(3) = 0
        iArr7(4) = 0
        iArr7(5) = 0
        iArr7(6) = 0
        iArr7(7) = 0

        ' iArr8 is 1 for all eight columns of function 1408, whereas the 29 barcode rows above
        ' used 0.
        ReDim iArr8(7)
        iArr8(0) = 1
        iArr8(1) = 1
        iArr8(2) = 1
        iArr8(3) = 1
        iArr8(4) = 1
        iArr8(5) = 1
        iArr8(6) = 1
        iArr8(7) = 1

        Me.PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)
        '初始化TbodyCol商品选择条码，库存查询End
    End Sub

    '----------------进价查询---------------------------------
    Private Sub PAfterCreate5_3_20051231()
        Dim sSql As String

        ' Copies every existing grant of operation 35050 to operation 35051 for the same user and
        ' function, so whoever already holds 35050 also gets 35051. The insert has no column list,
        ' so the select's values fill the tuserfunc columns by position: user, function,
        ' operation.
        sSql = "insert into tuserfunc select juserid,jfunctionid,35051 from tuserfunc where joperationid=35050"
        Me.PRunTransCmd(sSql)

        ' Does the same positional copy for user groups in tusergroupfunc, again matching rows on
        ' operation 35050.
        sSql = "insert into tusergroupfunc select jusergroupid,jfunctionid,35051 from tusergroupfunc where joperationid=35050"
        Me.PRunTransCmd(sSql)
        '初始化TbodyCol进价查询Start
        ReDim iArr1(0)
        ' A single row: function 1201, number 68, field JInPrice with the purchase-price caption.
        ' Every array is ReDim'd to upper bound 0, so no elements from larger earlier batches
        ' reach this call.
        iArr1(0) = 1201

        ReDim iArr2(0)
        iArr2(0) = 68


        ReDim sArr3(0)
        sArr3(0) = "'JInPrice'"

        ReDim sArr4(0)
        sArr4(0) = "'进价'"

        ReDim sArr5(0)
        sArr5(0) = "'进价'"

        ReDim iArr6(0)
        iArr6(0) = 20

        ReDim iArr7(0)
        iArr7(0) = 0

        ReDim iArr8(0)
        iArr8(0) = 0

        ' PInsTBodyColValue receives one-element arrays, so exactly one column row is passed in,
        ' after the permission copies above.
        Me.PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)
        '初始化TbodyCol进价查询End
    End Sub

    '--------------商品编码增加检验位 20051229--------------------

    Private Sub PAfterCreate5_3_20060105()
        Dim sSql As String
        ' Adds the int column JCheckID to TProductCode only when the table exists and the column
        ' does not, so the step can be repeated.
        sSql = "if exists (Select * From sysobjects where name ='TProductCode') If Not Exists (SELECT * FROM syscolumns WHERE name = 'JCheckID' and id = (Select id From sysobjects where name ='TProductCode')) ALTER TABLE TProductCode ADD JCheckID  int default 0"
        PRunTransCmd(sSql)
        ' Existing rows would hold NULL after the ALTER, so they are set to 0 explicitly. A
        ' repeated run also resets any values already stored in JCheckID to 0.
        sSql = "update TProductCode set JCheckID =0"
        Me.PRunTransCmd(sSql)

        'User权限
        ReDim iArr1(0)
        ' Grants the pair (20020, 35010) to user 1, then to groups 1 and 2, following the same
        ' pattern as the first step.
        iArr1(0) = 1

        ReDim iArr2(0)
        iArr2(0) = 20020

        ReDim iArr3(0)
        iArr3(0) = 35010
        Me.PInsUserFuncValue(iArr1, iArr2, iArr3)

        ReDim iArr1(1)
        iArr1(0) = 1
        iArr1(1) = 2

        ReDim iArr2(1)
        iArr2(0) = 20020
        iArr2(1) = 20020

        ReDim iArr3(1)
        iArr3(0) = 35010
        iArr3(1) = 35010
        Me.PInsUserGroupFuncValue(iArr1, iArr2, iArr3)
        '加索引 20051218
        sSql = "if not exists (select * from sysindexes where name = 'TPosGridHist_JBillID') Create Index TPosGridHist_JBillID on TPosGridHist (JBillID)"
        ' Each CREATE INDEX runs only when no sysindexes row has that name. Every index is on
        ' JBillID, and each name is formed as table name plus _JBillID.
        Me.PRunTransCmd(sSql)
        sSql = "if not exists (select * from sysindexes where name = 'TInOneAccGrid_JBillID') Create Index TInOneAccGrid_JBillID on TInOneAccGrid (JBillID)"
        Me.PRunTransCmd(sSql)
        sSql = "if not exists (select * from sysindexes where name = 'TPayCollectAccGrid_JBillID') Create Index TPayCollectAccGrid_JBillID on TPayCollectAccGrid (JBillID)"
        Me.PRunTransCmd(sSql)

        sSql = "if not exists (select * from sysindexes where name = 'TPayCollectGoodsGrid_JBillID') Create Index TPayCollectGoodsGrid_JBillID on TPayCollectGoodsGrid (JBillID)"
        Me.PRunTransCmd(sSql)

        sSql = "if not exists (select * from sysindexes where name = 'TConstructionGrid_JBillID') Create Index TConstructionGrid_JBillID on TConstructionGrid (JBillID)"
        Me.PRunTransCmd(sSql)
        sSql = "if not exists (select * from sysindexes where name = 'TPurchSalePlanGrid_JBillID') Create Index TPurchSalePlanGrid_JBillID on TPurchSalePlanGrid (JBillID)"
        Me.PRunTransCmd(sSql)

        sSql = "if not exists (select * from sysindexes where name = 'TPerSalePresentGrid_JBillID') Create Index TPerSalePresentGrid_JBillID on TPerSalePresentGrid (JBillID)"
        Me.PRunTransCmd(sSql)

        sSql = "if not exists (select * from sysindexes where name = 'TAdjGrid_JBillID') Create Index TAdjGrid_JBillID on TAdjGrid (JBillID)"
        Me.PRunTransCmd(sSql)

        sSql = "if not exists (select * from sysindexes where name = 'TIncomeExpensesGrid_JBillID') Create Index TIncomeExpensesGrid_JBillID on TIncomeExpensesGrid (JBillID)"
        Me.PRunTransCmd(sSql)

        sSql = "if not exists (select * from sysindexes where name = 'TInventTableGrid_JBillID') Create Index TInventTableGrid_JBillID on TInventTableGrid (JBillID)"
        Me.PRunTransCmd(sSql)

        sSql = "if not exists (select * from sysindexes where name = 'TOrderGrid_JBillID') Create Index TOrderGrid_JBillID on TOrderGrid (JBillID)"
        Me.PRunTransCmd(sSql)

        sSql = "if not exists (select * from sysindexes where name = 'TPayCollectGrid_JBillID') Create Index TPayCollectGrid_JBillID on TPayCollectGrid (JBillID)"
        Me.PRunTransCmd(sSql)

        sSql = "if not exists (select * from sysindexes where name = 'TPosCollectGrid_JBillID') Create Index TPosCollectGrid_JBillID on TPosCollectGrid (JBillID)"
        Me.PRunTransCmd(sSql)

        sSql = "if not exists (select * from sysindexes where name = 'TPosGrid_JBillID') Create Index TPosGrid_JBillID on TPosGrid (JBillID)"
        Me.PRunTransCmd(sSql)


        sSql = "if not exists (select * from sysindexes where name = 'TStockIOGrid_JBillID') Create Index TStockIOGrid_JBillID on TStockIOGrid (JBillID)"
        Me.PRunTransCmd(sSql)

        '20060112
        sSql = "if not exists (select * from sysindexes where name = 'TPosCollectGridHist_JBillID') Create Index TPosCollectGridHist_JBillID on TPosCollectGridHist (JBillID)"
        ' The two history-table indexes use the same name check, so on databases that already have
        ' them these statements do nothing.
        Me.PRunTransCmd(sSql)

        sSql = "if not exists (select * from sysindexes where name = 'TPosBillHist_JBillID') Create Index TPosBillHist_JBillID on TPosBillHist (JBillID)"
        ' Registers a POS parameter by calling PInsPosPara with 0 and the Chinese label for using
        ' a special unit price. This call comes after the index statements in this step.
        Me.PRunTransCmd(sSql)
        '添加使用特殊单价
        Me.PInsPosPara(0, "使用特殊单价")
    End Sub

#End Region
End Class
