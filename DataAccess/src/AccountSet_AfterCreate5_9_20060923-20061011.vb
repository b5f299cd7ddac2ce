' Applies three schema and configuration update steps to the accounting database. Each step sends
' its SQL through PRunTransCmd and runs existence checks through PSelectDSWithTrans. The steps add
' columns with guarded ALTER statements, back-fill those columns, insert layout, page-setup and
' rights rows through the class's PIns helpers, and drop and recreate reporting views. The helper
' arguments travel in class-level arrays (iArr1, sArr1 and so on), and each routine reassigns them
' before every call. Order matters: each column is added before any view or insert that refers to
' it.
Imports System.Data.SqlClient
Imports System.Math

Partial Public Class AccountSet

#Region " AfterCreate5.9.20060923 - 更新方法 "
    ''' <summary>
    ''' Adds the transport, escrow and fee columns and seeds two expense classes. It then adds
    ''' layout rows for the new fee fields and rebuilds the two settlement views, whose definitions
    ''' read JEscrowAmt, JTransportID, JCurExpensesAmt and JPropertiesID.
    ''' </summary>
    Private Sub PAfterCreate5_9_20060923()
        Dim strSQL As String
        'TSupClient ADD JPropertiesID int
        strSQL = "if exists (Select * From sysobjects where name ='TSupClient') " & _
            "If Not Exists (SELECT * FROM syscolumns " & _
            "WHERE name = 'JPropertiesID' and id = (Select id From sysobjects  " & _
            "where name ='TSupClient')) " & _
            "ALTER TABLE TSupClient ADD JPropertiesID int default 0"
        ' The outer IF skips the batch when the table is absent. The inner IF skips the ALTER when
        ' the column already exists, so a rerun does not fail on a duplicate column.
        PRunTransCmd(strSQL)
        ' A default on a newly added nullable column applies only to rows inserted later, and
        ' existing rows keep NULL. This update therefore sets every existing row to 0.
        strSQL = "update TSupClient set JPropertiesID =0"
        PRunTransCmd(strSQL)
        'TIncomeExpenses ADD JSeviceChargeID int,新增 运费/手续费类别
        strSQL = "if exists (Select * From sysobjects where name ='TIncomeExpenses') " & _
            "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JSeviceChargeID' and id = (Select id From sysobjects  " & _
            " where name ='TIncomeExpenses')) ALTER TABLE TIncomeExpenses ADD JSeviceChargeID int default 0"
        PRunTransCmd(strSQL)
        strSQL = "update TIncomeExpenses set JSeviceChargeID =0"
        PRunTransCmd(strSQL)
        ' The new code is the longest JClassCode plus a digit. TOP 1 picks one row among equally
        ' long codes. On an empty table ISNULL gives '00', so this row gets '001'. The insert
        ' names no columns, so the six values must follow the table's column order.
        strSQL = "insert TIncomeExpenses SELECT " & _
                    "isnull((select top 1 JClassCode from TIncomeExpenses where len(jclasscode)=(select max(len(jclasscode)) from TIncomeExpenses)),'00')+'1'," & _
                    "'运费',0,0,0,1"
        PRunTransCmd(strSQL)
        ' The subquery is evaluated again after the first insert. From an empty table it finds
        ' '001' as the longest code and builds '0012'.
        strSQL = "insert TIncomeExpenses SELECT " & _
                    "isnull((select top 1 JClassCode from TIncomeExpenses where len(jclasscode)=(select max(len(jclasscode)) from TIncomeExpenses)),'00')+'2'," & _
                    "'手续费',0,0,0,2"
        PRunTransCmd(strSQL)
        'TStockIOBill ADD JTransportID int
        strSQL = "if exists (Select * From sysobjects where name ='TStockIOBill') " & _
        "If Not Exists (SELECT * FROM syscolumns " & _
        "WHERE name = 'JTransportID' and id = (Select id From sysobjects  " & _
        "where name ='TStockIOBill')) " & _
        "ALTER TABLE TStockIOBill ADD JTransportID int default 0"
        PRunTransCmd(strSQL)
        strSQL = "update TStockIOBill set JTransportID =0"
        PRunTransCmd(strSQL)
        'TStockIOBill ADD JEscrowAmt decimal(18,4),托管费用
        strSQL = "if exists (Select * From sysobjects where name ='TStockIOBill') " & _
            "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JEscrowAmt' and id = (Select id From sysobjects  " & _
            " where name ='TStockIOBill')) ALTER TABLE TStockIOBill ADD JEscrowAmt decimal(18,4) default 0"
        PRunTransCmd(strSQL)
        ' VBillSettleStatus computes JBillAmt-JEscrowAmt, and a NULL here would make that bill's
        ' amount NULL.
        strSQL = "update TStockIOBill set JEscrowAmt =0"
        PRunTransCmd(strSQL)
        'TStockIOBill ADD JEscrowReceiveDaten smalldatetime,收到托管费发票时间
        strSQL = "if exists (Select * From sysobjects where name ='TStockIOBill') " & _
        "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JEscrowReceiveDaten' " & _
        "and id = (Select id From sysobjects  " & _
        "where name ='TStockIOBill')) ALTER TABLE TStockIOBill ADD JEscrowReceiveDaten smalldatetime"
        ' This column has no default and no back-fill, so existing bills keep NULL until a receipt
        ' date is set.
        PRunTransCmd(strSQL)
        'TPayCollectBill ADD JExpensesAmt decimal(18,4),手续费
        strSQL = "if exists (Select * From sysobjects where name ='TPayCollectBill') " & _
        "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JExpensesAmt' and id = (Select id From sysobjects  " & _
        " where name ='TPayCollectBill')) ALTER TABLE TPayCollectBill ADD JExpensesAmt decimal(18,4) default 0"
        PRunTransCmd(strSQL)
        strSQL = "update TPayCollectBill set JExpensesAmt =0"
        PRunTransCmd(strSQL)
        'TPayCollectGrid ADD JCurExpensesAmt decimal(18,4),本次手续费
        strSQL = "if exists (Select * From sysobjects where name ='TPayCollectGrid') " & _
        "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JCurExpensesAmt' and id = (Select id From sysobjects  " & _
        "where name ='TPayCollectGrid')) ALTER TABLE TPayCollectGrid ADD JCurExpensesAmt decimal(18,4) default 0"
        PRunTransCmd(strSQL)
        ' The settlement view adds JCurExpensesAmt into its SUM expression, and a NULL would turn
        ' that row's total into NULL.
        strSQL = "update TPayCollectGrid set JCurExpensesAmt =0"
        PRunTransCmd(strSQL)
        'TopBottom,手续费
        iArr1 = New Int32(0) {40}
        ' The string values include their own SQL single quotes, while the numbers are bare.
        sArr1 = New String(0) {"'手续费'"}
        sArr2 = New String(0) {"'手 续 费:'"}
        iArr2 = New Int32(0) {20}
        iArr3 = New Int32(0) {135}
        iArr4 = New Int32(0) {0}
        iArr5 = New Int32(0) {0}
        ' The same one-element arrays are rebuilt before each of the four calls, and only the
        ' leading number changes.
        PInsTopBottomValue(1501, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5)
        iArr1 = New Int32(0) {40}
        sArr1 = New String(0) {"'手续费'"}
        sArr2 = New String(0) {"'手 续 费:'"}
        iArr2 = New Int32(0) {20}
        iArr3 = New Int32(0) {135}
        iArr4 = New Int32(0) {0}
        iArr5 = New Int32(0) {0}
        PInsTopBottomValue(1502, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5)
        iArr1 = New Int32(0) {40}
        sArr1 = New String(0) {"'手续费'"}
        sArr2 = New String(0) {"'手 续 费:'"}
        iArr2 = New Int32(0) {20}
        iArr3 = New Int32(0) {135}
        iArr4 = New Int32(0) {0}
        iArr5 = New Int32(0) {0}
        PInsTopBottomValue(1507, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5)
        iArr1 = New Int32(0) {40}
        sArr1 = New String(0) {"'手续费'"}
        sArr2 = New String(0) {"'手 续 费:'"}
        iArr2 = New Int32(0) {20}
        iArr3 = New Int32(0) {135}
        iArr4 = New Int32(0) {0}
        iArr5 = New Int32(0) {0}
        PInsTopBottomValue(1508, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5)
        'TBodyCol
        '--应收摊销单据 1501,1502,1507,1508
        iArr1 = New Int32(3) {1501, 1502, 1507, 1508}
        ' Every array passed in this call has four elements, matching the four numbers in iArr1.
        iArr2 = New Int32(3) {60, 60, 60, 60}
        ' The field name is the JCurExpensesAmt column added to TPayCollectGrid above.
        sArr3 = New String(3) {"'JCurExpensesAmt'", "'JCurExpensesAmt'", "'JCurExpensesAmt'", "'JCurExpensesAmt'"}
        sArr4 = New String(3) {"'本次手续费'", "'本次手续费'", "'本次手续费'", "'本次手续费'"}
        sArr5 = New String(3) {"'本次手续费'", "'本次手续费'", "'本次手续费'", "'本次手续费'"}
        iArr6 = New Int32(3) {30, 30, 30, 30}
        iArr7 = New Int32(3) {1, 1, 1, 1}
        iArr8 = New Int32(3) {1, 1, 1, 1}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)
        'TAreaGrid
        '--核销返利单 61703 应收,61704 应付
        iArr1 = New Int32(1) {61703, 61704}
        ' This call reuses the column helper with two-element arrays, and sArr5 passes the quoted
        ' empty literal '' for both rows.
        iArr2 = New Int32(1) {6, 6}
        sArr3 = New String(1) {"'JMemo'", "'JMemo'"}
        sArr4 = New String(1) {"'备注'", "'备注'"}
        sArr5 = New String(1) {"''", "''"}
        iArr6 = New Int32(1) {30, 30}
        iArr7 = New Int32(1) {1, 1}
        iArr8 = New Int32(1) {1, 1}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)
        'VBillSettleStatus
        If PSelectDSWithTrans("sysobjects", " where name = 'VBillSettleStatus'").Tables(0).Rows.Count > 0 Then
            strSQL = " Drop View VBillSettleStatus"
            PRunTransCmd(strSQL)
        End If
        'VBillSettleStatus
        strSQL = _
            "CREATE VIEW VBillSettleStatus " & _
            "as select TStockIOBill.JBillDate,TStockIOBill.JBillType,TStockIOBill.JDeptID, " & _
            "TStockIOBill.JSupClientID,TSupClient.JFunctionID," & _
            "JPurchSaleAmt=TStockIOBill.JBillAmt, " & _
            "JClredAmt=isnull(TPayCollectGrid.JClredAmt,0), " & _
            "JBalanceAmt=TStockIOBill.JBillAmt-isnull(TPayCollectGrid.JClredAmt,0) " & _
            "from " & _
            "     (select JID,JBillDate,JBillType,JDeptID,JSupClientID,JBillAmt=JBillAmt-JEscrowAmt " & _
            "    from TStockIOBill " & _
            "    where JBillType in (1101,1199,1201,1299,1109,1209) and JUseID>=0 " & _
            "    and year(JBillDate)*100+month(JBillDate) " & _
            "    <=(select JPara from TSystemPara where JID=41006)*100 " & _
            "    +(select JPara from TSystemPara where JID=41007) " & _
            "  union all  " & _
            "    select JID,JBillDate,JBillType,JDeptID,JSupClientID=JTransportID,JBillAmt=JEscrowAmt " & _
            "    from TStockIOBill " & _
            "    where JBillType in (1101,1199,1201,1299,1109,1209) and JUseID>=0 and JTransportID>0 " & _
            "    and year(JBillDate)*100+month(JBillDate) " & _
            "    <=(select JPara from TSystemPara where JID=41006)*100 " & _
            "    +(select JPara from TSystemPara where JID=41007)) as TStockIOBill left outer join " & _
            "     (select TPayCollectGrid.JUseID,TPayCollectBill.JSupClientID, " & _
            "    JClredAmt=sum(TPayCollectGrid.JCurClrAmt+TPayCollectGrid.JCurDiscAmt+TPayCollectGrid.JCurExpensesAmt) " & _
            "     from TPayCollectGrid " & _
            "     left outer join TPayCollectBill on TPayCollectBill.JID=TPayCollectGrid.JBillID " & _
            "    where TPayCollectGrid.JUseID>0 " & _
            "    group by TPayCollectGrid.JUseID,TPayCollectBill.JSupClientID) as TPayCollectGrid " & _
            " on TPayCollectGrid.JUseID=TStockIOBill.JID and TPayCollectGrid.JSupClientID=TStockIOBill.JSupClientID " & _
            "left outer join TSupClient on TStockIOBill.JSupClientID=TSupClient.JID " & _
            "union all " & _
            "select JBillDate=cast(JYear as varchar(4))+'-'+cast(JMonth as varchar(2))+'-01', " & _
            "JBillType=case JFunctionID when 30700 then 1201 when 30800 then 1101 end, " & _
            "JDeptID,JSupClientID,JFunctionID,JPurchSaleAmt=0.0,JClredAmt=0.0,JBalanceAmt=JOpenAmt " & _
            "from VPayCollectGather " & _
            "where JYear*100+JMonth=(select min(JYear*100+JMonth) from VPayCollectGather) "
        ' Bills of the six listed types that have JUseID>=0 and a year*100+month at or before
        ' parameters 41006*100+41007 appear twice when JTransportID>0. One row carries
        ' JBillAmt-JEscrowAmt under the bill's client, and the other carries JEscrowAmt under
        ' JTransportID. Cleared amounts are summed per JUseID and client, so payments to the
        ' transport party match only the escrow row. Opening balances from the earliest gather
        ' period are appended. Function 30700 maps to 1201, 30800 maps to 1101, and other
        ' functions give a NULL type.
        PRunTransCmd(strSQL)
        'VPayCollectGather
        If PSelectDSWithTrans("sysobjects", " where name = 'VPayCollectGather'").Tables(0).Rows.Count > 0 Then
            strSQL = " Drop View VPayCollectGather"
            PRunTransCmd(strSQL)
        End If
        'VPayCollectGather
        strSQL = _
            "CREATE View VPayCollectGather as " & _
            "select TPayCollectGather.JYear,TPayCollectGather.JMonth,TPayCollectGather.JDeptID, " & _
            "JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName,TPayCollectGather.JSecondDeptID, " & _
            "JSecondDeptCode=isnull(TSecondDepartment.JClassCode,''),JSecondDeptName=isnull(TSecondDepartment.JClassName,''), " & _
            "TPayCollectGather.JSupClientID,JFunctionID=isnull(TSupClient.JFunctionID,0), " & _
            "JSupClientCode=isnull(TSupClient.JSupClientCode,''),JSupClientName=isnull(TSupClient.JSupClientName,''), " & _
            "JPropertiesID=isnull(TSupClient.JPropertiesID,0),TPayCollectGather.JOpenAmt,TPayCollectGather.JCurrentInAmt, " & _
            "TPayCollectGather.JCurrentOutAmt,TPayCollectGather.JEndAmt " & _
            "from " & _
            "     (select JYear,JMonth,JDeptID,JSupClientID,JOpenAmt,JCurrentInAmt, " & _
            "    JCurrentOutAmt,JEndAmt,JSecondDeptID=JDeptAsSupClientID from VCurPayCollectAcc " & _
            "  union all " & _
            "    select JYear,JMonth,JDeptID,JSupClientID,JOpenAmt,JCurrentInAmt, " & _
            "    JCurrentOutAmt,JEndAmt,JSecondDeptID=JDeptAsSupClientID from TPayCollectAccHist) as TPayCollectGather " & _
            "    left outer join TSupClient on TPayCollectGather.JSupClientID=TSupClient.JID " & _
            "    left outer join TDepartment on TPayCollectGather.JDeptID=TDepartment.JID " & _
            "    left outer join TDepartment as TSecondDepartment " & _
            "     on TPayCollectGather.JSecondDeptID=TSecondDepartment.JID "
        ' UNION ALL stacks current rows from VCurPayCollectAcc with history rows from
        ' TPayCollectAccHist and renames JDeptAsSupClientID to JSecondDeptID. TDepartment is
        ' joined twice, once under the alias TSecondDepartment. The left joins keep rows with no
        ' matching client or department, and ISNULL supplies '' or 0 for them.
        PRunTransCmd(strSQL)
    End Sub
#End Region
#Region " AfterCreate5.9.20060929 - 更新方法 "
    ''' <summary>
    ''' Switches function 61222 from contract quantities to reserved quantities and registers
    ''' function 61313. The registration adds its columns, page setup and rights rows, plus the
    ''' VGoodsKeepList view whose field names those columns use.
    ''' </summary>
    Private Sub PAfterCreate5_9_20060929()
        Dim strSQL As String
        'Update TGridCol JFieldName
        strSQL = "update TBodyCol set JFieldName='JKeepQty',JSystemName='预留量' " & _
            "where JFunctionID=61222 and JFieldName='JTodayContractQty' "
        ' This update rewrites the existing row in place, so only its field name and caption
        ' change and its other settings stay.
        PRunTransCmd(strSQL)
        strSQL = "delete TBodyCol where JFunctionID=61222 and JFieldName='JAfterContractQty'"
        PRunTransCmd(strSQL)
        strSQL = "update TBodyCol set JSystemName='截至本日合同量' " & _
                      "where JFunctionID=61222 and JFieldName='JContractUseQty'"
        PRunTransCmd(strSQL)
        ' The eight field names match columns exposed by VGoodsKeepList. All eight rows target
        ' 61313, with increasing values in iArr2.
        iArr1 = New Int32(7) {61313, 61313, 61313, 61313, 61313, 61313, 61313, 61313}
        iArr2 = New Int32(7) {10, 20, 30, 40, 50, 60, 70, 80}
        sArr3 = New String(7) {"'JSupClientCode'", "'JSupClientName'", "'JGoodsCode'", _
         "'JGoodsName'", "'JModel'", "'JUnit'", "'JKeepQty'", "'JKeepStatus'"}
        sArr4 = New String(7) {"'客户编码'", "'客户名称'", "'货品编码'", _
         "'货品名称'", "'规格'", "'单位'", "'预留数量'", "'预留状态'"}
        sArr5 = New String(7) {"''", "''", "''", "''", "''", "''", "''", "''"}
        iArr6 = New Int32(7) {25, 35, 25, 50, 20, 15, 20, 20}
        iArr7 = New Int32(7) {1, 1, 1, 1, 1, 1, 1, 1}
        iArr8 = New Int32(7) {1, 1, 1, 1, 1, 1, 1, 1}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)
        '分页打印
        iArr1 = New Int32(0) {61313}
        sArr2 = New String(0) {"'A4'"}
        iArr2 = New Int32(0) {0}
        iArr3 = New Int32(0) {150}
        iArr4 = New Int32(0) {150}
        iArr5 = New Int32(0) {200}
        iArr6 = New Int32(0) {200}
        ' The call creates one page-setup row for 61313, and the paper name is passed as the
        ' quoted literal 'A4'.
        PInsTPageSetupValue(iArr1, sArr2, iArr2, iArr3, iArr4, iArr5, iArr6)
        '61313 货品预留报表
        iArr1 = New Int32(2) {1, 1, 1}
        iArr2 = New Int32(2) {61313, 61313, 61313}
        iArr3 = New Int32(2) {35050, 35051, 35060}
        ' Positions line up across the arrays, so 1 and 61313 pair with 35050, 35051 and 35060,
        ' giving three rows.
        PInsUserFuncValue(iArr1, iArr2, iArr3)
        iArr1 = New Int32(5) {1, 1, 1, 2, 2, 2}
        iArr2 = New Int32(5) {61313, 61313, 61313, 61313, 61313, 61313}
        iArr3 = New Int32(5) {35050, 35051, 35060, 35050, 35051, 35060}
        ' The group call repeats the same three values for both 1 and 2, giving six rows.
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)
        'VGoodsKeepList
        If PSelectDSWithTrans("sysobjects", " where name = 'VGoodsKeepList'").Tables(0).Rows.Count > 0 Then
            strSQL = " Drop View VGoodsKeepList"
            PRunTransCmd(strSQL)
        End If
        strSQL = _
            "create view VGoodsKeepList " & _
            "as select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,JBillCode,TOrderBill.JDeptID, " & _
            "TOrderBill.JSupClientID,TSupClient.JSupClientCode,TSupClient.JSupClientName,TGoods.JClassID, " & _
            "TOrderGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,JKeepQty=TOrderGrid.JGridQty, " & _
            "TOrderBill.JKeepID,JKeepStatus=case TOrderBill.JKeepID when 1 then '预留' else '' end " & _
            "from TOrderBill " & _
            vbTab & " left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID " & _
            "left outer join TSupClient on TSupClient.JID=TOrderBill.JSupClientID " & _
            "left outer join TGoods on TGoods.JID=TOrderGrid.JGoodsID " & _
            "where TOrderBill.JUseID>=0 and TOrderBill.JBillType=1310 "
        ' The view selects order bills of type 1310 whose JUseID is not negative. The left join to
        ' TOrderGrid means a bill with no lines still yields one row, with NULL goods fields.
        ' JKeepStatus shows the reserve label only when JKeepID is 1, and the vbTab in the text is
        ' plain whitespace to SQL.
        PRunTransCmd(strSQL)
    End Sub
#End Region
#Region " AfterCreate5.9.20061011 - 更新方法 "
    ''' <summary>
    ''' Adds a JFieldName column to TopBottom. It then appends one print-time row after the last
    ''' existing row of each function.
    ''' </summary>
    Private Sub PAfterCreate5_9_20061011()
        Dim strSQL As String = "if exists (Select * From sysobjects where name ='TopBottom') " & _
                     "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JFieldName' and id = (Select id From sysobjects  " & _
                     " where name ='TopBottom')) ALTER TABLE TopBottom ADD JFieldName varchar(60) default ''"
        PRunTransCmd(strSQL)
        ' The ALTER's default fills only rows inserted later, so this update makes existing rows
        ' '' instead of NULL.
        strSQL = "Update TopBottom set JFieldName=''"
        PRunTransCmd(strSQL)
        ' The correlated subquery keeps each function's row with the largest JNameNumber. When two
        ' rows tie for that maximum, both are returned and each produces an insert.
        Dim dsPage As DataSet = PSelectDSWithTrans("TopBottom", "JFunctionID,JNameNumber", " where jnamenumber=(select max(jnamenumber) from topbottom as a where jfunctionid=topbottom.jfunctionid)")
        For Each drPage As DataRow In dsPage.Tables(0).Rows
            ' strSQL still holds the update text, so the batch runs that update again before the
            ' inserts. Because + binds tighter than &, a maximum JNameNumber of 40 yields 50. The
            ' values are positional, and 'JPrintTime' comes last because the ALTER above appended
            ' JFieldName as the last column.
            strSQL = strSQL & "insert into topbottom values (" & drPage("JFunctionID") & "," & drPage("JNameNumber") + 10 & ",'打印时间','打印时间：',20,135,0,0,'JPrintTime') "
        Next
        ' With no TopBottom rows, the loop appends nothing and only the update is run.
        PRunTransCmd(strSQL)
    End Sub
#End Region
End Class
