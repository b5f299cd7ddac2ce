' Upgrades an existing SQL Server database in steps by adding columns, tables, an index and seed
' rows, and by updating settings and permission rows, for the AccountSet class. Each step builds
' T-SQL text and runs it through PRunTransCmd, or fills the class-level arrays iArr1…iArr8 and
' sArr2…sArr5 and passes them to a PIns… helper. Most schema changes first check sysobjects,
' syscolumns or sysindexes, either inside the SQL or through PSelectDSWithTrans, so that part of a
' step can run against a database that already has the object. Within a method, each column is
' added before the statements that fill or read it.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports SystemShare
Partial Public Class AccountSet

    Private Sub PAfterCreate5_4_20060205()
        Dim sSql As String
        ' The nested IF makes the ALTER run only when the table exists and lacks the column, so an
        ' already upgraded database is left unchanged here.
        sSql = "if exists (Select * From sysobjects where name ='TPosPara') If Not Exists (SELECT * FROM syscolumns WHERE name = 'JParaOrderID' and id = (Select id From sysobjects  where name ='TPosPara')) ALTER TABLE TPosPara ADD JParaOrderID  int default 0"
        PRunTransCmd(sSql)
        ' Runs after the ALTER above, so JParaOrderID exists on TPosPara by the time this call
        ' runs.
        PSetPOSParaOrderID()

        sSql = "if exists (Select * From sysobjects where name ='TPosBill') If Not Exists (SELECT * FROM syscolumns WHERE name = 'JMemo' and id = (Select id From sysobjects  where name ='TPosBill')) ALTER TABLE TPosBill ADD JMemo varchar(60) DEFAULT ''"
        PRunTransCmd(sSql)
        sSql = "if exists (Select * From sysobjects where name ='TPosBillHist') If Not Exists (SELECT * FROM syscolumns WHERE name = 'JMemo' and id = (Select id From sysobjects  where name ='TPosBillHist')) ALTER TABLE TPosBillHist ADD JMemo varchar(60) DEFAULT ''"
        PRunTransCmd(sSql)
        ' When SQL Server adds a nullable column with a DEFAULT, existing rows get NULL, not the
        ' default. This update fills them. It runs every time, so every row ends up with an empty
        ' JMemo, whether or not the column was just added.
        sSql = "update TPosBill set JMemo='' update TPosBillHist set JMemo=''"
        PRunTransCmd(sSql)

        sSql = "if exists (Select * From sysobjects where name ='TPosCollectGrid') If Not Exists (SELECT * FROM syscolumns WHERE name = 'JCreditCardNO' and id = (Select id From sysobjects  where name ='TPosCollectGrid')) ALTER TABLE TPosCollectGrid ADD JCreditCardNO varchar(30) DEFAULT ''"
        PRunTransCmd(sSql)
        sSql = "if exists (Select * From sysobjects where name ='TPosCollectGridHist') If Not Exists (SELECT * FROM syscolumns WHERE name = 'JCreditCardNO' and id = (Select id From sysobjects  where name ='TPosCollectGridHist')) ALTER TABLE TPosCollectGridHist ADD JCreditCardNO varchar(30) DEFAULT ''"
        PRunTransCmd(sSql)
        sSql = "update TPosCollectGrid set JCreditCardNO='' update TPosCollectGridHist set JCreditCardNO=''"
        PRunTransCmd(sSql)

        '------------------------------------------修改权限
        iArr1 = New Integer() {1, 1, 1}
        ' iArr1, iArr2 and iArr3 are shared fields that every block overwrites. They are built
        ' with equal lengths, so element i of each array goes together (here 1/61914/35050, then
        ' 1/61914/35051, and so on).
        iArr2 = New Integer() {61914, 61914, 61914}
        iArr3 = New Integer() {35050, 35051, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        iArr1 = New Integer() {1, 1, 1, 2, 2, 2}
        iArr2 = New Integer() {61914, 61914, 61914, 61914, 61914, 61914}
        iArr3 = New Integer() {35050, 35051, 35060, 35050, 35051, 35060}
        ' The same three-value triplets are repeated for the value 2 in the first array, so this
        ' table gets one triplet per value of iArr1.
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        '---------------'---------------添加结算方式维护列名
        iArr1 = New Integer() {61914, 61914, 61914}
        iArr2 = New Integer() {10, 15, 20}

        ' Each string already contains its SQL single quotes, so the text can go straight into a
        ' SQL statement as a literal. sArr5 holds quoted empty strings in the same way.
        sArr3 = New String() {"'JSettlementCode'", "'JSettlementName'", "'JBillAmt'"}
        sArr4 = New String() {"'编码'", "'收款方式'", "'金额'"}
        sArr5 = New String() {"''", "''", "''"}

        iArr6 = New Integer() {25, 25, 25}
        iArr7 = New Integer() {1, 1, 1}
        iArr8 = New Integer() {0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        '---------------添加页面设置
        iArr1 = New Integer() {61914}
        ' This set uses seven parallel arrays with one element per entry of iArr1. Here that is a
        ' single element, and the second block below uses three.
        sArr2 = New String() {"'A4'"}
        iArr2 = New Integer() {0}
        iArr3 = New Integer() {150}
        iArr4 = New Integer() {150}
        iArr5 = New Integer() {200}
        iArr6 = New Integer() {200}
        PInsTPageSetupValue(iArr1, sArr2, iArr2, iArr3, iArr4, iArr5, iArr6)
        '--------------------结算方式
        iArr1 = New Integer() {61904, 61901}
        iArr2 = New Integer() {20, 20}
        sArr3 = New String() {"'JCreditCardNO'", "'JMemo'"}
        sArr4 = New String() {"'信用卡号'", "'备注'"}
        sArr5 = New String() {"''", "''"}
        iArr6 = New Integer() {25, 25}
        iArr7 = New Integer() {1, 1}
        iArr8 = New Integer() {0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)
        '------------------开通储值卡
        If PSelectDSWithTrans("sysobjects", " where name = 'TSaveCard'").Tables(0).Rows.Count <= 0 Then
            ' JSaveCardCode is NOT NULL and UNIQUE, so two cards cannot share a code. JID is an
            ' identity primary key that the server assigns.
            sSql = "CREATE TABLE TSaveCard( JID int IDENTITY(1,1),  JSaveCardCode varchar(30) DEFAULT '' not null unique, JSaveCardName varchar(60) DEFAULT '', JDeptID int DEFAULT 0, JPassword varchar(20) DEFAULT '', JCustomSex bit DEFAULT '', JTele varchar(30) DEFAULT '', JBirthday smalldatetime DEFAULT 0, JAddress varchar(60) DEFAULT '', JIdentityCode varchar(30) DEFAULT '', JOpenAmt decimal(18,4) DEFAULT 0,  JInQty decimal(18,6) DEFAULT 0,  JInAmt decimal(18,4) DEFAULT 0,  JOutQty decimal(18,6) DEFAULT 0,  JOutAmt decimal(18,4) DEFAULT 0,  JEndAmt decimal(18,4) DEFAULT 0,  JEmail varchar(50) DEFAULT '', JInputrID int DEFAULT 0, JInputDate smalldatetime DEFAULT 0, JBeginDate smalldatetime DEFAULT 0, JEndDate smalldatetime DEFAULT 0, JStateID int DEFAULT 0,  JMemo varchar(200) DEFAULT '', PRIMARY KEY(JID))"
            PRunTransCmd(sSql)
        End If
        If PSelectDSWithTrans("sysobjects", " where name = 'TSaveValue'").Tables(0).Rows.Count <= 0 Then
            sSql = "CREATE TABLE TSaveValue( JID int IDENTITY(1,1),  JSaveAmt decimal(18,4) DEFAULT 0,  PRIMARY KEY(JID))"
            PRunTransCmd(sSql)
        End If
        If PSelectDSWithTrans("sysobjects", " where name = 'TSaveBill'").Tables(0).Rows.Count <= 0 Then
            sSql = "CREATE TABLE TSaveBill( JID int IDENTITY(1,1), JBillCode varchar(20) DEFAULT '' not null, JBillDate smalldatetime DEFAULT 0, JDeptID int DEFAULT 0, JBillType int DEFAULT 0, JSaveCardID int DEFAULT 0, JBillAmt decimal(18,4) DEFAULT 0,  JHandleID int DEFAULT 0, JInputrID int DEFAULT 0, JUseID int DEFAULT 0, JMemo varchar(200) DEFAULT '', PRIMARY KEY(JID))"
            PRunTransCmd(sSql)
        End If

        sSql = "if exists (Select * From sysobjects where name ='TPosSettlement') If Not Exists (SELECT * FROM syscolumns WHERE name = 'JMarkID' and id = (Select id From sysobjects  where name ='TPosSettlement')) ALTER TABLE TPosSettlement ADD JMarkID int default 0"
        PRunTransCmd(sSql)
        ' Sets every existing settlement row to 0 before the new row below is added.
        sSql = "update TPosSettlement set JMarkID =0"
        PRunTransCmd(sSql)
        ' A positional insert with no column list, so the values must match TPosSettlement's
        ' non-identity columns in order. The final 1 lands in the last column. The new code is the
        ' first returned code of maximum length with '1' appended: if the longest code is '03',
        ' the new code is '031'. On an empty table, the subquery yields NULL, and NULL + '1' is
        ' NULL under SQL Server's default null-concatenation setting.
        sSql = "insert TPosSettlement SELECT (select top 1 JClassCode from TPosSettlement where len(jclasscode)=(select max(len(jclasscode)) from TPosSettlement))+'1','储值卡',0,1"
        PRunTransCmd(sSql)

        sSql = "if exists (Select * From sysobjects where name ='TPosCollectGrid') If Not Exists (SELECT * FROM syscolumns WHERE name = 'JSaveCardID' and id = (Select id From sysobjects  where name ='TPosCollectGrid')) ALTER TABLE TPosCollectGrid ADD JSaveCardID int default 0"
        PRunTransCmd(sSql)
        sSql = "if exists (Select * From sysobjects where name ='TPosCollectGridHist') If Not Exists (SELECT * FROM syscolumns WHERE name = 'JSaveCardID' and id = (Select id From sysobjects  where name ='TPosCollectGridHist')) ALTER TABLE TPosCollectGridHist ADD JSaveCardID int default 0"
        PRunTransCmd(sSql)
        ' Fills JSaveCardID for existing rows, for the same NULL-on-add reason as the JMemo update
        ' above.
        sSql = "update TPosCollectGrid set JSaveCardID =0 update TPosCollectGridHist set JSaveCardID =0"
        PRunTransCmd(sSql)
        '------------------------------------------增加权限
        iArr1 = New Integer() {1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1}
        iArr2 = New Integer() {61915, 61915, 61915, 61916, 61916, 61916, 30660, 30670, 30680, 30690, 1901, 1901, 1901, 1901, 1901, 1901, 61310, 61310, 61310}
        iArr3 = New Integer() {35050, 35051, 35060, 35050, 35051, 35060, 35010, 35010, 35010, 35010, 35010, 35020, 35030, 35050, 35051, 35060, 35050, 35051, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        iArr1 = New Integer() {1, 1, 1, 1, 1, 1}
        iArr2 = New Integer() {30760, 30760, 30760, 30760, 30760, 30760}
        iArr3 = New Integer() {35010, 35020, 35030, 35050, 35051, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        iArr1 = New Integer() {1, 1, 1, 1, 1, 1, 2, 2, 2, 2, 2, 2}
        iArr2 = New Integer() {61915, 61915, 61915, 61916, 61916, 61916, 61915, 61915, 61915, 61916, 61916, 61916}
        iArr3 = New Integer() {35050, 35051, 35060, 35050, 35051, 35060, 35050, 35051, 35060, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        ' Lists 26 triplets: ten for value 1, the same ten for value 2, then three for 61310 under
        ' each value.
        iArr1 = New Integer() {1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 1, 1, 1, 2, 2, 2}
        iArr2 = New Integer() {30660, 30670, 30680, 30690, 1901, 1901, 1901, 1901, 1901, 1901, 30660, 30670, 30680, 30690, 1901, 1901, 1901, 1901, 1901, 1901, 61310, 61310, 61310, 61310, 61310, 61310}
        iArr3 = New Integer() {35010, 35010, 35010, 35010, 35010, 35020, 35030, 35050, 35051, 35060, 35010, 35010, 35010, 35010, 35010, 35020, 35030, 35050, 35051, 35060, 35050, 35051, 35060, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        iArr1 = New Integer() {1, 1, 1, 1, 1, 1, 2, 2, 2, 2, 2, 2}
        iArr2 = New Integer() {30760, 30760, 30760, 30760, 30760, 30760, 30760, 30760, 30760, 30760, 30760, 30760}
        iArr3 = New Integer() {35010, 35020, 35030, 35050, 35051, 35060, 35010, 35020, 35030, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)
        '---------------'---------------添加结算方式维护列名
        iArr1 = New Integer() {61915, 61915, 61915}
        iArr2 = New Integer() {10, 20, 30}

        sArr3 = New String() {"'JSaveCardCode'", "'JSaveCardName'", "'JCollectAmt'"}
        sArr4 = New String() {"'储值卡号'", "'用户名称'", "'金额'"}
        sArr5 = New String() {"''", "''", "''"}

        iArr6 = New Integer() {40, 40, 30}
        iArr7 = New Integer() {1, 1, 1}
        iArr8 = New Integer() {0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        iArr1 = New Integer() {61916, 61916, 61916, 61916, 61916}
        iArr2 = New Integer() {10, 20, 30, 40, 50}

        ' For 61916, the column rows use the ordering values 10 to 50 in iArr2, matched one-to-one
        ' with the field names, captions and widths.
        sArr3 = New String() {"'JBillDate'", "'JSequenceID'", "'JSaveCardCode'", "'JSaveCardName'", "'JCollectAmt'"}
        sArr4 = New String() {"'开单日期'", "'流水号'", "'储值卡号'", "'用户名称'", "'金额'"}
        sArr5 = New String() {"''", "''", "''", "''", "''"}

        iArr6 = New Integer() {25, 25, 40, 40, 30}
        iArr7 = New Integer() {1, 1, 1, 1, 1}
        iArr8 = New Integer() {0, 0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)
        '----------------添加核销表
        iArr1 = New Integer() {61310, 61310, 61310}
        iArr2 = New Integer() {10, 20, 30}

        sArr3 = New String() {"'JDeptCode'", "'JDeptName'", "'JCheckCount'"}
        sArr4 = New String() {"'机构编码'", "'机构'", "'核销数量'"}
        sArr5 = New String() {"''", "''", "''"}

        iArr6 = New Integer() {30, 35, 25}
        iArr7 = New Integer() {1, 1, 1}
        iArr8 = New Integer() {0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        '---------------添加储值卡页面设置
        iArr1 = New Integer() {61915, 61916, 61310}
        sArr2 = New String() {"'A4'", "'A4'", "'A4'"}
        iArr2 = New Integer() {0, 0, 0}
        iArr3 = New Integer() {150, 150, 150}
        iArr4 = New Integer() {150, 150, 150}
        iArr5 = New Integer() {200, 200, 200}
        iArr6 = New Integer() {200, 200, 200}
        PInsTPageSetupValue(iArr1, sArr2, iArr2, iArr3, iArr4, iArr5, iArr6)

        '-------------------------------建立单号
        sSql = " if not Exists (select * from TBillInfo where JID =1901) insert into TBillInfo values(1901,'储值卡充值','SF',0) "
        PRunTransCmd(sSql)
        PInsTBillNumber(1901)
        ' Seeds three amounts (50, 100 and 200) as separate rows. There is no existence check
        ' here.
        sSql = "insert into TSaveValue values(50) insert into TSaveValue values(100) insert into TSaveValue values(200) "
        PRunTransCmd(sSql)

    End Sub

    ''' <summary>
    ''' Adds one column row for 1303 and then clears the print flag on two fields, depending on a
    ''' system parameter.
    ''' </summary>
    Private Sub PAfterCreate5_4_20060215()
        iArr1 = New Integer() {1303}
        iArr2 = New Integer() {90}
        sArr3 = New String() {"'JChkrQty'"}
        sArr4 = New String() {"'审批数量'"}
        sArr5 = New String() {"'审批数量'"}
        iArr6 = New Integer() {20}
        iArr7 = New Integer() {1}
        iArr8 = New Integer() {1}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        Dim sSql As String
        ' Rows(0) assumes TSystemPara has a row with JID 41018; with no such row this line throws.
        ' JPara is compared as an Object with 60, so any value other than 60 clears JIsPrint.
        If PSelectDSWithTrans("TSystemPara", " where JID =41018").Tables(0).Rows(0).Item("JPara") <> 60 Then
            sSql = " Update TBodyCol set JIsPrint=0 where JFunctionID =1403 and JFieldName in ('JAuxAttName1','JAuxAttName2') "
            PRunTransCmd(sSql)
        End If

        ' Reads the same parameter again and applies the same rule to 1407 instead of 1403.
        If PSelectDSWithTrans("TSystemPara", " where JID =41018").Tables(0).Rows(0).Item("JPara") <> 60 Then
            sSql = " Update TBodyCol set JIsPrint=0 where JFunctionID =1407 and JFieldName in ('JAuxAttName1','JAuxAttName2') "
            PRunTransCmd(sSql)
        End If
    End Sub

    ''' <summary>
    ''' Has no statements; calling it changes nothing.
    ''' </summary>
    Private Sub PAfterCreate5_4_20060222()

    End Sub

    Private Sub PAfterCreate5_4_20060224()
        Dim sSql As String
        ' The table is created only when sysobjects has no TProductCodeStock entry. The rebuild
        ' below then fills it.
        If PSelectDSWithTrans("sysobjects", " where name = 'TProductCodeStock'").Tables(0).Rows.Count <= 0 Then
            ' The unique key includes JDeptID, matching the grouping of the rebuild below.
            sSql = "CREATE TABLE TProductCodeStock( JID int IDENTITY(1,1) , JDeptID int DEFAULT 0, JStockID int DEFAULT 0, JGoodsID int DEFAULT 0, JProductCode varchar(30) DEFAULT '', PRIMARY KEY(JID), Constraint DeptStockGoodsProCode  unique (JDeptID,JStockID,JGoodsID,JProductCode))"
            PRunTransCmd(sSql)
        End If

        ' Rebuilds the current product-code locations from bills dated before the period given by
        ' TSystemPara 41006*100+41007. A bill in Feb 2006 gives 200602, which is below 200603 when
        ' those parameters are 2006 and 3. Type 1101–1199 counts +1 at JDeptID/JStockID, type 1205
        ' counts +1 at JSecondDeptID/JMoveInStockID, and type 1201–1299 (which includes 1205)
        ' counts −1 at JDeptID/JStockID. For a code entered at stock A and then moved by a 1205
        ' bill to B, A sums to 0 and is dropped by HAVING > 0, while B sums to 1 and is kept.
        ' Although the join is an outer join, the WHERE filters on TStockIOBill columns drop
        ' product codes that have no matching bill.
        sSql = "insert TProductCodeStock select TmpIDStock.JDeptID,TmpIDStock.JStockID,TmpIDStock.JGoodsID,TmpIDStock.JProductCode from " _
        & "(select TStockIOBill.JDeptID,TStockIOBill.JStockID,TProductCode.JGoodsID, " _
        & "TProductCode.JProductCode,JProductCodeQty=1 " _
        & "from TProductCode left outer join TStockIOBill on TProductCode.JBillID=TStockIOBill.JID " _
        & "where year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) <(select JPara from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007) and TStockIOBill.JUseID>=0 and TStockIOBill.JBillType between 1101 and 1199 " _
        & "union all " _
        & "select JDeptID=TStockIOBill.JSecondDeptID,JStockID=TStockIOBill.JMoveInStockID, " _
        & "TProductCode.JGoodsID,TProductCode.JProductCode,JProductCodeQty=1 " _
        & "from TProductCode left outer join TStockIOBill on TProductCode.JBillID=TStockIOBill.JID " _
        & "where year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) <(select JPara from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007) and TStockIOBill.JUseID>=0 and TStockIOBill.JBillType=1205 " _
        & "union all " _
        & "select TStockIOBill.JDeptID,TStockIOBill.JStockID,TProductCode.JGoodsID, " _
        & "TProductCode.JProductCode,JProductCodeQty=-1 " _
        & "from TProductCode left outer join TStockIOBill on TProductCode.JBillID=TStockIOBill.JID " _
        & "where year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) <(select JPara from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007) and TStockIOBill.JUseID>=0 and TStockIOBill.JBillType between 1201 and 1299" _
        & ") as TmpIDStock " _
        & "group by JDeptID,JStockID,JGoodsID,JProductCode " _
        & "having sum(TmpIDStock.JProductCodeQty)>0"
        PRunTransCmd(sSql)

    End Sub

    ''' <summary>
    ''' Has no statements; calling it changes nothing.
    ''' </summary>
    Private Sub PAfterCreate5_4_20060318()
    End Sub

    Private Sub PAfterCreate5_5_20060324()
        Dim sSql As String
        ' sysindexes names are checked across all tables. Any existing index with this name, on
        ' any table, skips the CREATE.
        sSql = "if not exists (select * from sysindexes where name = 'TProductCode_JBillGoodsProductCode') " _
              & "Create Index TProductCode_JBillGoodsProductCode on TProductCode (JBillID,JGoodsID,JProductCode)"
        PRunTransCmd(sSql)
    End Sub

    Private Sub PAfterCreate5_5_20060406()
        Dim sSql As String
        ' Removes 储值卡 settlement rows whose JMarkID is 0, but only when no current or history
        ' collection row refers to their JID. Rows in use, and rows with another JMarkID such as
        ' the one inserted with 1 above, stay.
        sSql = "delete TPosSettlement Where JClassName ='储值卡' and JMarkID =0 and JID not IN (Select JSettlementID From TPosCollectGrid) " _
                & " and JID not IN (Select JSettlementID From TPosCollectGridHist)"
        PRunTransCmd(sSql)
    End Sub

End Class
