' Applies a series of database upgrade steps. Each step creates missing tables and columns, drops
' and recreates views, and loads display and permission rows. Checks against the SQL Server
' catalog tables sysobjects and syscolumns keep DDL from being repeated for objects that already
' exist. Metadata rows are written by filling the class-level arrays iArr1–iArr7 and sArr1–sArr5
' and then calling an insert helper. Those arrays are reassigned before every call, so each call
' works only with the values set just above it. Inside each step, tables and columns are created
' before the views that read them, and the default constraint on TGoods.JSex is dropped before
' that column's type is changed.
Partial Public Class AccountSet

    Private Sub PAfterCreate5_0_20051029()

        '有关1201的update
        iArr1 = New Integer() {35}
        sArr1 = New String() {"'退货款'"}
        sArr2 = New String() {"'退 货 款：'"}
        iArr2 = New Integer() {20}
        iArr3 = New Integer() {135}
        iArr4 = New Integer() {0}
        iArr5 = New Integer() {0}
        PInsTopBottomValue(1201, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5)
        ' The arrays for this call hold eighteen parallel entries. Each entry pairs one ID from
        ' iArr1 with the number at the same position in iArr2: 49 for the first fifteen IDs and 41
        ' for 1301–1303. Every entry gets the same field name, labels, width 15 and flag 1.
        iArr1 = New Integer() {1101, 1299, 1201, 1199, 1205, 1203, 1103, 1102, 1202, 1104, 1204, 1106, 1206, _
        1108, 1208, 1301, 1302, 1303}
        iArr2 = New Integer() {49, 49, 49, 49, 49, 49, 49, 49, 49, 49, 49, 49, 49, 49, 49, 41, 41, 41}
        sArr3 = New String() {"'JClassCode1'", "'JClassCode1'", "'JClassCode1'", "'JClassCode1'", "'JClassCode1'", "'JClassCode1'", _
        "'JClassCode1'", "'JClassCode1'", "'JClassCode1'", "'JClassCode1'", "'JClassCode1'", "'JClassCode1'", "'JClassCode1'", "'JClassCode1'", _
        "'JClassCode1'", "'JClassCode1'", "'JClassCode1'", "'JClassCode1'"}
        sArr4 = New String() {"'颜色编码'", "'颜色编码'", "'颜色编码'", "'颜色编码'", "'颜色编码'", "'颜色编码'", _
        "'颜色编码'", "'颜色编码'", "'颜色编码'", "'颜色编码'", "'颜色编码'", "'颜色编码'", "'颜色编码'", "'颜色编码'", _
        "'颜色编码'", "'颜色编码'", "'颜色编码'", "'颜色编码'"}
        sArr5 = New String() {"'色号'", "'色号'", "'色号'", "'色号'", "'色号'", "'色号'", "'色号'", "'色号'", "'色号'", "'色号'", "'色号'", "'色号'", "'色号'", "'色号'", "'色号'", "'色号'", "'色号'", "'色号'"}
        iArr6 = New Integer() {15, 15, 15, 15, 15, 15, 15, 15, 15, 15, 15, 15, 15, 15, 15, 15, 15, 15}
        iArr7 = New Integer() {1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7)
        PInsPosPara(0, "下载货品库存")

        Dim a As String
        ' Resets the display name of every TBodyCol row under JFunctionID 1304 to its system name.
        ' Any custom caption previously set for that function is overwritten.
        a = " update TBodyCol set JCustomName=JSystemName Where JFunctionID=1304"
        PRunTransCmd(a)
    End Sub
    Private Sub PAfterCreate5_0_20051101()
        '业务单据，单据头：本单金额和本次余额
        iArr1 = New Integer() {36, 40}
        sArr1 = New String() {"'本单金额'", "'本次余额'"}
        sArr2 = New String() {"'本单金额：'", "'本次余额：'"}
        iArr2 = New Integer() {20, 20}
        iArr3 = New Integer() {135, 135}
        iArr4 = New Integer() {0, 0}
        iArr5 = New Integer() {0, 0}
        PInsTopBottomValue(1201, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5)

        iArr1 = New Integer() {36, 40}
        sArr1 = New String() {"'本单金额'", "'本次余额'"}
        sArr2 = New String() {"'本单金额：'", "'本次余额：'"}
        iArr2 = New Integer() {20, 20}
        iArr3 = New Integer() {135, 135}
        iArr4 = New Integer() {0, 0}
        iArr5 = New Integer() {0, 0}
        PInsTopBottomValue(1206, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5)
    End Sub
    Private Sub PAfterCreate5_0_20051108()
        Dim a As String

        ' A row count of zero from sysobjects means the table does not exist yet. Only then is it
        ' created, so running this step a second time leaves existing data untouched.
        If PSelectDSWithTrans("sysobjects", " where name = 'TStockQueueAcc'").Tables(0).Rows.Count <= 0 Then
            a = "CREATE TABLE TStockQueueAcc(" & _
                " JID int IDENTITY(1,1), " & _
                " JYear int DEFAULT 0, " & _
                " JMonth int DEFAULT 0, " & _
                " JStockID int DEFAULT 0, " & _
                " JGoodsID int DEFAULT 0, " & _
                " JOpenPrice decimal(18,6) DEFAULT 0, " & _
                " JOpenQty decimal(18,6) DEFAULT 0, " & _
                " JOpenAmt decimal(18,4) DEFAULT 0, " & _
                " JQueueID int DEFAULT 0 PRIMARY KEY(JID))"
            PRunTransCmd(a)
        End If

        If PSelectDSWithTrans("sysobjects", " where name = 'TStockQueueAccHist'").Tables(0).Rows.Count <= 0 Then
            ' The history table has exactly the same columns as TStockQueueAcc.
            ' VStockQueueAccGather relies on this, because it stacks the two tables with UNION ALL
            ' by column position.
            a = "CREATE TABLE TStockQueueAccHist(" & _
                " JID int IDENTITY(1,1), " & _
                " JYear int DEFAULT 0, " & _
                " JMonth int DEFAULT 0, " & _
                " JStockID int DEFAULT 0, " & _
                " JGoodsID int DEFAULT 0, " & _
                " JOpenPrice decimal(18,6) DEFAULT 0, " & _
                " JOpenQty decimal(18,6) DEFAULT 0, " & _
                " JOpenAmt decimal(18,4) DEFAULT 0, " & _
                " JQueueID int DEFAULT 0 PRIMARY KEY(JID))"
            PRunTransCmd(a)
        End If

        ' Views are always dropped when present and then recreated. This way the definition below
        ' is the one in force after every run, whatever the view held before.
        If PSelectDSWithTrans("sysobjects", " where name = 'VStockQueueAcc'").Tables(0).Rows.Count > 0 Then
            a = " Drop View VStockQueueAcc"
            PRunTransCmd(a)
        End If
        ' The left outer joins add the department of the stock and the class of the goods. Queue
        ' rows whose stock or goods ID has no match are kept, with NULL in JDeptID or JClassID.
        a = "CREATE VIEW VStockQueueAcc as " & _
            "select TStockQueueAcc.JYear,TStockQueueAcc.JMonth,TStock.JDeptID,TStockQueueAcc.JStockID, " & _
            "TGoods.JClassID,TStockQueueAcc.JGoodsID,TStockQueueAcc.JOpenPrice,TStockQueueAcc.JOpenQty, " & _
            "TStockQueueAcc.JOpenAmt,TStockQueueAcc.JQueueID from TStockQueueAcc " & _
            "left outer join TStock on TStock.JID=TStockQueueAcc.JStockID " & _
            "left outer join TGoods on TGoods.JID=TStockQueueAcc.JGoodsID"
        PRunTransCmd(a)

        If PSelectDSWithTrans("sysobjects", " where name = 'VStockQueueAccGather'").Tables(0).Rows.Count > 0 Then
            a = " Drop View VStockQueueAccGather"
            PRunTransCmd(a)
        End If
        ' UNION ALL keeps duplicate rows. A period that appears in both the current and the
        ' history table is therefore returned twice, not merged.
        a = "CREATE VIEW VStockQueueAccGather as " & _
            "select JYear,JMonth,JStockID,JGoodsID,JOpenPrice,JOpenQty,JOpenAmt,JQueueID from TStockQueueAcc " & _
            "union all " & _
            "select JYear,JMonth,JStockID,JGoodsID,JOpenPrice,JOpenQty,JOpenAmt,JQueueID from TStockQueueAccHist"
        PRunTransCmd(a)

        If PSelectDSWithTrans("sysobjects", " where name = 'VOpenStockAcc'").Tables(0).Rows.Count > 0 Then
            a = " Drop View VOpenStockAcc"
            PRunTransCmd(a)
        End If
        a = "Create View VOpenStockAcc " & _
            "as select TStockAcc.JYear,TStockAcc.JMonth,TStockAcc.JDeptID,TStockAcc.JStockID,TGoods.JClassID, " & _
            "TStockAcc.JGoodsID,TStockAcc.JOpenQty,TStockAcc.JOpenAmt,TStockAcc.JCurrentInQty,TStockAcc.JCurrentInAmt, " & _
            "TStockAcc.JCurrentOutQty,TStockAcc.JCurrentOutAmt,TStockAcc.JStockQty,TStockAcc.JStockAmt,TStockAcc.JStockPrice " & _
            "From TStockAcc left outer join TGoods on TStockAcc.JGoodsID = TGoods.JID"
        PRunTransCmd(a)
    End Sub
    Private Sub PAfterCreate5_0_20051114()
        Dim a As String
        If PSelectDSWithTrans("sysobjects", " where name = 'TClothingSeason'").Tables(0).Rows.Count <= 0 Then
            a = "CREATE TABLE TClothingSeason(" & _
                " JID int IDENTITY(1,1), " & _
                " JClassCode varchar(30) not null unique, " & _
                " JClassName varchar(30) not null, " & _
                " PRIMARY KEY(JID))"
            PRunTransCmd(a)
        End If
        ' Seeding is guarded per code, so reruns do not insert a second '001' or '002'. Without
        ' the guard, the unique constraint on JClassCode would make the insert fail instead.
        a = "If Not Exists (SELECT * FROM TClothingSeason WHERE JClassCode ='001') " & _
             " INSERT INTO TClothingSeason values('001','春夏') "
        PRunTransCmd(a)
        a = "If Not Exists (SELECT * FROM TClothingSeason WHERE JClassCode ='002') " & _
             " INSERT INTO TClothingSeason values('002','秋冬') "
        PRunTransCmd(a)


        If PSelectDSWithTrans("sysobjects", " where name = 'TBrand'").Tables(0).Rows.Count <= 0 Then
            a = "CREATE TABLE TBrand(" & _
                " JID int IDENTITY(1,1), " & _
                " JClassCode varchar(30) not null unique, " & _
                " JClassName varchar(30) not null, " & _
                " PRIMARY KEY(JID))"
            PRunTransCmd(a)
        End If

        ' Each ALTER runs only if TGoods exists and the column is missing. The nested IF makes the
        ' statement safe to repeat.
        a = "if exists (Select * From sysobjects where name ='TGoods') " & _
            "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JSeasonID' and " & _
            "id = (Select id From sysobjects where name ='TGoods')) " & _
            "ALTER TABLE TGoods ADD JSeasonID int DEFAULT 0"
        PRunTransCmd(a)

        a = "if exists (Select * From sysobjects where name ='TGoods') " & _
            "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JBrandID' and " & _
            "id = (Select id From sysobjects where name ='TGoods')) " & _
            "ALTER TABLE TGoods ADD JBrandID int DEFAULT 0"
        PRunTransCmd(a)
        a = "if exists (Select * From sysobjects where name ='TGoods') " & _
            "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JPlace' and " & _
            "id = (Select id From sysobjects where name ='TGoods')) " & _
            "ALTER TABLE TGoods ADD JPlace varchar(30) default ''"
        PRunTransCmd(a)
        a = "if exists (Select * From sysobjects where name ='TGoods') " & _
           "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JSex' and " & _
           "id = (Select id From sysobjects where name ='TGoods')) " & _
           "ALTER TABLE TGoods ADD JSex bit default 0"
        PRunTransCmd(a)

        ' In SQL Server, adding a nullable column with a DEFAULT leaves existing rows NULL, so
        ' this update fills all four new columns. It touches every TGoods row on every run, which
        ' also resets any values entered after the columns were added.
        a = "update TGoods set JSeasonID =0,JBrandID =0,JPlace ='',JSex =0"
        PRunTransCmd(a)

        a = "if exists (Select * From sysobjects where name ='TPosSettlement') " & _
           "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JRate' and " & _
           "id = (Select id From sysobjects where name ='TPosSettlement')) " & _
           "ALTER TABLE TPosSettlement ADD JRate decimal(18,6) default 0"
        PRunTransCmd(a)

        ' Sets every settlement rate to 0. Until rates are entered, VBankDiscount reports a
        ' discount of 0 for every collection, because the amount is multiplied by this rate.
        a = "update TPosSettlement set JRate =0"
        PRunTransCmd(a)

        ' Adds a JSummary column, width 50, to both 61815 and 61816, each at position 20.
        iArr1 = New Integer() {61815, 61816}
        iArr2 = New Integer() {20, 20}
        sArr3 = New String() {"'JSummary'", "'JSummary'"}
        sArr4 = New String() {"'备注'", "'备注'"}
        sArr5 = New String() {"''", "''"}
        iArr6 = New Integer() {50, 50}
        iArr7 = New Integer() {1, 1}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7)


        ' Four columns for 61912 at positions 10 to 40. Their field names match the columns that
        ' VBankDiscount, created below, outputs.
        iArr1 = New Integer() {61912, 61912, 61912, 61912}
        iArr2 = New Integer() {10, 20, 30, 40}
        sArr3 = New String() {"'JSettlementName'", "'JCollectAmt'", "'JDiscountRate'", "'JDiscountAmt'"}
        sArr4 = New String() {"'收款方式'", "'金额'", "'佣金率'", "'佣金'"}
        sArr5 = New String() {"''", "''", "''", "''"}
        iArr6 = New Integer() {25, 25, 20, 25}
        iArr7 = New Integer() {1, 1, 1, 1}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7)

        ' Page setup for 61912 uses the 'A4' label together with the numbers 0, 150, 150, 200 and
        ' 200, in the argument order of PInsTPageSetupValue.
        iArr1 = New Integer() {61912}
        sArr2 = New String() {"'A4'"}
        iArr2 = New Integer() {0}
        iArr3 = New Integer() {150}
        iArr4 = New Integer() {150}
        iArr5 = New Integer() {200}
        iArr6 = New Integer() {200}
        PInsTPageSetupValue(iArr1, sArr2, iArr2, iArr3, iArr4, iArr5, iArr6)

        ' Four entries for the first argument value 1, pairing 30630 and 30640 with 35010, and
        ' 61912 with 35050 and 35060.
        iArr1 = New Integer() {1, 1, 1, 1}
        iArr2 = New Integer() {30630, 30640, 61912, 61912}
        iArr3 = New Integer() {35010, 35010, 35050, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        ' The same four pairs are repeated for group values 1 and 2, giving eight rows in total.
        iArr1 = New Integer() {1, 1, 2, 2, 1, 1, 2, 2}
        iArr2 = New Integer() {30630, 30640, 30630, 30640, 61912, 61912, 61912, 61912}
        iArr3 = New Integer() {35010, 35010, 35010, 35010, 35050, 35060, 35050, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        If PSelectDSWithTrans("sysobjects", " where name = 'VClothingSeason'").Tables(0).Rows.Count > 0 Then
            a = " Drop View VClothingSeason"
            PRunTransCmd(a)
        End If

        ' JIsUsed is 1 when at least one TGoods row points at the season through JSeasonID, and 0
        ' otherwise. For example, a count of 3 yields 1 and a count of 0 yields 0. This view needs
        ' the JSeasonID column added above.
        a = "Create View VClothingSeason " & _
            "as select TClothingSeason.JID, TClothingSeason.JClassCode,TClothingSeason.JClassName, " & _
             "  JIsUsed=case (select count(*) from TGoods Where TGoods.JSeasonID =TClothingSeason.JID ) " & _
             "when 0 then 0 else 1 end " & _
             "  From TClothingSeason"
        PRunTransCmd(a)

        If PSelectDSWithTrans("sysobjects", " where name = 'VBrand'").Tables(0).Rows.Count > 0 Then
            a = " Drop View VBrand"
            PRunTransCmd(a)
        End If

        ' Works the same way as VClothingSeason, counting TGoods rows by JBrandID.
        a = "Create View VBrand  " & _
            "as select  TBrand.JID, TBrand.JClassCode,TBrand.JClassName, " & _
            "JIsUsed=case (select count(*) from TGoods Where TGoods.JBrandID =TBrand.JID ) " & _
            "when 0 then 0 else 1 end " & _
            "  From TBrand"
        PRunTransCmd(a)


        If PSelectDSWithTrans("sysobjects", " where name = 'VBankDiscount'").Tables(0).Rows.Count > 0 Then
            a = " Drop View VBankDiscount"
            PRunTransCmd(a)
        End If

        ' The inner derived table merges current and history collections with the bill date and
        ' stock of each bill. The outer joins then add the department and the settlement name and
        ' rate. JDiscountAmt is the collected amount times the rate, rounded to 2 places; for
        ' example, 200.00 × 0.015 gives 3.00. The view uses the JRate column added above.
        a = "CREATE VIEW VBankDiscount as " & _
            "select VCollectGrid.JBillDate,TStock.JDeptID,VCollectGrid.JSettlementID, " & _
            "JSettlementName=TPosSettlement.JClassName,VCollectGrid.JCollectAmt, " & _
            "JDiscountRate=TPosSettlement.JRate,JDiscountAmt=round(VCollectGrid.JCollectAmt*TPosSettlement.JRate,2) " & _
            "from (select TPosBill.JBillDate,TPosBill.JStockID,TPosCollectGrid.JSettlementID,TPosCollectGrid.JCollectAmt " & _
            "from TPosCollectGrid left outer join TPosBill on TPosBill.JID=TPosCollectGrid.JBillID " & _
            "union all " & _
            "select TPosBillHist.JBillDate,TPosBillHist.JStockID,TPosCollectGridHist.JSettlementID,TPosCollectGridHist.JCollectAmt " & _
            "from TPosCollectGridHist left outer join TPosBillHist on TPosBillHist.JBillID=TPosCollectGridHist.JBillID) as VCollectGrid " & _
            "left outer join TStock on TStock.JID=VCollectGrid.JStockID " & _
            "left outer join TPosSettlement on TPosSettlement.JID=VCollectGrid.JSettlementID"

        PRunTransCmd(a)

    End Sub
    Private Sub PAfterCreate5_0_20051116()

        ' Adds the same four columns (code, name, settlement amount, rebate amount) to both 61511
        ' and 61512. The name column is twice as wide as the others, 50 against 25.
        iArr1 = New Integer() {61511, 61511, 61511, 61511, 61512, 61512, 61512, 61512}
        iArr2 = New Integer() {10, 20, 30, 40, 10, 20, 30, 40}
        sArr3 = New String() {"'JCode'", "'JName'", "'JClrAmt'", "'JDiscAmt'", "'JCode'", "'JName'", "'JClrAmt'", "'JDiscAmt'"}
        sArr4 = New String() {"'编号'", "'名称'", "'结算金额'", "'返利额'", "'编号'", "'名称'", "'结算金额'", "'返利额'"}
        sArr5 = New String() {"''", "''", "''", "''", "''", "''", "''", "''"}
        iArr6 = New Integer() {25, 50, 25, 25, 25, 50, 25, 25}
        iArr7 = New Integer() {1, 1, 1, 1, 1, 1, 1, 1}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7)
        iArr1 = New Integer() {61511, 61512}
        sArr2 = New String() {"'A4'", "'A4'"}
        iArr2 = New Integer() {0, 0}
        iArr3 = New Integer() {150, 150}
        iArr4 = New Integer() {150, 150}
        iArr5 = New Integer() {200, 200}
        iArr6 = New Integer() {200, 200}
        PInsTPageSetupValue(iArr1, sArr2, iArr2, iArr3, iArr4, iArr5, iArr6)
        ' Page setup and permission rows for 61511 and 61512 follow the same pattern as 61912:
        ' user value 1, then group values 1 and 2.
        iArr1 = New Integer() {1, 1, 1, 1}
        iArr2 = New Integer() {61511, 61511, 61512, 61512}
        iArr3 = New Integer() {35050, 35060, 35050, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)
        iArr1 = New Integer() {1, 1, 2, 2, 1, 1, 2, 2}
        iArr2 = New Integer() {61511, 61511, 61511, 61511, 61512, 61512, 61512, 61512}
        iArr3 = New Integer() {35050, 35060, 35050, 35060, 35050, 35060, 35050, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)


        ' Copies every TBodyCol row of function 61301 to function 61302 and keeps all the other
        ' column values. This gives 61302 the same column layout.
        Dim strSql = "insert tbodycol select 61302,jnamenumber,jfieldname,jsystemname,jcustomname,jcolumnwidth," & _
                     "jisprint from tbodycol where jfunctionid=61301"
        PRunTransCmd(strSql)

        iArr1 = New Integer() {61302}
        sArr2 = New String() {"'A4'"}
        iArr2 = New Integer() {0}
        iArr3 = New Integer() {150}
        iArr4 = New Integer() {150}
        iArr5 = New Integer() {200}
        iArr6 = New Integer() {200}
        PInsTPageSetupValue(iArr1, sArr2, iArr2, iArr3, iArr4, iArr5, iArr6)
    End Sub
    Private Sub PAfterCreate5_1_20051123()
        Dim strSCon As String
        Dim ds As DataSet
        Dim strName As String
        ' Looks up the automatically named default constraint on TGoods.JSex. A default bound to a
        ' column blocks ALTER COLUMN, so it must be removed before the type change below.
        ds = PSelectDSWithTrans("sysobjects", " where name like 'DF__TGoods__JSex%' and info = 28")
        If Not ds Is Nothing Then
            If ds.Tables(0).Rows.Count > 0 Then
                ' Only the first matching row is used. Any "]" in the name is doubled so the name
                ' stays valid inside the bracketed identifier.
                strName = CStr(ds.Tables(0).Rows(0).Item("name"))
                strSCon = " if Exists (select * from sysobjects where name like 'DF__TGoods__JSex%' and info = 28) alter table TGoods drop constraint [" & strName.Replace("]", "]]") & "]"
                PRunTransCmd(strSCon)
            End If
        End If
        ' Changes JSex from bit to int. This only succeeds once the default constraint found above
        ' has been dropped.
        strSCon = "if exists (Select * From sysobjects where name ='TGoods') " & _
            "If  Exists (SELECT * FROM syscolumns WHERE name = 'JSex' and " & _
            "id = (Select id From sysobjects where name ='TGoods')) " & _
            "ALTER TABLE TGoods Alter column JSex int "
        PRunTransCmd(strSCon)
        ' Each new TMemberCard column is added only if it is missing, following the same guarded
        ' pattern used for TGoods.
        strSCon = "if exists (Select * From sysobjects where name ='TMemberCard') " & _
            "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JEmail' and " & _
            "id = (Select id From sysobjects where name ='TMemberCard')) " & _
            "ALTER TABLE TMemberCard ADD JEmail varchar(50) default ''"
        PRunTransCmd(strSCon)
        strSCon = "if exists (Select * From sysobjects where name ='TMemberCard') " & _
            "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JSizeID' and " & _
            "id = (Select id From sysobjects where name ='TMemberCard')) " & _
            "ALTER TABLE TMemberCard ADD JSizeID int default 0"
        PRunTransCmd(strSCon)
        ' Both updates run in one batch. They fill every member card row, because the newly added
        ' nullable columns start as NULL on existing rows.
        strSCon = "update TMemberCard set JEmail ='' update TMemberCard set JSizeID =0"
        PRunTransCmd(strSCon)
    End Sub

End Class
