' Upgrades an existing SQL Server database in place. It creates the VAT rate tables, adds and
' resizes columns on goods, stock-in, retail and print-layout tables, and registers new
' print-layout rows. It then rebuilds a retail history view and a goods queue stored procedure.
' SQL runs through PRunTransCmd, and PSelectDSWithTrans is used only to check sysobjects for
' existing tables, views and procedures. The layout rows go through the PIns helpers, which read
' class-level parallel arrays that are ReDim'd and filled just before each call. The table
' creations and column ALTERs check sysobjects or syscolumns first, while the update statements
' and the view and procedure rebuilds run on every pass.
Imports System.Text.RegularExpressions

Partial Public Class AccountSet

#Region "Upgrades"

#Region "Partial Do after create"
    ''' <summary>
    ''' Steps run strictly in sequence, and several depend on earlier ones: each update needs the
    ''' column its ALTER just added, the view reads the new history columns, and CGoodsQueue reads
    ''' JSharedFeeAmt. Of each PSelectDSWithTrans result, only the row count of Tables(0) is used.
    ''' </summary>
    Private Sub PAfterCreate5_8_20060912()
        Dim i As Integer
        Dim strSql As String

        '增加VAT税率表
        If PSelectDSWithTrans("sysobjects", " where name = 'TSaleTaxSetup'").Tables(0).Rows.Count <= 0 Then
            ' Created only when no sysobjects row has this name. JID is filled by the identity,
            ' and the unique constraint on JDay allows at most one rate per day number.
            strSql = _
                "create table TSaleTaxSetup( " & _
                    "JID int identity(1,1), " & _
                    "JDay int default 0 unique, " & _
                    "JBillPercent decimal(18,4) default 0, " & _
                    "primary key (JID))"
            PRunTransCmd(strSql)
        End If
        '为VAT税率表设置初始化值(31行)
        strSql = ""
        ' Builds one command of 31 guarded inserts, one for each day from 1 to 31. For i = 5 the
        ' piece is "if not exists (select * from TSaleTaxSetup where JDay=5) insert into
        ' TSaleTaxSetup values(5,0.2)". The insert lists no columns, so the identity JID is
        ' skipped and the two values land in JDay and JBillPercent. Days already present keep
        ' their rate on a rerun.
        For i = 1 To 31
            strSql = strSql & _
                "if not exists (select * from TSaleTaxSetup where JDay=" & i & ") insert into TSaleTaxSetup values(" & i & ",0.2) "
        Next
        ' Sent as a single command; the pieces are separated only by the trailing space each one
        ' ends with.
        PRunTransCmd(strSql)

        '修改货品表的税率,增加"默认税率"列
        strSql = "if exists (Select * From sysobjects where name ='TGoods') " & _
                "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JTaxRate' " & _
                "and id = (Select id From sysobjects  where name ='TGoods')) " & _
                "ALTER TABLE TGoods ADD JTaxRate decimal(18,6) default 0 "
        ' The nested IFs make the ALTER run only when TGoods exists and has no JTaxRate column, so
        ' a second run skips it instead of failing on a duplicate column.
        PRunTransCmd(strSql)
        '将货品表税率的默认值设置为当前值
        strSql = "" & _
            "update TGoods set JTaxRate =0"
        ' In SQL Server, adding a nullable column with a default leaves existing rows NULL, so
        ' this update sets them to 0. It must come after the ALTER. It is not guarded, so every
        ' TGoods row gets 0 each time this runs.
        PRunTransCmd(strSql)
        '修改进货票据表,增加"费用金额"列
        strSql = "if exists (Select * From sysobjects where name ='TStockIOBill') " & _
                " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JExpensesAmt' " & _
                "and id = (Select id From sysobjects   where name ='TStockIOBill')) " & _
                "ALTER TABLE TStockIOBill ADD JExpensesAmt decimal(18,6) default 0"
        ' Same guarded pattern: TStockIOBill gets JExpensesAmt only when the table exists and
        ' lacks the column.
        PRunTransCmd(strSql)
        '将进货票据表费用金额的默认值设置为当前值
        strSql = "" & _
            "update TStockIOBill set JExpensesAmt =0"
        ' Fills the existing rows that the new column left NULL.
        PRunTransCmd(strSql)
        '修改进货数据表,增加"摊分费用金额"列
        strSql = "if exists (Select * From sysobjects where name ='TStockIOGrid') " & _
                " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JSharedFeeAmt' " & _
                "and id = (Select id From sysobjects   where name ='TStockIOGrid')) " & _
                "ALTER TABLE TStockIOGrid ADD JSharedFeeAmt decimal(18,4) default 0"
        ' JSharedFeeAmt is read by the CGoodsQueue procedure created at the end of this method, so
        ' it has to exist before that procedure is run.
        PRunTransCmd(strSql)
        '将摊分费用的默认值设置为当前值
        strSql = "" & _
            "update TStockIOGrid set JSharedFeeAmt =0"
        ' The second argument, 240, is passed only here and for TPosGridHist. CGoodsQueue adds
        ' this amount to incoming cost. With JGridPrice 117, JTaxRate 0.17, JDiscRate 1,
        ' JSharedFeeAmt 20 and JGridQty 10, JCurrentInPrice is 117/1.17*1+20/10 = 102. For
        ' JGridAmt 1170, JCurrentInAmt is 1000+20 = 1020.
        PRunTransCmd(strSql, 240)
        '修改系统参数表 "JParaText" 列
        strSql = "if exists (Select * From sysobjects where name ='TPosPara') " & _
                    " If Exists (SELECT * FROM syscolumns WHERE name = 'JParaText' " & _
                    "and id = (Select id From sysobjects   where name ='TPosPara')) " & _
                    "ALTER TABLE TPosPara ALTER COLUMN JParaText varchar(800) "
        ' Unlike the ADD steps, this one checks that the column does exist, since ALTER COLUMN on
        ' a missing column would fail. It resizes JParaText to varchar(800) on every run.
        PRunTransCmd(strSql)
        '修改TopBottom表 "JCustomName" 列
        strSql = "if exists (Select * From sysobjects where name ='TopBottom') " & _
                    " If Exists (SELECT * FROM syscolumns WHERE name = 'JCustomName' " & _
                    "and id = (Select id From sysobjects   where name ='TopBottom')) " & _
                    "ALTER TABLE TopBottom ALTER COLUMN JCustomName varchar(500) "
        ' Same exists check, resizing JCustomName to varchar(500).
        PRunTransCmd(strSql)
        '零售单据表增加"JGridType"列
        strSql = "if exists (Select * From sysobjects where name ='TPosBill') " & _
                    " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JGridType' " & _
                    "and id = (Select id From sysobjects   where name ='TPosBill')) " & _
                    "ALTER TABLE TPosBill ADD JGridType int default 0"
        PRunTransCmd(strSql)
        ' Every existing retail bill gets JGridType 3001, while rows inserted later without a
        ' value take the column default 0.
        strSql = "" & _
            "update TPosBill set JGridType=3001"
        PRunTransCmd(strSql)
        '零售单据历史表增加"JGridType"列
        strSql = "if exists (Select * From sysobjects where name ='TPosBillHist') " & _
                    " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JGridType' " & _
                    "and id = (Select id From sysobjects   where name ='TPosBillHist')) " & _
                    "ALTER TABLE TPosBillHist ADD JGridType int default 0"
        PRunTransCmd(strSql)
        ' The history table gets the same 3001 value, so VPosBillListHist below, which reads
        ' TPosBillHist.JGridType, shows it for archived bills too.
        strSql = "" & _
            "update TPosBillHist set JGridType=3001"
        PRunTransCmd(strSql)
        '零售数据表增加"JTaxRate"列
        strSql = "if exists (Select * From sysobjects where name ='TPosGrid') " & _
                    " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JTaxRate' " & _
                    "and id = (Select id From sysobjects   where name ='TPosGrid')) " & _
                    "ALTER TABLE TPosGrid ADD JTaxRate decimal(18,6) default 0"
        PRunTransCmd(strSql)
        ' Existing retail lines get a 0 tax rate. VPosBillListHist exposes the history copy of
        ' this column as JTaxRate.
        strSql = "update TPosGrid set JTaxRate=0"
        PRunTransCmd(strSql)
        '零售数据历史表增加"JTaxRate"列
        strSql = "if exists (Select * From sysobjects where name ='TPosGridHist') " & _
                    " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JTaxRate' " & _
                    "and id = (Select id From sysobjects   where name ='TPosGridHist')) " & _
                    "ALTER TABLE TPosGridHist ADD JTaxRate decimal(18,6) default 0"
        PRunTransCmd(strSql)
        strSql = "update TPosGridHist set JTaxRate=0"
        PRunTransCmd(strSql, 240)
        '修改版面格式
        '表帖底部增加"打印大写金额"栏
        strSql = "if exists (Select * From sysobjects where name ='TBodyLocation') " & _
                    " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JPrintCapital' " & _
                    "and id = (Select id From sysobjects   where name ='TBodyLocation')) " & _
                    "ALTER TABLE TBodyLocation ADD JPrintCapital int default 0"
        ' Adds a flag column defaulting to 0, and the next update sets it to 1 on every existing
        ' layout row.
        PRunTransCmd(strSql)
        strSql = "update TBodyLocation set JPrintCapital=1"
        PRunTransCmd(strSql)
        '表帖底部增加"本页小计"
        strSql = "if exists (Select * From sysobjects where name ='TBodyLocation') " & _
                    " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JSubTotalText' " & _
                    "and id = (Select id From sysobjects   where name ='TBodyLocation')) " & _
                    "ALTER TABLE TBodyLocation ADD JSubTotalText varchar(20) default ''"
        PRunTransCmd(strSql)
        ' Existing layout rows get the label 本页小计 (page subtotal); rows inserted later without a
        ' value take the empty-string default.
        strSql = "update TBodyLocation set JSubTotalText='本页小计'"
        PRunTransCmd(strSql)
        '表帖底部增加"合计"
        strSql = "if exists (Select * From sysobjects where name ='TBodyLocation') " & _
                    " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JTotalText' " & _
                    "and id = (Select id From sysobjects   where name ='TBodyLocation')) " & _
                    "ALTER TABLE TBodyLocation ADD JTotalText varchar(20) default ''"
        PRunTransCmd(strSql)
        ' The total label is the two characters of 合计 with four spaces between them, stored as
        ' written.
        strSql = "update TBodyLocation set JTotalText='合    计'"
        PRunTransCmd(strSql)
        '增加Topbottom项
        ReDim iArr1(0), iArr2(0), sArr1(0), sArr2(0), iArr3(0), _
                iArr4(0), iArr5(0)
        '增加项
        iArr1(0) = 35 : sArr1(0) = "'进货费用'" : sArr2(0) = "'进货费用：'"
        ' The PIns helpers read the class-level parallel arrays, where index k of every array
        ' together describes one new row. All arrays passed to a call must therefore be ReDim'd to
        ' the same upper bound. ReDim without Preserve discards the previous contents, and the
        ' string values carry their own single quotes.
        iArr2(0) = 20 : iArr3(0) = 135
        iArr4(0) = 0 : iArr5(0) = 0
        ' Adds the single 进货费用 (purchase expenses) item under the first argument 1101.
        PInsTopBottomValue(1101, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5)
        '增加VAT入账项
        ReDim iArr1(1), iArr2(1), sArr1(1), sArr2(1), iArr3(1), _
                iArr4(1), iArr5(1)
        '增加VAT入账项
        iArr1(0) = 30 : sArr1(0) = "'税额'" : sArr2(0) = "'税    额：'"
        ' Two items, 税额 (tax amount) and 含税金额 (amount including tax), are added together in one
        ' call under 1203; upper bound 1 gives two elements per array.
        iArr1(1) = 35 : sArr1(1) = "'含税金额'" : sArr2(1) = "'含税金额：'"
        iArr2(0) = 20 : iArr2(1) = 20 : iArr3(0) = 140 : iArr3(1) = 140
        iArr4(0) = 0 : iArr4(1) = 0 : iArr5(0) = 0 : iArr5(1) = 0
        PInsTopBottomValue(1203, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5)
        '增加帖中项
        ReDim iArr1(1), iArr2(1), sArr3(1), sArr4(1), sArr5(1), _
                iArr6(1), iArr7(1), iArr8(1)
        ' Both columns belong to layout 61223. The second array steps by ten (10, 20), the same
        ' pattern the 61224 block below follows up to 80 for its eight columns.
        iArr1(0) = 61223 : iArr1(1) = 61223
        iArr2(0) = 10 : iArr2(1) = 20
        sArr3(0) = "'JBillDate'" : sArr3(1) = "'JAmt'"
        sArr4(0) = "'单据日期'" : sArr4(1) = "'销售金额'"
        sArr5(0) = "''" : sArr5(1) = "''"
        iArr6(0) = 25 : iArr6(1) = 25
        iArr7(0) = 1 : iArr7(1) = 1
        iArr8(0) = 1 : iArr8(1) = 1
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)
        '增加零售明细帖中列
        ReDim iArr1(7), iArr2(7), sArr3(7), sArr4(7), sArr5(7), _
                iArr6(7), iArr7(7), iArr8(7)
        ' Eight columns for layout 61224. Index k pairs a field name in sArr3 with its caption in
        ' sArr4; for example, index 1 is JMachineID captioned 台号.
        iArr1(0) = 61224 : iArr1(1) = 61224 : iArr1(2) = 61224 : iArr1(3) = 61224
        iArr1(4) = 61224 : iArr1(5) = 61224 : iArr1(6) = 61224 : iArr1(7) = 61224
        iArr2(0) = 10 : iArr2(1) = 20 : iArr2(2) = 30 : iArr2(3) = 40
        iArr2(4) = 50 : iArr2(5) = 60 : iArr2(6) = 70 : iArr2(7) = 80
        sArr3(0) = "'JBillDate'" : sArr3(1) = "'JMachineID'" : sArr3(2) = "'JBillCode'" : sArr3(3) = "'JGoodsCode'"
        sArr3(4) = "'JGoodsName'" : sArr3(5) = "'JModel'" : sArr3(6) = "'JUnit'" : sArr3(7) = "'JAmt'"
        sArr4(0) = "'单据日期'" : sArr4(1) = "'台号'" : sArr4(2) = "'单据编号'" : sArr4(3) = "'货品编码'"
        sArr4(4) = "'货品名称'" : sArr4(5) = "'规格'" : sArr4(6) = "'单位'" : sArr4(7) = "'销售金额'"
        sArr5(0) = "''" : sArr5(1) = "''" : sArr5(2) = "''" : sArr5(3) = "''"
        sArr5(4) = "''" : sArr5(5) = "''" : sArr5(6) = "''" : sArr5(7) = "''"
        iArr6(0) = 25 : iArr6(1) = 10 : iArr6(2) = 15 : iArr6(3) = 25
        iArr6(4) = 40 : iArr6(5) = 25 : iArr6(6) = 15 : iArr6(7) = 25
        iArr7(0) = 1 : iArr7(1) = 1 : iArr7(2) = 1 : iArr7(3) = 1
        iArr7(4) = 1 : iArr7(5) = 1 : iArr7(6) = 1 : iArr7(7) = 1
        iArr8(0) = 1 : iArr8(1) = 1 : iArr8(2) = 1 : iArr8(3) = 1
        iArr8(4) = 1 : iArr8(5) = 1 : iArr8(6) = 1 : iArr8(7) = 1
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)
        '增加零售票据帖中列
        ReDim iArr1(0), iArr2(0), sArr3(0), sArr4(0), sArr5(0), _
                    iArr6(0), iArr7(0), iArr8(0)
        ' A single column, JGridTypeName captioned 票据类型 (bill type), is added to layout 61901, so
        ' every array has upper bound 0.
        iArr1(0) = 61901
        iArr2(0) = 25
        sArr3(0) = "'JGridTypeName'"
        sArr4(0) = "'票据类型'"
        sArr5(0) = "''"
        iArr6(0) = 15
        iArr7(0) = 1
        iArr8(0) = 1
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)
        '增加页面设置
        ReDim iArr1(1), sArr2(1), iArr2(1), iArr3(1), iArr4(1), iArr5(1), _
                                iArr6(1)
        ' Page setups for the two new layouts 61223 and 61224, both A4 with identical numeric
        ' settings.
        iArr1(0) = 61223 : iArr1(1) = 61224
        sArr2(0) = "'A4'"
        sArr2(1) = "'A4'"
        iArr2(0) = 0 : iArr2(1) = 0
        iArr3(0) = 150 : iArr3(1) = 150
        iArr4(0) = 150 : iArr4(1) = 150
        iArr5(0) = 200 : iArr5(1) = 200
        iArr6(0) = 200 : iArr6(1) = 200
        PInsTPageSetupValue(iArr1, sArr2, iArr2, iArr3, iArr4, iArr5, iArr6)
        '增加用户使用版面设置
        ReDim iArr1(5), iArr2(5), iArr3(5)
        ' Six rows with first value 1: each of layouts 61223 and 61224 is paired with each of
        ' 35050, 35051 and 35060 (2 × 3 = 6).
        iArr1(0) = 1 : iArr1(1) = 1 : iArr1(2) = 1 : iArr1(3) = 1 : iArr1(4) = 1 : iArr1(5) = 1
        iArr2(0) = 61223 : iArr2(1) = 61223 : iArr2(2) = 61223 : iArr2(3) = 61224 : iArr2(4) = 61224 : iArr2(5) = 61224
        iArr3(0) = 35050 : iArr3(1) = 35051 : iArr3(2) = 35060
        iArr3(3) = 35050 : iArr3(4) = 35051 : iArr3(5) = 35060
        PInsUserFuncValue(iArr1, iArr2, iArr3)
        '增加用户组使用版面
        ReDim iArr1(11), iArr2(11), iArr3(11)
        ' Twelve rows cover every combination of first values 1 and 2, the two layouts and the
        ' three values 35050, 35051 and 35060 (2 × 2 × 3 = 12). Index 4, for example, is (2,
        ' 61223, 35051).
        iArr1(0) = 1 : iArr1(1) = 1 : iArr1(2) = 1 : iArr1(3) = 2 : iArr1(4) = 2 : iArr1(5) = 2
        iArr1(6) = 1 : iArr1(7) = 1 : iArr1(8) = 1 : iArr1(9) = 2 : iArr1(10) = 2 : iArr1(11) = 2
        iArr2(0) = 61223 : iArr2(1) = 61223 : iArr2(2) = 61223
        iArr2(3) = 61223 : iArr2(4) = 61223 : iArr2(5) = 61223
        iArr2(6) = 61224 : iArr2(7) = 61224 : iArr2(8) = 61224
        iArr2(9) = 61224 : iArr2(10) = 61224 : iArr2(11) = 61224
        iArr3(0) = 35050 : iArr3(1) = 35051 : iArr3(2) = 35060
        iArr3(3) = 35050 : iArr3(4) = 35051 : iArr3(5) = 35060
        iArr3(6) = 35050 : iArr3(7) = 35051 : iArr3(8) = 35060
        iArr3(9) = 35050 : iArr3(10) = 35051 : iArr3(11) = 35060
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        '建立VAT设置历史表
        If PSelectDSWithTrans("sysobjects", _
            " where name = 'TSaleTaxHist'").Tables(0).Rows.Count <= 0 Then
            ' Holds at most one rate per date and department, enforced by the DateDeptID unique
            ' constraint. The table is created only if its name is not yet in sysobjects.
            strSql = _
            "create table TSaleTaxHist( " & _
                "JID int identity(1,1), " & _
                "JDate smalldatetime default 0, " & _
                "JDeptID int default 0, " & _
                "JBillPercent decimal(18,4) default 0, " & _
                "primary key(JID), " & _
                "Constraint DateDeptID  unique (JDate,JDeptID))"
            PRunTransCmd(strSql)
        End If

        '建立vPosBillListHist视图
        If PSelectDSWithTrans("sysobjects", _
                            " where name = 'VPosBillListHist'").Tables(0).Rows.Count > 0 Then
            ' The view is dropped and recreated on every run so its definition matches this code.
            ' CREATE VIEW must be the only statement in its batch, which is why the drop and the
            ' create are separate commands.
            strSql = " Drop View VPosBillListHist"
            PRunTransCmd(strSql)
        End If
        ' The inner query keeps history bills from months before a cut-off, built as
        ' year*100+month from TSystemPara rows 41006 and 41007. With 2006 and 9 the limit is
        ' 200609, so a bill of 2006-08-15 (200608) is included and one of 2006-09-01 is not. When
        ' JMultiUnitID is nonzero, quantity is multiplied and point price divided by JTransRate: 2
        ' units at rate 12 become 24, and price 120 becomes 10. JGridPrice is JGridAmt over that
        ' quantity rounded to 2 places, or 0 when the quantity is 0.
        strSql = _
            "create view VPosBillListHist as " & _
            "select TmpCurPosBillList.JID,TmpCurPosBillList.JBillDate,JBillCode=TmpCurPosBillList.JSequenceID, " & _
            "TStock.JDeptID,TmpCurPosBillList.JStockID,JStockCode=TStock.JClassCode,JStockName=TStock.JClassName, " & _
            "TmpCurPosBillList.JMachineID,TGoods.JClassID,TmpCurPosBillList.JGoodsID,TGoods.JGoodsCode, " & _
            "TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TGoods.JSeasonID,TGoods.JBrandID,TGoods.JSex, " & _
            "TGoods.JPlace,TmpCurPosBillList.JAuxAttID1,TmpCurPosBillList.JAuxAttID2, " & _
            "JPointSalePrice=case TmpCurPosBillList.JMultiUnitID " & _
             "when 0 then TmpCurPosBillList.JPointSalePrice " & _
             " else TmpCurPosBillList.JPointSalePrice/TMultiUnit.JTransRate end, " & _
            "JGridQty=case TmpCurPosBillList.JMultiUnitID " & _
             "when 0 then TmpCurPosBillList.JGridQty " & _
             " else TmpCurPosBillList.JGridQty*TMultiUnit.JTransRate end, " & _
             "JGridPrice=case case TmpCurPosBillList.JMultiUnitID " & _
             "when 0 then TmpCurPosBillList.JGridQty " & _
             " else TmpCurPosBillList.JGridQty*TMultiUnit.JTransRate end " & _
             " when 0 then 0.0 " & _
             "else round(TmpCurPosBillList.JGridAmt/case TmpCurPosBillList.JMultiUnitID " & _
             " when 0 then TmpCurPosBillList.JGridQty" & _
             " else TmpCurPosBillList.JGridQty*TMultiUnit.JTransRate end,2)" & _
             " end, JGridAmt=case TmpCurPosBillList.JGridQty " & _
             "when 0 then 0.0 " & _
             "else TmpCurPosBillList.JGridAmt end, " & _
             "TmpCurPosBillList.JInputrID,TmpCurPosBillList.JCustomID,TmpCurPosBillList.JHandleID, " & _
             "JSupplierID=TGoods.JSupClientID,TGoods.JSupplyType,TmpCurPosBillList.JTaxRate,TmpCurPosBillList.JGridType" & _
             " from " & _
             " (select JID=TPosBillHist.JBillID,TPosBillHist.JBillDate,TPosBillHist.JSequenceID,TPosBillHist.JStockID, " & _
             "TPosBillHist.JMachineID,TPosBillHist.JInputrID,TPosBillHist.JCustomID,TPosBillHist.JHandleID, " & _
             "TPosBillHist.JMemo,TPosGridHist.JGoodsID,TPosGridHist.JAuxAttID1,TPosGridHist.JAuxAttID2, " & _
             "TPosGridHist.JMultiUnitID,TPosGridHist.JPointSalePrice,TPosGridHist.JGridQty, " & _
             "TPosGridHist.JGridAmt,TPosGridHist.JTaxRate,TPosBillHist.JGridType" & _
             " from TPosBillHist" & _
             " left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID" & _
             " where year(TPosBillHist.JBillDate)*100+month(TPosBillHist.JBillDate) <" & _
             "(select JPara from TSystemPara where JID=41006)*100+" & _
             "(select JPara from TSystemPara where JID=41007)) as TmpCurPosBillList" & _
             " left outer join TStock on TStock.JID=TmpCurPosBillList.JStockID" & _
             " left outer join TGoods on TGoods.JID=TmpCurPosBillList.JGoodsID" & _
             " left outer join TMultiUnit on TMultiUnit.JID=TmpCurPosBillList.JMultiUnitID " & _
             " and TMultiUnit.JGoodsID=TmpCurPosBillList.JGoodsID  "
        ' Runs only after the history tables gained JGridType and JTaxRate above, since the view
        ' selects both.
        PRunTransCmd(strSql)
        '设置年结货品队列查询

        If PSelectDSWithTrans("sysobjects", _
                            " where name = 'CGoodsQueue'").Tables(0).Rows.Count > 0 Then
            ' Dropped and recreated on each run, under the same single-statement batch rule as the
            ' view.
            strSql = " Drop proc CGoodsQueue"
            PRunTransCmd(strSql)
        End If
        ' @sFields picks the output columns (default '*'). @sCon is spliced by exec after the
        ' joins of each of the six union branches, right before fixed " and ..." filters, so it
        ' must begin with "where" and a condition. Quotes are doubled twice over: the VB text
        ' ''1990-01-01'' gives a default of where JBillDate>='1990-01-01'. Likewise, ''.'' inside
        ' the exec string becomes '.' at run time.
        strSql = _
        "create proc CGoodsQueue @sFields varchar(500)='*',@sCon varchar(1000)='where JBillDate>=''1990-01-01''' as " & _
        "exec('select ' + @sFields + ' from " & _
        " (select TStockIOBill.JID,JGridID=TStockIOGrid.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode," & _
        "TStockIOBill.JBillType,     TStockIOBill.JStockID,JSecondStockID=TStockIOBill.JMoveInStockID," & _
        "TStockIOBill.JUseID,TGoods.JClassID,TStockIOGrid.JGoodsID, " & _
        "    JCurrentInQty=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106,1103,1401) " & _
        "     then TStockIOGrid.JGridQty else 0.0 end, " & _
        "    JCurrentInPrice=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1106,1103) and TStockIOGrid.JGridQty>0 " & _
        "    then TStockIOGrid.JGridPrice/(1+TStockIOGrid.JTaxRate)*TStockIOGrid.JDiscRate+TStockIOGrid.JSharedFeeAmt/TStockIOGrid.JGridQty " & _
        "     when TStockIOBill.JBillType = 1401 then TStockIOGrid.JGridPrice - TStockIOGrid.JOldPrice else 0.0 end, " & _
        "    JCurrentInAmt=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1106,1401,1103) " & _
        "     then round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+TStockIOGrid.JSharedFeeAmt else 0.0 end, " & _
        "    JCurrentOutQty=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,1201,1206) " & _
        "     then TStockIOGrid.JGridQty else 0.0 end, " & _
        "    JCurrentOutPrice=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,1201,1206) " & _
        "     and TStockIOGrid.JGridQty<0 then (select JRefCostPrice from TGoods where JID=TStockIOGrid.JGoodsID) else 0.0 end, " & _
        "    JCurrentOutAmt=round((case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,1201,1206) " & _
        "     then TStockIOGrid.JGridQty else 0.0 end)*(case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,1201,1206) " & _
        "     and TStockIOGrid.JGridQty<0 then (select JRefCostPrice from TGoods where JID=TStockIOGrid.JGoodsID) else 0.0 end),2), " & _
        "    JQueueID=case when ((TStockIOBill.JBillType in (1102,1104,1108,1101,1106,1103,1203,1205) and TStockIOGrid.JGridQty>0) " & _
        "    or (TStockIOBill.JBillType in (1202,1204,1208,1199,1201,1206) " & _
        "     and TStockIOGrid.JGridQty<0) or (TStockIOBill.JBillType=1401 and TStockIOGrid.JGridAmt>0)) then 1 else 2 end " & _
        "    from TStockIOBill " & _
        "    left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
        "    left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID ' " & _
        "    + @sCon + ' and (TGoods.JMainProductsMark between 0 and 9) and TStockIOBill.JUseID>=0 " & _
        "     and (TStockIOBill.JBillType in (1102,1104,1106,1401,1108,1103,1202,1203,1204,1205,1206,1208) " & _
        "     or (TStockIOBill.JBillType in (1101,1299,1199,1201) " & _
        "     and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0))) " & _
        "    and TStockIOBill.JPurchSaleMethod not in (4002,5002) " & _
        "  union all " & _
        "    select TStockIOBill.JID,JGridID=TStockIOGrid.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode, " & _
        "    JBillType=1107,TStockIOBill.JStockID,TStockIOBill.JSecondStockID,TStockIOBill.JUseID,TGoods.JClassID, " & _
        "    TStockIOGrid.JGoodsID,JCurrentInQty=TStockIOGrid.JGridQty,JCurrentInPrice=TStockIOGrid.JGridPrice, " & _
        "    JCurrentInAmt=TStockIOGrid.JGridAmt,JCurrentOutQty=0.0,JCurrentOutPrice=0.0,JCurrentOutAmt=0.0,JQueueID=1 " & _
        "    from (select JID,JBillDate,JBillCode,JBillType,JStockID=JMoveInStockID, " & _
        "    JSecondStockID=JStockID,JUseID from TStockIOBill) as TStockIOBill " & _
        "    left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
        "    left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID ' " & _
        "    + @sCon + ' and (TGoods.JMainProductsMark between 0 and 9) " & _
        "     and TStockIOBill.JUseID>=0 and TStockIOBill.JBillType =1205 " & _
        "  union all " & _
        "    select TConstructionBill.JID,JGridID=0,TConstructionBill.JBillDate,TConstructionBill.JBillCode, " & _
        "    TConstructionBill.JBillType,TConstructionBill.JStockID,JSecondStockID=0, " & _
        "    TConstructionBill.JUseID,TGoods.JClassID,TConstructionBill.JGoodsID, " & _
        "    JCurrentInQty=case TConstructionBill.JBillType when 1110 then TConstructionBill.JStrucQty else 0.0 end, " & _
        "    JCurrentInPrice=case TConstructionBill.JBillType when 1110 then case when TConstructionBill.JStrucQty<>0 " & _
        "     then TConstructionBill.JBillAmt/TConstructionBill.JStrucQty else 0.0 end else 0.0 end, " & _
        "    JCurrentInAmt=case TConstructionBill.JBillType when 1110 then TConstructionBill.JBillAmt else 0.0 end, " & _
        "    JCurrentOutQty=case TConstructionBill.JBillType when 1210 then TConstructionBill.JStrucQty else 0.0 end, " & _
        "    JCurrentOutPrice=case TConstructionBill.JBillType when 1210 then case when TConstructionBill.JStrucQty<>0 " & _
        "     then TConstructionBill.JBillAmt/TConstructionBill.JStrucQty else 0.0 end else 0.0 end, " & _
        "    JCurrentOutAmt=case TConstructionBill.JBillType when 1210 then TConstructionBill.JBillAmt else 0.0 end, " & _
        "    JQueueID=case TConstructionBill.JBillType when 1110 then 1 else 2 end " & _
        "    from TConstructionBill " & _
        "    left outer join TGoods on TGoods.JID=TConstructionBill.JGoodsID ' " & _
        "    + @sCon + ' and (TGoods.JMainProductsMark between 0 and 9) " & _
        "     and TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210) " & _
        "  union all " & _
        "    select TConstructionBill.JID,JGridID=TConstructionGrid.JID,TConstructionBill.JBillDate,TConstructionBill.JBillCode, " & _
        "    JBillType=case TConstructionBill.JBillType when 1110 then 1211 when 1210 then 1111 end, " & _
        "    TConstructionGrid.JStockID,JSecondStockID=0,TConstructionBill.JUseID,TGoods.JClassID,TConstructionGrid.JGoodsID, " & _
        "    JCurrentInQty=case TConstructionBill.JBillType when 1210 then TConstructionGrid.JGridQty else 0.0 end, " & _
        "    JCurrentInPrice=case TConstructionBill.JBillType when 1210 then TConstructionGrid.JGridPrice else 0.0 end, " & _
        "    JCurrentInAmt=case TConstructionBill.JBillType when 1210 then TConstructionGrid.JGridAmt else 0.0 end, " & _
        "    JCurrentOutQty=case TConstructionBill.JBillType when 1110 then TConstructionGrid.JGridQty else 0.0 end, " & _
        "    JCurrentOutPrice=case TConstructionBill.JBillType when 1110 then TConstructionGrid.JGridPrice else 0.0 end, " & _
        "    JCurrentOutAmt=case TConstructionBill.JBillType when 1110 then TConstructionGrid.JGridAmt else 0.0 end, " & _
        "    JQueueID=case TConstructionBill.JBillType when 1210 then 1 else 2 end " & _
        "    from TConstructionGrid " & _
        "    left outer join TConstructionBill on TConstructionGrid.JBillID=TConstructionBill.JID " & _
        "    left outer join TGoods on TGoods.JID=TConstructionGrid.JGoodsID ' " & _
        "    + @sCon + ' and (TGoods.JMainProductsMark between 0 and 9) " & _
        "     and TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210) " & _
        "  union all " & _
        "    select JID=0,JGridID=0,JBillDate=replace(convert(char(20),VPosBillList.JBillDate, 102),''.'',''-'')+'' 23:59:00'',JBillCode='''', " & _
        "    JBillType=1207,VPosBillList.JStockID,JSecondStockID=0,JUseID=0,TGoods.JClassID,VPosBillList.JGoodsID,JCurrentInQty=0.0, " & _
        "    JCurrentInPrice=0.0,JCurrentInAmt=0.0,JCurrentOutQty=sum(VPosBillList.JGridQty), " & _
        "    JCurrentOutPrice=case when sum(VPosBillList.JGridQty)<0 " & _
        "     then (select JRefCostPrice from TGoods where JID = VPosBillList.JGoodsID) else 0.0 end, " & _
        "    JCurrentOutAmt=round(sum(VPosBillList.JGridQty)*(case when sum(VPosBillList.JGridQty)<0 " & _
        "     then (select JRefCostPrice from TGoods where JID = VPosBillList.JGoodsID) else 0.0 end),2), " & _
        "    JQueueID=case when sum(VPosBillList.JGridQty)<0 then 1 else 2 end " & _
        "    from VPosBillList " & _
        "    left outer join TGoods on TGoods.JID=VPosBillList.JGoodsID ' " & _
        "    + @sCon + ' and (TGoods.JMainProductsMark between 0 and 9) " & _
        "     group by replace(convert(char(20),VPosBillList.JBillDate, 102),''.'',''-'')+'' 23:59:00'', " & _
        "    VPosBillList.JDeptID,VPosBillList.JStockID,TGoods.JClassID,VPosBillList.JGoodsID  " & _
        " union all " & _
        "    select TAdjBill.JID,JGridID=TAdjGrid.JID,TAdjBill.JBillDate,TAdjBill.JBillCode,TAdjBill.JBillType,TAdjBill.JStockID, " & _
        "    JSecondStockID=0,TAdjBill.JUseID,TGoods.JClassID,TAdjGrid.JGoodsID,JCurrentInQty=TAdjGrid.JGridQty, " & _
        "    JCurrentInPrice=TAdjGrid.JGridPrice-TAdjGrid.JOldPrice, " & _
        "    JCurrentInAmt=TAdjGrid.JGridAmt,JCurrentOutQty=0.0,JCurrentOutPrice=0.0,JCurrentOutAmt=0.0, " & _
        "    JQueueID=case when TAdjGrid.JGridAmt>0 then 1 else 2 end " & _
        "    from TAdjBill " & _
        "    left outer join TAdjGrid on TAdjGrid.JBillID=TAdjBill.JID " & _
        "    left outer join TGoods on TGoods.JID=TAdjGrid.JGoodsID ' " & _
        "    + @sCon + ' and (TGoods.JMainProductsMark between 0 and 9) and TAdjBill.JUseID>=0 " & _
        "     and TAdjBill.JBillType = 1404 and TAdjBill.JInventType=1) as VGoodsQueue " & _
        "     order by convert(char(10),JBillDate,102),JQueueID,JBillDate,JID,JGridID') "
        ' The six branches are: stock in/out bills; the receiving side of type-1205 bills,
        ' relabeled 1107 with the stock ids swapped; construction bill headers (1110, 1210); their
        ' grid lines, typed 1211 or 1111 with in and out reversed; daily retail totals as type
        ' 1207, dated 23:59:00 of the sale day; and adjustment bills of type 1404. Rows sort by
        ' day, then JQueueID (1 before 2), then full date, JID and JGridID. Within a day and
        ' queue, the retail total therefore follows earlier entries.
        PRunTransCmd(strSql)
    End Sub
#End Region


#End Region

End Class
