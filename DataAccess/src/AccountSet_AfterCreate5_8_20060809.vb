' Extends the database for batch tracking: it creates the TStockBatchAcc and TStockBatchAccHist
' tables when they are missing, adds batch, production-date, expiration, authorisation and
' quality-period columns to existing tables, and may seed batch balances from TStockAcc and
' TStockAccHist. It then writes display and permission metadata through the PIns helpers, passing
' rows in the iArr and sArr arrays, which every block reassigns before its call. Finally it drops
' and recreates VCurClientBillList and then VCurClientBatchAcc. The second view selects from the
' first, and both read the JBatchCode and JExpirationDaten columns added earlier, so the column
' steps have to run before the views.
Imports System.Data.SqlClient
Imports System.EventArgs
Imports System.Drawing.Drawing2D
Partial Public Class AccountSet
    ''' <summary>
    ''' Apart from the sysobjects/syscolumns existence checks and the TSystempara check, every
    ''' statement runs on each call. The guarded CREATE and ALTER statements do nothing when their
    ''' object already exists, but the plain UPDATE, INSERT and relabelling statements execute again
    ''' every time.
    ''' </summary>
    Private Sub PAfterCreate5_8_20060809()
        '增加批次批号表
        Dim _Sds As DataSet
        Dim _Sql As String
        ' sysobjects is matched by name alone, so any object called TStockBatchAcc, not only a
        ' table, skips the creation; a row count of zero means the name is free.
        If Me.PSelectDSWithTrans("sysobjects", " where name = 'TStockBatchAcc'").Tables(0).Rows.Count <= 0 Then
            ' JID is an identity key, and the named unique constraint allows one row per year,
            ' month, stock, goods, batch code and expiration text. The expiration column is
            ' varchar, so it is compared as text, and empty strings are the defaults for rows
            ' without a batch.
            _Sql = "CREATE TABLE TStockBatchAcc( " & _
                 " JID int IDENTITY(1,1), " & _
                 " JYear int DEFAULT 0, " & _
                 " JMonth int DEFAULT 0, " & _
                 " JStockID int DEFAULT 0, " & _
                 " JGoodsID int DEFAULT 0, " & _
                 " JBatchCode varchar(30) DEFAULT ''," & _
                 " JExpirationDaten varchar(20) DEFAULT '', JOpenQty decimal(18,6) DEFAULT 0, " & _
                 " PRIMARY KEY(JID), Constraint YMStockGoodsBatchDaten " & _
                 " unique (JYear,JMonth,JStockID,JGoodsID,JBatchCode,JExpirationDaten)) "

            PRunTransCmd(_Sql)
        End If


        ' The history table repeats the same layout under its own check, so either table can be
        ' created when only the other already exists.
        If Me.PSelectDSWithTrans("sysobjects", " where name = 'TStockBatchAccHist'").Tables(0).Rows.Count <= 0 Then
            ' The constraint is named YMStockGoodsBatchDaten1 because SQL Server constraint names
            ' must be unique within a schema, and TStockBatchAcc already uses
            ' YMStockGoodsBatchDaten.
            _Sql = "CREATE TABLE TStockBatchAccHist( " & _
                 " JID int IDENTITY(1,1), " & _
                 " JYear int DEFAULT 0, " & _
                 " JMonth int DEFAULT 0, " & _
                 " JStockID int DEFAULT 0, " & _
                 " JGoodsID int DEFAULT 0, " & _
                 " JBatchCode varchar(30) DEFAULT ''," & _
                 " JExpirationDaten varchar(20) DEFAULT '', JOpenQty decimal(18,6) DEFAULT 0, " & _
                 " PRIMARY KEY(JID), Constraint YMStockGoodsBatchDaten1 " & _
                 " unique (JYear,JMonth,JStockID,JGoodsID,JBatchCode,JExpirationDaten)) "
            PRunTransCmd(_Sql)
        End If
        ' One batch holds both guards. The ALTER runs only when TGoods exists and syscolumns has
        ' no JAuthorisationCode row for TGoods' object id, so rerunning the method never adds the
        ' column twice. The same pattern repeats for each column below.
        _Sql = "if exists (Select * From sysobjects where name ='TGoods') " & _
                " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JAuthorisationCode' and id = (Select id From sysobjects  " & _
                " where name ='TGoods')) " & _
                "ALTER TABLE TGoods ADD JAuthorisationCode varchar(50) default '' "

        PRunTransCmd(_Sql)
        ' SQL Server fills existing rows with NULL when a nullable column is added with a default
        ' but without WITH VALUES, so this UPDATE gives every existing row the empty value.
        ' Because the UPDATE is unconditional, a later call also resets values already stored.
        _Sql = "update TGoods set JAuthorisationCode ='' "
        PRunTransCmd(_Sql)

        _Sql = "if exists (Select * From sysobjects where name ='TGoods') " & _
                " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JQualityPeriod' and id = (Select id From sysobjects  " & _
                " where name ='TGoods')) " & _
                "ALTER TABLE TGoods ADD JQualityPeriod int default 0 "

        PRunTransCmd(_Sql)
        ' This follows the same reasoning as the JAuthorisationCode update: existing goods get 0
        ' instead of NULL for JQualityPeriod.
        _Sql = "update TGoods set JQualityPeriod =0 "
        PRunTransCmd(_Sql)

        ' TStockIOGrid gains JBatchCode, JProductiveDaten and JExpirationDaten, each guarded and
        ' then blanked; VCurClientBillList reads JBatchCode and JExpirationDaten from this table.
        _Sql = "if exists (Select * From sysobjects where name ='TStockIOGrid') " & _
                " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JBatchCode' and id = (Select id From sysobjects  " & _
                " where name ='TStockIOGrid')) " & _
                "ALTER TABLE TStockIOGrid ADD JBatchCode varchar(30) default '' "

        PRunTransCmd(_Sql)
        _Sql = "update TStockIOGrid set JBatchCode ='' "
        ' Unlike the TGoods and TInventTableGrid updates, the three TStockIOGrid updates pass 240
        ' as a second argument to PRunTransCmd.
        PRunTransCmd(_Sql, 240)


        _Sql = "if exists (Select * From sysobjects where name ='TStockIOGrid') " & _
                " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JProductiveDaten' and id = (Select id From sysobjects  " & _
                " where name ='TStockIOGrid')) " & _
                "ALTER TABLE TStockIOGrid ADD JProductiveDaten varchar(20) default '' "

        PRunTransCmd(_Sql)
        _Sql = "update TStockIOGrid set JProductiveDaten ='' "
        PRunTransCmd(_Sql, 240)

        _Sql = "if exists (Select * From sysobjects where name ='TStockIOGrid') " & _
                " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JExpirationDaten' and id = (Select id From sysobjects  " & _
                " where name ='TStockIOGrid')) " & _
                "ALTER TABLE TStockIOGrid ADD JExpirationDaten varchar(20) default '' "

        PRunTransCmd(_Sql)
        _Sql = "update TStockIOGrid set JExpirationDaten ='' "
        PRunTransCmd(_Sql, 240)

        ' TInventTableGrid receives the same three columns, with the same types and defaults, as
        ' TStockIOGrid.
        _Sql = "if exists (Select * From sysobjects where name ='TInventTableGrid') " & _
                " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JBatchCode' and id = (Select id From sysobjects  " & _
                " where name ='TInventTableGrid')) " & _
                "ALTER TABLE TInventTableGrid ADD JBatchCode varchar(30) default '' "

        PRunTransCmd(_Sql)
        _Sql = "update TInventTableGrid set JBatchCode ='' "
        PRunTransCmd(_Sql)


        _Sql = "if exists (Select * From sysobjects where name ='TInventTableGrid') " & _
                " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JProductiveDaten' and id = (Select id From sysobjects  " & _
                " where name ='TInventTableGrid')) " & _
                "ALTER TABLE TInventTableGrid ADD JProductiveDaten varchar(20) default '' "

        PRunTransCmd(_Sql)
        _Sql = "update TInventTableGrid set JProductiveDaten ='' "
        PRunTransCmd(_Sql)


        _Sql = "if exists (Select * From sysobjects where name ='TInventTableGrid') " & _
                " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JExpirationDaten' and id = (Select id From sysobjects  " & _
                " where name ='TInventTableGrid')) " & _
                "ALTER TABLE TInventTableGrid ADD JExpirationDaten varchar(20) default '' "

        PRunTransCmd(_Sql)
        _Sql = "update TInventTableGrid set JExpirationDaten ='' "
        PRunTransCmd(_Sql)


        ' This overload takes the column list separately and reads JPara from the TSystempara row
        ' whose JID is 41018; if that row is missing, the seeding below is skipped.
        _Sds = Me.PSelectDSWithTrans("TSystempara", " JPara ", " Where JID =41018")
        If _Sds.Tables(0).Rows.Count > 0 Then
            ' JPara is compared with 50 through late binding on the row's object value, and the
            ' batch tables are seeded only when the two are equal.
            If _Sds.Tables(0).Rows(0)("JPara") = 50 Then

                ' Each non-zero TStockAccHist row becomes one batch row with an empty batch code
                ' and expiration, carrying its year, month, stock, goods and JOpenQty unchanged.
                ' Because the batch fields are all empty, the unique constraint accepts this only
                ' if the source has at most one row per year, month, stock and goods, and only if
                ' rows from an earlier seeding do not already hold those keys.
                _Sql = "insert TStockBatchAccHist(JYear,JMonth,JStockID,JGoodsID,JBatchCode,JExpirationDaten,JOpenQty)" & _
                    " select JYear,JMonth,JStockID,JGoodsID,JBatchCode='',JExpirationDaten='',JOpenQty" & _
                    " from TStockAccHist where JOpenQty<>0"
                PRunTransCmd(_Sql)

                ' The current balances in TStockAcc are copied into TStockBatchAcc the same way,
                ' so the open quantity of each stock and goods pair starts out under the empty
                ' batch.
                _Sql = "insert TStockBatchAcc(JYear,JMonth,JStockID,JGoodsID,JBatchCode,JExpirationDaten,JOpenQty)" & _
                    " select JYear,JMonth,JStockID,JGoodsID,JBatchCode='',JExpirationDaten='',JOpenQty" & _
                    " from TStockAcc where JOpenQty<>0"
                PRunTransCmd(_Sql)
            End If
        End If

        ' Two UPDATE statements are sent in one command string, separated only by whitespace,
        ' which T-SQL accepts. They set the JSystemName captions of the JPrice and JAmt rows for
        ' function 61805 to cost price and cost amount.
        _Sql = "update TBodyCol set JSystemName='成本单价' where JFunctionID=61805 and JFieldName='JPrice' " & _
                "update TBodyCol set JSystemName='成本金额' where JFunctionID=61805 and JFieldName='JAmt'"
        PRunTransCmd(_Sql)

        ' iArr1 to iArr8 and sArr3 to sArr5 are declared outside this method, and every block
        ' overwrites all of them before its call. Position i across the arrays forms one entry, so
        ' the arrays in a block share one length, two here: 61805, 80, 'JPointSalePrice', its
        ' caption, an empty literal, 20, 1 and 1. Text values carry their own single quotes, and
        ' "''" is an empty SQL string literal.
        iArr1 = New Integer() {61805, 61805}
        iArr2 = New Integer() {80, 90}
        sArr3 = New String() {"'JPointSalePrice'", "'JPointSaleAmt'"}
        sArr4 = New String() {"'零售单价'", "'零售金额'"}
        sArr5 = New String() {"''", "''"}
        iArr6 = New Integer() {20, 25}
        iArr7 = New Integer() {1, 1}
        iArr8 = New Integer() {1, 1}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)


        ' Seven entries for 61822 list goods code, name, model, unit, batch, expiration date and
        ' stock quantity, with the second array stepping by ten from 10 to 70.
        iArr1 = New Integer() {61822, 61822, 61822, 61822, 61822, 61822, 61822}
        iArr2 = New Integer() {10, 20, 30, 40, 50, 60, 70}
        sArr3 = New String() {"'JGoodsCode'", "'JGoodsName'", "'JModel'", "'JUnit'", "'JBatchCode'", "'JExpirationDaten'", "'JStockQty'"}
        sArr4 = New String() {"'货品编码'", "'货品名称'", "'规格'", "'单位'", "'批次'", "'失效日期'", "'库存数量'"}
        sArr5 = New String() {"''", "''", "''", "''", "''", "''", "''"}
        iArr6 = New Integer() {25, 40, 30, 15, 25, 20, 20}
        iArr7 = New Integer() {1, 1, 1, 1, 1, 1, 1}
        iArr8 = New Integer() {1, 1, 1, 1, 1, 1, 1}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        ' PInsTPageSetupValue takes its arguments in a different order, with the text array sArr2
        ' second and ahead of iArr2 to iArr6. This call adds one entry for 61822 with 'A4' and the
        ' values 0, 150, 150, 200 and 200.
        iArr1 = New Integer() {61822}
        sArr2 = New String() {"'A4'"}
        iArr2 = New Integer() {0}
        iArr3 = New Integer() {150}
        iArr4 = New Integer() {150}
        iArr5 = New Integer() {200}
        iArr6 = New Integer() {200}
        PInsTPageSetupValue(iArr1, sArr2, iArr2, iArr3, iArr4, iArr5, iArr6)

        ' Three entries pair 1 with 61822 and with each of 35050, 35051 and 35060.
        iArr1 = New Integer() {1, 1, 1}
        iArr2 = New Integer() {61822, 61822, 61822}
        iArr3 = New Integer() {35050, 35051, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        ' The group version repeats those three pairings for both 1 and 2, giving six entries. The
        ' arrays are ordered group by group, so index 3 starts the entries for 2.
        iArr1 = New Integer() {1, 1, 1, 2, 2, 2}
        iArr2 = New Integer() {61822, 61822, 61822, 61822, 61822, 61822}
        iArr3 = New Integer() {35050, 35051, 35060, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        ' Each block from here to 1205 adds the same four TBodyCol entries to its ID: batch code,
        ' production date, expiration date and authorisation code, at 145, 150, 155 and 160. Each
        ' caption appears twice, in sArr4 and sArr5, and the two trailing flag arrays hold 0 here,
        ' unlike the 1 used for 61805 and 61822. Most of these IDs are bill types that
        ' VCurClientBillList filters on.
        iArr1 = New Integer() {1101, 1101, 1101, 1101}
        iArr2 = New Integer() {145, 150, 155, 160}
        sArr3 = New String() {"'JBatchCode'", "'JProductiveDaten'", "'JExpirationDaten'", "'JAuthorisationCode'"}
        sArr4 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        sArr5 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        iArr6 = New Integer() {20, 20, 20, 20}
        iArr7 = New Integer() {0, 0, 0, 0}
        iArr8 = New Integer() {0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        iArr1 = New Integer() {1201, 1201, 1201, 1201}
        iArr2 = New Integer() {145, 150, 155, 160}
        sArr3 = New String() {"'JBatchCode'", "'JProductiveDaten'", "'JExpirationDaten'", "'JAuthorisationCode'"}
        sArr4 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        sArr5 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        iArr6 = New Integer() {20, 20, 20, 20}
        iArr7 = New Integer() {0, 0, 0, 0}
        iArr8 = New Integer() {0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        iArr1 = New Integer() {1199, 1199, 1199, 1199}
        iArr2 = New Integer() {145, 150, 155, 160}
        sArr3 = New String() {"'JBatchCode'", "'JProductiveDaten'", "'JExpirationDaten'", "'JAuthorisationCode'"}
        sArr4 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        sArr5 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        iArr6 = New Integer() {20, 20, 20, 20}
        iArr7 = New Integer() {0, 0, 0, 0}
        iArr8 = New Integer() {0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        iArr1 = New Integer() {1299, 1299, 1299, 1299}
        iArr2 = New Integer() {145, 150, 155, 160}
        sArr3 = New String() {"'JBatchCode'", "'JProductiveDaten'", "'JExpirationDaten'", "'JAuthorisationCode'"}
        sArr4 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        sArr5 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        iArr6 = New Integer() {20, 20, 20, 20}
        iArr7 = New Integer() {0, 0, 0, 0}
        iArr8 = New Integer() {0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        ' 1106 and 1206 are also the two types for which VCurClientBillList takes JSupClientID
        ' from JSecondDeptID.
        iArr1 = New Integer() {1106, 1106, 1106, 1106}
        iArr2 = New Integer() {145, 150, 155, 160}
        sArr3 = New String() {"'JBatchCode'", "'JProductiveDaten'", "'JExpirationDaten'", "'JAuthorisationCode'"}
        sArr4 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        sArr5 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        iArr6 = New Integer() {20, 20, 20, 20}
        iArr7 = New Integer() {0, 0, 0, 0}
        iArr8 = New Integer() {0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        iArr1 = New Integer() {1206, 1206, 1206, 1206}
        iArr2 = New Integer() {145, 150, 155, 160}
        sArr3 = New String() {"'JBatchCode'", "'JProductiveDaten'", "'JExpirationDaten'", "'JAuthorisationCode'"}
        sArr4 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        sArr5 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        iArr6 = New Integer() {20, 20, 20, 20}
        iArr7 = New Integer() {0, 0, 0, 0}
        iArr8 = New Integer() {0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        ' 1109 and 1209 get the same entries, although neither appears in the bill-type lists of
        ' VCurClientBillList.
        iArr1 = New Integer() {1109, 1109, 1109, 1109}
        iArr2 = New Integer() {145, 150, 155, 160}
        sArr3 = New String() {"'JBatchCode'", "'JProductiveDaten'", "'JExpirationDaten'", "'JAuthorisationCode'"}
        sArr4 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        sArr5 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        iArr6 = New Integer() {20, 20, 20, 20}
        iArr7 = New Integer() {0, 0, 0, 0}
        iArr8 = New Integer() {0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        iArr1 = New Integer() {1209, 1209, 1209, 1209}
        iArr2 = New Integer() {145, 150, 155, 160}
        sArr3 = New String() {"'JBatchCode'", "'JProductiveDaten'", "'JExpirationDaten'", "'JAuthorisationCode'"}
        sArr4 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        sArr5 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        iArr6 = New Integer() {20, 20, 20, 20}
        iArr7 = New Integer() {0, 0, 0, 0}
        iArr8 = New Integer() {0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        ' VCurClientBillList lists 1103 only in its second branch, where its quantity is always
        ' counted as inflow.
        iArr1 = New Integer() {1103, 1103, 1103, 1103}
        iArr2 = New Integer() {145, 150, 155, 160}
        sArr3 = New String() {"'JBatchCode'", "'JProductiveDaten'", "'JExpirationDaten'", "'JAuthorisationCode'"}
        sArr4 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        sArr5 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        iArr6 = New Integer() {20, 20, 20, 20}
        iArr7 = New Integer() {0, 0, 0, 0}
        iArr8 = New Integer() {0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        iArr1 = New Integer() {1203, 1203, 1203, 1203}
        iArr2 = New Integer() {145, 150, 155, 160}
        sArr3 = New String() {"'JBatchCode'", "'JProductiveDaten'", "'JExpirationDaten'", "'JAuthorisationCode'"}
        sArr4 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        sArr5 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        iArr6 = New Integer() {20, 20, 20, 20}
        iArr7 = New Integer() {0, 0, 0, 0}
        iArr8 = New Integer() {0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        iArr1 = New Integer() {1102, 1102, 1102, 1102}
        iArr2 = New Integer() {145, 150, 155, 160}
        sArr3 = New String() {"'JBatchCode'", "'JProductiveDaten'", "'JExpirationDaten'", "'JAuthorisationCode'"}
        sArr4 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        sArr5 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        iArr6 = New Integer() {20, 20, 20, 20}
        iArr7 = New Integer() {0, 0, 0, 0}
        iArr8 = New Integer() {0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        iArr1 = New Integer() {1202, 1202, 1202, 1202}
        iArr2 = New Integer() {145, 150, 155, 160}
        sArr3 = New String() {"'JBatchCode'", "'JProductiveDaten'", "'JExpirationDaten'", "'JAuthorisationCode'"}
        sArr4 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        sArr5 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        iArr6 = New Integer() {20, 20, 20, 20}
        iArr7 = New Integer() {0, 0, 0, 0}
        iArr8 = New Integer() {0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        iArr1 = New Integer() {1104, 1104, 1104, 1104}
        iArr2 = New Integer() {145, 150, 155, 160}
        sArr3 = New String() {"'JBatchCode'", "'JProductiveDaten'", "'JExpirationDaten'", "'JAuthorisationCode'"}
        sArr4 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        sArr5 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        iArr6 = New Integer() {20, 20, 20, 20}
        iArr7 = New Integer() {0, 0, 0, 0}
        iArr8 = New Integer() {0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        iArr1 = New Integer() {1204, 1204, 1204, 1204}
        iArr2 = New Integer() {145, 150, 155, 160}
        sArr3 = New String() {"'JBatchCode'", "'JProductiveDaten'", "'JExpirationDaten'", "'JAuthorisationCode'"}
        sArr4 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        sArr5 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        iArr6 = New Integer() {20, 20, 20, 20}
        iArr7 = New Integer() {0, 0, 0, 0}
        iArr8 = New Integer() {0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        iArr1 = New Integer() {1108, 1108, 1108, 1108}
        iArr2 = New Integer() {145, 150, 155, 160}
        sArr3 = New String() {"'JBatchCode'", "'JProductiveDaten'", "'JExpirationDaten'", "'JAuthorisationCode'"}
        sArr4 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        sArr5 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        iArr6 = New Integer() {20, 20, 20, 20}
        iArr7 = New Integer() {0, 0, 0, 0}
        iArr8 = New Integer() {0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        iArr1 = New Integer() {1208, 1208, 1208, 1208}
        iArr2 = New Integer() {145, 150, 155, 160}
        sArr3 = New String() {"'JBatchCode'", "'JProductiveDaten'", "'JExpirationDaten'", "'JAuthorisationCode'"}
        sArr4 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        sArr5 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        iArr6 = New Integer() {20, 20, 20, 20}
        iArr7 = New Integer() {0, 0, 0, 0}
        iArr8 = New Integer() {0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        ' 1205 is the type the view counts twice: as outflow from JStockID and, relabelled 1107,
        ' as inflow to JMoveInStockID.
        iArr1 = New Integer() {1205, 1205, 1205, 1205}
        iArr2 = New Integer() {145, 150, 155, 160}
        sArr3 = New String() {"'JBatchCode'", "'JProductiveDaten'", "'JExpirationDaten'", "'JAuthorisationCode'"}
        sArr4 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        sArr5 = New String() {"'批号'", "'生产日期'", "'失效日期'", "'批准文号'"}
        iArr6 = New Integer() {20, 20, 20, 20}
        iArr7 = New Integer() {0, 0, 0, 0}
        iArr8 = New Integer() {0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)


        ' 1403 and 1408 get only batch code and expiration date, at 145 and 155, keeping the
        ' position numbers the other blocks use for those fields. 1407, below, also gets the
        ' production date at 150, and none of the three receives the authorisation code.
        iArr1 = New Integer() {1403, 1403}
        iArr2 = New Integer() {145, 155}
        sArr3 = New String() {"'JBatchCode'", "'JExpirationDaten'"}
        sArr4 = New String() {"'批号'", "'失效日期'"}
        sArr5 = New String() {"'批号'", "'失效日期'"}
        iArr6 = New Integer() {20, 20}
        iArr7 = New Integer() {0, 0}
        iArr8 = New Integer() {0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)


        iArr1 = New Integer() {1407, 1407, 1407}
        iArr2 = New Integer() {145, 150, 155}
        sArr3 = New String() {"'JBatchCode'", "'JProductiveDaten'", "'JExpirationDaten'"}
        sArr4 = New String() {"'批号'", "'生产日期'", "'失效日期'"}
        sArr5 = New String() {"'批号'", "'生产日期'", "'失效日期'"}
        iArr6 = New Integer() {20, 20, 20}
        iArr7 = New Integer() {0, 0, 0}
        iArr8 = New Integer() {0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        iArr1 = New Integer() {1408, 1408}
        iArr2 = New Integer() {145, 155}
        sArr3 = New String() {"'JBatchCode'", "'JExpirationDaten'"}
        sArr4 = New String() {"'批号'", "'失效日期'"}
        sArr5 = New String() {"'批号'", "'失效日期'"}
        iArr6 = New Integer() {20, 20}
        iArr7 = New Integer() {0, 0}
        iArr8 = New Integer() {0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        ' 30900 receives the two TGoods columns added at the top, JQualityPeriod and
        ' JAuthorisationCode, at 102 and 103, with 50 and 70 in iArr6 and 1 in both flag arrays.
        iArr1 = New Integer() {30900, 30900}
        iArr2 = New Integer() {102, 103}
        sArr3 = New String() {"'JQualityPeriod'", "'JAuthorisationCode'"}
        sArr4 = New String() {"'保质期'", "'批准文号'"}
        sArr5 = New String() {"'保质期'", "'批准文号'"}
        iArr6 = New Integer() {50, 70}
        iArr7 = New Integer() {1, 1}
        iArr8 = New Integer() {1, 1}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)


        ' CREATE VIEW fails when the name already exists, so an existing VCurClientBillList is
        ' dropped first; as with the tables, the check matches sysobjects by name only.
        _Sds = Me.PSelectDSWithTrans("sysobjects", " where name = 'VCurClientBillList'")
        If _Sds.Tables(0).Rows.Count > 0 Then
            _Sql = " Drop View VCurClientBillList"
            PRunTransCmd(_Sql)
        End If

        ' The view combines four branches with UNION ALL. All of them produce the same 18 columns
        ' in the same order, with names taken from the first branch, so adding a column means
        ' editing every branch. Each branch keeps only bills whose JBillDate year and month equal
        ' the JPara values in TSystemPara rows 41006 and 41007 and whose JUseID is at least 0. The
        ' first branch lists stock IO lines and puts JGridQty into JCurrentInQty or JCurrentOutQty
        ' by bill type. Types 1101, 1299, 1199 and 1201 are included only for departments whose
        ' TDeptPara 7007 value is 0, and purchase-sale methods 4002 and 5002 are excluded.
        _Sql = "create view VCurClientBillList as" & _
            " select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode,TStockIOBill.JBillType," & _
            "     TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JSecondDeptID," & _
            "     JSecondStockID=TStockIOBill.JMoveInStockID,TStockIOGrid.JGoodsID,TStockIOGrid.JBatchCode," & _
            "     TStockIOGrid.JExpirationDaten," & _
            "     JCurrentInQty=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106)" & _
            "      then TStockIOGrid.JGridQty else 0.0 end," & _
            "     JCurrentOutQty=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,1201,1206)" & _
            "      then TStockIOGrid.JGridQty else 0.0 end," & _
            "     JUseID=TStockIOBill.JInputrID,TStockIOBill.JChkrID," & _
            "     JSupClientID=case when TStockIOBill.JBillType in (1106,1206) then TStockIOBill.JSecondDeptID " & _
            "     else TStockIOBill.JSupClientID end,TStockIOBill.JHandleID,TStockIOBill.JMemo" & _
            "     from TStockIOBill" & _
            "     left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" & _
            "     where year(JBillDate)=(select JPara from TSystemPara where JID=41006)" & _
            "     and month(JBillDate)=(select JPara from TSystemPara where JID=41007)" & _
            "     and TStockIOBill.JUseID>=0 and (TStockIOBill.JBillType in (1102,1104,1106,1401,1108,1202," & _
            "     1203,1204,1205,1206,1208) or (TStockIOBill.JBillType in (1101,1299,1199,1201)" & _
            "      and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))" & _
            "     and TStockIOBill.JPurchSaleMethod not in (4002,5002)  " & _
            " union all" & _
            "     select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode," & _
            "     JBillType=case TStockIOBill.JBillType when 1205 then 1107 else TStockIOBill.JBillType end," & _
            "     JDeptID=case TStockIOBill.JBillType when 1103 then TStockIOBill.JDeptID" & _
            "      else TStockIOBill.JSecondDeptID end," & _
            "     JStockID=case  TStockIOBill.JBillType when 1103 then TStockIOBill.JStockID" & _
            "      else TStockIOBill.JMoveInStockID end," & _
            "     JSecondDeptID=case TStockIOBill.JBillType when 1103 then TStockIOBill.JSecondDeptID" & _
            "      else TStockIOBill.JDeptID end," & _
            "     JSecondStockID=case TStockIOBill.JBillType when 1103 then TStockIOBill.JMoveInStockID" & _
            "      else TStockIOBill.JStockID end," & _
            "     TStockIOGrid.JGoodsID,TStockIOGrid.JBatchCode,TStockIOGrid.JExpirationDaten," & _
            "     JCurrentInQty=TStockIOGrid.JGridQty,JCurrentOutQty=0.0,JUseID=TStockIOBill.JInputrID," & _
            "     TStockIOBill.JChkrID,TStockIOBill.JSupClientID,TStockIOBill.JHandleID,TStockIOBill.JMemo" & _
            "     from TStockIOBill" & _
            "     left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" & _
            "     where year(JBillDate)=(select JPara from TSystemPara where JID=41006)" & _
            "     and month(JBillDate)=(select JPara from TSystemPara where JID=41007)" & _
            "     and TStockIOBill.JUseID>=0 and JBillType in (1103,1205)  " & _
            " union all" & _
            "     select TConstructionBill.JID,TConstructionBill.JBillDate,TConstructionBill.JBillCode," & _
            "     TConstructionBill.JBillType,TConstructionBill.JDeptID,TConstructionBill.JStockID," & _
            "     JSecondDeptID=0,JSecondStockID=0,TConstructionBill.JGoodsID,JBatchCode='',JExpirationDaten=''," & _
            "     JCurrentInQty=case TConstructionBill.JBillType when 1110 then TConstructionBill.JStrucQty else 0.0 end," & _
            "     JCurrentOutQty=case TConstructionBill.JBillType when 1210 then TConstructionBill.JStrucQty else 0.0 end," & _
            "     TConstructionBill.JUseID,TConstructionBill.JChkrID,JSupClientID=0," & _
            "     TConstructionBill.JHandleID,TConstructionBill.JMemo" & _
            "     from TConstructionBill" & _
            "     where year(JBillDate)=(select JPara from TSystemPara where JID=41006)" & _
            "     and month(JBillDate)=(select JPara from TSystemPara where JID=41007)" & _
            "     and TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210)  " & _
            " union all" & _
            "     select TConstructionBill.JID,TConstructionBill.JBillDate,TConstructionBill.JBillCode," & _
            "     JBillType=case TConstructionBill.JBillType when 1110 then 1211 when 1210 then 1111 else 0 end," & _
            "     TStock.JDeptID,TConstructionGrid.JStockID,JSecondDeptID=0,JSecondStockID=0," & _
            "     TConstructionGrid.JGoodsID,JBatchCode='',JExpirationDaten=''," & _
            "     JCurrentInQty=case TConstructionBill.JBillType when 1210 then TConstructionGrid.JGridQty else 0.0 end," & _
            "     JCurrentOutQty=case TConstructionBill.JBillType when 1110 then TConstructionGrid.JGridQty else 0.0 end," & _
            "     TConstructionBill.JUseID,TConstructionBill.JChkrID,JSupClientID=0," & _
            "     TConstructionBill.JHandleID,TConstructionGrid.JMemo" & _
            "     from TConstructionGrid" & _
            "     left outer join TConstructionBill on TConstructionGrid.JBillID=TConstructionBill.JID" & _
            "     left outer join TStock on TStock.JID=TConstructionGrid.JStockID" & _
            "     where year(JBillDate)=(select JPara from TSystemPara where JID=41006)" & _
            "     and month(JBillDate)=(select JPara from TSystemPara where JID=41007)" & _
            "     and TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210) "
        ' The second branch re-emits 1103 and 1205 lines as inflow. For 1205 the type becomes 1107
        ' and the department and stock switch to the second side, so a 1205 bill moving 10 units
        ' from stock A to stock B yields an outflow of 10 at A from the first branch and an inflow
        ' of 10 at B from this one. The third branch counts a construction bill's JStrucQty as
        ' inflow for 1110 and outflow for 1210. The fourth takes the bill's grid lines with the
        ' opposite sign, turning 1110 into 1211 and 1210 into 1111, and takes the department from
        ' TStock.
        PRunTransCmd(_Sql)


        ' VCurClientBatchAcc is dropped and recreated after VCurClientBillList because it selects
        ' from that view. The construction branches supply an empty batch code and expiration, so
        ' their movements fall under the same empty batch as the seeded balances.
        _Sds = Me.PSelectDSWithTrans("sysobjects", " where name = 'VCurClientBatchAcc'")
        If _Sds.Tables(0).Rows.Count > 0 Then
            _Sql = " Drop View VCurClientBatchAcc"
            PRunTransCmd(_Sql)
        End If

        ' Opening rows from TStockBatchAcc and current-month movements (in minus out, dated by
        ' JBillDate) are summed per year, month, stock, goods, expiration and batch, and totals of
        ' zero are dropped. For example, an opening row of 20 for batch B in the current month
        ' plus movements of in 5 and out 8 for that batch give 17. An opening row for any other
        ' month has no movements to combine with and keeps its own value.
        _Sql = "create view VCurClientBatchAcc as" & _
            " select JYear,JMonth,JStockID,JGoodsID,JBatchCode,JExpirationDaten,JOpenQty=sum(JOpenQty)" & _
            " from " & _
            "    (select JYear,JMonth,JStockID,JGoodsID,JBatchCode,JExpirationDaten,JOpenQty" & _
            "      from TStockBatchAcc" & _
            "   union all" & _
            "     select JYear=year(JBillDate),JMonth=month(JBillDate),JStockID,JGoodsID,JBatchCode," & _
            "     JExpirationDaten,JOpenQty=JCurrentInQty-JCurrentOutQty" & _
            "     from VCurClientBillList) as TmpCurClientBatchAcc" & _
            " group by JYear,JMonth,JStockID,JGoodsID,JExpirationDaten,JBatchCode" & _
            " having sum(JOpenQty)<>0"

        ' VCurClientBatchAcc reads only TStockBatchAcc, not TStockBatchAccHist, together with the
        ' bill list view.
        PRunTransCmd(_Sql)

    End Sub

End Class
