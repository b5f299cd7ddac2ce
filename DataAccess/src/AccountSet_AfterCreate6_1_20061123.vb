' Builds the accounting schema and its seed data on a SQL Server database. Each table is created
' only when sysobjects has no object of that name, so an existing table keeps its current layout.
' The method then inserts parameter rows, voucher classes, report heads, print column layouts,
' page setups and function rights, and last drops and recreates two views. Existence checks go
' through PSelectDSWithTrans, and every statement is built as a string and handed to PRunTransCmd.
' The arrays iArr1 to iArr8 and sArr1 to sArr5 are reassigned before each helper call and passed
' as parallel lists, where element i of every array describes one row.
Partial Public Class AccountSet

    ''' <summary>
    ''' The steps must keep this order. Later CREATE TABLE statements reference tables created
    ''' earlier, and the views at the end select from TAccBillClass, TAccount and TDepartment.
    ''' </summary>
    Private Sub PAfterCreate6_1_20061123()
        Dim sSql As String
        Dim iCount As Integer
        '*****************************************************************************
        '设置建立表的Create语句
        'w 账簿设置
        '固定参数设置表。列参数名称，参数值
        iCount = PSelectDSWithTrans("sysobjects", " where name = 'TFinancePara'").Tables(0).Rows.Count
        ' A row count of zero means no object named TFinancePara exists, so the table is created.
        ' When it already exists the CREATE is skipped, even if the existing columns differ from
        ' this definition.
        If iCount <= 0 Then
            ' JID is the primary key, so each parameter ID can be stored only once. JPara holds
            ' the integer value next to its text in JParaText.
            sSql = "CREATE TABLE TFinancePara( " _
            & "JID int,   " _
            & "JParaText varchar(100),   " _
            & "JPara int, " _
            & " PRIMARY KEY(JID)" _
            & ")"
            PRunTransCmd(sSql)
        End If

        ' Ten inserts are joined into one space-separated batch and sent in a single call. Unlike
        ' the CREATE above, they run whenever this method runs, and a table that already holds IDs
        ' 41001 to 41010 rejects them on the primary key. The last two rows take the year and
        ' month from the local clock at run time: a run in March writes 3 into the month row.
        sSql = "Insert into TFinancePara values(41001,'3422',0) " _
                & "Insert into TFinancePara values(41002,'制单序时控制',0) " _
                & "Insert into TFinancePara values(41003,'控制制单人科目权限',0) " _
                & "Insert into TFinancePara values(41004,'数量小数位',2) " _
                & "Insert into TFinancePara values(41005,'单价小数位',2) " _
                & "Insert into TFinancePara values(41006,'现金科目',0) " _
                & "Insert into TFinancePara values(41007,'银行科目',0) " _
                & "Insert into TFinancePara values(41008,'金额小位数',2) " _
                & "Insert into TFinancePara values(41009,'账套年'," & Now.Year() & ") " _
                & "Insert into TFinancePara values(41010,'账套月'," & Now.Month() & ")"
        PRunTransCmd(sSql)


        ' Three fixed IDs are each passed with the value 0. What gets written is decided inside
        ' PInsTDeptParaValue.
        Call PInsTDeptParaValue(7020, 0)
        Call PInsTDeptParaValue(7021, 0)
        Call PInsTDeptParaValue(7022, 0)

        'w 建立凭证分类表
        iCount = PSelectDSWIthTrans("sysobjects", " where name = 'TAccBillClass'").Tables(0).Rows.Count
        ' This uses the same check-then-create pattern as above. Every table below follows it, so
        ' a rerun leaves existing tables untouched.
        If iCount <= 0 Then
            ' JID is an identity column, so inserts that supply only the other four values get
            ' JIDs in insert order. JClassCode is unique, which keeps one row per class code. The
            ' VAccBillClass view turns JNoPresenID into text.
            sSql = "CREATE TABLE TAccBillClass( " _
                  & "JID int IDENTITY(1,1), " _
                  & "JClassCode varchar(20) not null unique,  " _
                  & "JClassName varchar(40) not null ,  " _
                  & "JNoPresenID int DEFAULT 0,   " _
                  & "JNoPresenAccID varchar(80) DEFAULT '', " _
                  & " PRIMARY KEY(JID)" _
                  & ")"
            PRunTransCmd(sSql)
        End If


        ' Each row omits JID and gives a class code, a class name, JNoPresenID 0 and an empty
        ' JNoPresenAccID. On an empty table they receive JID 1, 2 and 3. Because JClassCode is
        ' unique, a second run fails on these same codes.
        sSql = "Insert into TAccBillClass values('收','收款凭证',0,'') " _
               & "Insert into TAccBillClass values('付','付款凭证',0,'')  " _
               & "Insert into TAccBillClass values('转','转账凭证',0,'') "
        PRunTransCmd(sSql)

        'w 建立凭证摘要表
        iCount = PSelectDSWithTrans("sysobjects", " where name = 'TAccMemo'").Tables(0).Rows.Count
        If iCount <= 0 Then
            ' JClassCode is unique here as well. This method inserts no seed rows into this table.
            sSql = "CREATE TABLE TAccMemo( " _
                 & "JID int IDENTITY(1,1), " _
                 & " JClassCode varchar(20) not null unique, " _
                 & " JClassName varchar(80) Default '', " _
                 & " PRIMARY KEY(JID)" _
                & ")"
            PRunTransCmd(sSql)
        End If

        'w 建立科目表(account)，包括一家公司的所有科目
        iCount = PSelectDSWithTrans("sysobjects", " where name = 'TAccount'").Tables(0).Rows.Count
        If iCount <= 0 Then
            ' The unique constraint is on the pair (JAccCode, JDeptID), so a code may appear once
            ' for each JDeptID. Rows with the default JDeptID 0 are shown by VAccount under a
            ' fixed label. JDCID and JClassID hold the numeric codes that VAccount maps to text.
            sSql = "CREATE TABLE TAccount(  " _
                  & "JID int IDENTITY(1,1), " _
                  & " JAccCode varchar(30) not null , " _
                  & " JAccName varchar(60) not null , " _
                  & " JDeptID int DEFAULT 0,   " _
                  & "JParentID int DEFAULT 0, " _
                  & " JDCID int DEFAULT 0, " _
                  & "JClassID int DEFAULT 0, " _
                  & " JQtyMarkID int DEFAULT 0, " _
                  & " JQtyUnitName varchar(20) DEFAULT '', " _
                  & " JAuxMarkID int default 0, " _
                  & "JAncestralID int default 0," _
                  & " PRIMARY KEY(JID), " _
                  & "constraint AccCodeandDeptID unique (JAccCode,JDeptID)" _
                  & ") "
            PRunTransCmd(sSql)
        End If
        '建立预置科目模板表
        iCount = PSelectDSWithTrans("sysobjects", " where name = 'TPreSetAccount'").Tables(0).Rows.Count
        If iCount <= 0 Then
            ' The column layout is the same as TAccount, but the constraint has its own name. SQL
            ' Server needs constraint names to be unique within a schema, so reusing
            ' AccCodeandDeptID would make this CREATE fail.
            sSql = "CREATE TABLE TPreSetAccount(  " _
                  & "JID int IDENTITY(1,1), " _
                  & " JAccCode varchar(30) not null , " _
                  & " JAccName varchar(60) not null , " _
                  & " JDeptID int DEFAULT 0,   " _
                  & "JParentID int DEFAULT 0, " _
                  & " JDCID int DEFAULT 0, " _
                  & "JClassID int DEFAULT 0, " _
                  & " JQtyMarkID int DEFAULT 0, " _
                  & " JQtyUnitName varchar(20) DEFAULT '', " _
                  & " JAuxMarkID int default 0, " _
                  & "JAncestralID int default 0," _
                  & " PRIMARY KEY(JID), " _
                  & "constraint PreAccCodeandDeptID unique (JAccCode,JDeptID)" _
                  & ") "
            PRunTransCmd(sSql)
        End If

        '建立辅助类别的辅助核算科目表
        sSql = PPreSetAccount()
        PRunTransCmd(sSql)

        iCount = PSelectDSWithTrans("sysobjects", " where name = 'TAccountAuxiliaty'").Tables(0).Rows.Count
        If iCount <= 0 Then
            ' The foreign key to TAccount needs TAccount to exist first. ON DELETE CASCADE removes
            ' an account's rows here when that account is deleted.
            sSql = "CREATE TABLE TAccountAuxiliaty(  " _
                & " JID int IDENTITY(1,1),  " _
                & " JAccountID int References TAccount(JID) on delete cascade,  " _
                & " JAuxiliatyID int DEFAULT 0,  " _
                & " PRIMARY KEY(JID)" _
                & ") "
            PRunTransCmd(sSql)
        End If

        'w 建立账簿单据编号表
        iCount = PSelectDSWithTrans("sysobjects", " where name = 'TAccBillNumber'").Tables(0).Rows.Count
        If iCount <= 0 Then
            ' Both foreign keys need their target tables in place: TAccBillClass is created above,
            ' and TDepartment must already exist or this CREATE fails. The composite primary key
            ' keeps one JBillLastNO for each department, voucher class and JMonthNO.
            sSql = "CREATE TABLE TAccBillNumber(" _
                    & " JDeptID int REFERENCES TDepartment(JID) ON DELETE CASCADE, " _
                    & "  JBillInfoID int REFERENCES TAccBillClass(JID) ON DELETE CASCADE, " _
                    & "  JBillLastNO int, " _
                    & "  JMonthNO int, " _
                    & "  PRIMARY KEY(JDeptID, JBillInfoID, JMonthNO)" _
                    & ")"
            PRunTransCmd(sSql)
        End If

        ' This is called only after TAccBillNumber exists and the three TAccBillClass rows have
        ' been inserted.
        Call PInsDeptAccBillNum()

        'w 记账凭证表（单据）
        iCount = PSelectDSWithTrans("sysobjects", " where name = 'TAccBill'").Tables(0).Rows.Count
        If iCount <= 0 Then
            ' JBillDate is the only required column here. The rest default to 0, and the people
            ' involved are stored as integer IDs rather than names.
            sSql = "CREATE TABLE TAccBill(  " _
                  & "JID int IDENTITY(1,1),  " _
                  & "JBillType int DEFAULT 0, " _
                  & "JBillDate smalldatetime not null, " _
                  & " JDeptID int DEFAULT 0,   " _
                  & "JBillCode int DEFAULT 0, " _
                  & " JClipPages int DEFAULT 0," _
                  & " JMakerID int DEFAULT 0, " _
                  & " JChkrID int DEFAULT 0, " _
                  & " JInputrID int DEFAULT 0, " _
                  & " JCashierID int DEFAULT 0, " _
                  & " JUseID int DEFAULT 0," _
                  & " PRIMARY KEY(JID)" _
                  & ") "
            PRunTransCmd(sSql)
        End If
        'w 记账凭证表（表身）

        iCount = PSelectDSWithTrans("sysobjects", " where name = 'TAccGrid'").Tables(0).Rows.Count
        If iCount <= 0 Then
            ' JBillID references TAccBill with cascade, so TAccBill must be created first and
            ' deleting a head row deletes its lines. Amounts use four decimal places and
            ' quantities six; decimal(18,4) allows at most 14 digits before the point.
            sSql = "CREATE TABLE TAccGrid(  " _
                 & "JID int IDENTITY(1,1), " _
                 & " JMemo varchar(80) DEFAULT '',  " _
                 & " JBillID int " _
                 & " REFERENCES TAccBill(JID) ON DELETE CASCADE," _
                 & " JAccID int DEFAULT 0, " _
                 & " JDebitAmt decimal(18,4) DEFAULT 0, " _
                 & " JDebitQty decimal(18,6) DEFAULT 0, " _
                 & " JCreditAmt decimal(18,4) DEFAULT 0,  " _
                 & "JCreditQty decimal(18,6) DEFAULT 0,  " _
                 & "JSettlementID int DEFAULT 0, " _
                 & " JSheetNumber varchar(50) DEFAULT '', " _
                 & " JSettlementDate smalldatetime, " _
                 & " JAuxDeptID int DEFAULT 0, " _
                 & " JAuxPersonID int DEFAULT 0, " _
                 & " JAuxSupClientID int DEFAULT 0, " _
                 & " PRIMARY KEY(JID)" _
                 & ") "
            PRunTransCmd(sSql)
        End If

        iCount = PSelectDSWithTrans("sysobjects", " where name = 'TAccountAcc'").Tables(0).Rows.Count
        If iCount <= 0 Then
            ' The unique key spans year, month, department, account and the four auxiliary IDs,
            ' all defaulting to 0. A balance with no auxiliary detail is therefore stored with
            ' zeros in those columns, and only one row can exist per combination. The
            ' JYear-prefixed amounts sit beside the plain open, debit, credit and end amounts.
            sSql = "create table TAccountAcc( " _
                    & "JID  int identity(1,1), " _
                    & "JYear int default 0, " _
                    & "JMonth int default 0, " _
                    & "JDeptID int default 0, " _
                    & "JAccID int default 0, " _
                    & "JAuxDeptID int default 0, " _
                    & "JAuxSupClientID int default 0, " _
                    & "JAuxPersonID int default 0, " _
                    & "JAuxiliatyID int default 0, " _
                    & "JYearOpenQty decimal(18,6) default 0, " _
                    & "JYearOpenAmt decimal(18,4) default 0, " _
                    & "JYearDebitQty decimal(18,6) default 0, " _
                    & "JYearDebitAmt decimal(18,4) default 0, " _
                    & "JYearCreditQty decimal(18,6) default 0, " _
                    & "JYearCreditAmt decimal(18,4) default 0, " _
                    & "JOpenQty decimal(18,6) default 0, " _
                    & "JOpenAmt decimal(18,4) default 0, " _
                    & "JDebitQty decimal(18,6) default 0, " _
                    & "JDebitAmt decimal(18,4) default 0, " _
                    & "JCreditQty decimal(18,6) default 0, " _
                    & "JCreditAmt decimal(18,4) default 0, " _
                    & "JEndQty decimal(18,6) default 0, " _
                    & "JEndAmt decimal(18,4) default 0, " _
                    & "primary key (JID), " _
                    & "constraint YMDeptAccAuxID unique (JYear,JMonth,JDeptID,JAccID,JAuxDeptID,JAuxSupClientID,JAuxPersonID,JAuxiliatyID)" _
                    & ") "
            PRunTransCmd(sSql)
        End If

        iCount = PSelectDSWithTrans("sysobjects", " where name = 'TAccountAccHist'").Tables(0).Rows.Count
        If iCount <= 0 Then
            ' The layout matches TAccountAcc but the constraint is named YMDeptAccAuxIDHist. A
            ' second constraint called YMDeptAccAuxID would clash with the one above.
            sSql = "create table TAccountAccHist( " _
                    & "JID  int identity(1,1), " _
                    & "JYear int default 0, " _
                    & "JMonth int default 0, " _
                    & "JDeptID int default 0, " _
                    & "JAccID int default 0, " _
                    & "JAuxDeptID int default 0, " _
                    & "JAuxSupClientID int default 0, " _
                    & "JAuxPersonID int default 0, " _
                    & "JAuxiliatyID int default 0, " _
                    & "JYearOpenQty decimal(18,6) default 0, " _
                    & "JYearOpenAmt decimal(18,4) default 0, " _
                    & "JYearDebitQty decimal(18,6) default 0, " _
                    & "JYearDebitAmt decimal(18,4) default 0, " _
                    & "JYearCreditQty decimal(18,6) default 0, " _
                    & "JYearCreditAmt decimal(18,4) default 0, " _
                    & "JOpenQty decimal(18,6) default 0, " _
                    & "JOpenAmt decimal(18,4) default 0, " _
                    & "JDebitQty decimal(18,6) default 0, " _
                    & "JDebitAmt decimal(18,4) default 0, " _
                    & "JCreditQty decimal(18,6) default 0, " _
                    & "JCreditAmt decimal(18,4) default 0, " _
                    & "JEndQty decimal(18,6) default 0, " _
                    & "JEndAmt decimal(18,4) default 0, " _
                    & "primary key (JID), " _
                    & "constraint YMDeptAccAuxIDHist unique (JYear,JMonth,JDeptID,JAccID,JAuxDeptID,JAuxSupClientID,JAuxPersonID,JAuxiliatyID)" _
                    & ") "
            PRunTransCmd(sSql)
        End If

        iCount = PSelectDSWithTrans("sysobjects", " where name = 'TUserReportBill'").Tables(0).Rows.Count
        If iCount <= 0 Then
            ' JReportName defaults to an empty string and rejects NULL. An insert that leaves it
            ' out stores '' instead of failing.
            sSql = "create table TUserReportBill( " _
                    & "JID int identity(1,1), " _
                    & "JDeptID int default 0, " _
                    & "JReportName varchar(60) default ''not null, " _
                    & "JMemo varchar(800) default '', " _
                    & "primary key(JID)) "
            PRunTransCmd(sSql)
        End If

        ' Two report heads with JDeptID 0 are added on every run. On a fresh table they receive
        ' JID 1 and 2, which TUserReportGrid rows can reference through JBillID.
        sSql = "insert TUserReportBill(JDeptID,JReportName,JMemo) select 0,'资产负债表','' " _
        & "insert TUserReportBill(JDeptID,JReportName,JMemo) select 0,'损益表','' "
        PRunTransCmd(sSql)

        iCount = PSelectDSWithTrans("sysobjects", " where name = 'TUserReportGrid'").Tables(0).Rows.Count
        If iCount <= 0 Then
            ' JBillID references TUserReportBill with cascade, so removing a report head removes
            ' its cells. JRowID and JColID place each cell, and JFormulaText is kept beside the
            ' displayed JDispText.
            sSql = "create table TUserReportGrid( " _
            & "JID int identity(1,1), " _
            & "JBillID int default 0 REFERENCES TUserReportBill(JID) ON DELETE CASCADE, " _
            & "JRowID int default 0, " _
            & "JColID int default 0, " _
            & "JDispText varchar(800) default '', " _
            & "JFormulaText varchar(800) default '', " _
            & "JStyleName varchar(30) default '', " _
            & "JWidth int default 0, " _
            & "JHeight int default 0, " _
            & "JFunctionID int default 0, " _
            & "primary key(JID)) "
            PRunTransCmd(sSql)
        End If

        ' These ten calls run in sequence, only after both report tables exist.
        PInsTUserReportGridValue1()
        PInsTUserReportGridValue2()
        PInsTUserReportGridValue3()
        PInsTUserReportGridValue4()
        PInsTUserReportGridValue5()
        PInsTUserReportGridValue6()
        PInsTUserReportGridValue7()
        PInsTUserReportGridValue8()
        PInsTUserReportGridValue9()
        PInsTUserReportGridValue10()

        '设置TBodyCol


        iArr1 = {1701, 1701, 1701, 1701}
        iArr2 = {10, 20, 30, 40}
        ' Each string carries its own single quotes, so it can be placed into SQL text as a
        ' literal without further quoting.
        sArr3 = {"'JMemo'", "'JAccName'", "'JDebitAmt'", "'JCreditAmt'"}
        sArr4 = {"'摘要'", "'会计科目'", "'借方金额'", "'贷方金额'"}
        sArr5 = {"'摘要'", "'会计科目'", "'借方金额'", "'贷方金额'"}
        ' The widths 40, 60, 40 and 40 add up to 180 across the four columns.
        iArr6 = {40, 60, 40, 40}
        iArr7 = {1, 1, 1, 1}
        iArr8 = {1, 1, 1, 1}

        ' Index i across all eight arrays forms one column, so all eight must keep the same length
        ' (four here). Their order matches the TBodyCol column list used in the direct inserts at
        ' the end: function ID, order number, field name, system name, custom name, width, and two
        ' 0/1 flags.
        Call PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        ' This insert is guarded by IF NOT EXISTS, unlike most seed inserts here, so reruns leave
        ' a single TBodyLocation row for 1701. The values are positional and must follow that
        ' table's column order.
        sSql = " if not Exists (select * from TBodyLocation where JFunctionID =1701)" _
              & " insert into TBodyLocation values(1701,15,28,5,12,1,1,0,1,'本页小计','合  计') "
        PRunTransCmd(sSql)


        ' There are eleven entries for 1701, numbered 0 to 100 in steps of 10. sArr1 holds names,
        ' sArr2 the shown labels (most end with a colon), and sArr3 the bound field names.
        iArr1 = {0, 10, 20, 30, 40, 50, 60, 70, 80, 90, 100}
        sArr1 = {"'凭证类型'", "'核算单位'", "'日期'", "'凭证号'", "'附件张数'", "'记账人'", "'出纳人'", "'审核人'", "'制单人'", _
                 "'合计'", "'打印时间'"}
        sArr2 = {"'凭证类型'", "'核算单位:'", "'日期：'", "'凭证号：'", "'附件张数:'", "'记账人：'", "'出纳人：'", "'审核人：'", _
                 "'制单人：'", "'合计'", "'打印时间：'"}
        sArr3 = {"'JBillType'", "'JDeptName'", "'JBillDate'", "'JBillCode'", "'JClipPages'", "'JMakerID'", "'JCashierID'", _
                 "'JChkrID'", "'JInputrID'", "'JTotalAmt'", "'JPrintTime'"}

        iArr2 = {100, 15, 85, 165, 165, 15, 65, 115, 165, 15, 140}
        iArr3 = {15, 25, 25, 25, 20, 150, 150, 150, 150, 150, 115}
        ' iArr4 splits the eleven entries into the first five (0) and the last six (1).
        iArr4 = {0, 0, 0, 0, 0, 1, 1, 1, 1, 1, 1}
        iArr5 = {1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1}

        ' The function ID is passed on its own here, and the arrays carry only per-entry values.
        ' sArr3 comes last, after iArr5.
        Call PInsTopBottomValue(1701, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5, sArr3)

        Call PInsTBottomMemo(1701)


        ' The seven body columns for 30770 overwrite the four-element values set for 1701. All
        ' eight arrays are reassigned, so no stale element from the earlier call is passed.
        iArr1 = {30770, 30770, 30770, 30770, 30770, 30770, 30770}
        iArr2 = {10, 20, 30, 40, 50, 60, 70}
        sArr3 = {"'JAccCode'", "'JAccName'", "'JDeptName'", "'JClassName'", "'JDCName'", "'JQtyUnitName'", "'JAuxiliaty'"}
        sArr4 = {"'科目编码'", "'科目名称'", "'使用机构'", "'类型'", "'方向'", "'单位'", "'辅助核算'"}
        ' sArr5 differs from sArr4 only in the last entry, so the JAuxiliaty column starts with a
        ' custom name that differs from its system name.
        sArr5 = {"'科目编码'", "'科目名称'", "'使用机构'", "'类型'", "'方向'", "'单位'", "'机构/个人/客户/供应商'"}

        iArr6 = {30, 50, 30, 10, 10, 10, 40}
        iArr7 = {1, 1, 1, 1, 1, 1, 1}
        iArr8 = {1, 1, 1, 1, 1, 1, 1}

        Call PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        ' The same IF NOT EXISTS guard keeps one TBodyLocation row for 30770.
        sSql = " if not Exists (select * from TBodyLocation where JFunctionID =30770)" _
              & " insert into TBodyLocation values(30770,15,28,28,8,1,1,0,1,'本页小计','合  计') "
        PRunTransCmd(sSql)


        ' There are five entries for 30770, and only the last one is flagged 1 in iArr4.
        iArr1 = {0, 10, 20, 30, 40}
        sArr1 = {"'会计科目'", "'科目总数'", "'科目级长'", "'页码'", "'打印时间'"}
        sArr2 = {"'会计科目'", "'科目总数:'", "'科目级长:'", "'页码:'", "'打印时间:'"}
        sArr3 = {"'JAccName'", "'JAccCount'", "'JAccLevel'", "'JPageNum'", "'JPrintTime'"}

        iArr2 = {100, 100, 40, 175, 165}
        iArr3 = {15, 25, 25, 25, 280}
        iArr4 = {0, 0, 0, 0, 1}
        iArr5 = {1, 1, 1, 1, 1}

        Call PInsTopBottomValue(30770, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5, sArr3)

        iArr1 = {0, 10, 20, 30}
        sArr1 = {"'期初金额'", "'机构'", "'制表人'", "'打印时间'"}
        sArr2 = {"'期 初 金 额'", "'机构：'", "'制表人：'", "'打印时间：'"}

        iArr2 = {100, 100, 100, 100}
        iArr3 = {12, 12, 12, 12}
        iArr4 = {1, 1, 1, 1}
        iArr5 = {1, 1, 1, 1}
        ' sArr3 is set last but still before the call. Without this assignment the 30770 field
        ' names would be passed for 33510.
        sArr3 = {"'JAccName'", "'JDeptName'", "'JInputrName'", "'JPrintTime'"}

        Call PInsTopBottomValue(33510, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5, sArr3)


        ' Element i of iArr1, iArr2 and iArr3 forms one entry. Here 1701 is paired with nine codes
        ' from 35010 to 35060, each with first value 1.
        iArr1 = {1, 1, 1, 1, 1, 1, 1, 1, 1}
        iArr2 = {1701, 1701, 1701, 1701, 1701, 1701, 1701, 1701, 1701}
        iArr3 = {35010, 35020, 35030, 35040, _
                 35045, 35050, 35051, 35055, 35060}
        Call PInsUserFuncValue(iArr1, iArr2, iArr3)

        ' Each of the seventeen function IDs lines up with the code at the same index of iArr3.
        ' For example, index 1 pairs 61751 with 35050 and index 16 pairs 33510 with 35010. 61751,
        ' 61752 and 61753 each receive 35050, 35051 and 35060.
        iArr1 = {1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1}
        iArr2 = {80119, 61751, 61751, 61751, 61752, _
                 61752, 61752, 61753, 61753, 61753, _
                 80121, 80116, 80117, 33520, 31120, 80120, _
                 33510}

        iArr3 = {35010, 35050, 35051, 35060, _
                35050, 35051, 35060, 35050, _
                35051, 35060, 35010, 35010, _
                35010, 35010, 35010, 35010, _
                35010}

        Call PInsUserFuncValue(iArr1, iArr2, iArr3)

        iArr1 = {1, 1, 1, 1, 1, 1, 1}
        iArr2 = {30770, 30770, 30770, 30770, 30770, 30770, _
                80115}

        iArr3 = {35010, 35020, 35030, _
                35050, 35051, 35055, _
                35010} 'For Jacc need grant this right to user
        Call PInsUserFuncValue(iArr1, iArr2, iArr3)

        ' The nine 1701 codes appear twice, once with first value 1 and once with 2. That gives 18
        ' entries, and the three arrays must stay equal in length.
        iArr1 = {1, 1, 1, 1, 1, 1, 1, 1, 1, 2, 2, 2, 2, 2, 2, 2, 2, 2}
        iArr2 = {1701, 1701, 1701, 1701, 1701, 1701, 1701, 1701, 1701, 1701, 1701, 1701, 1701, 1701, 1701, 1701, 1701, 1701}
        iArr3 = {35010, 35020, 35030, 35040, _
                35045, 35050, 35051, 35055, 35060, _
                35010, 35020, 35030, 35040, _
                35045, 35050, 35051, 35055, 35060}
        Call PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        ' The seventeen function/code pairs above repeat for first values 1 and 2, giving 34
        ' entries. The 2 at the end of the first row of iArr1 starts the second block.
        iArr1 = {1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 2, _
                2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2}
        iArr2 = {80119, 61751, 61751, 61751, 61752, _
                61752, 61752, 61753, 61753, 61753, _
                80121, 80116, 80117, 33520, 31120, 80120, _
                33510, _
                80119, 61751, 61751, 61751, 61752, _
                61752, 61752, 61753, 61753, 61753, _
                80121, 80116, 80117, 33520, 31120, 80120, _
                33510}

        iArr3 = {35010, 35050, 35051, 35060, _
                35050, 35051, 35060, 35050, _
                35051, 35060, 35010, 35010, _
                35010, 35010, 35010, 35010, _
                35010, _
                35010, 35050, 35051, 35060, _
                35050, 35051, 35060, 35050, _
                35051, 35060, 35010, 35010, _
                35010, 35010, 35010, 35010, _
                35010}

        Call PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        ' There are fourteen entries: the six 30770 pairs for 1, then the same six for 2, then
        ' 80115 with 35010 for 1 and for 2.
        iArr1 = {1, 1, 1, 1, 1, 1, 2, 2, 2, 2, 2, 2, 1, 2}
        iArr2 = {30770, 30770, 30770, 30770, 30770, 30770, 30770, 30770, 30770, 30770, 30770, 30770, _
                80115, 80115}

        iArr3 = {35010, 35020, 35030, _
                35050, 35051, 35055, _
                35010, 35020, 35030, 35050, 35051, 35055, _
                35010, 35010}

        Call PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        '刷新视图
        iCount = PSelectDSWIthTrans("sysobjects", " where name = 'VAccBillClass'").Tables(0).Rows.Count
        ' CREATE VIEW fails when the name is already taken, so an existing view is dropped first.
        ' This way every run installs the current definition.
        If iCount > 0 Then
            sSql = " Drop View VAccBillClass"
            PRunTransCmd(sSql)
        End If

        ' JNoPresenName is computed from JNoPresenID: 0, 1 and 2 get fixed labels. Any other
        ' value, NULL included, falls to ELSE and yields an empty string.
        sSql = "create view VAccBillClass as select TAccBillClass.JID , " _
        & "TAccBillClass.JClassCode , " _
        & "TAccBillClass.JClassName, " _
        & "TAccBillClass.JNoPresenID , " _
        & "JNoPresenName = CASE TAccBillClass.JNoPresenID WHEN 0 THEN '无限制' WHEN 1 THEN '借方必有' WHEN 2 THEN '贷方必有' ELSE '' END,  " _
        & "TAccBillClass.JNoPresenAccID  " _
        & "from TAccBillClass"
        PRunTransCmd(sSql)

        iCount = PSelectDSWIthTrans("sysobjects", " where name = 'VAccount'").Tables(0).Rows.Count
        If iCount > 0 Then
            sSql = " Drop View VAccount"
            PRunTransCmd(sSql)
        End If

        ' The left outer join keeps accounts whose JDeptID has no TDepartment row. JDeptID 0 gets
        ' a fixed label, while any other unmatched ID gives NULL for JDeptName. JDCID 1 and -1 and
        ' JClassID 1 to 5 map to text, and other values map to ''.
        sSql = "create view VAccount as select  " _
        & "TAccount.JID, " _
        & "TAccount.JAccCode, " _
        & "TAccount.JAccName, " _
        & "TAccount.JDeptID, " _
        & "JDeptName= case TAccount.JDeptID when 0 then '公用' else TDepartment.JClassName end, " _
        & "TAccount.JParentID, " _
        & "TAccount.JDCID, " _
        & "JDCName = case TAccount.JDCID when 1 then '借' when -1 then '贷' else '' end, " _
        & "TAccount.JClassID, " _
        & "JClassName = case TAccount.JClassID when 1 then '资产' when 2 then '负债' when 3 then '权益' when 4 then '成本' when 5 then '损益' else '' end , " _
        & "TAccount.JQtyMarkID, " _
        & "TAccount.JQtyUnitName, " _
        & "TAccount.JAuxMarkID, " _
        & "TAccount.JAncestralID  " _
        & "from TAccount " _
        & "left outer join TDepartment on TAccount.JDeptID=TDepartment.JID "
        PRunTransCmd(sSql)

        '加打印部份
        sSql = "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61751,10,'JAccCode','科目编码','',25,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61751,20,'JAccName','科目名称','',40,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61751,30,'JDCName','方向','',10,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61751,40,'JOpenQty','期初数量','',20,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61751,50,'JOpenAmt','期初金额','',25,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61751,60,'JDebitQty','本期借方数量','',20,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61751,70,'JDebitAmt','本期借方金额','',25,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61751,80,'JCreditQty','本期贷方数量','',20,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61751,90,'JCreditAmt','本期贷方金额','',25,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61751,100,'JEndQty','期末数量','',20,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61751,110,'JEndAmt','期末余额','',25,1,1 "
        PRunTransCmd(sSql)
        ' This adds one A4 page setup for the report, with JLandscape 0, left and right margins of
        ' 150, and top and bottom margins of 200.
        sSql = "insert TPageSetup(JReportID,JPaperName,JLandscape,JMarginLeft,JMarginRight,JMarginTop,JMarginBottom) select 61751,'A4',0,150,150,200,200 "
        PRunTransCmd(sSql)

        ' These are eight ledger columns for 61752. The 61753 list below is the same except that
        ' JBillCode has width 30 here and 20 there.
        sSql = "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61752,10,'JMonth','月','',8,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61752,20,'JDay','日','',8,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61752,30,'JBillCode','凭证号','',30,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61752,40,'JMemo','摘要','',50,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61752,50,'JDebitAmt','借方','',25,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61752,60,'JCreditAmt','贷方','',25,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61752,70,'JDCName','方向','',8,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61752,80,'JEndAmt','余额','',25,1,1 "
        PRunTransCmd(sSql)
        sSql = "insert TPageSetup(JReportID,JPaperName,JLandscape,JMarginLeft,JMarginRight,JMarginTop,JMarginBottom) select 61752,'A4',0,150,150,200,200 "
        PRunTransCmd(sSql)

        ' The same eight columns are added for 61753, followed by its own A4 page setup with the
        ' same margins.
        sSql = "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61753,10,'JMonth','月','',8,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61753,20,'JDay','日','',8,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61753,30,'JBillCode','凭证号','',20,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61753,40,'JMemo','摘要','',50,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61753,50,'JDebitAmt','借方','',25,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61753,60,'JCreditAmt','贷方','',25,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61753,70,'JDCName','方向','',8,1,1 " _
        & "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp) select 61753,80,'JEndAmt','余额','',25,1,1 "
        PRunTransCmd(sSql)
        sSql = "insert TPageSetup(JReportID,JPaperName,JLandscape,JMarginLeft,JMarginRight,JMarginTop,JMarginBottom) select 61753,'A4',0,150,150,200,200 "
        PRunTransCmd(sSql)

    End Sub

End Class
