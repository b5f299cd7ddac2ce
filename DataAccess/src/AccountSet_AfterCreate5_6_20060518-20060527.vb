' Applies the three 5.6 update steps to the database through AccountSet's transaction helpers.
' PSelectDSWithTrans probes sysobjects to see whether a table or view exists, and PRunTransCmd
' executes each DDL or DML string. The 0518 step creates department-link and discount tables,
' seeds them from existing data, adds columns and recomputes TDepartment.JIndieDeptID, then
' registers functions, print columns and page setups and rebuilds three views over the new tables.
' The 0526 and 0527 steps renumber and extend print columns and add a goods settlement price with
' its own function entries. Configuration rows reach the PIns* helpers as parallel arrays held in
' shared array fields that each block overwrites.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Security.Cryptography

Partial Public Class AccountSet
#Region "5.6更新"

       ''' <summary>
       ''' Order matters here: tables are created before they are seeded, JIndieDeptID is filled
       ''' before VDeptRelation reads it, and TGoodsClassDisc and TUserDeptReport exist before the
       ''' views that join them are built. Table creation is skipped when sysobjects already lists
       ''' the name, but the copy and update statements that follow run on every call.
       ''' </summary>
       Private Sub PAfterCreate5_6_20060518()
           Dim SQL As String
           ' A row count of zero means no object of that name exists, so the table is created; the
           ' name match covers any object type listed in sysobjects.
           If Me.PSelectDSWithTrans("sysobjects", " where name = 'TGoodsClassDisc'").Tables(0).Rows.Count <= 0 Then
               SQL = "CREATE TABLE TGoodsClassDisc( " _
                        & " JID int IDENTITY(1,1) ,  JDeptID int DEFAULT 0,   JClassID int DEFAULT 0, " _
                        & "  JDiscRate decimal(18,6) DEFAULT 0,    JMemberJoin bit DEFAULT 0, " _
                        & "  JBeginDate smalldatetime,  JEndDate smalldatetime,   JChooseID bit DEFAULT 0, " _
                        & "PRIMARY KEY(JID))"
               Me.PRunTransCmd(SQL)
           End If
           If Me.PSelectDSWithTrans("sysobjects", " where name = 'TUserDeptReport'").Tables(0).Rows.Count <= 0 Then
               ' The unique constraint on (JUserID, JDeptID) allows each user-department pair only
               ' once, and deleting a user or a department cascades to its rows here.
               SQL = "CREATE TABLE TUserDeptReport( " _
                   & "JID int IDENTITY(1,1),   " _
                        & "JUserID int REFERENCES TUser(JID) ON DELETE CASCADE,   " _
                        & "JDeptID int REFERENCES TDepartment(JID) ON DELETE CASCADE,  PRIMARY KEY(JID),  " _
                        & "Constraint JUserReportID   unique  (JUserID,JDeptID))"
               Me.PRunTransCmd(SQL)
           End If
           ' Same pattern as TUserDeptReport, linking suppliers in TSupClient to departments with
           ' one row per pair.
           If Me.PSelectDSWithTrans("sysobjects", " where name = 'TSupplyDept'").Tables(0).Rows.Count <= 0 Then
               SQL = "CREATE TABLE TSupplyDept(  " _
                   & "JID int IDENTITY(1,1),   " _
                        & "JSupplyID int REFERENCES TSupClient(JID) ON DELETE CASCADE,   " _
                        & "JDeptID int REFERENCES TDepartment(JID) ON DELETE CASCADE,  " _
                        & "PRIMARY KEY(JID),  Constraint JSupplyDeptID   unique  (JSupplyID,JDeptID))"
               Me.PRunTransCmd(SQL)
           End If
           SQL = "alter table TSupClient alter column JDeptID int null"
           Me.PRunTransCmd(SQL)
           ' With no column list, SQL Server skips the identity column, so the selected JID and
           ' JDeptID fill JSupplyID and JDeptID; only suppliers with JFunctionID 30800 are copied.
           ' A pair already present in the table violates the unique constraint and makes the
           ' statement fail.
           SQL = "Insert into TSupplyDept Select JID,JDeptID from TSupClient Where JFunctionID=30800"
           Me.PRunTransCmd(SQL)
           ' Copies every user-department pair from TUserDeptFunc; duplicate pairs in the source,
           ' or rows left by an earlier run, would break the unique constraint.
           SQL = "insert into TUserDeptReport select JUserID,JDeptID from TUserDeptFunc"
           Me.PRunTransCmd(SQL)
           ' The column is added only when the table exists and lacks it, so repeating the step
           ' adds nothing. Adding a nullable column with a default leaves existing rows NULL,
           ' which is why the following update sets them to 0. That update runs as a separate
           ' command, so the new column is already defined when it is compiled.
           SQL = "if exists (Select * From sysobjects where name ='TSaveCard')  " _
               & "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JHandleID' and id = (Select id From sysobjects where name ='TSaveCard')) " _
               & "ALTER TABLE TSaveCard ADD JHandleID int default 0 "
           Me.PRunTransCmd(SQL)
           SQL = "update TSaveCard set JHandleID =0"
           Me.PRunTransCmd(SQL)

           ' Same guarded add-then-zero pattern as JHandleID, here for a decimal price column on
           ' TStockIOGrid.
           SQL = "if exists (Select * From sysobjects where name ='TStockIOGrid')  " _
               & "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JClrPrice' and id = (Select id From sysobjects  " _
               & " where name ='TStockIOGrid')) " _
               & "ALTER TABLE TStockIOGrid ADD JClrPrice decimal(18,6) default 0"
           Me.PRunTransCmd(SQL)
           SQL = "update TStockIOGrid set JClrPrice =0"
           Me.PRunTransCmd(SQL)

           SQL = "if exists (Select * From sysobjects where name ='TGoods') " _
               & "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JPosIntegral' and id = (Select id From sysobjects  " _
               & " where name ='TGoods')) " _
               & "ALTER TABLE TGoods ADD JPosIntegral int default 0"
           Me.PRunTransCmd(SQL)
           SQL = "update TGoods set JPosIntegral=0"
           Me.PRunTransCmd(SQL)
           SQL = "if exists (Select * From sysobjects where name ='TMemberCard') " _
               & "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JMemParentID' and id = (Select id From sysobjects " _
               & " where name ='TMemberCard')) " _
               & "ALTER TABLE TMemberCard ADD JMemParentID int default 0"
           Me.PRunTransCmd(SQL)
           SQL = "update TMemberCard set JMemParentID=0"
           Me.PRunTransCmd(SQL)

           SQL = "if exists (Select * From sysobjects where name ='TDepartment') " _
               & "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JIndieDeptID' and id = (Select id From sysobjects " _
               & " where name ='TDepartment')) " _
               & "ALTER TABLE TDepartment ADD JIndieDeptID int default 0"
           Me.PRunTransCmd(SQL)
           ' The four TDepartment updates run in order: all rows reset to 0, type 2 takes its
           ' parent's JID, types 1, 20 and 30 take their own JID, and other types stay 0. For
           ' example, a type 2 department under parent 3 gets 3. A type 20 department with JID 12
           ' gets 12 before being moved under JID 1, so the reparenting leaves its JIndieDeptID
           ' unchanged.
           SQL = "update TDepartment set JIndieDeptID=0"
           Me.PRunTransCmd(SQL)
           SQL = "update TDepartment set JIndieDeptid=JParentID where JDeptType =2"
           Me.PRunTransCmd(SQL)
           SQL = "update TDepartment set JIndieDeptid=JID where JDeptType in (1,20,30)"
           Me.PRunTransCmd(SQL)
           SQL = "update TDepartment set JParentID =1 where JDeptType =20"
           Me.PRunTransCmd(SQL)

           '增加功能
           iArr1 = New Integer() {1}
           ' The three arrays are index-aligned: entry i is (iArr1(i), iArr2(i), iArr3(i)). Here
           ' that is a single entry for function 30061 with value 35010.
           iArr2 = New Integer() {30061}
           iArr3 = New Integer() {35010}
           Me.PInsUserFuncValue(iArr1, iArr2, iArr3)

           ' The same function entry, for groups 1 and 2.
           iArr1 = New Integer() {1, 2}
           iArr2 = New Integer() {30061, 30061}
           iArr3 = New Integer() {35010, 35010}
           Me.PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

           '增加打印
           iArr1 = New Integer() {1, 1, 1 _
                               , 1, 1, 1 _
                               , 1, 1, 1}
           ' Nine entries: each of functions 61221, 61220 and 61219 paired with 35050, 35051 and
           ' 35060.
           iArr2 = New Integer() {61221, 61221, 61221 _
                          , 61220, 61220, 61220 _
                          , 61219, 61219, 61219}
           iArr3 = New Integer() {35050, 35051, 35060 _
                             , 35050, 35051, 35060 _
                             , 35050, 35051, 35060}
           Me.PInsUserFuncValue(iArr1, iArr2, iArr3)

           ' Eighteen entries covering groups 1 and 2 for the same three functions and three
           ' values; blocks of three keep the group, function and value arrays aligned.
           iArr1 = New Integer() {1, 1, 1 _
                               , 1, 1, 1 _
                               , 2, 2, 2 _
                               , 2, 2, 2 _
                               , 1, 1, 1 _
                               , 2, 2, 2}
           iArr2 = New Integer() {61221, 61221, 61221 _
                               , 61220, 61220, 61220 _
                               , 61221, 61221, 61221 _
                               , 61220, 61220, 61220 _
                            , 61219, 61219, 61219 _
                            , 61219, 61219, 61219}

           iArr3 = New Integer() {35050, 35051, 35060 _
                                , 35050, 35051, 35060 _
                                , 35050, 35051, 35060 _
                                , 35050, 35051, 35060 _
                                , 35050, 35051, 35060 _
                                , 35050, 35051, 35060}
           Me.PInsUserGroupFuncValue(iArr1, iArr2, iArr3)


           ' One column entry for function 1206 at position 105, naming the JClrPrice field added
           ' above with width 20; unlike the print columns below, its last two flags are 0.
           iArr1 = New Integer() {1206}
           iArr2 = New Integer() {105}
           sArr3 = New String() {"'JClrPrice'"}
           sArr4 = New String() {"'结算单价'"}
           sArr5 = New String() {"'结算单价'"}
           iArr6 = New Integer() {20}
           iArr7 = New Integer() {0}
           iArr8 = New Integer() {0}
           Me.PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

           ' Eight print columns for function 61220, numbered 5 to 40 in steps of five, with field
           ' names, captions, empty strings, widths and two flags of 1. The string values carry
           ' their own single quotes.
           iArr1 = New Integer() {61220, 61220 _
                               , 61220, 61220 _
                               , 61220, 61220 _
                               , 61220, 61220}
           iArr2 = New Integer() {5, 10, 15, 20, 25, 30, 35, 40}
           sArr3 = New String() {"'JCode'", "'JName'", "'JModel'", "'JUnit'", "'JSaleQty'", "'JSaleAmt'" _
                                 , "'JClrAmt'", "'JRequitalAmt'"}
           sArr4 = New String() {"'编号'", "'名称'", "'规格'", "'单位'", "'销售数量'", "'销售金额'" _
                                 , "'结算金额'", "'酬金'"}
           sArr5 = New String() {"''", "''", "''", "''", "''", "''", "''", "''"}
           iArr6 = New Integer() {25, 35, 25, 15, 25, 25, 25, 25}
           iArr7 = New Integer() {1, 1, 1, 1, 1, 1, 1, 1}
           iArr8 = New Integer() {1, 1, 1, 1, 1, 1, 1, 1}
           Me.PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

           ' Same layout for function 61221, with a different set of amount columns after
           ' JSaleQty.
           iArr1 = New Integer() {61221, 61221 _
                                     , 61221, 61221 _
                                     , 61221, 61221 _
                                     , 61221, 61221}
           iArr2 = New Integer() {5, 10, 15, 20, 25, 30, 35, 40}
           sArr3 = New String() {"'JCode'", "'JName'", "'JModel'", "'JUnit'", "'JSaleQty'", "'JClrAmt'" _
                                 , "'JCostAmt'", "'JClrGPAmt'"}
           sArr4 = New String() {"'编号'", "'名称'", "'规格'", "'单位'", "'销售数量'", "'结算金额'" _
                                 , "'成本'", "'收入金额'"}
           sArr5 = New String() {"''", "''", "''", "''", "''", "''", "''", "''"}
           iArr6 = New Integer() {25, 35, 25, 15, 25, 25, 25, 25}
           iArr7 = New Integer() {1, 1, 1, 1, 1, 1, 1, 1}
           iArr8 = New Integer() {1, 1, 1, 1, 1, 1, 1, 1}
           Me.PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

           ' Nine columns for function 61219; the extra ninth, JSingleGPPercent at 45, is narrower
           ' at 20.
           iArr1 = New Integer() {61219, 61219 _
                               , 61219, 61219 _
                               , 61219, 61219 _
                               , 61219, 61219 _
                               , 61219}
           iArr2 = New Integer() {5, 10, 15, 20, 25, 30, 35, 40, 45}
           sArr3 = New String() {"'JCode'", "'JName'", "'JModel'", "'JUnit'", "'JSaleQty'", "'JSaleAmt'" _
                                 , "'JCostAmt'", "'JGPAmt'", "'JSingleGPPercent'"}
           sArr4 = New String() {"'编号'", "'名称'", "'规格'", "'单位'", "'销售数量'", "'销售金额'" _
                                 , "'成本'", "'毛利'", "'毛利率'"}

           sArr5 = New String() {"''", "''", "''", "''", "''", "''", "''", "''", "''"}
           iArr6 = New Integer() {25, 35, 25, 15, 25, 25, 25, 25, 20}
           iArr7 = New Integer() {1, 1, 1, 1, 1, 1, 1, 1, 1}
           iArr8 = New Integer() {1, 1, 1, 1, 1, 1, 1, 1, 1}
           Me.PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

           '纸张
           iArr1 = New Integer() {61220, 61221, 61219}
           ' One A4 page setup for each of the three report functions, with each size array
           ' aligned by index to iArr1.
           sArr2 = New String() {"'A4'", "'A4'", "'A4'"}
           iArr2 = New Integer() {0, 0, 0} '边距
           iArr3 = New Integer() {150, 150, 150} '打印高度
           iArr4 = New Integer() {150, 150, 150} '打印宽度
           iArr5 = New Integer() {200, 200, 200} '表头高度
           iArr6 = New Integer() {200, 200, 200} '表尾高度
           Me.PInsTPageSetupValue(iArr1, sArr2, iArr2, iArr3, iArr4, iArr5, iArr6)

           ' CREATE VIEW fails when the name already exists, so each view is dropped first and
           ' then recreated with the current definition.
           If Me.PSelectDSWithTrans("sysobjects", " where name = 'VGoodsClassDisc'").Tables(0).Rows.Count > 0 Then
               SQL = " Drop View VGoodsClassDisc"
               Me.PRunTransCmd(SQL)
           End If
           ' The left joins keep discount rows whose JDeptID or JClassID is 0 and matches nothing.
           ' A 0 department shows as 全部 (all), and a 0 class shows an empty code and name. The
           ' split strings 'the' and 'n' join into 'then'.
           SQL = "Create View VGoodsClassDisc as" _
               & " select" _
               & "     TGoodsClassDisc.JID," _
               & "     TGoodsClassDisc.JDeptID," _
               & "   JDeptName =case TGoodsClassDisc.JDeptID when 0 then '全部' else TDepartment.JClassName end," _
               & "   TGoodsClassDisc.JClassID," _
               & "     JClassCode= case TGoodsClassDisc.JClassID when 0 the" _
               & "n '' else TBasicsort.JClassCode end," _
               & "   JClassName= case TGoodsClassDisc.JClassID when 0 then '' else TBasicsort.JClassName end," _
               & "   TGoodsClassDisc.JDiscRate," _
               & "      TGoodsClassDisc.JMemberJoin," _
               & "     TGoodsClassDisc.JBeginDate," _
               & "      TGoodsClassDisc.JEndDate," _
               & "     TGoodsClassDisc.JChooseID" _
               & " From TGoodsClassDisc LEFT OUTER JOIN TDepartment on TGoodsClassDisc.JDeptID = TDepartment.JID" _
               & "     LEFT OUTER JOIN TBasicsort on TGoodsClassDisc.JClassID = TBasicsort.JID  "
           Me.PRunTransCmd(SQL)
           If Me.PSelectDSWithTrans("sysobjects", " where name = 'VDeptRelation'").Tables(0).Rows.Count > 0 Then
               SQL = " Drop View VDeptRelation"
               Me.PRunTransCmd(SQL)
           End If
           ' Maps each department with JDeptType above 0 to the JIndieDeptID computed above; type
           ' 0 departments are left out.
           SQL = "CREATE VIEW VDeptRelation as " _
               & "select JIndieDeptID,JID as JDeptID from TDepartment where JDeptType>0"
           Me.PRunTransCmd(SQL)
           If Me.PSelectDSWithTrans("sysobjects", " where name = 'VUserDeptReportByAll'").Tables(0).Rows.Count > 0 Then
               SQL = " Drop View VUserDeptReportByAll"
               Me.PRunTransCmd(SQL)
           End If
           ' The derived table TDeptWithInner pairs each type 0 department with its parent and
           ' each other department with itself. A user granted department X therefore gets a row
           ' for X when X has a type above 0, plus one row for each type 0 department whose parent
           ' is X. For example, a grant of JID 5 (type 1) with type 0 children 8 and 9 yields rows
           ' for 5, 8 and 9. A grant with no match keeps one row with NULL department columns.
           SQL = "Create View VUserDeptReportByAll as select TUser.JUserCode,TUser.JUserName,TUserDeptReport.JID,TUserDeptReport.JUserID," _
               & " TUser.JNoUse,TDeptWithInner.JDeptID,TDepartment.JDeptType,TDepartment.JClassCode,TDepartment.JClassName" _
               & " From TUserDeptReport " _
               & " LEFT OUTER JOIN TUser on TUserDeptReport.JUserID = TUser.JID" _
               & " LEFT OUTER JOIN " _
               & " (select JParentID as JID,JID as JDeptID from TDepartment where JDeptType=0 union all" _
               & " select JID,JID as JDeptID from TDepartment where JDeptType>0) as TDeptWithInner on TDeptWithInner.JID = TUserDeptReport.JDeptID" _
               & " LEFT OUTER JOIN TDepartment on TDeptWithInner.JDeptID = TDepartment.JID"
           Me.PRunTransCmd(SQL)
       End Sub

       ''' <summary>
       ''' Renumbers the column entries of function 61805 and inserts a barcode column among them.
       ''' </summary>
       Private Sub PAfterCreate5_6_20060526()
           Dim SQL As String

           ' Multiplying by ten opens gaps: numbers 1, 2 and 3 become 10, 20 and 30, so the 15
           ' passed below sits between the first two. The update is unconditional, so each call
           ' scales the numbers again.
           SQL = "update TBodyCol set JNameNumber=JNameNumber*10 where JFunctionID=61805"
           Me.PRunTransCmd(SQL)

           '条码
           iArr1 = New Integer() {61805}
           iArr2 = New Integer() {15}
           sArr3 = New String() {"'JBarCode'"}
           sArr4 = New String() {"'条形码'"}
           sArr5 = New String() {"''"}
           iArr6 = New Integer() {25}
           iArr7 = New Integer() {1}
           iArr8 = New Integer() {1}
           Me.PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

       End Sub

       ''' <summary>
       ''' Adds a settlement price column to TGoods, then the function, column and page entries for
       ''' function 61609.
       ''' </summary>
       Private Sub PAfterCreate5_6_20060527()
           Dim SQL As String

           ' Guarded add-then-zero, as for TStockIOGrid.JClrPrice.
           SQL = "if exists (Select * From sysobjects where name ='TGoods') " _
               & "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JClrPrice' and id = (Select id From sysobjects  " _
               & " where name ='TGoods')) " _
               & "ALTER TABLE TGoods ADD JClrPrice decimal(18,6) default 0"
           Me.PRunTransCmd(SQL)
           SQL = "update TGoods set JClrPrice=0"
           Me.PRunTransCmd(SQL)

           '增加结算价
           iArr1 = New Integer() {1, 1, 1}
           ' Function 61609 with values 35050, 35051 and 35060, followed below by the same three
           ' for groups 1 and 2.
           iArr2 = New Integer() {61609, 61609, 61609}
           iArr3 = New Integer() {35050, 35051, 35060}
           Me.PInsUserFuncValue(iArr1, iArr2, iArr3)

           iArr1 = New Integer() {1, 1, 1, 2, 2, 2}
           iArr2 = New Integer() {61609, 61609, 61609 _
                               , 61609, 61609, 61609}
           iArr3 = New Integer() {35050, 35051, 35060 _
                               , 35050, 35051, 35060}
           Me.PInsUserGroupFuncValue(iArr1, iArr2, iArr3)


           '结算价表头
           iArr1 = New Integer() {30900, 61609, 61609 _
                               , 61609, 61609, 61609 _
                               , 61609}
           ' The first entry adds JClrPrice to function 30900 at position 77, with width 80 and a
           ' non-empty fifth value. The other six build the 61609 layout, numbered 10 to 60.
           iArr2 = New Integer() {77, 10, 20, 30, 40, 50, 60}
           sArr3 = New String() {"'JClrPrice'", "'JDeptCode'", "'JDeptName'", "'JOpenAmt'", "'JCurrentInAmt'", "'JCurrentOutAmt'" _
                                 , "'JEndAmt'"}
           sArr4 = New String() {"'结算价'", "'编码'", "'名称'", "'期初余额'", "'本期增加'", "'本期减少'", "'期末余额'"}
           sArr5 = New String() {"'结算价'", "''", "''", "''", "''", "''", "''"}
           iArr6 = New Integer() {80, 25, 50, 25, 25, 25, 25}
           iArr7 = New Integer() {1, 1, 1, 1, 1, 1, 1}
           iArr8 = New Integer() {1, 1, 1, 1, 1, 1, 1}
           Me.PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

           '纸张
           iArr1 = New Integer() {61609}
           ' One A4 page setup for 61609, with the same sizes as the three 0518 reports.
           sArr2 = New String() {"'A4'"}
           iArr2 = New Integer() {0} '边距
           iArr3 = New Integer() {150} '打印高度
           iArr4 = New Integer() {150} '打印宽度
           iArr5 = New Integer() {200} '表头高度
           iArr6 = New Integer() {200} '表尾高度
           Me.PInsTPageSetupValue(iArr1, sArr2, iArr2, iArr3, iArr4, iArr5, iArr6)

       End Sub
#End Region


End Class
