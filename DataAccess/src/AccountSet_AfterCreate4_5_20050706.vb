' Upgrades a SQL Server database's schema and seed data in a fixed order, sending each statement
' through the class's PSelectDSWithTrans, PRunTransCmd and insert helpers. It creates
' TMemCardConsumeDisc if it is missing. It then drops the generated default constraint on
' TGoods.JMainProductsMark so that column can be retyped to int. Next it seeds function rows for
' users and groups, twelve layout rows for each of five IDs, and one page setup row for each of
' those IDs. Last it rebuilds the VPurchSalePlanStatus view, which sets each plan line against the
' stock movements that carry it out. The arrays iArr1 to iArr7 and sArr2 to sArr5 are reassigned
' before every helper call, so each call gets only the values set just before it.
Option Strict Off
Option Explicit On 
Imports System.Data.SqlClient
Imports System
Imports System.Data
Imports System.Math
Imports Microsoft.VisualBasic
Partial Public Class AccountSet

    '4.5.20050706 计次卡消费折扣  表TMemCardConsumeDisc             
    Private Sub PAfterCreate4_5_20050706()
        ' The same variable holds every statement in turn. Each assignment replaces the previous
        ' text before it is run.
        Dim mySQL As String
        ' This is checked for Nothing before its first table is read. The existence tests at the
        ' start and end of the method read Tables(0) directly.
        Dim retDS As DataSet
        ' SQL Server appends a generated suffix to default constraint names, so the exact name has
        ' to be read from sysobjects at run time.
        Dim sConstraint As String

        ' A row in sysobjects with this name means the table already exists. A rerun therefore
        ' skips CREATE TABLE, which would otherwise fail on the duplicate name.
        If Me.PSelectDSWithTrans("sysobjects", " where name = 'TMemCardConsumeDisc'").Tables(0).Rows.Count() <= 0 Then
            ' JID numbers itself from 1 in steps of 1 and is the key. The other three columns
            ' reject NULL and default to 0, so an insert that gives only JFunctionID stores 0 in
            ' both decimal columns.
            mySQL = "CREATE TABLE TMemCardConsumeDisc( " & _
                    "JID int IDENTITY(1,1),  " & _
                    "JFunctionID int DEFAULT 0 not null,  " & _
                    "JTotalConsumeAmt decimal(18,6) DEFAULT 0 not null,  " & _
                    "JDiscount decimal(18,6) DEFAULT 0 not null,  " & _
                    "PRIMARY KEY(JID))"
            Me.PRunTransCmd(mySQL)
        End If

        ' SQL Server names an unnamed default as DF__, then the table name and a cut-down column
        ' name, then a suffix. This pattern finds the default on TGoods.JMainProductsMark whatever
        ' its suffix is. That default has to go before the column's type can be altered.
        retDS = PSelectDSWithTrans("sysobjects", " where name like 'DF__TGoods__JMainPro%' and info=18")
        If Not retDS Is Nothing Then
            ' Zero rows means no such default exists, so nothing is dropped and the ALTER COLUMN
            ' below runs directly.
            If retDS.Tables(0).Rows.Count() > 0 Then
                ' Only the first matching row is used. If several names match the pattern, the
                ' others are left in place.
                sConstraint = retDS.Tables(0).Rows(0)("name")
                ' Each closing bracket is doubled so the name stays a single bracketed identifier;
                ' for example a]b becomes [a]]b]. The inner IF EXISTS makes the statement do
                ' nothing if the constraint has already gone.
                mySQL = " if Exists (select * from sysobjects where name like 'DF__TGoods__JMainPro%' and info = 18) alter table TGoods drop constraint [" & sConstraint.Replace("]", "]]") & "]"
                Me.PRunTransCmd(mySQL)
            End If
        End If
        ' The two guards turn this into a no-op when TGoods or its JMainProductsMark column is
        ' absent. It must come after the constraint drop above, because SQL Server rejects ALTER
        ' COLUMN while a default still depends on the column.
        mySQL = "if exists (Select * From sysobjects where name ='TGoods') If  Exists (SELECT * FROM syscolumns WHERE name = 'JMainProductsMark' and id = (Select id From sysobjects where name ='TGoods')) ALTER TABLE TGoods Alter column JMainProductsMark int "
        Me.PRunTransCmd(mySQL)

        ' The three arrays are read in step, so index i of each one forms a single row. Index 0 is
        ' (1, 61301, 35050) and index 10 is (1, 30060, 35010). All three hold 11 entries, and any
        ' edit must keep their lengths and order matched.
        iArr1 = New Integer() {1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1}
        ' Each of the five IDs 61301, 61309, 61308, 61307 and 61303 appears twice, paired once
        ' with 35050 and once with 35060 in iArr3.
        iArr2 = New Integer() {61301, 61301, 61309, 61309, 61308, 61308, 61307, 61307, 61303, 61303, 30060}
        iArr3 = New Integer() {35050, 35060, 35050, 35060, 35050, 35060, 35050, 35060, 35050, 35060, 35010}
        ' After this call the arrays are free to be overwritten. The group block below builds
        ' fresh ones instead of extending these.
        Me.PInsUserFuncValue(iArr1, iArr2, iArr3)

        ' iTmpID is the JID of the TUserGroup row with the quoted group name. Looking it up here
        ' means the last group row below does not depend on a fixed number.
        iTmpID = PRunIntoID("TUserGroup", " Where JGroupName ='店长组'")
        ' There are 23 entries. Indexes 0–9 carry 1, indexes 10–19 carry 2, and both ranges repeat
        ' the ten ID pairs from the block above. Indexes 20–22 carry 1, 2 and iTmpID.
        iArr1 = New Integer() {1, 1, 1, 1, 1, 1, 1, 1, 1, 1, _
                               2, 2, 2, 2, 2, 2, 2, 2, 2, 2, _
                               1, 2, iTmpID}
        ' Indexes 20–22 all take 30060. This gives the 30060/35010 pair to each of the three
        ' values in iArr1.
        iArr2 = New Integer() {61301, 61301, 61309, 61309, 61308, 61308, 61307, 61307, 61303, 61303, _
                               61301, 61301, 61309, 61309, 61308, 61308, 61307, 61307, 61303, 61303, _
                               30060, 30060, 30060}
        iArr3 = New Integer() {35050, 35060, 35050, 35060, 35050, 35060, 35050, 35060, 35050, 35060, _
                               35050, 35060, 35050, 35060, 35050, 35060, 35050, 35060, 35050, 35060, _
                               35010, 35010, 35010}
        ' Worked example: index 12 passes (2, 61309, 35050) and index 22 passes (iTmpID, 30060,
        ' 35010). All three arrays must stay at 23 entries for the rows to line up.
        Me.PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        '4.5.20050816 赋值采购定货计划分析表开始：（1） 表数据
        iArr1 = New Integer() {61301, 61301, 61301, 61301, 61301, 61301, 61301, 61301, 61301, 61301, 61301, 61301}
        ' Each of the twelve columns gets a value that rises by 5, from 1 to 55. Every block below
        ' reuses the same sequence.
        iArr2 = New Integer() {1, 5, 10, 15, 20, 25, 30, 35, 40, 45, 50, 55}
        '定货订单从表数据
        sArr3 = New String() {"'JBillDate'", "'JBillCode'", "'JDeptName'", "'JSupClientName'", _
                              "'JGoodsCode'", "'JGoodsName'", "'JModel'", "'JUnit'", _
                              "'JGridQty'", "'JCarryOutQty'", "'JBalanceQty'", "'JCarryOutStatus'"}
        ' The captions match sArr3 position by position. Like the field names, each one includes
        ' its own single quotes as part of the string value.
        sArr4 = New String() {"'开单日期'", "'单据编号'", "'机构'", "'单位名称'", _
                              "'货品编码'", "'货品名称'", "'规格'", "'单位'", _
                              "'订货数量'", "'完成数量'", "'未完成数量'", "'执行情况'"}
        ' One entry per column keeps sArr5 the same length as the other arrays.
        sArr5 = New String() {"''", "''", "''", "''", "''", "''", "''", "''", "''", "''", "''", "''"}
        ' These are per-column integers in the same order as sArr3; for example JGoodsName gets 40
        ' and JUnit gets 15. The same twelve values repeat in every block.
        iArr6 = New Integer() {20, 30, 25, 35, 25, 40, 20, 15, 20, 20, 20, 20}
        ' All twelve columns get 1.
        iArr7 = New Integer() {1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1}
        ' Row trace: index 1 passes (61301, 5, 'JBillCode', its caption, '', 30, 1). All seven
        ' arrays need twelve entries for the rows to line up.
        Me.PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7)
        '入库计划从表数据
        iArr1 = New Integer() {61309, 61309, 61309, 61309, 61309, 61309, 61309, 61309, 61309, 61309, 61309, 61309}
        iArr2 = New Integer() {1, 5, 10, 15, 20, 25, 30, 35, 40, 45, 50, 55}
        ' These are the same fields as the 61301 block. Only the caption at position 8 changes
        ' below.
        sArr3 = New String() {"'JBillDate'", "'JBillCode'", "'JDeptName'", "'JSupClientName'", _
                              "'JGoodsCode'", "'JGoodsName'", "'JModel'", "'JUnit'", _
                              "'JGridQty'", "'JCarryOutQty'", "'JBalanceQty'", "'JCarryOutStatus'"}
        sArr4 = New String() {"'开单日期'", "'单据编号'", "'机构'", "'单位名称'", _
                              "'货品编码'", "'货品名称'", "'规格'", "'单位'", _
                              "'入库数量'", "'完成数量'", "'未完成数量'", "'执行情况'"}
        sArr5 = New String() {"''", "''", "''", "''", "''", "''", "''", "''", "''", "''", "''", "''"}
        iArr6 = New Integer() {20, 30, 25, 35, 25, 40, 20, 15, 20, 20, 20, 20}
        iArr7 = New Integer() {1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1}
        ' Every argument array is rebuilt before the call, even where the values match the
        ' previous block, so each block stands on its own.
        Me.PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7)
        '调货计划从表数据
        iArr1 = New Integer() {61308, 61308, 61308, 61308, 61308, 61308, 61308, 61308, 61308, 61308, 61308, 61308}
        iArr2 = New Integer() {1, 5, 10, 15, 20, 25, 30, 35, 40, 45, 50, 55}
        ' The 61308 block puts JSecondDeptName in position 3 where the other blocks use
        ' JSupClientName.
        sArr3 = New String() {"'JBillDate'", "'JBillCode'", "'JDeptName'", "'JSecondDeptName'", _
                              "'JGoodsCode'", "'JGoodsName'", "'JModel'", "'JUnit'", _
                              "'JGridQty'", "'JCarryOutQty'", "'JBalanceQty'", "'JCarryOutStatus'"}
        ' Positions 2 and 3 carry captions for two departments, one sending and one receiving, to
        ' match the two department fields above.
        sArr4 = New String() {"'开单日期'", "'单据编号'", "'调出机构'", "'调入机构'", _
                              "'货品编码'", "'货品名称'", "'规格'", "'单位'", _
                              "'调出数量'", "'完成数量'", "'未完成数量'", "'执行情况'"}
        sArr5 = New String() {"''", "''", "''", "''", "''", "''", "''", "''", "''", "''", "''", "''"}
        iArr6 = New Integer() {20, 30, 25, 35, 25, 40, 20, 15, 20, 20, 20, 20}
        iArr7 = New Integer() {1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1}
        ' After this call, three IDs have their columns set: 61301, 61309 and 61308.
        Me.PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7)
        '销售计划从表数据
        iArr1 = New Integer() {61307, 61307, 61307, 61307, 61307, 61307, 61307, 61307, 61307, 61307, 61307, 61307}
        iArr2 = New Integer() {1, 5, 10, 15, 20, 25, 30, 35, 40, 45, 50, 55}
        ' The 61307 block uses the same fields as 61301 and 61309. Only the caption at position 8
        ' differs.
        sArr3 = New String() {"'JBillDate'", "'JBillCode'", "'JDeptName'", "'JSupClientName'", _
                              "'JGoodsCode'", "'JGoodsName'", "'JModel'", "'JUnit'", _
                              "'JGridQty'", "'JCarryOutQty'", "'JBalanceQty'", "'JCarryOutStatus'"}
        sArr4 = New String() {"'开单日期'", "'单据编号'", "'机构'", "'单位名称'", _
                              "'货品编码'", "'货品名称'", "'规格'", "'单位'", _
                              "'销售数量'", "'完成数量'", "'未完成数量'", "'执行情况'"}
        sArr5 = New String() {"''", "''", "''", "''", "''", "''", "''", "''", "''", "''", "''", "''"}
        iArr6 = New Integer() {20, 30, 25, 35, 25, 40, 20, 15, 20, 20, 20, 20}
        iArr7 = New Integer() {1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1}
        ' Fourth of the five layout calls. Position for position, its arrays have the same shape
        ' as the earlier blocks.
        Me.PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7)
        '加工计划从表数据
        iArr1 = New Integer() {61303, 61303, 61303, 61303, 61303, 61303, 61303, 61303, 61303, 61303, 61303, 61303}
        iArr2 = New Integer() {1, 5, 10, 15, 20, 25, 30, 35, 40, 45, 50, 55}
        ' The 61303 block also uses JSecondDeptName, and reads its quantity from JChkrQty instead
        ' of JGridQty.
        sArr3 = New String() {"'JBillDate'", "'JBillCode'", "'JDeptName'", "'JSecondDeptName'", _
                              "'JGoodsCode'", "'JGoodsName'", "'JModel'", "'JUnit'", _
                              "'JChkrQty'", "'JCarryOutQty'", "'JBalanceQty'", "'JCarryOutStatus'"}
        ' The captions at positions 2, 3 and 8 differ from the other blocks to match the changed
        ' fields.
        sArr4 = New String() {"'开单日期'", "'单据编号'", "'申请机构'", "'发货机构'", _
                              "'货品编码'", "'货品名称'", "'规格'", "'单位'", _
                              "'审核数量'", "'完成数量'", "'未完成数量'", "'执行情况'"}
        sArr5 = New String() {"''", "''", "''", "''", "''", "''", "''", "''", "''", "''", "''", "''"}
        iArr6 = New Integer() {20, 30, 25, 35, 25, 40, 20, 15, 20, 20, 20, 20}
        iArr7 = New Integer() {1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1}
        ' Last layout call. Its five IDs are the same five that received function rows earlier.
        Me.PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7)

        '4.5.20050818 赋值打印计划表页面设置开始：（1） 表数据
        iArr1 = New Integer() {61301, 61309, 61308, 61307, 61303}
        ' Each ID in iArr1 gets one page setup row, matched by index. All five get the same quoted
        ' paper name and the same four integers in iArr3 to iArr6.
        sArr2 = New String() {"'A4'", "'A4'", "'A4'", "'A4'", "'A4'"}
        iArr2 = New Integer() {0, 0, 0, 0, 0}
        iArr3 = New Integer() {150, 150, 150, 150, 150}
        iArr4 = New Integer() {150, 150, 150, 150, 150}
        iArr5 = New Integer() {200, 200, 200, 200, 200}
        iArr6 = New Integer() {200, 200, 200, 200, 200}
        ' In this call the quoted string array comes second, followed by iArr2 to iArr6. The
        ' argument order is not the same as in the layout calls.
        Me.PInsTPageSetupValue(iArr1, sArr2, iArr2, iArr3, iArr4, iArr5, iArr6)

        '检查表是否建立
        If PSelectDSWithTrans("sysobjects", " where name = 'VPurchSalePlanStatus'").Tables(0).Rows.Count() > 0 Then
            mySQL = " Drop View VPurchSalePlanStatus"
            Me.PRunTransCmd(mySQL)
        End If
        '4.10.20050928 采购定货订单统计表：（1） VIEW数据
        mySQL = "CREATE VIEW VPurchSalePlanStatus as " & _
                "select TPurchSalePlanBill.JID, JBeginDate=cast(year(TPurchSalePlanBill.JBeginDate) as varchar(4))+'-'+cast(month(TPurchSalePlanBill.JBeginDate) as varchar(2)), " & _
                "JEndDate=cast(year(TPurchSalePlanBill.JEndDate) as varchar(4))+'-'+cast(month(TPurchSalePlanBill.JEndDate) as varchar(2)), " & _
                "TPurchSalePlanBill.JDeptID, JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,''), " & _
                "TPurchSalePlanBill.JSupClientID, JSupClientCode=isnull(case TPurchSalePlanBill.JPlanType/10-TPurchSalePlanBill.JPlanType/100*10 " & _
                "when 1 then TSecondDept.JClassCode when 2 then TSupClient.JSupClientCode when 3 then TEmployee.JEmpCode end,''), " & _
                "JSupClientName=isnull(case TPurchSalePlanBill.JPlanType/10-TPurchSalePlanBill.JPlanType/100*10 " & _
                "when 1 then TSecondDept.JClassName when 2 then TSupClient.JSupClientName when 3 then TEmployee.JEmpName end,''), " & _
                "TPurchSalePlanBill.JPlanType,TPurchSalePlanBill.JMemo,TGoods.JClassID,TPurchSalePlanGrid.JGoodsID, TGoods.JGoodsCode," & _
                "TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TPurchSalePlanGrid.JGridQty,TPurchSalePlanGrid.JGridAmt, " & _
                "JCarryOutQty=case TPurchSalePlanBill.JPlanType " & _
                 " when 1110 then (select isnull(sum(TStockIOGrid.JGridQty),0.0) from TStockIOBill left outer join TStockIOGrid " & _
                 " on TStockIOGrid.JBillID=TStockIOBill.JID where TStockIOBill.JBillType=1106 " & _
                 "and (year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " & _
                 " between year(TPurchSalePlanBill.JBeginDate)*100+month(TPurchSalePlanBill.JBeginDate) " & _
                 " and year(TPurchSalePlanBill.JEndDate)*100+month(TPurchSalePlanBill.JEndDate)) " & _
                 "and TStockIOBill.JDeptID=TPurchSalePlanBill.JDeptID  and TStockIOBill.JSecondDeptID=TPurchSalePlanBill.JSupClientID  and TStockIOGrid.JGoodsID=TPurchSalePlanGrid.JGoodsID and TStockIOBill.JUseID>=0) " & _
                 " when 1111 then (select isnull(sum(TStockIOGrid.JGridQty),0.0) from TStockIOBill left outer join TStockIOGrid " & _
                 " on TStockIOGrid.JBillID=TStockIOBill.JID where TStockIOBill.JBillType=1106 " & _
                  "and (year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " & _
                  " between year(TPurchSalePlanBill.JBeginDate)*100+month(TPurchSalePlanBill.JBeginDate) " & _
                  " and year(TPurchSalePlanBill.JEndDate)*100+month(TPurchSalePlanBill.JEndDate)) " & _
                 "and TStockIOBill.JDeptID=TPurchSalePlanBill.JDeptID  and TStockIOBill.JSecondDeptID=TPurchSalePlanBill.JSupClientID  and TStockIOGrid.JGoodsID=TPurchSalePlanGrid.JGoodsID and TStockIOBill.JUseID>=0) " & _
                 " when 1121 then (select isnull(sum(TStockIOGrid.JGridQty),0.0) from TStockIOBill left outer join TStockIOGrid " & _
                 " on TStockIOGrid.JBillID=TStockIOBill.JID where TStockIOBill.JBillType in (1101,1299) " & _
                  "and (year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " & _
                  " between year(TPurchSalePlanBill.JBeginDate)*100+month(TPurchSalePlanBill.JBeginDate) " & _
                  " and year(TPurchSalePlanBill.JEndDate)*100+month(TPurchSalePlanBill.JEndDate)) " & _
                 "and TStockIOBill.JDeptID=TPurchSalePlanBill.JDeptID  and TStockIOBill.JSupClientID=TPurchSalePlanBill.JSupClientID  and TStockIOGrid.JGoodsID=TPurchSalePlanGrid.JGoodsID and TStockIOBill.JUseID>=0) " & _
                 " when 1210 then (select isnull(sum(TStockIOGrid.JGridQty),0.0) from TStockIOBill left outer join TStockIOGrid " & _
                  " on TStockIOGrid.JBillID=TStockIOBill.JID where TStockIOBill.JBillType=1206 " & _
                  "and (year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " & _
                  " between year(TPurchSalePlanBill.JBeginDate)*100+month(TPurchSalePlanBill.JBeginDate) " & _
                  " and year(TPurchSalePlanBill.JEndDate)*100+month(TPurchSalePlanBill.JEndDate)) " & _
                 "and TStockIOBill.JDeptID=TPurchSalePlanBill.JDeptID  and TStockIOBill.JSecondDeptID=TPurchSalePlanBill.JSupClientID  and TStockIOGrid.JGoodsID=TPurchSalePlanGrid.JGoodsID and TStockIOBill.JUseID>=0) " & _
                 " when 1212 then (select isnull(sum(TStockIOGrid.JGridQty),0.0) from TStockIOBill left outer join TStockIOGrid " & _
                  " on TStockIOGrid.JBillID=TStockIOBill.JID where TStockIOBill.JBillType=1206 " & _
                  "and (year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " & _
                  " between year(TPurchSalePlanBill.JBeginDate)*100+month(TPurchSalePlanBill.JBeginDate) " & _
                  " and year(TPurchSalePlanBill.JEndDate)*100+month(TPurchSalePlanBill.JEndDate)) " & _
                 "and TStockIOBill.JDeptID=TPurchSalePlanBill.JDeptID  and TStockIOBill.JSecondDeptID=TPurchSalePlanBill.JSupClientID  and TStockIOGrid.JGoodsID=TPurchSalePlanGrid.JGoodsID and TStockIOBill.JUseID>=0) " & _
                 " when 1222 then (select isnull(sum(TStockIOGrid.JGridQty),0.0) from TStockIOBill left outer join TStockIOGrid " & _
                  " on TStockIOGrid.JBillID=TStockIOBill.JID where TStockIOBill.JBillType in (1201,1199) " & _
                  "and (year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " & _
                  " between year(TPurchSalePlanBill.JBeginDate)*100+month(TPurchSalePlanBill.JBeginDate) " & _
                  " and year(TPurchSalePlanBill.JEndDate)*100+month(TPurchSalePlanBill.JEndDate)) " & _
                 "and TStockIOBill.JDeptID=TPurchSalePlanBill.JDeptID  and TStockIOBill.JSupClientID=TPurchSalePlanBill.JSupClientID  and TStockIOGrid.JGoodsID=TPurchSalePlanGrid.JGoodsID and TStockIOBill.JUseID>=0) " & _
                 " when 1230 then (select isnull(sum(TStockIOGrid.JGridQty),0.0) from TStockIOBill left outer join TStockIOGrid " & _
                 "on TStockIOGrid.JBillID=TStockIOBill.JID where TStockIOBill.JBillType in (1201,1199,1206) " & _
                 "and (year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " & _
                 " between year(TPurchSalePlanBill.JBeginDate)*100+month(TPurchSalePlanBill.JBeginDate) " & _
                 " and year(TPurchSalePlanBill.JEndDate)*100+month(TPurchSalePlanBill.JEndDate)) " & _
                 "and TStockIOBill.JDeptID=TPurchSalePlanBill.JDeptID  and TStockIOBill.JHandleID=TPurchSalePlanBill.JSupClientID  and TStockIOGrid.JGoodsID=TPurchSalePlanGrid.JGoodsID and TStockIOBill.JUseID>=0) " & _
                "end, " & _
                "JCarryOutAmt=case TPurchSalePlanBill.JPlanType " & _
                " when 1110 then (select isnull(sum(round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)),0) " & _
                " from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                "where TStockIOBill.JBillType=1106 " & _
                "and (year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " & _
                " between year(TPurchSalePlanBill.JBeginDate)*100+month(TPurchSalePlanBill.JBeginDate) " & _
                " and year(TPurchSalePlanBill.JEndDate)*100+month(TPurchSalePlanBill.JEndDate)) " & _
                "and TStockIOBill.JDeptID=TPurchSalePlanBill.JDeptID  and TStockIOBill.JSecondDeptID=TPurchSalePlanBill.JSupClientID  and TStockIOGrid.JGoodsID=TPurchSalePlanGrid.JGoodsID and TStockIOBill.JUseID>=0) " & _
                " when 1111 then (select isnull(sum(round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)),0) " & _
                " from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID where TStockIOBill.JBillType=1106 " & _
                 "and (year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " & _
                " between year(TPurchSalePlanBill.JBeginDate)*100+month(TPurchSalePlanBill.JBeginDate) " & _
                " and year(TPurchSalePlanBill.JEndDate)*100+month(TPurchSalePlanBill.JEndDate)) " & _
                "and TStockIOBill.JDeptID=TPurchSalePlanBill.JDeptID  and TStockIOBill.JSecondDeptID=TPurchSalePlanBill.JSupClientID  and TStockIOGrid.JGoodsID=TPurchSalePlanGrid.JGoodsID and TStockIOBill.JUseID>=0) " & _
                 " when 1121 then (select isnull(sum(round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)),0) " & _
                  " from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID where TStockIOBill.JBillType in (1101,1299) " & _
                 "and (year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " & _
                " between year(TPurchSalePlanBill.JBeginDate)*100+month(TPurchSalePlanBill.JBeginDate) " & _
                " and year(TPurchSalePlanBill.JEndDate)*100+month(TPurchSalePlanBill.JEndDate)) " & _
                "and TStockIOBill.JDeptID=TPurchSalePlanBill.JDeptID  and TStockIOBill.JSupClientID=TPurchSalePlanBill.JSupClientID  and TStockIOGrid.JGoodsID=TPurchSalePlanGrid.JGoodsID and TStockIOBill.JUseID>=0) " & _
                 " when 1210 then (select isnull(sum(round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)),0)  from TStockIOBill" & _
                  " left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID where TStockIOBill.JBillType=1206 " & _
                   "and (year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " & _
                " between year(TPurchSalePlanBill.JBeginDate)*100+month(TPurchSalePlanBill.JBeginDate) " & _
                " and year(TPurchSalePlanBill.JEndDate)*100+month(TPurchSalePlanBill.JEndDate)) " & _
                "and TStockIOBill.JDeptID=TPurchSalePlanBill.JDeptID  and TStockIOBill.JSecondDeptID=TPurchSalePlanBill.JSupClientID  and TStockIOGrid.JGoodsID=TPurchSalePlanGrid.JGoodsID and TStockIOBill.JUseID>=0) " & _
                 " when 1212 then (select isnull(sum(round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)),0) " & _
                 " from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID where TStockIOBill.JBillType=1206 " & _
                  "and (year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " & _
                " between year(TPurchSalePlanBill.JBeginDate)*100+month(TPurchSalePlanBill.JBeginDate) " & _
                " and year(TPurchSalePlanBill.JEndDate)*100+month(TPurchSalePlanBill.JEndDate)) " & _
                "and TStockIOBill.JDeptID=TPurchSalePlanBill.JDeptID  and TStockIOBill.JSecondDeptID=TPurchSalePlanBill.JSupClientID  and TStockIOGrid.JGoodsID=TPurchSalePlanGrid.JGoodsID and TStockIOBill.JUseID>=0) " & _
                 " when 1222 then (select isnull(sum(round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)),0)  from TStockIOBill " & _
                 "left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID where TStockIOBill.JBillType in (1201,1199) " & _
                 "and (year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " & _
                " between year(TPurchSalePlanBill.JBeginDate)*100+month(TPurchSalePlanBill.JBeginDate) " & _
                " and year(TPurchSalePlanBill.JEndDate)*100+month(TPurchSalePlanBill.JEndDate)) " & _
                "and TStockIOBill.JDeptID=TPurchSalePlanBill.JDeptID  and TStockIOBill.JSupClientID=TPurchSalePlanBill.JSupClientID  and TStockIOGrid.JGoodsID=TPurchSalePlanGrid.JGoodsID and TStockIOBill.JUseID>=0) " & _
                 " when 1230 then (select isnull(sum(round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)),0)  from TStockIOBill " & _
                  "left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID where TStockIOBill.JBillType in (1201,1199,1206) " & _
                  "and (year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " & _
                " between year(TPurchSalePlanBill.JBeginDate)*100+month(TPurchSalePlanBill.JBeginDate) " & _
                " and year(TPurchSalePlanBill.JEndDate)*100+month(TPurchSalePlanBill.JEndDate)) " & _
                "and TStockIOBill.JDeptID=TPurchSalePlanBill.JDeptID  and TStockIOBill.JHandleID=TPurchSalePlanBill.JSupClientID  and TStockIOGrid.JGoodsID=TPurchSalePlanGrid.JGoodsID and TStockIOBill.JUseID>=0) " & _
                 "end " & _
                "from TPurchSalePlanBill left outer join TPurchSalePlanGrid on TPurchSalePlanGrid.JBillID=TPurchSalePlanBill.JID " & _
                "left outer join TDepartment on TDepartment.JID=TPurchSalePlanBill.JDeptID " & _
                "left outer join TDepartment as TSecondDept on TSecondDept.JID=TPurchSalePlanBill.JSupClientID " & _
                "left outer join TSupClient on TSupClient.JID=TPurchSalePlanBill.JSupClientID " & _
                "left outer join TEmployee on TEmployee.JID=TPurchSalePlanBill.JSupClientID " & _
                "left outer join TGoods on TGoods.JID=TPurchSalePlanGrid.JGoodsID"
        ' JCarryOutQty sums stock grid quantities for bills of the listed JBillType within the
        ' plan's months. The bill must have the same JDeptID, the same goods, and JUseID >= 0. The
        ' counterpart field depends on plan type: JSecondDeptID for 1110/1111/1210/1212,
        ' JSupClientID for 1121/1222, and JHandleID for 1230. Months are compared as
        ' year*100+month, so year 1 month 12 (112) sorts before year 2 month 1 (201). No match
        ' gives 0, and an unlisted plan type gives NULL. JCarryOutAmt sums each line's
        ' JGridAmt/(1+JTaxRate) rounded to 2 places; for example, 117 at 0.17 gives 100.00.
        Me.PRunTransCmd(mySQL)
    End Sub
End Class
