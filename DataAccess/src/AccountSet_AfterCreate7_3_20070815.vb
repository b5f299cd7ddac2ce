' Upgrades the database for joint-sale settlement bills, type 1515. It grants seven function codes
' to users and groups, rebuilds the TSettleJointSaleGrid table and registers bill type 1515. It
' then adds an end-date column to TSettleBill and gives bill types 1513, 1514 and 1515 an
' eleven-row header and footer layout. Finally it adds supplier and discount columns to goods and
' POS tables and extra code rows to the layouts of bills 1101, 1102 and 1301. Each step runs
' through PRunTransCmd or the PIns helpers, so it depends on the transaction those helpers use.
Imports Microsoft.Win32
Imports SystemShare.LanguageSupport
Imports System.Data.SqlClient
Imports SystemShare.Reports

Partial Public Class AccountSet

#Region "内部函数和过程"
    ''' <summary>
    ''' iArr1 to iArr5 and sArr1 to sArr3 are not declared in this method, so every step reuses the
    ''' same arrays. Each ReDim has no Preserve, so it discards the old contents before new values
    ''' are loaded.
    ''' </summary>
    Private Sub PAfterCreate7_3_20070815()
        Dim strSql As String

        ' Element i of the three arrays forms one grant. Here all seven grants use 1 and 1515 and
        ' differ only in codes 35010 to 35060.
        ReDim iArr1(6)
        iArr1(0) = 1 : iArr1(1) = 1 : iArr1(2) = 1 : iArr1(3) = 1 : iArr1(4) = 1 : iArr1(5) = 1 : iArr1(6) = 1
        ReDim iArr2(6)
        iArr2(0) = 1515 : iArr2(1) = 1515 : iArr2(2) = 1515 : iArr2(3) = 1515 : iArr2(4) = 1515 : iArr2(5) = 1515 : iArr2(6) = 1515
        ReDim iArr3(6)
        iArr3(0) = 35010 : iArr3(1) = 35020 : iArr3(2) = 35030 : iArr3(3) = 35040 : iArr3(4) = 35050 : iArr3(5) = 35051 : iArr3(6) = 35060
        Call PInsUserFuncValue(iArr1, iArr2, iArr3)

        ' Fourteen grants cover groups 1 and 2 in turn. Elements 0 to 6 give group 1 the seven
        ' codes, and elements 7 to 13 give group 2 the same seven codes.
        ReDim iArr1(13)
        iArr1(0) = 1 : iArr1(1) = 1 : iArr1(2) = 1 : iArr1(3) = 1 : iArr1(4) = 1 : iArr1(5) = 1 : iArr1(6) = 1 : iArr1(7) = 2 : iArr1(8) = 2 : iArr1(9) = 2 : iArr1(10) = 2 : iArr1(11) = 2 : iArr1(12) = 2 : iArr1(13) = 2
        ReDim iArr2(13)
        iArr2(0) = 1515 : iArr2(1) = 1515 : iArr2(2) = 1515 : iArr2(3) = 1515 : iArr2(4) = 1515 : iArr2(5) = 1515 : iArr2(6) = 1515 : iArr2(7) = 1515 : iArr2(8) = 1515 : iArr2(9) = 1515 : iArr2(10) = 1515 : iArr2(11) = 1515 : iArr2(12) = 1515 : iArr2(13) = 1515
        ReDim iArr3(13)
        iArr3(0) = 35010 : iArr3(1) = 35020 : iArr3(2) = 35030 : iArr3(3) = 35040 : iArr3(4) = 35050 : iArr3(5) = 35051 : iArr3(6) = 35060 : iArr3(7) = 35010 : iArr3(8) = 35020 : iArr3(9) = 35030 : iArr3(10) = 35040 : iArr3(11) = 35050 : iArr3(12) = 35051 : iArr3(13) = 35060
        Call PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        ' The table is dropped when sysobjects already lists it and then created again below. A
        ' rerun therefore ends with an empty table and IDENTITY restarting at 1, not a failed
        ' CREATE.
        If PSelectDSWithTrans("sysobjects", " where name = 'TSettleJointSaleGrid'").Tables(0).Rows.Count > 0 Then
            strSql = "drop TABLE TSettleJointSaleGrid"
            PRunTransCmd(strSql)
        End If

        ' JID is the identity key. The other columns default to 0, so an insert that leaves them
        ' out stores 0 rather than NULL.
        strSql = "CREATE TABLE TSettleJointSaleGrid(  " + _
                 "     JID int IDENTITY(1,1), " + _
                 "      JBillID int DEFAULT 0, " + _
                 "      JUseID int DEFAULT 0, " + _
                 "     JUseBillType int DEFAULT 0, " + _
                 " JGoodsID int DEFAULT 0, " + _
                 " JBillAmt decimal(18,6) DEFAULT 0, " + _
                 " JJointDisc decimal(18,6) DEFAULT 0, " + _
                 " JReturnAmt decimal(18,6) DEFAULT 0, " + _
                 " PRIMARY KEY(JID)) " + _
                 "  "
        PRunTransCmd(strSql)

        ' The positional insert depends on tbillinfo having exactly these four columns in this
        ' order. PInsTBillNumber(1515) below runs only after this row exists.
        strSql = "insert into tbillinfo values(1515,'联营结算单','JI',0) "
        PRunTransCmd(strSql)

        ' The nested IF skips the ALTER when TSettleBill is absent or JEndDate already exists, so
        ' this step can run again. The layouts below list 'JEndDate' as their ninth field, and
        ' this column backs that field.
        strSql = "if exists (Select * From sysobjects where name ='TSettleBill') " + _
       "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JEndDate' and id = (Select id From sysobjects  " + _
       " where name ='TSettleBill')) " + _
       "ALTER TABLE TSettleBill ADD " + _
       "JEndDate smalldatetime  "
        PRunTransCmd(strSql)
        PInsTBillNumber(1515)

        ' iArr1 holds row order keys. 81 lies between 80 and 90, which places the end-date row
        ' right after the date row.
        ReDim iArr1(10)
        iArr1(0) = 10 : iArr1(1) = 20 : iArr1(2) = 30 : iArr1(3) = 40 : iArr1(4) = 50 : iArr1(5) = 60 : iArr1(6) = 70 : iArr1(7) = 80 : iArr1(8) = 81 : iArr1(9) = 90 : iArr1(10) = 100

        ' Each caption already includes its surrounding single quotes. sArr1 and sArr2 hold the
        ' same eleven values.
        ReDim sArr1(10)
        sArr1(0) = "'采购结算单'" : sArr1(1) = "'机构：'" : sArr1(2) = "'供应商：'" : sArr1(3) = "'单据编号：'" : sArr1(4) = "'应付项合计：'" : sArr1(5) = "'扣项合计：'" : sArr1(6) = "'实付金额：'" : sArr1(7) = "'日    期：'" : sArr1(8) = "'结束日期：'" : sArr1(9) = "'制单人：'" : sArr1(10) = "'审核人：'"

        ReDim sArr2(10)
        sArr2(0) = "'采购结算单'" : sArr2(1) = "'机构：'" : sArr2(2) = "'供应商：'" : sArr2(3) = "'单据编号：'" : sArr2(4) = "'应付项合计：'" : sArr2(5) = "'扣项合计：'" : sArr2(6) = "'实付金额：'" : sArr2(7) = "'日    期：'" : sArr2(8) = "'结束日期：'" : sArr2(9) = "'制单人：'" : sArr2(10) = "'审核人：'"

        ' iArr2 and iArr3 are matched element by element. For example, element 4 pairs 20 with 27
        ' and element 6 pairs 140 with 27, so rows that share an iArr3 value differ only in iArr2.
        ReDim iArr2(10)
        iArr2(0) = 80 : iArr2(1) = 20 : iArr2(2) = 80 : iArr2(3) = 140 : iArr2(4) = 20 : iArr2(5) = 80 : iArr2(6) = 140 : iArr2(7) = 140 : iArr2(8) = 20 : iArr2(9) = 80 : iArr2(10) = 140

        ReDim iArr3(10)
        iArr3(0) = 10 : iArr3(1) = 20 : iArr3(2) = 20 : iArr3(3) = 20 : iArr3(4) = 27 : iArr3(5) = 27 : iArr3(6) = 27 : iArr3(7) = 34 : iArr3(8) = 34 : iArr3(9) = 41 : iArr3(10) = 41

        ReDim iArr4(10)
        iArr4(0) = 0 : iArr4(1) = 0 : iArr4(2) = 0 : iArr4(3) = 0 : iArr4(4) = 0 : iArr4(5) = 0 : iArr4(6) = 0 : iArr4(7) = 0 : iArr4(8) = 0 : iArr4(9) = 0 : iArr4(10) = 0

        ReDim iArr5(10)
        iArr5(0) = 1 : iArr5(1) = 1 : iArr5(2) = 1 : iArr5(3) = 1 : iArr5(4) = 1 : iArr5(5) = 1 : iArr5(6) = 1 : iArr5(7) = 1 : iArr5(8) = 1 : iArr5(9) = 1 : iArr5(10) = 1

        ReDim sArr3(10)
        sArr3(0) = "'JTitle'" : sArr3(1) = "'JDeptName'" : sArr3(2) = "'JSupClientName'" : sArr3(3) = "'JBillCode'" : sArr3(4) = "'JPayAmt'" : sArr3(5) = "'JReturnAmt'" : sArr3(6) = "'JPayAmtReal'" : sArr3(7) = "'JBillDate'" : sArr3(8) = "'JEndDate'" : sArr3(9) = "'JInputrName'" : sArr3(10) = "'JChkrName'"

        ' All nine arrays must have the same upper bound, 10, so that element i of each describes
        ' the same row. The first argument picks the bill type.
        Call PInsTopBottomValue(1513, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5, sArr3)

        ' Every array is rebuilt with the same values as for 1513. The only change is the title in
        ' element 0 of sArr1 and sArr2.
        ReDim iArr1(10)
        iArr1(0) = 10 : iArr1(1) = 20 : iArr1(2) = 30 : iArr1(3) = 40 : iArr1(4) = 50 : iArr1(5) = 60 : iArr1(6) = 70 : iArr1(7) = 80 : iArr1(8) = 81 : iArr1(9) = 90 : iArr1(10) = 100

        ReDim sArr1(10)
        sArr1(0) = "'销售结算单'" : sArr1(1) = "'机构：'" : sArr1(2) = "'供应商：'" : sArr1(3) = "'单据编号：'" : sArr1(4) = "'应付项合计：'" : sArr1(5) = "'扣项合计：'" : sArr1(6) = "'实付金额：'" : sArr1(7) = "'日    期：'" : sArr1(8) = "'结束日期：'" : sArr1(9) = "'制单人：'" : sArr1(10) = "'审核人：'"

        ReDim sArr2(10)
        sArr2(0) = "'销售结算单'" : sArr2(1) = "'机构：'" : sArr2(2) = "'供应商：'" : sArr2(3) = "'单据编号：'" : sArr2(4) = "'应付项合计：'" : sArr2(5) = "'扣项合计：'" : sArr2(6) = "'实付金额：'" : sArr2(7) = "'日    期：'" : sArr2(8) = "'结束日期：'" : sArr2(9) = "'制单人：'" : sArr2(10) = "'审核人：'"

        ReDim iArr2(10)
        iArr2(0) = 80 : iArr2(1) = 20 : iArr2(2) = 80 : iArr2(3) = 140 : iArr2(4) = 20 : iArr2(5) = 80 : iArr2(6) = 140 : iArr2(7) = 140 : iArr2(8) = 20 : iArr2(9) = 80 : iArr2(10) = 140

        ReDim iArr3(10)
        iArr3(0) = 10 : iArr3(1) = 20 : iArr3(2) = 20 : iArr3(3) = 20 : iArr3(4) = 27 : iArr3(5) = 27 : iArr3(6) = 27 : iArr3(7) = 34 : iArr3(8) = 34 : iArr3(9) = 41 : iArr3(10) = 41

        ReDim iArr4(10)
        iArr4(0) = 0 : iArr4(1) = 0 : iArr4(2) = 0 : iArr4(3) = 0 : iArr4(4) = 0 : iArr4(5) = 0 : iArr4(6) = 0 : iArr4(7) = 0 : iArr4(8) = 0 : iArr4(9) = 0 : iArr4(10) = 0

        ReDim iArr5(10)
        iArr5(0) = 1 : iArr5(1) = 1 : iArr5(2) = 1 : iArr5(3) = 1 : iArr5(4) = 1 : iArr5(5) = 1 : iArr5(6) = 1 : iArr5(7) = 1 : iArr5(8) = 1 : iArr5(9) = 1 : iArr5(10) = 1

        ReDim sArr3(10)
        sArr3(0) = "'JTitle'" : sArr3(1) = "'JDeptName'" : sArr3(2) = "'JSupClientName'" : sArr3(3) = "'JBillCode'" : sArr3(4) = "'JPayAmt'" : sArr3(5) = "'JReturnAmt'" : sArr3(6) = "'JPayAmtReal'" : sArr3(7) = "'JBillDate'" : sArr3(8) = "'JEndDate'" : sArr3(9) = "'JInputrName'" : sArr3(10) = "'JChkrName'"

        Call PInsTopBottomValue(1514, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5, sArr3)

        ' This repeats the layout a third time for the new bill type 1515, using the title that
        ' matches its tbillinfo row.
        ReDim iArr1(10)
        iArr1(0) = 10 : iArr1(1) = 20 : iArr1(2) = 30 : iArr1(3) = 40 : iArr1(4) = 50 : iArr1(5) = 60 : iArr1(6) = 70 : iArr1(7) = 80 : iArr1(8) = 81 : iArr1(9) = 90 : iArr1(10) = 100

        ReDim sArr1(10)
        sArr1(0) = "'联营结算单'" : sArr1(1) = "'机构：'" : sArr1(2) = "'供应商：'" : sArr1(3) = "'单据编号：'" : sArr1(4) = "'应付项合计：'" : sArr1(5) = "'扣项合计：'" : sArr1(6) = "'实付金额：'" : sArr1(7) = "'日    期：'" : sArr1(8) = "'结束日期：'" : sArr1(9) = "'制单人：'" : sArr1(10) = "'审核人：'"

        ReDim sArr2(10)
        sArr2(0) = "'联营结算单'" : sArr2(1) = "'机构：'" : sArr2(2) = "'供应商：'" : sArr2(3) = "'单据编号：'" : sArr2(4) = "'应付项合计：'" : sArr2(5) = "'扣项合计：'" : sArr2(6) = "'实付金额：'" : sArr2(7) = "'日    期：'" : sArr2(8) = "'结束日期：'" : sArr2(9) = "'制单人：'" : sArr2(10) = "'审核人：'"

        ReDim iArr2(10)
        iArr2(0) = 80 : iArr2(1) = 20 : iArr2(2) = 80 : iArr2(3) = 140 : iArr2(4) = 20 : iArr2(5) = 80 : iArr2(6) = 140 : iArr2(7) = 140 : iArr2(8) = 20 : iArr2(9) = 80 : iArr2(10) = 140

        ReDim iArr3(10)
        iArr3(0) = 10 : iArr3(1) = 20 : iArr3(2) = 20 : iArr3(3) = 20 : iArr3(4) = 27 : iArr3(5) = 27 : iArr3(6) = 27 : iArr3(7) = 34 : iArr3(8) = 34 : iArr3(9) = 41 : iArr3(10) = 41

        ReDim iArr4(10)
        iArr4(0) = 0 : iArr4(1) = 0 : iArr4(2) = 0 : iArr4(3) = 0 : iArr4(4) = 0 : iArr4(5) = 0 : iArr4(6) = 0 : iArr4(7) = 0 : iArr4(8) = 0 : iArr4(9) = 0 : iArr4(10) = 0

        ReDim iArr5(10)
        iArr5(0) = 1 : iArr5(1) = 1 : iArr5(2) = 1 : iArr5(3) = 1 : iArr5(4) = 1 : iArr5(5) = 1 : iArr5(6) = 1 : iArr5(7) = 1 : iArr5(8) = 1 : iArr5(9) = 1 : iArr5(10) = 1

        ReDim sArr3(10)
        sArr3(0) = "'JTitle'" : sArr3(1) = "'JDeptName'" : sArr3(2) = "'JSupClientName'" : sArr3(3) = "'JBillCode'" : sArr3(4) = "'JPayAmt'" : sArr3(5) = "'JReturnAmt'" : sArr3(6) = "'JPayAmtReal'" : sArr3(7) = "'JBillDate'" : sArr3(8) = "'JEndDate'" : sArr3(9) = "'JInputrName'" : sArr3(10) = "'JChkrName'"

        Call PInsTopBottomValue(1515, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5, sArr3)

        ' When SQL Server adds a nullable column with a DEFAULT, rows that already exist get NULL,
        ' not the default.
        strSql = "if exists (Select * From sysobjects where name ='TGoods') " + _
        " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JJointDisc' and id = (Select id From sysobjects " + _
        "where name ='TGoods')) ALTER TABLE TGoods ADD JJointDisc decimal(18,6) DEFAULT 0 "
        PRunTransCmd(strSql)

        ' This update has no WHERE, so it also resets values in a JJointDisc column that already
        ' existed.
        strSql = "update tgoods set JJointDisc =0"
        PRunTransCmd(strSql)

        ' This is the same guarded add as above, this time of an int column on TPosGrid. This
        ' statement and the three that follow pass 240 as a second argument to PRunTransCmd.
        strSql = "if exists (Select * From sysobjects where name ='TPosGrid') " + _
                 " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JSupClientID' and id = (Select id From sysobjects " + _
                 "where name ='TPosGrid')) ALTER TABLE TPosGrid ADD JSupClientID int DEFAULT 0 "
        PRunTransCmd(strSql, 240)

        ' Unlike the TGoods update, this one changes only NULL values, so supplier IDs already set
        ' survive a rerun.
        strSql = "update TPosGrid set JSupClientID =0 where JSupClientID is null "
        PRunTransCmd(strSql, 240)

        ' The history table gets the same column and NULL fill as TPosGrid, using the same guard.
        strSql = "if exists (Select * From sysobjects where name ='TPosGridHist') " + _
                 " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JSupClientID' and id = (Select id From sysobjects " + _
                 "where name ='TPosGridHist')) ALTER TABLE TPosGridHist ADD JSupClientID int DEFAULT 0 "
        PRunTransCmd(strSql, 240)

        strSql = "update TPosGridHist set JSupClientID =0 where JSupClientID is null"
        PRunTransCmd(strSql, 240)

        '自定义单据编号
        '1301 采购级差明细单的单据 新增 40 行 合同代码 
        '1301 采购级差明细单的单据 新增 45 行 供应商代码 
        '1102 采购订单的单据 新增 40 行 合同代码 
        '1102 采购订单的单据 新增 45 行 供应商代码 
        '1101 采购入库单的单据 新增 460 行 供应商代码 
        '1101 采购入库单的单据 新增 470 行 合同代码 
        '1101 采购入库单的单据 新增 480 行 采购订单代码 
        '1101 采购入库单的单据 新增 490 行 入库单代码 
        strSql = "insert into TopBottom values(1301,40,'合同代码','合同代码：',150,37,0,0,'')" + _
                 " insert into TopBottom values(1301,45,'供应商代码','供应商代码：',20,19,0,0,'')" + _
                 " insert into TopBottom values(1102,40,'合同代码','合同代码：',135,31,0,0,'')" + _
                 " insert into TopBottom values(1102,45,'供应商代码','供应商代码：',20,19,0,0,'')" + _
                 " insert into TopBottom values(1102,50,'采购订单代码','采购订单代码：',135,19,0,0,'')" + _
                 " insert into TopBottom values(1101,460,'供应商代码','供应商代码：',20,19,0,0,'')" + _
                 " insert into TopBottom values(1101,470,'合同代码','合同代码：',85,19,0,0,'')" + _
                 " insert into TopBottom values(1101,480,'采购订单代码','采购订单代码：',135,19,0,0,'')" + _
                 " insert into TopBottom values(1101,490,'入库单代码','入库单代码：',135,31,0,0,'')"
        ' This is the last step of the upgrade. It uses the one-argument form, like the other
        ' statements outside the POS tables.
        PRunTransCmd(strSql)
    End Sub
#End Region

End Class
