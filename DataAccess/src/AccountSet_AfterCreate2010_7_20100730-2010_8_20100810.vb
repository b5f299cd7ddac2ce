' Upgrades an existing SQL Server database for the account set in two private routines. Each
' routine builds T-SQL text in a local string and passes it to PRunTransCmd one batch at a time,
' strictly in the order written. The first routine redefines a carry-out status view over order
' and stock bills, rebuilds a repair status view, renames a TRepairBill column, removes and grants
' function/operation rights, and registers display columns and page setup for function 61924. The
' second adds a colour column to several grid layouts, and adds two serial-number memo columns to
' TProductCode with matching layout rows.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports APBaseClass

Partial Public Class AccountSet


#Region "插入期初数据"

    ''' <summary>
    ''' Only some of these statements check first for existing objects or rows. The view rebuild,
    ''' the rename and the rights deletes tolerate a second run. The ALTER VIEW needs the view to
    ''' exist already, and the plain INSERTs at the end add their rows on every run.
    ''' </summary>
    Private Sub PAfterCreate2010_7_20100730()
        Dim s As String = ""

        ' The VRepairBill subquery sums TOrderGrid checked and grid quantities per bill and goods,
        ' for bill type 1303 bills with JChkrID>0 and JUseID other than -1. The VUseRepairBill
        ' subquery sums quantities of stock bills of types 1106, 1203 and 1206 that point back to
        ' a 1303 bill through JUseID. The two are matched on bill ID and goods ID, so carry-out is
        ' tracked per goods line, not per bill.
        s = "alter  VIEW VRepairBillCarryOutStatus " & _
            "as select VRepairBill.JID,VRepairBill.JBillType,VRepairBill.JBillDate,VRepairBill.JBillCode, " & _
            "VRepairBill.JDeptID,JDeptCode=isnull(TDepartment.JClassCode,''), JDeptName=isnull(TDepartment.JClassName,'')," & _
            "VRepairBill.JStockID,VRepairBill.JHandleID, " & _
            "VRepairBill.JSecondDeptID,JSecondDeptCode=isnull(TSecondDept.JClassCode,''), " & _
            "JSecondDeptName=isnull(TSecondDept.JClassName,'')," & _
            "JUseBillType=isnull(VUseRepairBill.JBillType,0), " & _
            "TGoods.JClassID,VRepairBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, " & _
            "TGoods.JModel,TGoods.JUnit,VRepairBill.JChkrQty,JCarryOutQty=isnull(VUseRepairBill.JGridQty,0.0), " & _
            "JBalanceQty=VRepairBill.JChkrQty-isnull(VUseRepairBill.JGridQty,0.0), " & _
            "JCarryOutID=case when VRepairBill.JChkrQty>isnull(VUseRepairBill.JGridQty,0) then 0 else 1 end, " & _
            "JCarryOutStatus=case when VRepairBill.JChkrQty>isnull(VUseRepairBill.JGridQty,0) then '未完成' else '完成' end, " & _
            "JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 end ," & _
            "JGridQty=isnull(VUseRepairBill.JGridQty,0.0)" & _
            "from  (select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode, " & _
            "TOrderBill.JDeptID,TOrderBill.JStockID,JHandleID,TOrderBill.JSecondDeptID, " & _
            "TOrderGrid.JGoodsID,JChkrQty=sum(TOrderGrid.JChkrQty),JGridQty=sum(TOrderGrid.JGridQty) " & _
            "from TOrderBill  left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID " & _
            "where TOrderBill.JBillType=1303 and TOrderBill.JChkrID>0 and TOrderBill.JUseID<>-1 " & _
            "group by TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode, " & _
            "TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JHandleID,TOrderBill.JSecondDeptID,TOrderGrid.JGoodsID) as VRepairBill " & _
            "left outer join  " & _
            "(select TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID, " & _
             "TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty) " & _
             "from TStockIOBill  left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
             "where TStockIOBill.JBillType in (1106,1203,1206)  and TStockIOBill.JUseBillType=1303 and TStockIOBill.JUseID>0 " & _
             "group by TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID) as VUseRepairBill " & _
            "on VUseRepairBill.JUseID=VRepairBill.JID and VUseRepairBill.JGoodsID=VRepairBill.JGoodsID " & _
            " left outer join TDepartment on TDepartment.JID=VRepairBill.JDeptID" & _
            " left outer join TDepartment as TSecondDept on TSecondDept.JID=VRepairBill.JSecondDeptID" & _
            " left outer join TGoods on TGoods.JID=VRepairBill.JGoodsID "

        ' Worked example for this view: a goods line with JChkrQty 10 and 4 carried out gives
        ' JCarryOutQty 4, JBalanceQty 6, JCarryOutID 0 and status 未完成 (not finished). At 10
        ' carried out, the balance is 0, JCarryOutID is 1 and the status is 完成 (finished). With no
        ' matching stock bill, the isnull calls turn the missing sum into 0, so all 10 stay open.
        ' Carrying out more than 10 also counts as finished, with a negative balance.
        PRunTransCmd(s)

        ' PSelectDSWithTrans receives the table name and a where clause. Any sysobjects row with
        ' this name means the view exists, and it is dropped first, because CREATE VIEW fails when
        ' the name is already taken.
        If PSelectDSWithTrans("sysobjects", " where name = 'VRepairStatusBill'").Tables(0).Rows.Count > 0 Then
            s = " Drop VIEW VRepairStatusBill"
            PRunTransCmd(s)
        End If

        ' The right outer join keeps every TRepairGrid row even when no TRepairBill header
        ' matches; in that case the tb columns (JToDeptID, JChkrID, JBillDate) are null. The
        ' TGoods left join likewise leaves goods fields null for an unknown goods ID. The goods
        ' and grid fields here are the ones registered for function 61924 further down.
        s = "CREATE  VIEW VRepairStatusBill " & _
            " AS " & _
            " SELECT	JGoodsID, 		JGoodsCode, " & _
            "       JGoodsName, " & _
            "       JModel, " & _
            "       JUnit, " & _
            "       JClassID," & _
            "       tg.JGridQty," & _
            "       tg.JGridAmt," & _
            "       tg.JGridPrice, " & _
            "       JDeptID, " & _
            "       tb.JToDeptID, " & _
            "       tb.JChkrID, " & _
            "                         tb.JBillDate" & _
            " FROM   TRepairBill tb" & _
            "        right OUTER JOIN TRepairGrid tg" & _
            "             ON  tg.JBillID = tb.JID" & _
            "        LEFT OUTER JOIN TGoods t" & _
            "             ON  t.JID = tg.JGoodsID "

        PRunTransCmd(s)

        ' The syscolumns lookup guards the rename. On a database where TRepairBill has no
        ' JGoodsAmt column, the batch does nothing instead of failing inside sp_rename.
        s = "If Exists(SELECT * FROM syscolumns WHERE name = 'JGoodsAmt' and id = (Select id From sysobjects where name ='TRepairBill')) exec sp_rename 'TRepairBill.JGoodsAmt','JBillAmt','column'"
        PRunTransCmd(s)

        ' Each function/operation pair is checked and deleted on its own within one batch. This
        ' covers function 30625 with operations 35020, 35030, 35040, 35050 and 35060, in both the
        ' group table TUserGroupfunc and the user table TUserFunc.
        s = "if exists(select * from TUserGroupfunc where jfunctionid=30625 and joperationid=35020) DELETE FROM TUserGroupfunc WHERE  jfunctionid=30625 and joperationid=35020 " & _
        "if exists(select * from TUserGroupfunc where jfunctionid=30625 and joperationid=35030) DELETE FROM TUserGroupfunc WHERE  jfunctionid=30625 and joperationid=35030 " & _
        "if exists(select * from TUserGroupfunc where jfunctionid=30625 and joperationid=35040) DELETE FROM TUserGroupfunc WHERE  jfunctionid=30625 and joperationid=35040 " & _
        "if exists(select * from TUserGroupfunc where jfunctionid=30625 and joperationid=35050) DELETE FROM TUserGroupfunc WHERE  jfunctionid=30625 and joperationid=35050 " & _
        "if exists(select * from TUserGroupfunc where jfunctionid=30625 and joperationid=35060) DELETE FROM TUserGroupfunc WHERE  jfunctionid=30625 and joperationid=35060 " & _
        "if exists(select * from TUserFunc where jfunctionid=30625 and joperationid=35020) DELETE FROM TUserFunc WHERE  jfunctionid=30625 and joperationid=35020 " & _
        "if exists(select * from TUserFunc where jfunctionid=30625 and joperationid=35030) DELETE FROM TUserFunc WHERE  jfunctionid=30625 and joperationid=35030 " & _
        "if exists(select * from TUserFunc where jfunctionid=30625 and joperationid=35040) DELETE FROM TUserFunc WHERE  jfunctionid=30625 and joperationid=35040 " & _
        "if exists(select * from TUserFunc where jfunctionid=30625 and joperationid=35050) DELETE FROM TUserFunc WHERE  jfunctionid=30625 and joperationid=35050 " & _
        "if exists(select * from TUserFunc where jfunctionid=30625 and joperationid=35060) DELETE FROM TUserFunc WHERE  jfunctionid=30625 and joperationid=35060"
        PRunTransCmd(s)

        ' Same check-then-delete pattern for the single pair function 61921 / operation 35010, in
        ' both rights tables.
        s = "if exists(select * from TUserGroupfunc where jfunctionid=61921 and joperationid=35010) DELETE FROM TUserGroupfunc WHERE  jfunctionid=61921 and joperationid=35010 " & _
        "if exists(select * from TUserFunc where jfunctionid=61921 and joperationid=35010) DELETE FROM TUserFunc WHERE  jfunctionid=61921 and joperationid=35010 "
        PRunTransCmd(s)

        ' Same pattern for function 30901 / operation 35040.
        s = "if exists(select * from TUserGroupfunc where jfunctionid=30901 and joperationid=35040) DELETE FROM TUserGroupfunc WHERE  jfunctionid=30901 and joperationid=35040 " & _
        "if exists(select * from TUserFunc where jfunctionid=30901 and joperationid=35040) DELETE FROM TUserFunc WHERE  jfunctionid=30901 and joperationid=35040  " & _
        " "
        PRunTransCmd(s)

        ' Same pattern for function 30701 / operation 35040.
        s = "if exists(select * from TUserGroupfunc where jfunctionid=30701 and joperationid=35040) DELETE FROM TUserGroupfunc WHERE  jfunctionid=30701 and joperationid=35040 " & _
        "if exists(select * from TUserFunc where jfunctionid=30701 and joperationid=35040) DELETE FROM TUserFunc WHERE  jfunctionid=30701 and joperationid=35040 "
        PRunTransCmd(s)

        ' Function 80110 loses operation 35051 as well as 35020 through 35060, in the group table
        ' and then the user table.
        s = "if exists(select * from TUserGroupfunc where jfunctionid=80110 and joperationid=35020) DELETE FROM TUserGroupfunc WHERE  jfunctionid=80110 and joperationid=35020 " & _
        "if exists(select * from TUserGroupfunc where jfunctionid=80110 and joperationid=35030) DELETE FROM TUserGroupfunc WHERE  jfunctionid=80110 and joperationid=35030  " & _
        "if exists(select * from TUserGroupfunc where jfunctionid=80110 and joperationid=35040) DELETE FROM TUserGroupfunc WHERE  jfunctionid=80110 and joperationid=35040  " & _
        "if exists(select * from TUserGroupfunc where jfunctionid=80110 and joperationid=35050) DELETE FROM TUserGroupfunc WHERE  jfunctionid=80110 and joperationid=35050 " & _
        "if exists(select * from TUserGroupfunc where jfunctionid=80110 and joperationid=35051) DELETE FROM TUserGroupfunc WHERE  jfunctionid=80110 and joperationid=35051 " & _
        "if exists(select * from TUserGroupfunc where jfunctionid=80110 and joperationid=35060) DELETE FROM TUserGroupfunc WHERE  jfunctionid=80110 and joperationid=35060 " & _
        "if exists(select * from TUserFunc where jfunctionid=80110 and joperationid=35020) DELETE FROM TUserFunc WHERE  jfunctionid=80110 and joperationid=35020 " & _
        "if exists(select * from TUserFunc where jfunctionid=80110 and joperationid=35030) DELETE FROM TUserFunc WHERE  jfunctionid=80110 and joperationid=35030 " & _
        "if exists(select * from TUserFunc where jfunctionid=80110 and joperationid=35040) DELETE FROM TUserFunc WHERE  jfunctionid=80110 and joperationid=35040 " & _
        "if exists(select * from TUserFunc where jfunctionid=80110 and joperationid=35050) DELETE FROM TUserFunc WHERE  jfunctionid=80110 and joperationid=35050 " & _
        "if exists(select * from TUserFunc where jfunctionid=80110 and joperationid=35051) DELETE FROM TUserFunc WHERE  jfunctionid=80110 and joperationid=35051 " & _
        "if exists(select * from TUserFunc where jfunctionid=80110 and joperationid=35060) DELETE FROM TUserFunc WHERE  jfunctionid=80110 and joperationid=35060 "
        PRunTransCmd(s)

        ' Removes every right for function 121900, whatever the operation, from both tables. There
        ' is no existence check here; a DELETE that matches no rows simply affects none.
        s = "Delete TUserFunc Where JFunctionID =121900 Delete TUserGroupFunc Where JFunctionID =121900"
        PRunTransCmd(s)
        ' Grants user 1 operations 35050, 35060 and 35051 on function 61924. Unlike the deletes
        ' above, these inserts carry no existence check.
        s = "INSERT INTO TUserFunc(	JUserID,JFunctionID,JOperationID) VALUES (1,61924,35050)"
        PRunTransCmd(s)
        s = "INSERT INTO TUserFunc(	JUserID,JFunctionID,JOperationID) VALUES (1,61924,35060)"
        PRunTransCmd(s)
        s = "INSERT INTO TUserFunc(	JUserID,JFunctionID,JOperationID) VALUES (1,61924,35051)"
        PRunTransCmd(s)

        ' Grants the same three operations to user group 1, so the per-user and per-group tables
        ' both carry the grant.
        s = "INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES (1,61924,35050)"
        PRunTransCmd(s)
        s = "INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES (1,61924,35051)"
        PRunTransCmd(s)
        s = "INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES (1,61924,35060)"
        PRunTransCmd(s)

        ' Layout rows for function 61924. JNameNumber 10 to 70, in steps of 10, sets the column
        ' order. The field names match columns of VRepairStatusBill created above. System and
        ' custom captions start out identical: goods code, goods name, model, unit, quantity, unit
        ' price and amount.
        s = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61924,10,'JGoodsCode','货品编号','货品编号',20,1,1,0,80) "
        PRunTransCmd(s)
        s = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61924,20,'JGoodsName','货品名称','货品名称',20,1,1,0,80) "
        PRunTransCmd(s)
        s = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61924,30,'JModel','规格','规格',20,1,1,0,80) "
        PRunTransCmd(s)
        s = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61924,40,'JUnit','单位','单位',20,1,1,0,80) "
        PRunTransCmd(s)
        s = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61924,50,'JGridQty','数量','数量',20,1,1,0,80) "
        PRunTransCmd(s)
        s = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61924,60,'JGridPrice','单价','单价',20,1,1,0,80) "
        PRunTransCmd(s)
        s = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61924,70,'JGridAmt','金额','金额',20,1,1,0,80) "
        PRunTransCmd(s)

        ' Adds one page setup row for report 61924: A4 paper, JLandscape 0, left and right margins
        ' 150, and top and bottom margins 200.
        s = "INSERT INTO TPageSetup(JReportID,JPaperName,JLandscape,JMarginLeft,JMarginRight,JMarginTop,JMarginBottom) VALUES(61924,'A4',0,150,150,200,200) "
        PRunTransCmd(s)

    End Sub

    ''' <summary>
    ''' Has two independent parts: colour columns for existing grid layouts, and serial-number memo
    ''' columns. Only the colour inserts check for existing rows; the ALTER TABLE and the layout
    ''' copies do not.
    ''' </summary>
    Private Sub PAfterCreate2010_8_20100810()
        Dim s As String = ""
        ' For each of ten function IDs, inserts a JColorName row at position 165 only if that
        ' function has none yet. The VALUES clause has no column list, so its ten values rely on
        ' TBodyCol's column order matching the list named in the other inserts in this file. Here
        ' JIsPrint is 0, JIsDisp is 1 and the text alignment is 1.
        s = "if not exists(select * from TBodycol Where JFunctionID=1202 and JFieldName='JColorName') INSERT INTO TBodyCol VALUES (1202,165,'JColorName','颜色','物料属性',30,0,1,1,90) " & _
            "if not exists(select * from TBodycol Where JFunctionID=1208 and JFieldName='JColorName') INSERT INTO TBodyCol VALUES (1208,165,'JColorName','颜色','物料属性',30,0,1,1,90)  " & _
            "if not exists(select * from TBodycol Where JFunctionID=1103 and JFieldName='JColorName') INSERT INTO TBodyCol VALUES (1103,165,'JColorName','颜色','物料属性',30,0,1,1,90) " & _
            "if not exists(select * from TBodycol Where JFunctionID=1102 and JFieldName='JColorName') INSERT INTO TBodyCol VALUES (1102,165,'JColorName','颜色','物料属性',30,0,1,1,90) " & _
            "if not exists(select * from TBodycol Where JFunctionID=1108 and JFieldName='JColorName') INSERT INTO TBodyCol VALUES (1108,165,'JColorName','颜色','物料属性',30,0,1,1,90) " & _
            "if not exists(select * from TBodycol Where JFunctionID=1104 and JFieldName='JColorName') INSERT INTO TBodyCol VALUES (1104,165,'JColorName','颜色','物料属性',30,0,1,1,90) " & _
            "if not exists(select * from TBodycol Where JFunctionID=1204 and JFieldName='JColorName') INSERT INTO TBodyCol VALUES (1204,165,'JColorName','颜色','物料属性',30,0,1,1,90) " & _
            "if not exists(select * from TBodycol Where JFunctionID=1203 and JFieldName='JColorName') INSERT INTO TBodyCol VALUES (1203,165,'JColorName','颜色','物料属性',30,0,1,1,90) " & _
            "if not exists(select * from TBodycol Where JFunctionID=1205 and JFieldName='JColorName') INSERT INTO TBodyCol VALUES (1205,165,'JColorName','颜色','物料属性',30,0,1,1,90) " & _
            "if not exists(select * from TBodycol Where JFunctionID=1216 and JFieldName='JColorName') INSERT INTO TBodyCol VALUES (1216,165,'JColorName','颜色','物料属性',30,0,1,1,90)"
        PRunTransCmd(s)

        ' Adds both memo columns in one batch, each as varchar(200) with an empty-string default.
        ' No existence check guards this batch.
        s = "alter table TProductCode add JProductMemo1 varchar(200) default '' alter table TProductCode add JProductMemo2 varchar(200) default '' "
        PRunTransCmd(s)
        ' In SQL Server, adding a nullable column with a DEFAULT leaves existing rows NULL unless
        ' WITH VALUES is given. The default only applies to later inserts, so this update fills
        ' the rows already present with empty strings.
        s = "update TProductCode set JProductMemo1='',JProductMemo2='' "
        PRunTransCmd(s)
        ' Copies every existing JProductCode layout row into a hidden, non-printing JProductMemo1
        ' row at position 211. Each copy keeps the source row's function, width, alignment and
        ' custom width. For example, if three functions list JProductCode, three memo rows are
        ' added.
        s = "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) " & _
            " select JFunctionID,JNameNumber=211,JFieldName='JProductMemo1',JSystemName='序列号备注1', JCustomName='序列号备注1',JColumnWidth,JIsPrint=0,JIsDisp=0,JTextAlignID,JCoustomWith from tbodycol where jfieldname='JProductCode' "
        PRunTransCmd(s)

        ' Makes the same copy for JProductMemo2 at position 221, just after memo 1. It selects
        ' again from the JProductCode rows only, so the memo 1 rows just inserted are not copied.
        s = "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp, JTextAlignID,JCoustomWith) " & _
            " select JFunctionID,JNameNumber=221,JFieldName='JProductMemo2',JSystemName='序列号备注2', JCustomName='序列号备注2',JColumnWidth,JIsPrint=0,JIsDisp=0,JTextAlignID,JCoustomWith from tbodycol where jfieldname='JProductCode'"
        PRunTransCmd(s)

    End Sub

#End Region


End Class
