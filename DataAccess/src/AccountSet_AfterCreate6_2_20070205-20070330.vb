' Upgrades an existing database for several numbered release steps, each a private Sub of
' AccountSet that sends SQL text through PRunTransCmd and reads catalog rows through
' PSelectDSWithTrans. The steps share one pattern: add columns, backfill them in a separate batch,
' seed rows in lookup tables and in TBodyCol, then drop and recreate views after checking
' sysobjects. Permission rows are seeded by loading the shared class fields iArr1, iArr2 and iArr3
' with equal-length arrays and passing all three to PInsUserFuncValue or PInsUserGroupFuncValue.
' Within a step the order matters: the income and expense view built in the first step reads the
' commission columns that the same step adds to TPosBill and TPosBillHist beforehand.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

Partial Public Class AccountSet

#Region "28期"


    ''' <summary>
    ''' 发布28期的AfterCreate函数
    ''' </summary>
    Private Sub PAfterCreate6_2_20070205()
        Dim strSql As String
        ' The six ALTERs run as one batch. SQL Server adds a nullable column with a default
        ' without filling rows that already exist, so those rows keep NULL until the updates that
        ' follow.
        strSql = "alter table TPosBill add JTeamCode varchar(60) default '' " & _
        "alter table TPosBill add JCommissionRate decimal(18,4) default 0 " & _
        "alter table TPosBill add JSupClientID int default 0 " & _
        "alter table TPosBillHist add JTeamCode varchar(60) default '' " & _
        "alter table TPosBillHist add JCommissionRate decimal(18,4) default 0 " & _
        "alter table TPosBillHist add JSupClientID int default 0"
        PRunTransCmd(strSql)
        ' This runs as its own batch because SQL Server compiles a whole batch before running it,
        ' and an update naming a column that does not exist yet fails to compile. Every current
        ' and history POS bill ends up with an empty team code, a zero rate and a zero client ID.
        ' The full-table updates here and later pass 240 as the second argument.
        strSql = "update TPosBill set JTeamCode='' " & _
        "update TPosBill set JCommissionRate=0 " & _
        "update TPosBill set JSupClientID=0 " & _
        "update TPosBillHist set JTeamCode='' " & _
        "update TPosBillHist set JCommissionRate=0 " & _
        "update TPosBillHist set JSupClientID=0"
        PRunTransCmd(strSql, 240)

        ' Builds the new class code by taking one code of the greatest length and appending '2'.
        ' For example, a longest code '0103' gives '01032', and an empty table falls back through
        ' isnull to '00' + '2' = '002'. When several codes share that length, top 1 without an
        ' order by may pick any of them.
        strSql = "insert TIncomeExpenses " & _
        "SELECT isnull((select top 1 JClassCode from TIncomeExpenses where len(jclasscode)=(select max(len(jclasscode)) from TIncomeExpenses)),'00')+'2','团购回扣',0,0,0,3,24"
        PRunTransCmd(strSql)
        ' Same derivation for settlement classes, appending '1', so a longest code '03' gives
        ' '031'. There is no isnull fallback here, so the new code comes only from an existing
        ' row.
        strSql = "insert TPosSettlement " & _
        "SELECT (select top 1 JClassCode from TPosSettlement where len(jclasscode)=(select max(len(jclasscode)) from TPosSettlement))+'1','挂账',0,2"
        PRunTransCmd(strSql)
        ' Adds three display columns for function 61911, placed by JNameNumber at positions 22, 30
        ' and 35 among the existing columns. Each has width 25, with printing and display switched
        ' on.
        strSql = "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
        "values (61911,22,'JTeamCode','团购号','',25,1,1,0) " & _
        "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
        "values (61911,30,'JActualAmt','实收金额','',25,1,1,0) " & _
        "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
        "values (61911,35,'JCommissionAmt','回扣金额','',25,1,1,0) "
        PRunTransCmd(strSql)
        ' Relabels the existing JBillAmt column as 单据金额, so it sits beside the newly added 实收金额
        ' and 回扣金额 columns.
        strSql = "update TBodycol set JSystemName='单据金额' where JFunctionID=61911 and JFieldName='JBillAmt'"
        PRunTransCmd(strSql)
        ' Same three columns for function 61910, this time at positions 12, 20 and 25.
        strSql = "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
        "values (61910,12,'JTeamCode','团购号','',25,1,1,0) " & _
        "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
        "values (61910,20,'JActualAmt','实收金额','',25,1,1,0) " & _
        "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
        "values (61910,25,'JCommissionAmt','回扣金额','',25,1,1,0) "
        PRunTransCmd(strSql)
        strSql = "update TBodycol set JSystemName='单据金额' where JFunctionID=61910 and JFieldName='JBillAmt'"
        PRunTransCmd(strSql)

        ' JCRCID is added to both the current and history grid tables in one batch, and filled per
        ' row by the two updates below.
        strSql = "alter table TPosGrid add JCRCID int default 0 " & _
        "alter table TPosGridHist add JCRCID int default 0"
        PRunTransCmd(strSql)
        ' For each grid row, the correlated subquery finds the row's bill through its JBillID and
        ' computes cast((bill amount + row quantity) * 17 as int). That value is combined by
        ' bitwise XOR (^ in T-SQL) with the goods ID and a fixed constant. For example, amount
        ' 10.5 and quantity 2 give 12.5 * 17 = 212.5, which the cast truncates to 212, and the
        ' result is then 212 ^ JGoodsID ^ constant.
        strSql = "update TPosGrid set JCRCID=(select cast((JBillAmt+JGridQty)*17 as int)^JGoodsID^897122887 from TPosBill left outer join TPosGrid as a on a.JBillID=TPosBill.JID where a.JID=TPosGrid.JID)"
        PRunTransCmd(strSql)
        ' History version of the same value. It joins the history grid to TPosBillHist through
        ' TPosBillHist.JBillID, and passes 240 like the other history-wide updates.
        strSql = "update TPosGridHist set JCRCID=(select cast((JBillAmt+JGridQty)*17 as int)^JGoodsID^897122887 from TPosBillHist left outer join TPosGridHist as a on a.JBillID=TPosBillHist.JBillID where a.JID=TPosGridHist.JID)"
        PRunTransCmd(strSql, 240)

        ' CREATE VIEW fails when the view already exists, so any earlier definition is dropped
        ' first. This lets the step rebuild the view on every run.
        If PSelectDSWithTrans("sysobjects", " where name = 'vincomeexpenseslist'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop View vincomeexpenseslist"
            PRunTransCmd(strSql)
        End If

        ' The view unions six sources into one list of income and expense lines: income and
        ' expense bill grids, TInOneAccBill rows with JOperType 4, stock IO bills of type 1201 and
        ' pay/collect bills of type 1502 with a nonzero expense amount, and current and history
        ' POS bills with a nonzero commission rate. The non-grid branches take their class from
        ' the first TIncomeExpenses row whose JSeviceChargeID is 1, 2 or 3, falling back to 0. The
        ' outer joins turn missing names into empty strings. JSummary is '[' + bill type name (or
        ' 零售单据 when TBillInfo has no match) + ']', then '[' + handler name + ']' when a handler
        ' exists, then the memo.
        strSql = "Create View VIncomeExpensesList " & _
        " as select TIncomeExpensesList.JID,TIncomeExpensesList.JBillType,TIncomeExpensesList.JBillDate, " & _
        "TIncomeExpensesList.JBillCode,JItemType=isnull(TIncomeExpenses.JItemType,0), " & _
        "JItemName=case isnull(TIncomeExpenses.JItemType,0) when 10 then '投资收益' when 11 then '其他业务收入' " & _
        "when 12 then '营业外收入' when 20 then '主营业务税金及附加' " & _
        "when 21 then '经营费用' when 22 then '管理费用' " & _
        "when 23 then '财务费用' when 24 then '其他业务支出' " & _
        "when 25 then '营业外支出' else '' end, " & _
        "JInExID=TIncomeExpensesList.JClassID, JInExCode=isnull(TIncomeExpenses.JClassCode,''),JInExName=isnull(TIncomeExpenses.JClassName,''), " & _
        "TIncomeExpensesList.JGridAmt,TIncomeExpensesList.JHandleID,JHandleCode=isnull(TEmployee.JEmpCode,''), " & _
        "JHandleName =isnull(TEmployee.JEmpName,''),TIncomeExpensesList.JDeptID, " & _
        "JDeptCode =isnull(TDepartment.JClassCode,''),JDeptName =isnull(TDepartment.JClassName,''), " & _
        "TIncomeExpensesList.JUseID,TIncomeExpensesList.JSheetNumber,TIncomeExpensesList.JSettlementID, " & _
        "JSettlementCode=isnull(TSettlement.JClassCode,''),JSettlementName=isnull(TSettlement.JClassName,''), " & _
        "JUserID=TIncomeExpensesList.JUserID,JUserCode=isnull(TUser.JUserCode,''), " & _
        "JUserName=isnull(TUser.JUserName,''),TIncomeExpensesList.JChkrID, " & _
        "JChkrCode =isnull(TUserChkrID.JUserCode,''),JChkrName =isnull(TUserChkrID.JUserName,''), " & _
        "JMemo= TIncomeExpensesList.JMemo, JSummary='['+isnull(TBillInfo.JName,'零售单据')+']'+isnull('['+TEmployee.JEmpName+']','') +TIncomeExpensesList.JMemo From  " & vbTab & _
        "(select TIncomeExpensesBill.JID,TIncomeExpensesBill.JBillType,TIncomeExpensesBill.JBillDate, " & vbTab & _
        "TIncomeExpensesBill.JBillCode,TIncomeExpensesGrid.JClassID,TIncomeExpensesGrid.JGridAmt, " & vbTab & _
        "TIncomeExpensesBill.JHandleID,TIncomeExpensesBill.JDeptID,TIncomeExpensesBill.JUseID, " & vbTab & _
        "TIncomeExpensesBill.JSheetNumber,TIncomeExpensesBill.JSettlementID,         JUserID=TIncomeExpensesBill.JInputrID,TIncomeExpensesBill.JChkrID,TIncomeExpensesGrid.JMemo " & vbTab & _
        "from TIncomeExpensesBill  " & vbTab & _
        "LEFT OUTER JOIN TIncomeExpensesGrid on TIncomeExpensesGrid.JBillID = TIncomeExpensesBill.JID         where TIncomeExpensesBill.JUseID>=0     union all " & vbTab & _
        "select TInOneAccBill.JID,TInOneAccBill.JBillType,TInOneAccBill.JBillDate,         TInOneAccBill.JBillCode,JClassID=TInOneAccGrid.JExpensesID,TInOneAccGrid.JGridAmt,         " & _
        "TInOneAccBill.JHandleID,TInOneAccBill.JDeptID,TInOneAccBill.JUseID,JSheetNumber= '',         " & _
        "JSettlementID=0,JUserID=TInOneAccBill.JInputrID,TInOneAccBill.JChkrID,TInoneAccBill.JMemo " & vbTab & _
        "from TInOneAccBill " & vbTab & _
        "LEFT OUTER JOIN TInOneAccGrid on TInOneAccGrid.JBillID = TInOneAccBill.JID " & vbTab & _
        "where TInOneAccBill.JUseID>=0 and TInOneAccBill.JOperType=4     union all         " & _
        "select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode,         " & _
        "JClassID=isnull((select top 1 JID from TIncomeExpenses where JSeviceChargeID=1),0),         " & _
        "JGridAmt=TStockIOBill.JExpensesAmt,TStockIOBill.JHandleID,         " & _
        "TStockIOBill.JDeptID,TStockIOBill.JUseID,JSheetNumber='',JSettlementID=0,         " & _
        "JUserID=TStockIOBill.JInputrID,TStockIOBill.JChkrID,TStockIOBill.JMemo " & vbTab & _
        "from TStockIOBill          where JBillType=1201 and JUseID>=0 and TStockIOBill.JExpensesAmt<>0     union all         " & _
        "select TPayCollectBill.JID,TPayCollectBill.JBillType,TPayCollectBill.JBillDate,TPayCollectBill.JBillCode,         " & _
        "JClassID=isnull((select top 1 JID from TIncomeExpenses where JSeviceChargeID=2),0),         " & _
        "JGridAmt=TPayCollectBill.JExpensesAmt,TPayCollectBill.JHandleID,TPayCollectBill.JDeptID,         " & _
        "TPayCollectBill.JUseID,TPayCollectBill.JSheetNumber,TPayCollectBill.JSettlementID,         " & _
        "JUserID=TPayCollectBill.JInputrID,TPayCollectBill.JChkrID,TPayCollectBill.JMemo " & vbTab & _
        "from TPayCollectBill          where TPayCollectBill.JBillType=1502 and JUseID>=0 and TPayCollectBill.JExpensesAmt<>0     union all         " & _
        "select JID=0,JBillType=1207,TPosBill.JBillDate,JBillCode=cast(TPosBill.JSequenceID as varchar(20)),         " & _
        "JClassID=isnull((select top 1 JID from TIncomeExpenses where JSeviceChargeID=3),0),         " & _
        "JGridAmt=round(TPosBill.JBillAmt*TPosBill.JCommissionRate,2),         " & _
        "TPosBill.JHandleID,TStock.JDeptID,JUseID=0,JSheetNumber='',JSettlementID=0,         " & _
        "JUserID=TPosBill.JInputrID,JChkrID=0,TPosBill.JMemo " & vbTab & _
        "from TPosBill          left outer join TStock on TStock.JID=TPosBill.JStockID         where TPosBill.JCommissionRate<>0     union all         " & _
        "select JID=0,JBillType=1207,TPosBillHist.JBillDate,JBillCode=cast(TPosBillHist.JSequenceID as varchar(20)),         " & _
        "JClassID=isnull((select top 1 JID from TIncomeExpenses where JSeviceChargeID=3),0),         " & _
        "JGridAmt=round(TPosBillHist.JBillAmt*TPosBillHist.JCommissionRate,2),         " & _
        "TPosBillHist.JHandleID,TStock.JDeptID,JUseID=0,JSheetNumber='',         " & _
        "JSettlementID=0,JUserID=TPosBillHist.JInputrID,JChkrID=0,TPosBillHist.JMemo " & vbTab & _
        "from TPosBillHist          left outer join TStock on TStock.JID=TPosBillHist.JStockID         where TPosBillHist.JCommissionRate<>0) as TIncomeExpensesList " & _
        "LEFT OUTER JOIN TEmployee on TIncomeExpensesList.JHandleID = TEmployee.JID " & _
        "LEFT OUTER JOIN TDepartment on TIncomeExpensesList.JDeptID = TDepartment.JID " & _
        "LEFT OUTER JOIN TSettlement on TIncomeExpensesList.JSettlementID = TSettlement.JID  " & _
        "LEFT OUTER JOIN TUser on TIncomeExpensesList.JUserID = TUser.JID " & _
        "LEFT OUTER JOIN TUser as TUserChkrID on TIncomeExpensesList.JChkrID = TUserChkrID.JID " & _
        "LEFT OUTER JOIN TIncomeExpenses on TIncomeExpensesList.JClassID = TIncomeExpenses.JID " & _
        "LEFT OUTER JOIN TBillInfo on TIncomeExpensesList.JBillType = TBillInfo.JID"
        ' The POS branches emit JID 0 and bill type 1207, with JGridAmt = round(bill amount *
        ' rate, 2). For example, 199.99 * 0.05 = 9.9995 rounds to 10.00. This is why the view is
        ' created only after the commission columns exist.
        PRunTransCmd(strSql)
    End Sub

#End Region

#Region "29期"


    ''' <summary>
    ''' 发布29期的AfterCreate函数
    ''' </summary>
    Private Sub PAfterCreate6_2_20070212()
        Dim strSql As String
        Dim ldsTDepartment As DataSet
        Dim lrowTDepartment As DataRow
        ' The nested IFs turn the ALTER into a no-op when TGoods is missing or already has JWeigh,
        ' so rerunning this step does not raise an error here.
        strSql = "if exists (Select * From sysobjects where name ='TGoods')  " & _
       "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JWeigh' and id = " & _
       "(Select id From sysobjects   " & _
       "where name ='TGoods')) ALTER TABLE TGoods ADD JWeigh int default 0 "
        PRunTransCmd(strSql)
        ' The backfill is unconditional, so every rerun resets all goods to 0, including rows
        ' changed since an earlier run.
        strSql = "update TGoods set JWeigh =0 "
        PRunTransCmd(strSql)

        strSql = "if exists (Select * From sysobjects where name ='TGoods')  " & _
              "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JChangePrice' and id = " & _
              "(Select id From sysobjects   " & _
              "where name ='TGoods')) ALTER TABLE TGoods ADD JChangePrice int default 0 "
        PRunTransCmd(strSql)
        ' Existing goods get 1 here, while goods inserted later without a value get the column
        ' default of 0.
        strSql = "update TGoods set JChangePrice =1 "
        PRunTransCmd(strSql)

        ' Loads the JID of each department whose JDeptType is 1, 20 or 30, then inserts one
        ' TAccForBillTrans row per department for function 110101 with JAccID 0. Each insert is a
        ' separate PRunTransCmd call, and no departments means no rows.
        ldsTDepartment = PSelectDSWithTrans("TDepartment", "JID", " where JDeptType in (1,20,30)")
        For Each lrowTDepartment In ldsTDepartment.Tables(0).Rows
            strSql = "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) " & _
             "values(" & CStr(lrowTDepartment("JID")) & ",110101,'未付进货费用科目',0) "
            PRunTransCmd(strSql)
        Next lrowTDepartment
    End Sub
#End Region

#Region "30期"


    ''' <summary>
    ''' 发布30期的AfterCreate函数
    ''' </summary>
    Private Sub PAfterCreate6_2_20070227()
        ' The table is created only when sysobjects has no TCustomDeskstop entry. JID is an
        ' identity primary key starting at 1, and every other column defaults to 0.
        If PSelectDSWithTrans("sysobjects", " where name = 'TCustomDeskstop'").Tables(0).Rows.Count = 0 Then
            Dim strSql As String
            strSql = "CREATE TABLE TCustomDeskstop( " & _
                    "JID int IDENTITY(1,1),    " & _
                   "JUserID int DEFAULT 0 ,  " & _
                    "JCustomType int DEFAULT 0 ,  " & _
                    "JFunctionID int DEFAULT 0 ,  " & _
                    "JOrderID  int DEFAULT 0 ,  " & _
                    "PRIMARY KEY(JID))"
            PRunTransCmd(strSql)
        End If

        ' Runs after the existence check, so it executes whether the table was just created or
        ' already present.
        PAddRowInCustomDeskstop()
        '解决权限BUG
        iArr1 = New Integer(0) {1}
        ' New Integer(0) gives upper bound 0, so each of the three arrays holds one element, and
        ' position 0 lines up as (1, 30052, 35010).
        iArr2 = New Integer(0) {30052}
        iArr3 = New Integer(0) {35010}
        PInsUserFuncValue(iArr1, iArr2, iArr3)
        ' New Integer(1) gives two elements per array. The group call receives (1, 30052, 35010)
        ' and (2, 30052, 35010), which differ only in the first value.
        iArr1 = New Integer(1) {1, 2}
        iArr2 = New Integer(1) {30052, 30052}
        iArr3 = New Integer(1) {35010, 35010}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)
    End Sub

#End Region

#Region "31期"
    ''' <summary>
    ''' 发布31期的AfterCreate函数
    ''' </summary>
    Private Sub PAfterCreate6_2_20070306()
        Dim strSql As String
        '区分权限BUG
        iArr1 = New Integer(3) {1, 1, 1, 1}
        ' Four aligned entries: the first three pair 61804 with 35050, 35051 and 35060, and the
        ' fourth pairs 20040 with 35010. The first array is 1 throughout.
        iArr2 = New Integer(3) {61804, 61804, 61804, 20040}
        iArr3 = New Integer(3) {35050, 35051, 35060, 35010}
        PInsUserFuncValue(iArr1, iArr2, iArr3)
        iArr1 = New Integer(7) {1, 1, 1, 2, 2, 2, 1, 2}
        ' Eight entries, matching upper bound 7. The three 61804 entries and the 20040 entry each
        ' appear once with first value 1 and once with 2.
        iArr2 = New Integer(7) {61804, 61804, 61804, 61804, 61804, 61804, 20040, 20040}
        iArr3 = New Integer(7) {35050, 35051, 35060, 35050, 35051, 35060, 35010, 35010}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        ' Defines eighteen columns for report 61804 at positions 10 to 180 in steps of 10, which
        ' leaves numbers free for later columns in between. Widths run from 15 to 40, and every
        ' column prints and displays.
        strSql = "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
          "values (61804,10,'JGoodsCode','货品编码','',25,1,1,0) " & _
          "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
          "values (61804,20,'JGoodsName','货品名称','',40,1,1,0) " & _
          "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
          "values (61804,30,'JModel','规格','',30,1,1,0) " & _
          "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
          "values (61804,40,'JUnit','单位','',15,1,1,0) " & _
          "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
          "values (61804,50,'JOpenQty','期初数量','',20,1,1,0) " & _
          "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
          "values (61804,60,'JOpenPrice','期初单价','',20,1,1,0) " & _
          "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
          "values (61804,70,'JOpenAmt','期初金额','',25,1,1,0) " & _
          "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
          "values (61804,80,'JCurInQty','收入类型','',20,1,1,0) " & _
          "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
          "values (61804,90,'JCurrentInQty','收入小计','',20,1,1,0) " & _
          "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
          "values (61804,100,'JCurrentInPrice','收入单价','',20,1,1,0) " & _
          "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
          "values (61804,110,'JCurrentInAmt','收入金额','',25,1,1,0) " & _
          "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
          "values (61804,120,'JCurOutQty','发出类型','',20,1,1,0) " & _
          "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
          "values (61804,130,'JCurrentOutQty','发出小计','',20,1,1,0) " & _
          "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
          "values (61804,140,'JCurrentOutPrice','发出单价','',20,1,1,0) " & _
          "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
          "values (61804,150,'JCurrentOutAmt','发出金额','',25,1,1,0) " & _
          "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
          "values (61804,160,'JStockQty','结存数量','',20,1,1,0) " & _
          "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
          "values (61804,170,'JStockPrice','结存单价','',20,1,1,0) " & _
          "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) " & _
          "values (61804,180,'JStockAmt','结存金额','',25,1,1,0) "
        PRunTransCmd(strSql)

        ' Page setup for the same report 61804: paper A4, JLandscape 0, margins 150 left and right
        ' and 200 top and bottom.
        strSql = "insert TPageSetup(JReportID,JPaperName,JLandscape,JMarginLeft,JMarginRight,JMarginTop,JMarginBottom) " & _
                 "values(61804,'A4',0,150,150,200,200) "
        PRunTransCmd(strSql)

        ' Dropped when present, so the CREATE VIEW below always succeeds.
        If PSelectDSWithTrans("sysobjects", " where name = 'VGridOfBarCode'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VGridOfBarCode"
            PRunTransCmd(strSql)
        End If
        ' Produces one row per TStockIOGrid line. The left joins keep a line even without a
        ' matching goods, brand or season row, and only the brand and season names are forced to
        ' '' through isnull. JSex maps 0 to 男, 1 to 女, and any other value, including NULL, to ''.
        strSql = "create View VGridOfBarCode " & _
                " as select  TStockIOGrid.JBillID, " & _
                          "TStockIOGrid.JGoodsID, " & _
                          "TGoods.JGoodsCode, " & _
                          "TGoods.JGoodsName, " & _
                          " TGoods.JModel, " & _
                          "TGoods.JUnit, " & _
                          "TGoods.JBarCode, " & _
                          "TGoods.JBrandID, " & _
                          "JBrandName=isnull(TBrand.JClassName,''), " & _
                          " TGoods.JSeasonID, " & _
                          "JSeasonName=isnull(TClothingSeason.JClassName,''), " & _
                          " JSex=case TGoods.JSex when 0 then '男' " & _
                              "when 1 then '女' " & _
                               "else '' end, " & _
                          " TGoods.JPlace, " & _
                          "TGoods.JAuxClassID1, " & _
                          "TGoods.JAuxClassID2, " & _
                          "TGoods.JUseAuxID, " & _
                      " TStockIOGrid.JGridQty, " & _
                          "TGoods.JWholeSalePrice, " & _
                          "TGoods.JPointSalePrice, " & _
                          "TGoods.JSale3Price, " & _
                          "TGoods.JMemo " & _
                "from TStockIOGrid " & _
                 " left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID " & _
                 " left outer join TBrand on TBrand.JID=TGoods.JBrandID " & _
                 " left outer join TClothingSeason on TClothingSeason.JID=TGoods.JSeasonID "
        PRunTransCmd(strSql)

    End Sub

#End Region

#Region "32期"

    ''' <summary>
    ''' 发布32期的AfterCreate函数
    ''' </summary>
    Private Sub PAfterCreate6_2_20070320()
        Dim strSql As String
        ' Guarded adds on both POS tables, so a rerun skips the ALTER. The updates that follow
        ' still reset every bill's JWithdrawID to 0 each time.
        strSql = "if exists (Select * From sysobjects where name ='TPosBill')  " & _
         "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JWithdrawID' and id = (Select id From sysobjects  " & _
         "   where name ='TPosBill')) ALTER TABLE TPosBill ADD JWithdrawID int default 0  "
        PRunTransCmd(strSql)
        strSql = "if exists (Select * From sysobjects where name ='TPosBillHist')  " & _
      "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JWithdrawID' and id = (Select id From sysobjects  " & _
      "   where name ='TPosBillHist')) ALTER TABLE TPosBillHist ADD JWithdrawID int default 0  "
        PRunTransCmd(strSql)
        strSql = "update TPosBill set JWithdrawID=0 "
        PRunTransCmd(strSql, 240)
        strSql = "update TPosBillHist set JWithdrawID=0 "
        PRunTransCmd(strSql, 240)
        ' Adds JRetailDiscRate to TGoods with a column default of 0, guarded the same way.
        strSql = "if exists (Select * From sysobjects where name ='TGoods')  " & _
        "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JRetailDiscRate' and id = (Select id From sysobjects  " & _
        "   where name ='TGoods')) ALTER TABLE TGoods ADD JRetailDiscRate decimal(18,4) default 0  "
        PRunTransCmd(strSql)
        ' Existing goods are set to rate 1 even though the column default for new rows is 0;
        ' TGoodsPrice below gets the same treatment.
        strSql = "update TGoods set JRetailDiscRate=1 "
        PRunTransCmd(strSql)
        strSql = "if exists (Select * From sysobjects where name ='TGoodsPrice')  " & _
        "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JRetailDiscRate' and id = (Select id From sysobjects  " & _
        "   where name ='TGoodsPrice')) ALTER TABLE TGoodsPrice ADD JRetailDiscRate decimal(18,4) default 0  "
        PRunTransCmd(strSql)
        strSql = "update TGoodsPrice set JRetailDiscRate=1 "
        PRunTransCmd(strSql)
        ' Multiplying positions by 10 opens gaps between the existing columns of 61901. For
        ' example, former positions 12 and 13 become 120 and 130, so the new column at 125 falls
        ' between them and the one at 300 goes after the old position 29.
        strSql = "update TBodyCol Set JNameNumber=JNameNumber*10 where JFunctionID=61901 "
        PRunTransCmd(strSql)
        ' These inserts omit the column list, so the nine values bind to TBodyCol's columns in
        ' table order. That order must match the explicit lists used earlier in this class.
        strSql = "insert into tbodycol values(61901,300,'JSaleMethodName','销售方式','',15,1,1,0) "
        PRunTransCmd(strSql)
        strSql = "insert into TBodyCol values(61901,125,'JDiscRate','折扣率','',25,1,1,0) "

        PRunTransCmd(strSql)
    End Sub

#End Region

#Region "34期"
    ''' <summary>
    ''' 发布34期的AfterCreate函数
    ''' </summary>
    Private Sub PAfterCreate6_2_20070330()
        Dim strSql As String
        Dim lblnHave As Boolean
        ' The copy and the clear run in one batch, in that order, so a price of 8.5 ends up as
        ' JMinInPrice 8.5 and JSale4Price 0. A second run would copy the zeros into JMinInPrice.
        strSql = "update TGoodsPrice Set JMinInPrice =JSale4Price " & _
        "update TGoodsPrice Set JSale4Price=0 "
        PRunTransCmd(strSql)
        ' The three goods-list columns for function 30900 fill JCustomName as well, and are
        ' printable but hidden (JIsDisp 0).
        strSql = "insert into TBodyCol values(30900,82,'JWeighName','称重','称重',25,1,0,0) "
        PRunTransCmd(strSql)
        strSql = "insert into TBodyCol values(30900,83,'JChangePriceName','改单价','改单价',50,1,0,0) "
        PRunTransCmd(strSql)
        strSql = "insert into TBodyCol values(30900,84,'JRetailDiscRate','最低折扣率','最低折扣率',75,1,0,0) "
        PRunTransCmd(strSql)

        ' lblnHave is reused for each of the three view checks in this step.
        lblnHave = PSelectDSWithTrans("sysobjects", " where name = 'VAuxGoodsStock2'").Tables(0).Rows.Count > 0
        If lblnHave Then
            strSql = " Drop View VAuxGoodsStock2"
            PRunTransCmd(strSql)
        End If
        ' Adds goods codes and attribute names to each VAuxGoodsStock row. JAttOrderID comes from
        ' the VAuxRelation row that matches both the goods' second aux class and the row's second
        ' attribute, and is 0 when none matches.
        strSql = "create  VIEW VAuxGoodsStock2    " & _
        "as select  VAuxGoodsStock.JDeptID, " & _
                "VAuxGoodsStock.JStockID, " & _
                "VAuxGoodsStock.JClassID,   " & _
                " VAuxGoodsStock.JGoodsID, " & _
                "TGoods.JBarCode, " & _
                "TGoods.JGoodsCode, " & _
                "TGoods.JGoodsName, " & _
                "TGoods.JModel, " & _
                "TGoods.JUnit,    " & _
                "VAuxGoodsStock.JAuxAttID1, " & _
                "JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''),    " & _
                "JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''), " & _
                "VAuxGoodsStock.JAuxAttID2,    " & _
                 "JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''), " & _
                 "JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''),    " & _
                 "VAuxGoodsStock.JStockQty, " & _
                 "VAuxGoodsStock.JNowQty, " & _
                 "VAuxGoodsStock.JEnsendQty, " & _
                 "VAuxGoodsStock.JNoUse,  " & _
                 "JAttOrderID=isnull(VAuxRelation2.JOrderID,0) " & _
            "from VAuxGoodsStock   " & _
             " left outer join TGoods on VAuxGoodsStock.JGoodsID=TGoods.JID   " & _
            " left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=VAuxGoodsStock.JAuxAttID1   " & _
            " left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=VAuxGoodsStock.JAuxAttID2  " & _
             "left outer join VAuxRelation as VAuxRelation2 on  TGoods.JAuxClassID2=VAuxRelation2.JClassID and VAuxGoodsStock.JAuxAttID2=VAuxRelation2.JAuxAttID "
        PRunTransCmd(strSql)
        lblnHave = PSelectDSWithTrans("sysobjects", " where name = 'VGoodsOfBarCode'").Tables(0).Rows.Count > 0
        If lblnHave Then
            strSql = " Drop View VGoodsOfBarCode"
            PRunTransCmd(strSql)
        End If

        ' Both relation joins match on class only, so a goods row expands into every pairing of
        ' its two classes' attributes. For example, 3 attributes in class 1 and 4 in class 2 give
        ' 12 rows. The filter keeps goods with both classes set and matched, or exactly one class
        ' set and matched with the other at 0. Goods with neither class set are left out.
        strSql = "create View VGoodsOfBarCode  " & _
        " as select   JGoodsID=TGoods.JID, " & _
                     " JAuxAttID1=isnull(VAuxRelation1.JAuxAttID,0),  " & _
                     " JAuxAttCode1=isnull(VAuxRelation1.JAuxAttCode,''), " & _
                     " JAuxAttName1=isnull(VAuxRelation1.JAuxAttName,''),  " & _
                     " JAuxAttID2=isnull(VAuxRelation2.JAuxAttID,0), " & _
                     " JAuxAttCode2=isnull(VAuxRelation2.JAuxAttCode,''),  " & _
                     " JAuxAttName2=isnull(VAuxRelation2.JAuxAttName,''), " & _
                     " JOrderID=isnull(VAuxRelation2.JOrderID,0) " & _
        " from TGoods  " & _
        " left outer join VAuxRelation as VAuxRelation1 on VAuxRelation1.JClassID=TGoods.JAuxClassID1  " & _
         " left outer join VAuxRelation as VAuxRelation2 on VAuxRelation2.JClassID=TGoods.JAuxClassID2  " & _
         " where (((TGoods.JAuxClassID1>0 and isnull(VAuxRelation1.JAuxAttID,0)>0)  " & _
                " and  (TGoods.JAuxClassID2>0 and isnull(VAuxRelation2.JAuxAttID,0)>0)) " & _
                " or  ((TGoods.JAuxClassID1>0 and isnull(VAuxRelation1.JAuxAttID,0)>0)  " & _
                " and  (TGoods.JAuxClassID2=0 and isnull(VAuxRelation2.JAuxAttID,0)=0)) " & _
                " or  ((TGoods.JAuxClassID1=0 and isnull(VAuxRelation1.JAuxAttID,0)=0)  " & _
                " and  (TGoods.JAuxClassID2>0 and isnull(VAuxRelation2.JAuxAttID,0)>0))) " & _
         "  "
        PRunTransCmd(strSql)

        lblnHave = PSelectDSWithTrans("sysobjects", " where name = 'VAuxRelationManual'").Tables(0).Rows.Count > 0
        If lblnHave Then
            strSql = " Drop View VAuxRelationManual"
            PRunTransCmd(strSql)
        End If

        ' Gives one row per TAuxRelationManual entry, with attribute codes and names defaulting to
        ' ''. JOrderID comes from the second-class relation matching that entry's second
        ' attribute, and is 0 otherwise.
        strSql = "create  VIEW VAuxRelationManual  " & _
        " as select   TAuxRelationManual.JID, " & _
                     " TAuxRelationManual.JGoodsID, " & _
                     " TAuxRelationManual.JAuxCode, " & _
                     " TAuxRelationManual.JAuxAttID1,  " & _
                     " JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''), " & _
                     " JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),  " & _
                     " TAuxRelationManual.JAuxAttID2, " & _
                     " JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''),  " & _
                     " JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''), " & _
                     " JOrderID=isnull(VAuxRelation2.JOrderID,0) " & _
        " from TAuxRelationManual  " & _
         " left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=TAuxRelationManual.JAuxAttID1  " & _
         " left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=TAuxRelationManual.JAuxAttID2" & _
         " left outer join TGoods on TGoods.JID=TAuxRelationManual.JGoodsID" & _
         " left outer join VAuxRelation as VAuxRelation2 on VAuxRelation2.JClassID=TGoods.JAuxClassID2 " & _
         " and VAuxRelation2.JAuxAttID=TAuxRelationManual.JAuxAttID2 "
        PRunTransCmd(strSql)


    End Sub

#End Region
    
End Class
