' Upgrades an existing accounting database in one ordered run of SQL statements, sent through
' PRunTransCmd and read back through PSelectDSWithTrans. It creates TAccForBillTrans and seeds it
' with per-department rows. It then walks the department tree to fill TDepartment.JIndieDeptID and
' adds link columns to several bill tables. Next it inserts list-column and user-function rows,
' and finally drops and recreates a set of views. The order matters: the mapping table and the new
' TAccBill column must exist before the views that select them are created.
Partial Public Class AccountSet
    ''' <summary>
    ''' Takes no arguments and returns nothing; every change is a raw SQL string built in LSQL. Only
    ''' the view steps check whether their object already exists. CREATE TABLE and ALTER TABLE ADD
    ''' fail when the table or column is already there, so the method expects a database that has
    ''' not yet been through this upgrade.
    ''' </summary>
    Private Sub PAfterCreate6_2_20070130()
        ' LSQL is reused for every statement. Each assignment replaces the previous text, so a
        ' statement runs only through the PRunTransCmd call that follows its own assignment.
        Dim LSQL As String
        '生成多部门科目对照方案表的id列，可插入一行,自己再插值到这个ID列
        LSQL = "create table TAccForBillTrans( " & _
            "JID int identity(1,1), " & _
            "JDeptID int REFERENCES TDepartment(JID) ON DELETE CASCADE, " & _
            "JFunctionID int default 0, " & _
            "JItemID int default 0, " & _
            "JItemName varchar(60) default '', " & _
            "JAccID int default 0, " & _
            "JAccID2 int default 0, " & _
            "JAccID3 int default 0, " & _
            "JAccID4 int default 0, " & _
            "JAccID5 int default 0, " & _
            "JAccID6 int default 0, " & _
           "primary key(JID), " & _
             "Constraint UDeptFuncItemID unique  (JDeptID,JFunctionID,JItemID))"
        ' The unique constraint allows one row per department, function and item. Every seed row
        ' below leaves JItemID at its default of 0, so each department can hold only one seed row
        ' per JFunctionID. Because of ON DELETE CASCADE, deleting a TDepartment row also deletes
        ' its mapping rows. Every account column defaults to 0. This table must exist before the
        ' views at the end are created, because VAccForBank and the later views select from it.
        Me.PRunTransCmd(LSQL)


        ' LDs and LDr are shared by both department loops. LDs is reassigned at the second query,
        ' so the first result set is not used after its loop ends.
        Dim LDs As DataSet
        Dim LDr As DataRow

        ' The arguments are table, column list and a WHERE clause, and the rows come back in
        ' Tables(0). Only departments whose JDeptType is 1, 20 or 30 get seed rows; all other
        ' types get none here.
        LDs = Me.PSelectDSWithTrans("TDepartment", "JID", _
            " where JDeptType in (1,20,30)")
        '仓库，货位，零售点
        For Each LDr In LDs.Tables(0).Rows
            ' Builds thirteen INSERT statements in one string, each for the current department
            ' with a different JFunctionID and a JAccID of 0. For example, department 5 gets rows
            ' (5,217101,0), (5,217103,0) and so on through (5,121001,0). Each seed row leaves
            ' JItemID at 0, so running this twice for the same department would break
            ' UDeptFuncItemID.
            LSQL = "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) " & _
                "values(" & LDr("JID") & ",217101,'应交税金--进项税',0) " & _
                "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) " & _
                "values(" & LDr("JID") & ",217103,'应交税金--销项税',0) " & _
                "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) " & _
                "values(" & LDr("JID") & ",113101,'应收账款科目',0) " & _
                "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) " & _
                "values(" & LDr("JID") & ",212101,'应付账款科目',0) " & _
                "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) " & _
                "values(" & LDr("JID") & ",110402,'盘盈对方科目',0) " & _
                "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) " & _
                "values(" & LDr("JID") & ",120402,'盘亏对方科目',0) " & _
                "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) " & _
                "values(" & LDr("JID") & ",140102,'成本调价对方科目',0) " & _
                "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) " & _
                "values(" & LDr("JID") & ",140402,'采购调价对方科目',0) " & _
                "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) " & _
                "values(" & LDr("JID") & ",150101,'付款返利科目',0) " & _
                "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) " & _
                "values(" & LDr("JID") & ",150201,'收款返利科目',0) " & _
                "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) " & _
                "values(" & LDr("JID") & ",140602,'委托代销调价对方科目',0) " & _
                "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) " & _
                "values(" & LDr("JID") & ",111002,'组装人工对方科目',0) " & _
                "insert TAccForBillTrans(JDeptID,JFunctionID,JItemName,JAccID) " & _
                "values(" & LDr("JID") & ",121001,'组装拆卸差价科目',0)"

            ' Sends one batch per department, so N matching departments cost N round trips and add
            ' 13·N rows. If no department matches, the loop does nothing and the table stays
            ' empty.
            Me.PRunTransCmd(LSQL)
        Next

        ' LInt holds the id of the next ancestor to look up. LIntDept holds the type of the last
        ' row read, and LIntIndieDept holds the result written for the current department.
        Dim LInt As Integer
        Dim LIntDept As Integer
        Dim LIntIndieDept As Integer
        Dim LDsParent As DataSet

        ' Only departments of type 0 are reassigned here; other types keep whatever JIndieDeptID
        ' they already had. The " * " column list brings back whole rows, but only JID, JParentID
        ' and JDeptType are read.
        LDs = Me.PSelectDSWithTrans("TDepartment", " * ", " where JDeptType =0")
        '更新部门表的独立核算部门，即向上第一个部门类型为1的记录。
        For Each LDr In LDs.Tables(0).Rows
            ' The walk starts at the parent, so the department's own row is never a candidate.
            ' Converting JParentID to Integer throws if the column holds DBNull.
            LInt = LDr("JParentID")
            ' Every row here has type 0, so LIntDept starts at 0 and the loop body runs at least
            ' once. Each pass sets LIntIndieDept in one of its two branches, so no value carries
            ' over from the previous department.
            LIntDept = LDr("JDeptType")
            ' Worked example: department 12 (type 0) has parent 7 (type 20), and 7 has parent 3
            ' (type 1). The first pass reads row 7, so LIntIndieDept = 7 and LInt = 3. The second
            ' pass reads row 3, so LIntIndieDept = 3, and its type 1 stops the loop. JIndieDeptID
            ' becomes 3. The loop also ends when a parent id matches no row, and JIndieDeptID
            ' then becomes 0.
            Do While LIntDept <> 1
                ' Runs one SELECT per ancestor step. A department three levels below its type-1
                ' ancestor therefore costs three queries before its UPDATE.
                LDsParent = Me.PSelectDSWithTrans("TDepartment", " JID,JParentID,JDeptType ", _
                    " where JID =" & LInt)
                If LDsParent.Tables(0).Rows.Count > 0 Then
                    ' All three values come from the same ancestor row. The type is tested by the
                    ' Do While condition, the parent id becomes the next lookup, and the JID
                    ' becomes the candidate answer if that type is 1.
                    LIntDept = LDsParent.Tables(0).Rows(0)("JDeptType")
                    LInt = LDsParent.Tables(0).Rows(0)("JParentID")
                    LIntIndieDept = LDsParent.Tables(0).Rows(0)("JID")
                Else
                    ' Reached when a lookup returns no row, for example a parent id of 0 that
                    ' matches no department. The stored value is then 0 instead of the last
                    ' ancestor that was found.
                    LIntIndieDept = 0
                    Exit Do
                End If
            Loop
            ' Writes the first type-1 ancestor found by the loop as this department's independent
            ' accounting unit, or 0 when the parent chain ends without one.
            LSQL = "Update TDepartment Set JIndieDeptID =" & _
                LIntIndieDept & " Where JID =" & LDr("JID")

            ' Issues one UPDATE per type-0 department, keyed by its own JID.
            Me.PRunTransCmd(LSQL)

        Next

        ' On SQL Server, adding a nullable column with a DEFAULT leaves existing rows NULL; the
        ' default applies only to later inserts. The UPDATE that follows sets every existing row
        ' to 0. The two statements are sent as separate commands so the UPDATE is compiled after
        ' the column exists.
        LSQL = "alter table TStockIOBill add JAccBillID int default 0"
        Me.PRunTransCmd(LSQL)
        LSQL = "update TStockIOBill set JAccBillID=0"
        ' This call and the TStockIOGrid update are the only places that pass 240 as a second
        ' argument to PRunTransCmd. Both statements touch every row of a stock table.
        Me.PRunTransCmd(LSQL, 240)

        ' The same add-then-zero pattern repeats for TConstructionBill, TAdjBill, TPayCollectBill,
        ' TIncomeExpensesBill, TBankTransBill and TInOneAccBill. After this, each of the seven
        ' bill tables has a JAccBillID of 0 on all existing rows.
        LSQL = "alter table TConstructionBill add JAccBillID int default 0"
        Me.PRunTransCmd(LSQL)
        LSQL = "update TConstructionBill set JAccBillID=0"
        Me.PRunTransCmd(LSQL)

        LSQL = "alter table TAdjBill add JAccBillID int default 0"
        Me.PRunTransCmd(LSQL)
        LSQL = "update TAdjBill set JAccBillID=0"
        Me.PRunTransCmd(LSQL)

        LSQL = "alter table TPayCollectBill add JAccBillID int default 0"
        Me.PRunTransCmd(LSQL)
        LSQL = "update TPayCollectBill set JAccBillID=0"
        Me.PRunTransCmd(LSQL)

        LSQL = "alter table TIncomeExpensesBill add JAccBillID int default 0"
        Me.PRunTransCmd(LSQL)
        LSQL = "update TIncomeExpensesBill set JAccBillID=0"
        Me.PRunTransCmd(LSQL)

        LSQL = "alter table TBankTransBill add JAccBillID int default 0"
        Me.PRunTransCmd(LSQL)
        LSQL = "update TBankTransBill set JAccBillID=0"
        Me.PRunTransCmd(LSQL)

        LSQL = "alter table TInOneAccBill add JAccBillID int default 0"
        Me.PRunTransCmd(LSQL)
        LSQL = "update TInOneAccBill set JAccBillID=0"
        Me.PRunTransCmd(LSQL)

        ' TAccBill gets JAutoBillID, which VAccBill selects further down. This column must be
        ' added before that view is created, or CREATE VIEW fails on the unknown column.
        LSQL = "alter table TAccBill add JAutoBillID int default 0"
        Me.PRunTransCmd(LSQL)
        LSQL = "update TAccBill set JAutoBillID = 0"
        Me.PRunTransCmd(LSQL)

        ' Same add-then-zero pattern, applied to the TAccGrid rows through JUseID.
        LSQL = "alter table TAccGrid add JUseID int default 0"
        Me.PRunTransCmd(LSQL)
        LSQL = "update TAccGrid set JUseID = 0"
        Me.PRunTransCmd(LSQL)

        ' decimal(18,6) keeps six digits after the point and twelve before it. For example, 1234.5
        ' is stored as 1234.500000. The UPDATE after it replaces the NULLs that existing rows
        ' receive.
        LSQL = "alter table TStockIOGrid add JStockOutQty decimal(18,6) default 0"
        Me.PRunTransCmd(LSQL)
        LSQL = "update TStockIOGrid set JStockOutQty=0"
        Me.PRunTransCmd(LSQL, 240)

        ' Each INSERT adds one list column for a JFunctionID, with JNameNumber numbered 10 to 60
        ' in steps of 10. Every column is 100 wide and has JIsPrint and JIsDisp set to 1.
        ' JTextAlignID is 1 for the text fields and 7 for the amount field JBillAmt. All six rows
        ' for one function go in one batch.
        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110100,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110100,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110100,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110100,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110100,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110100,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)
        ' Function 110200 gets exactly the same six rows as 110100; only JFunctionID changes.
        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110200,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110200,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110200,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110200,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110200,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110200,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        ' The blocks for 110400, 110600, 110800, 110900 and 119900 repeat the same six-column
        ' layout unchanged. Each is sent as its own command.
        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110400,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110400,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110400,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110400,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110400,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110400,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110600,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110600,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110600,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110600,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110600,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110600,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110800,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110800,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110800,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110800,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110800,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110800,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110900,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110900,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110900,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110900,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110900,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(110900,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(119900,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(119900,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(119900,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(119900,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(119900,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(119900,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        ' The 120100 to 129900 blocks use the same six-column layout again: date, bill code,
        ' department, counterpart, handler and amount.
        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120100,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120100,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120100,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120100,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120100,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120100,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)
        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120200,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120200,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120200,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120200,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120200,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120200,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120400,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120400,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120400,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120400,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120400,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120400,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120600,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120600,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120600,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120600,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120600,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120600,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120800,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120800,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120800,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120800,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120800,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120800,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120900,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120900,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120900,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120900,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120900,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(120900,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(129900,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(129900,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(129900,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(129900,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(129900,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(129900,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        ' The 140100, 140200, 140400, 140500 and 140600 blocks keep the same six-column layout.
        ' Only these five functions in the 140 range get rows.
        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140100,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140100,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140100,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140100,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140100,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140100,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140200,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140200,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140200,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140200,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140200,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140200,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140400,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140400,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140400,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140400,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140400,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140400,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140500,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140500,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140500,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140500,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140500,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140500,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140600,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140600,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140600,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140600,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140600,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(140600,60,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        ' The 150100 layout has nine rows instead of six. JBillAmt is replaced by JClrAmt at 60,
        ' followed by JDiscAmt at 70, JSheetNumber at 80 and JSettlementName at 90. Both amount
        ' columns use alignment 7.
        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150100,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150100,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150100,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150100,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150100,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150100,60,'JClrAmt','结算金额','结算金额',100,1,1,7) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150100,70,'JDiscAmt','折扣额','折扣额',100,1,1,7) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150100,80,'JSheetNumber','票据号','票据号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150100,90,'JSettlementName','结算方式','结算方式',100,1,1,1)"
        Me.PRunTransCmd(LSQL)
        ' Function 150200 takes the same nine-row layout as 150100.
        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150200,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150200,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150200,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150200,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150200,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150200,60,'JClrAmt','结算金额','结算金额',100,1,1,7) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150200,70,'JDiscAmt','折扣额','折扣额',100,1,1,7) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150200,80,'JSheetNumber','票据号','票据号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150200,90,'JSettlementName','结算方式','结算方式',100,1,1,1)"
        Me.PRunTransCmd(LSQL)


        ' Function 150700 takes the nine-row layout; there is one blank line before this block but
        ' no other change.
        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150700,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150700,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150700,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150700,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150700,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150700,60,'JClrAmt','结算金额','结算金额',100,1,1,7) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150700,70,'JDiscAmt','折扣额','折扣额',100,1,1,7) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150700,80,'JSheetNumber','票据号','票据号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150700,90,'JSettlementName','结算方式','结算方式',100,1,1,1)"
        Me.PRunTransCmd(LSQL)

        ' Function 150800 follows the nine-row layout. Its row 70 uses the field name JDisc, so
        ' the list shows whatever column of that name the bill query returns.
        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150800,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150800,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150800,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150800,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150800,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150800,60,'JClrAmt','结算金额','结算金额',100,1,1,7) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150800,70,'JDisc','折扣额','折扣额',100,1,1,7) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150800,80,'JSheetNumber','票据号','票据号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150800,90,'JSettlementName','结算方式','结算方式',100,1,1,1)"
        Me.PRunTransCmd(LSQL)

        ' Function 150300 has eight rows. It keeps JBillAmt at 60 and then jumps to JSheetNumber
        ' at 80 and JSettlementName at 90, so JNameNumber 70 is not used.
        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150300,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150300,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150300,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150300,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150300,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150300,60,'JBillAmt','金额','金额',100,1,1,7) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150300,80,'JSheetNumber','票据号','票据号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150300,90,'JSettlementName','结算方式','结算方式',100,1,1,1)"
        Me.PRunTransCmd(LSQL)

        ' Function 150400 uses the same eight-row layout as 150300, again with no row at 70.
        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150400,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150400,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150400,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150400,40,'JSupClientName','往来单位','往来单位',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150400,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150400,60,'JBillAmt','金额','金额',100,1,1,7) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150400,80,'JSheetNumber','票据号','票据号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150400,90,'JSettlementName','结算方式','结算方式',100,1,1,1)"
        Me.PRunTransCmd(LSQL)

        ' Function 150600 has no bill code or counterpart column. Its six fields JBillDate,
        ' JDeptName, JPayBankName, JCollectBankName, JBillAmt and JSheetNumber are all columns
        ' that VBankTransBillBrow exposes further down.
        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150600,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150600,20,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150600,30,'JPayBankName','转出账户','转出账户',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150600,40,'JCollectBankName','转入账户','转入账户',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150600,50,'JBillAmt','金额','金额',100,1,1,7) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(150600,60,'JSheetNumber','票据号','票据号',100,1,1,1)"
        Me.PRunTransCmd(LSQL)

        ' Function 160100 puts JOperTypeName at 40 where the other layouts put JSupClientName. Its
        ' amount row is labelled differently but still reads JBillAmt with alignment 7.
        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(160100,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(160100,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(160100,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(160100,40,'JOperTypeName','业务类型','业务类型',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(160100,50,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(160100,60,'JBillAmt','单据金额','单据金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        ' Grants user 1 operation 35010 on functions 80122, 80123 and 80124 in one batch of three
        ' inserts.
        LSQL = "insert into TUserFunc (JUserID,JFunctionID,JOperationID) values(1,80122,35010) " & _
            "insert into TUserFunc (JUserID,JFunctionID,JOperationID) values(1,80123,35010) " & _
            "insert into TUserFunc (JUserID,JFunctionID,JOperationID) values(1,80124,35010)"
        Me.PRunTransCmd(LSQL)

        ' Function 111000 has five rows, with no counterpart column, so the handler moves up to 40
        ' and the amount to 50.
        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(111000,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(111000,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(111000,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(111000,40,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(111000,50,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        ' Function 121000 uses the same five-row layout as 111000.
        LSQL = "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(121000,10,'JBillDate','日期','日期',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(121000,20,'JBillCode','单据编号','单据编号',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(121000,30,'JDeptName','机构','机构',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(121000,40,'JHandleName','经办人','经办人',100,1,1,1) " & _
            "insert into TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID) values(121000,50,'JBillAmt','金额','金额',100,1,1,7)"
        Me.PRunTransCmd(LSQL)

        ' LBln is reused by each of the view existence checks that follow.
        Dim LBln As Boolean

        ' This two-argument call passes the table and a WHERE clause, and a count above 0 means an
        ' object with that name exists. The lowercase 'vaccbill' matches the view created as
        ' VAccBill only when the database collation is case-insensitive.
        LBln = Me.PSelectDSWithTrans("sysobjects", _
            " where name = 'vaccbill'").Tables(0).Rows.Count > 0
        If LBln Then
            ' The old view is dropped so that the CREATE VIEW below does not fail on an existing
            ' name. This drop-then-create pattern makes each view step repeatable.
            LSQL = " Drop View vaccbill"
            Me.PRunTransCmd(LSQL)
        End If
        ' Every join is a LEFT OUTER JOIN, so each TAccBill row appears once for each match and is
        ' never dropped for a missing reference. An id of 0 gives an empty name. For example,
        ' JMakerID 0 yields JMakerName ''. A nonzero id with no matching row yields NULL instead,
        ' because the CASE picks the joined column, which the outer join leaves empty.
        LSQL = "Create View VAccBill " & _
        "as select  TAccBill.JID, TAccBill.JBillType, " & _
        "JBillClassCode=case TAccBill.JBillType when 0 then '' else TAccBillClass.JClassCode end, " & _
        "JBillClassName=case TAccBill.JBillType when 0 then '' else TAccBillClass.JClassName end, " & _
        "TAccBill.JBillDate, TAccBill.JDeptID, " & _
        "JDeptName=case TAccBill.JDeptID when 0 then '' else TDepartment.JClassName end, " & _
        "TAccBill.JBillCode, TAccBill.JClipPages, TAccBill.JMakerID, " & _
        "JMakerName=case TAccBill.JMakerID when 0 then '' else TUserMakerID.JUserName end, " & _
        "TAccBill.JChkrID, " & _
        "JChkrName=case TAccBill.JChkrID when 0 then '' else TUserChkrID.JUserName end, " & _
        "TAccBill.JInputrID, " & _
        "JInputrName=case TAccBill.JInputrID when 0 then '' else TUserInputrID.JUserName end, " & _
        "TAccBill.JCashierID, " & _
        "JCashierName=case TAccBill.JCashierID when 0 then '' else TUserCashierID.JUserName end, " & _
        "TAccBill.JUseID, TAccBill.JAutoBillID " & _
        "From TAccBill " & _
        " left outer join TAccBillClass on TAccBill.JBillType=TAccBillClass.JID " & _
        "left outer join TDepartment on TAccBill.JDeptID=TDepartMent.JID " & _
        " left outer join  TUser as TUserMakerID on TAccBill.JMakerID=TUserMakerID.JID " & _
        "left outer join TUser as TUserChkrID on TAccBill.JChkrID=TUserChkrID.JID " & _
        "left outer join TUser as TUserInputrID on TAccBill.JInputrID=TUserInputrID.JID " & _
        "left outer join TUser as TUserCashierID on TAccBill.JCashierID=TUserCashierID.JID"
        ' This view selects TAccBill.JAutoBillID, so it depends on the ALTER TABLE above having
        ' run first in this method.
        Me.PRunTransCmd(LSQL)

        ' Checks for VAccForBank the same way, with the name compared exactly as written.
        LBln = Me.PSelectDSWithTrans("sysobjects", _
            " where name = 'VAccForBank'").Tables(0).Rows.Count > 0
        If LBln Then
            LSQL = " Drop View VAccForBank"
            Me.PRunTransCmd(LSQL)
        End If
        ' Lists each bank with its account mapping. JDeptID comes from VDeptRelation.JIndieDeptID,
        ' while the mapping join matches TAccForBillTrans.JDeptID against the bank's own
        ' TBank.JDeptID. JBankType 0 maps to 307101 and 1 to 307102; any other type gives a NULL
        ' JFunctionID. A bank with no mapping row shows JAccID 0 through isnull.
        LSQL = "create view VAccForBank " & _
            "as " & _
            "select JDeptID=VDeptRelation.JIndieDeptID, " & _
            "JFunctionID=case TBank.JBankType when 0 then 307101 when 1 then 307102 end, " & _
            "JItemID=TBank.JID," & _
            "JItemCode=TBank.JBankCode,JItemName=TBank.JBankName, " & _
            "JAccID=isnull(TmpAccForBillTrans.JAccID,0) " & _
            "from TBank " & _
            "left outer join VDeptRelation on VDeptRelation.JDeptID=TBank.JDeptID " & _
            "left outer join  " & _
            "  (select JDeptID,JItemID,JAccID from TAccForBillTrans " & _
            "where JFunctionID in (307101,307102)) as TmpAccForBillTrans " & _
            "on TmpAccForBillTrans.JDeptID=TBank.JDeptID " & _
            "and TmpAccForBillTrans.JItemID=TBank.JID"
        Me.PRunTransCmd(LSQL)

        ' Checks for VAccForIncomeExpenses before recreating it.
        LBln = Me.PSelectDSWithTrans("sysobjects", _
            " where name = 'VAccForIncomeExpenses'").Tables(0).Rows.Count > 0
        If LBln Then
            LSQL = " Drop View VAccForIncomeExpenses"
            Me.PRunTransCmd(LSQL)
        End If
        ' The inner SELECT cross joins every TIncomeExpenses item with every VDeptRelation row and
        ' keeps distinct independent departments. For example, 2 independent departments and 3
        ' items give 6 rows. JIsIncome 1 maps to 306101 and 0 to 306102. Unlike VAccForBank, the
        ' mapping is matched on the independent department id, and items with no mapping show
        ' JAccID 0.
        LSQL = "create view VAccForIncomeExpenses " & _
            "as " & _
            "select TmpDeptIncomeExpenses.JDeptID, " & _
            "JFunctionID=case TmpDeptIncomeExpenses.JIsIncome " & _
            "when 1 then 306101 " & _
            "when 0 then 306102 end, " & _
            "TmpDeptIncomeExpenses.JItemID,JItemCode=TmpDeptIncomeExpenses.JClassCode, " & _
            "JItemName=TmpDeptIncomeExpenses.JClassName,JAccID=isnull(TmpAccForBillTrans.JAccID,0) " & _
            "from  " & _
            "  (select distinct JDeptID=VDeptRelation.JIndieDeptID,TIncomeExpenses.JIsIncome," & _
            "JItemID=TIncomeExpenses.JID,  " & _
            "  TIncomeExpenses.JClassCode,TIncomeExpenses.JClassName  " & _
            "  from TIncomeExpenses,VDeptRelation)  as TmpDeptIncomeExpenses " & _
            "left outer join  " & _
            "  (select JDeptID,JItemID,JAccID " & _
            "  from TAccForBillTrans where JFunctionID in (306101,306102)) as TmpAccForBillTrans  " & _
            "on TmpAccForBillTrans.JDeptID=TmpDeptIncomeExpenses.JDeptID  " & _
            "and TmpAccForBillTrans.JItemID=TmpDeptIncomeExpenses.JItemID"
        Me.PRunTransCmd(LSQL)


        ' Checks for VAccForFixedAsset before recreating it.
        LBln = Me.PSelectDSWithTrans("sysobjects", _
            " where name = 'VAccForFixedAsset'").Tables(0).Rows.Count > 0
        If LBln Then
            LSQL = " Drop View VAccForFixedAsset"
            Me.PRunTransCmd(LSQL)
        End If
        ' Covers only TInOneAccount rows with JClassID 1501 and gives all of them the fixed
        ' JFunctionID 307201. Three account ids come from the mapping row matched on the item's
        ' own JDeptID and JID, and each becomes 0 when no mapping row exists.
        LSQL = "create view VAccForFixedAsset as select JDeptID=VDeptRelation.JIndieDeptID,JFunctionID=307201,JItemID=TInOneAccount.JID, JItemCode=TInOneAccount.JAccCode,JItemName=TInOneAccount.JAccName,JAccID=isnull(TmpAccForBillTrans.JAccID,0), JAccID2=isnull(TmpAccForBillTrans.JAccID2,0),JAccID3=isnull(TmpAccForBillTrans.JAccID3,0) from TInOneAccount left outer join VDeptRelation on VDeptRelation.JDeptID=TInOneAccount.JDeptID left outer join    (select JDeptID,JItemID,JAccID,JAccID2,JAccID3 from TAccForBillTrans where JFunctionID=307201) as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TInOneAccount.JDeptID and TmpAccForBillTrans.JItemID=TInOneAccount.JID where TInOneAccount.JClassID=1501"
        Me.PRunTransCmd(LSQL)

        ' Checks for VAccForDeferredCharge before recreating it.
        LBln = Me.PSelectDSWithTrans("sysobjects", _
            " where name = 'VAccForDeferredCharge'").Tables(0).Rows.Count > 0
        If LBln Then
            LSQL = " Drop View VAccForDeferredCharge"
            Me.PRunTransCmd(LSQL)
        End If
        ' Same shape as VAccForFixedAsset, but it filters on JClassID 1301 and uses JFunctionID
        ' 307301. It exposes only one account id, JAccID, which falls back to 0.
        LSQL = "create view VAccForDeferredCharge as select JDeptID=VDeptRelation.JIndieDeptID,JFunctionID=307301,JItemID=TInOneAccount.JID, JItemCode=TInOneAccount.JAccCode,JItemName=TInOneAccount.JAccName,JAccID=isnull(TmpAccForBillTrans.JAccID,0) from TInOneAccount left outer join VDeptRelation on VDeptRelation.JDeptID=TInOneAccount.JDeptID left outer join    (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=307301) as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TInOneAccount.JDeptID and TmpAccForBillTrans.JItemID=TInOneAccount.JID where TInOneAccount.JClassID=1301"
        Me.PRunTransCmd(LSQL)

        ' Checks for VAccForInOutType before recreating it.
        LBln = Me.PSelectDSWithTrans("sysobjects", _
            " where name = 'VAccForInOutType'").Tables(0).Rows.Count > 0
        If LBln Then
            LSQL = " Drop View VAccForInOutType"
            Me.PRunTransCmd(LSQL)
        End If
        ' Cross joins TInOutType with the independent departments in VDeptRelation, as the income
        ' and expense view does, but leaves out the types whose JID is 1 or 4. JInOutType 1 maps
        ' to 301601 and 2 to 301602; any other value gives a NULL JFunctionID. Missing mappings
        ' show JAccID 0.
        LSQL = "create view VAccForInOutType " & _
            "as " & _
            "select TmpDeptInOutType.JDeptID, " & _
            "JFunctionID=case TmpDeptInOutType.JInOutType " & _
            "when 1 then 301601 " & _
            "when 2 then 301602 end, " & _
            "TmpDeptInOutType.JItemID,JItemCode=TmpDeptInOutType.JClassCode, " & _
            "JItemName=TmpDeptInOutType.JClassName,JAccID=isnull(TmpAccForBillTrans.JAccID,0) " & _
            "from  " & _
            "  (select distinct JDeptID=VDeptRelation.JIndieDeptID,TInOutType.JInOutType,JItemID=TInOutType.JID,  " & _
            "  TInOutType.JClassCode,TInOutType.JClassName  " & _
            "  from TInOutType,VDeptRelation  " & _
            " where TInOutType.JID not in (1,4))  as TmpDeptInOutType " & _
            "left outer join  " & _
            "  (select JDeptID,JItemID,JAccID " & _
            "  from TAccForBillTrans where JFunctionID in (301601,301602)) as TmpAccForBillTrans  " & _
            "on TmpAccForBillTrans.JDeptID=TmpDeptInOutType.JDeptID  " & _
            "and TmpAccForBillTrans.JItemID=TmpDeptInOutType.JItemID"
        Me.PRunTransCmd(LSQL)

        ' Checks for VBankIOBillBrow before recreating it.
        LBln = Me.PSelectDSWithTrans("sysobjects", _
            " where name = 'VBankIOBillBrow'").Tables(0).Rows.Count > 0
        If LBln Then
            LSQL = " Drop View VBankIOBillBrow"
            Me.PRunTransCmd(LSQL)
        End If
        ' Builds a display row per TBankIOBill by joining TDepartment twice, once as itself and
        ' once aliased TSecondDeptID for the second department. A JUseID of -1 is shown with the
        ' void label and any other value with ''. JOperationType 1 to 4 map to four fixed labels,
        ' and anything else maps to ''. JInputrName has no zero check, so an unmatched input user
        ' gives NULL rather than ''.
        LSQL = "Create View VBankIOBillBrow   " & _
            "as select  " & _
            " TBankIOBill.JID, " & _
            " TBankIOBill.JBillType, " & _
            " TBankIOBill.JBillDate, " & _
            " TBankIOBill.JBillAmt, " & _
            " TBankIOBill.JDeptID, " & _
            " JDeptCode =case TBankIOBill.JDeptID when 0 then '' else TDepartment.JClassCode end, " & _
            " JDeptName =case TBankIOBill.JDeptID when 0 then '' else TDepartment.JClassName end, " & _
            " TBankIOBill.JSecondDeptID, " & _
            " JSecondDeptCode =case TBankIOBill.JSecondDeptID when 0 then '' else TSecondDeptID.JClassCode end, " & _
            " JSecondDeptName =case TBankIOBill.JSecondDeptID when 0 then '' else TSecondDeptID.JClassName end, " & _
            " TBankIOBill.JBankID, " & _
            " JBankName =case TBankIOBill.JBankID when 0 then '' else TBank.JBankName end, " & _
            " TBankIOBill.JUseID, " & _
            " JUseState=case TBankIOBill.JUseID when -1 then '作废' else '' end, " & _
            " JSheetNumber= isnull(TBankIOBill.JSheetNumber,''), " & _
            " JSettlementDaten= isnull(TBankIOBill.JSettlementDaten,''), " & _
            " TBankIOBill.JOperationType, " & _
            " JOperationTypeName=case TBankIOBill.JOperationType when 1 then '内部往来＿收入' when 2 then '内部往来＿支出' when 3 then '非内部往来＿收入' when 4 then '非内部往来＿支出' else '' end, " & _
            " TBankIOBill.JSettlementID, " & _
            " JSettlementName=case TBankIOBill.JSettlementID when 0 then '' else TSettlement.JClassName end, " & _
            " TBankIOBill.JInputrID, " & _
            " JInputrName=TUser.JUserName, " & _
            " TBankIOBill.JChkrID, " & _
            " JChkrName = case TBankIOBill.JChkrID When 0 then '' else TUserChkrID.JUserName end, " & _
            " TBankIOBill.JMemo  " & _
            " From TBankIOBill   " & _
            " LEFT OUTER JOIN TDepartment on TBankIOBill.JDeptID = TDepartment.JID  " & _
            " LEFT OUTER JOIN TDepartment as TSecondDeptID on TBankIOBill.JSecondDeptID = TSecondDeptID.JID  " & _
            " LEFT OUTER JOIN TBank on TBankIOBill.JBankID = TBank.JID  " & _
            " LEFT OUTER JOIN TSettlement on TBankIOBill.JSettlementID = TSettlement.JID   " & _
            " LEFT OUTER JOIN TUser on TBankIOBill.JInputrID = TUser.JID   LEFT OUTER JOIN TUser as TUserChkrID on TBankIOBill.JChkrID = TUserChkrID.JID "

        ' Running this after the drop keeps the view definition in step with the column list
        ' above.
        Me.PRunTransCmd(LSQL)

        ' Checks for VBankTransBillBrow before recreating it.
        LBln = Me.PSelectDSWithTrans("sysobjects", _
            " where name = 'VBankTransBillBrow'").Tables(0).Rows.Count > 0
        If LBln Then
            LSQL = " Drop View VBankTransBillBrow"
            Me.PRunTransCmd(LSQL)
        End If
        ' Joins TBank twice, under the aliases TPayBank and TCollectBank, so each transfer shows
        ' both account names. An id of 0 on either side shows ''. The JUseID void label and the
        ' unguarded JInputrName work the same way as in VBankIOBillBrow. The 150600 list columns
        ' inserted above read their fields from this view.
        LSQL = "Create View VBankTransBillBrow   " & _
            "as select  " & _
            " TBankTransBill.JID,TBankTransBill.JBillType,TBankTransBill.JBillDate, " & _
            " TBankTransBill.JBillAmt,TBankTransBill.JDeptID,  " & _
            " JDeptCode =case TBankTransBill.JDeptID when 0 then '' else TDepartment.JClassCode end, " & _
            " JDeptName =case TBankTransBill.JDeptID when 0 then '' else TDepartment.JClassName end,  " & _
            " TBankTransBill.JPayBankID,  " & _
            " JPayBankName =case TBankTransBill.JPayBankID when 0 then '' else TPayBank.JBankName end, " & _
            " TBankTransBill.JCollectBankID,  " & _
            " JCollectBankName =case TBankTransBill.JCollectBankID when 0 then '' else TCollectBank.JBankName end, " & _
            " TBankTransBill.JUseID,  " & _
            " JUseState=case TBankTransBill.JUseID when -1 then '作废' else '' end,  " & _
            " JSheetNumber= isnull(TBankTransBill.JSheetNumber,''),  " & _
            " TBankTransBill.JInputrID,JInputrName=TUser.JUserName,TBankTransBill.JChkrID,  " & _
            " JChkrName = case TBankTransBill.JChkrID When 0 then '' else TUserChkrID.JUserName end,  " & _
            " TBankTransBill.JMemo  " & _
            " From TBankTransBill   " & _
            " LEFT OUTER JOIN TDepartment on TBankTransBill.JDeptID = TDepartment.JID  " & _
            " LEFT OUTER JOIN TBank as TPayBank on TBankTransBill.JPayBankID = TPayBank.JID  " & _
            " LEFT OUTER JOIN TBank as TCollectBank on TBankTransBill.JCollectBankID = TCollectBank.JID  " & _
            " LEFT OUTER JOIN TUser on TBankTransBill.JInputrID = TUser.JID  " & _
            " LEFT OUTER JOIN TUser as TUserChkrID on TBankTransBill.JChkrID = TUserChkrID.JID"

        ' This is the last statement of the upgrade, and nothing in this method reads back the
        ' views it created.
        Me.PRunTransCmd(LSQL)
    End Sub
End Class
