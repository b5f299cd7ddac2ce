' Upgrades an existing SQL Server database in one ordered pass. It adds and fills a JItemType
' column on TInComeExpenses, renumbers and extends the report rows in TInDeAcc, and passes three
' batches of index-aligned arrays to PInsTBodyColValue. It then drops and recreates twelve
' reporting views. Every SQL string built here goes through PRunTransCmd, and each view's
' existence is tested through PSelectDSWithTrans against sysobjects. Most views share one shape:
' sum source bill lines per bill, goods and aux-attribute pair, left-join the summed quantities of
' later bills that point back through JUseID, then derive carried, balance and completion columns.
Partial Public Class AccountSet

    ''' <summary>
    ''' Runs every step in source order and returns nothing. The only branching is the existence
    ''' test before each view. There is no exception handling here, so an exception thrown by any
    ''' helper call ends the method at that point, and no later step runs.
    ''' </summary>
    Private Sub PAfterCreate6_1_20061128()

        ' Reused for every batch. Each assignment replaces the whole text, so no batch carries
        ' statements over from the one before it.
        Dim sqlStr As String

        ' The inner IF has no BEGIN/END and is the whole body of the outer IF. The ALTER therefore
        ' runs only when TInComeExpenses exists and syscolumns shows no JItemType column with that
        ' table's id, so repeating this step adds nothing. Each fragment keeps a leading or
        ' trailing space; dropping one would fuse tokens across the concatenation.
        sqlStr = "if exists (Select * From sysobjects where name ='TInComeExpenses')" & _
                 "    If Not Exists (SELECT * FROM syscolumns WHERE name = 'JItemType' " & _
                 "and id = (Select id From sysobjects     where name ='TInComeExpenses')) " & _
                 "ALTER TABLE TInComeExpenses ADD JItemType int DEFAULT 0 "
        ' The ALTER is sent on its own, before the updates that use the column. SQL Server
        ' compiles a batch as a whole, so an UPDATE naming a not-yet-existing JItemType column in
        ' the same batch as the ALTER would fail to compile.
        PRunTransCmd(sqlStr)

        ' Two UPDATE statements in one batch, separated only by a space, which T-SQL accepts.
        ' JIsIncome 1 maps to 11 and 0 maps to 24. Rows with any other JIsIncome value, NULL
        ' included, keep whatever JItemType they already hold. Unlike the ALTER, these updates run
        ' on every call and simply write the same values again.
        sqlStr = "update TInComeExpenses set JItemType=11 where JIsIncome=1 " & _
                 "update TInComeExpenses set JItemType=24 where JIsIncome=0 "
        ' The type codes are written on every call, after the column is known to exist.
        PRunTransCmd(sqlStr)

        ' The first statement rewrites every TInDeAcc row, whatever its JReportID, as x*10 + (x -
        ' (x/10)*10). With integer division this appends x's last digit: 342 becomes 3420 + 2 =
        ' 3422, 381 becomes 3811, and 400 becomes 4000. The three label updates that follow target
        ' exactly those new numbers, so they must stay after the renumbering. Nothing guards the
        ' renumbering itself, so a second run would turn 3422 into 34222.
        sqlStr = "update TInDeAcc set JSerialNumber=JSerialNumber*10+(JSerialNumber-(JSerialNumber/10)*10) " & _
                 "update TInDeAcc set JItem='    　　其他业务收入' where JReportID=62000 and JSerialNumber=3422 " & _
                 "update TInDeAcc set JItem='    　　其他业务支出' where JReportID=62000 and JSerialNumber=3811 " & _
                 "update TInDeAcc set JItem='三、利润' where JReportID=62000 and JSerialNumber=4000 "
        ' The leading ASCII spaces and full-width spaces in the JItem literals are part of the
        ' stored label text. The WHERE clauses match only report 62000, after renumbering.
        PRunTransCmd(sqlStr)

        ' The new serials fall into the gaps the renumbering opened. For example, 3352 lies
        ' between 3344 (from 334) and 3355 (from 335), and 3751 lies between 3744 and 3755. The
        ' inserts must stay after the renumbering, or the new rows would be multiplied by ten
        ' along with the old ones.
        sqlStr = "insert TInDeAcc(JReportID,JSerialNumber,JItem,JCurrentTermAmt,JAddUpAmt)  " & _
                 "values(62000,3352,'    　　投资收益','','') " & _
                 "insert TInDeAcc(JReportID,JSerialNumber,JItem,JCurrentTermAmt,JAddUpAmt)  " & _
                 "values(62000,3751,'    　　主营业务税金及附加','','') " & _
                 "insert TInDeAcc(JReportID,JSerialNumber,JItem,JCurrentTermAmt,JAddUpAmt)  " & _
                 "values(62000,3771,'    　　经营费用','','') " & _
                 "insert TInDeAcc(JReportID,JSerialNumber,JItem,JCurrentTermAmt,JAddUpAmt)  " & _
                 "values(62000,3781,'    　　管理费用','','') " & _
                 "insert TInDeAcc(JReportID,JSerialNumber,JItem,JCurrentTermAmt,JAddUpAmt)  " & _
                 "values(62000,3791,'    　　财务费用','','') "
        ' Five rows for report 62000 are added in one batch. Only the five listed columns are
        ' supplied.
        PRunTransCmd(sqlStr)

        ' The eight arrays are index-aligned: element i of each belongs to the i-th entry, and all
        ' eight have the same length in each batch (6, 6, then 4). Entries come in pairs per
        ' first-array key. For 61301, 37 goes with 'JAuxAttName1' and '颜色', and 39 goes with
        ' 'JAuxAttName2' and '尺码'.
        iArr1 = New Integer() {61301, 61301, 61302, 61302, 61304, 61304}
        iArr2 = New Integer() {37, 39, 37, 39, 37, 39}
        ' Every string element already carries its own surrounding single quotes, and the callee
        ' receives them that way.
        sArr3 = New String() {"'JAuxAttName1'", "'JAuxAttName2'", "'JAuxAttName1'", "'JAuxAttName2'", "'JAuxAttName1'", "'JAuxAttName2'"}
        sArr4 = New String() {"'颜色'", "'尺码'", "'颜色'", "'尺码'", "'颜色'", "'尺码'"}
        sArr5 = New String() {"''", "''", "''", "''", "''", "''"}
        ' The last three arrays hold the same value for every entry (15, 1, 1). Only the first
        ' four arrays vary between entries.
        iArr6 = New Integer() {15, 15, 15, 15, 15, 15}
        iArr7 = New Integer() {1, 1, 1, 1, 1, 1}
        iArr8 = New Integer() {1, 1, 1, 1, 1, 1}
        ' The call receives the arrays as they stand now. They are reassigned right after, so each
        ' batch must be passed before the next assignment overwrites them.
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        ' Second batch with the same column names, labels and constants, for keys 61303, 61307 and
        ' 61309.
        iArr1 = New Integer() {61303, 61303, 61307, 61307, 61309, 61309}
        iArr2 = New Integer() {37, 39, 37, 39, 37, 39}
        sArr3 = New String() {"'JAuxAttName1'", "'JAuxAttName2'", "'JAuxAttName1'", "'JAuxAttName2'", "'JAuxAttName1'", "'JAuxAttName2'"}
        sArr4 = New String() {"'颜色'", "'尺码'", "'颜色'", "'尺码'", "'颜色'", "'尺码'"}
        sArr5 = New String() {"''", "''", "''", "''", "''", "''"}
        iArr6 = New Integer() {15, 15, 15, 15, 15, 15}
        iArr7 = New Integer() {1, 1, 1, 1, 1, 1}
        iArr8 = New Integer() {1, 1, 1, 1, 1, 1}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        ' Third batch with two keys, so every array is built with four elements. Adding a key
        ' means appending a matching pair to all eight arrays.
        iArr1 = New Integer() {61308, 61308, 61311, 61311}
        iArr2 = New Integer() {37, 39, 37, 39}
        sArr3 = New String() {"'JAuxAttName1'", "'JAuxAttName2'", "'JAuxAttName1'", "'JAuxAttName2'"}
        sArr4 = New String() {"'颜色'", "'尺码'", "'颜色'", "'尺码'"}
        sArr5 = New String() {"''", "''", "''", "''"}
        iArr6 = New Integer() {15, 15, 15, 15}
        iArr7 = New Integer() {1, 1, 1, 1}
        iArr8 = New Integer() {1, 1, 1, 1}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        ' Any sysobjects row with this name counts, whatever its type, and a zero row count in
        ' Tables(0) skips the DROP. The DROP and the CREATE are sent as separate commands for two
        ' reasons: SQL Server requires CREATE VIEW to be the first statement in its batch, and
        ' CREATE VIEW fails when the view already exists.
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxPOrderCarryOutStatus'").Tables(0).Rows.Count > 0 Then
            sqlStr = " Drop View VAuxPOrderCarryOutStatus"
            PRunTransCmd(sqlStr)
        End If
        ' VPurchOrderBill sums TOrderGridAux.JAuxQty per order bill, goods and aux pair, taking
        ' JBillType 1301 bills whose JUseID is not -1. VPurchBill sums the stock bills that point
        ' back with JUseBillType 1301 and a positive JUseID. Type 1101 counts only for departments
        ' whose TDeptPara row 7007 has JPara 0, and type 1102 only for JPara 1. JUseBillType
        ' reports the linked stock bill's type, or 0 when there is none.
        sqlStr = "CREATE VIEW VAuxPOrderCarryOutStatus as " & _
               "select VPurchOrderBill.JID,VPurchOrderBill.JBillType,VPurchOrderBill.JBillDate, " & _
               "VPurchOrderBill.JBillCode,VPurchOrderBill.JDeptID,JDeptCode=isnull(TDepartment.JClassCode,''), " & _
               "JDeptName=isnull(TDepartment.JClassName,''),VPurchOrderBill.JStockID,VPurchOrderBill.JHandleID, " & _
               "VPurchOrderBill.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''), " & _
               "JSupClientName=isnull(TSupClient.JSupClientName,''),JUseBillType=isnull(VPurchBill.JBillType,0), " & _
               "TGoods.JClassID,VPurchOrderBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, " & _
               "TGoods.JModel,TGoods.JUnit,VPurchOrderBill.JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''), " & _
               "JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),VPurchOrderBill.JAuxAttID2, " & _
               "JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''),JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''), " & _
               "VPurchOrderBill.JAuxQty,JCarryOutQty=isnull(VPurchBill.JAuxQty,0.0), " & _
               "JBalanceQty=VPurchOrderBill.JAuxQty-isnull(VPurchBill.JAuxQty,0.0), " & _
               "JCarryOutID=case when VPurchOrderBill.JAuxQty>isnull(VPurchBill.JAuxQty,0) then 0 else 1 end, " & _
               "JCarryOutStatus=case when VPurchOrderBill.JAuxQty>isnull(VPurchBill.JAuxQty,0) then '未完成' else '完成' end " & _
               "from  " & _
               "(select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate, " & _
               "TOrderBill.JBillCode,TOrderBill.JDeptID,TOrderBill.JStockID,JHandleID,TOrderBill.JSupClientID, " & _
               "TOrderGridAux.JGoodsID,TOrderGridAux.JAuxAttID1,TOrderGridAux.JAuxAttID2,JAuxQty=sum(TOrderGridAux.JAuxQty) " & _
               "from TOrderBill  " & _
               "left outer join TOrderGridAux on TOrderGridAux.JBillID=TOrderBill.JID " & _
               "where TOrderBill.JBillType=1301 and TOrderBill.JUseID<>-1 " & _
               "group by TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate, " & _
               "TOrderBill.JBillCode,TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JHandleID,TOrderBill.JSupClientID, " & _
               "TOrderGridAux.JGoodsID,TOrderGridAux.JAuxAttID1,TOrderGridAux.JAuxAttID2) as VPurchOrderBill " & _
               "left outer join  " & _
               "(select TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGridAux.JGoodsID, " & _
               "TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2,JAuxQty=sum(TStockIOGridAux.JAuxQty) " & _
               "from TStockIOBill  left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
               "where ((TStockIOBill.JBillType = 1101 and JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0))  " & _
               "or (TStockIOBill.JBillType = 1102 and JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1)))  " & _
               "and TStockIOBill.JUseBillType=1301 and TStockIOBill.JUseID>0 " & _
               "group by TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGridAux.JGoodsID, " & _
               "TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2) as VPurchBill " & _
               "on VPurchBill.JUseID=VPurchOrderBill.JID and VPurchBill.JGoodsID=VPurchOrderBill.JGoodsID  " & _
               "and VPurchBill.JAuxAttID1=VPurchOrderBill.JAuxAttID1 and VPurchBill.JAuxAttID2=VPurchOrderBill.JAuxAttID2 " & _
               "left outer join TDepartment on TDepartment.JID=VPurchOrderBill.JDeptID " & _
               "left outer join TSupClient on TSupClient.JID=VPurchOrderBill.JSupClientID " & _
               "left outer join TGoods on TGoods.JID=VPurchOrderBill.JGoodsID " & _
               "left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on VPurchOrderBill.JAuxAttID1=TGoodsAuxAtt1.JID " & _
               "left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on VPurchOrderBill.JAuxAttID2=TGoodsAuxAtt2.JID "
        ' JCarryOutQty is the linked sum, or 0.0 when nothing is linked. JBalanceQty is ordered
        ' minus carried and can go negative. JCarryOutID is 0, with status '未完成', while ordered
        ' exceeds carried; otherwise it is 1 with '完成'. Example: ordered 10, received 4 gives
        ' balance 6 and ID 0; received 12 gives balance -2 and ID 1. The aux ids are joined with
        ' =, so NULL ids never match and show carried 0. An order with no aux rows yields NULL
        ' quantity, and NULL > x is not true, so it reports ID 1.
        PRunTransCmd(sqlStr)

        ' A fresh database has no row here, so control goes straight to the CREATE.
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxSOrderCarryOutStatus'").Tables(0).Rows.Count > 0 Then
            sqlStr = " Drop View VAuxSOrderCarryOutStatus"
            PRunTransCmd(sqlStr)
        End If
        ' Same shape as the purchase-order view, but for order type 1302. The carried quantity
        ' comes only from type 1201 stock bills with JUseBillType 1302 and a positive JUseID, with
        ' no TDeptPara filter, so every department's shipments count.
        sqlStr = "CREATE VIEW VAuxSOrderCarryOutStatus as " & _
               "select VSaleOrderBill.JID,VSaleOrderBill.JBillType,VSaleOrderBill.JBillDate, " & _
               "VSaleOrderBill.JBillCode,VSaleOrderBill.JDeptID,JDeptCode=isnull(TDepartment.JClassCode,''), " & _
               "JDeptName=isnull(TDepartment.JClassName,''),VSaleOrderBill.JStockID,VSaleOrderBill.JHandleID, " & _
               "VSaleOrderBill.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''), " & _
               "JSupClientName=isnull(TSupClient.JSupClientName,''),JUseBillType=isnull(VSaleBill.JBillType,0), " & _
               "TGoods.JClassID,VSaleOrderBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, " & _
               "TGoods.JModel,TGoods.JUnit,VSaleOrderBill.JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''), " & _
               "JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),VSaleOrderBill.JAuxAttID2, " & _
               "JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''),JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''), " & _
               "VSaleOrderBill.JAuxQty,JCarryOutQty=isnull(VSaleBill.JAuxQty,0.0), " & _
               "JBalanceQty=VSaleOrderBill.JAuxQty-isnull(VSaleBill.JAuxQty,0.0), " & _
               "JCarryOutID=case when VSaleOrderBill.JAuxQty>isnull(VSaleBill.JAuxQty,0) then 0 else 1 end, " & _
               "JCarryOutStatus=case when VSaleOrderBill.JAuxQty>isnull(VSaleBill.JAuxQty,0) then '未完成' else '完成' end " & _
               "from  " & _
               "(select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate, " & _
               "TOrderBill.JBillCode,TOrderBill.JDeptID,TOrderBill.JStockID,JHandleID,TOrderBill.JSupClientID, " & _
               "TOrderGridAux.JGoodsID,TOrderGridAux.JAuxAttID1,TOrderGridAux.JAuxAttID2,JAuxQty=sum(TOrderGridAux.JAuxQty) " & _
               "from TOrderBill  left outer join TOrderGridAux on TOrderGridAux.JBillID=TOrderBill.JID " & _
               "where TOrderBill.JBillType=1302 and TOrderBill.JUseID<>-1 " & _
               "group by TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode, " & _
               "TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JHandleID,TOrderBill.JSupClientID, " & _
               "TOrderGridAux.JGoodsID,TOrderGridAux.JAuxAttID1,TOrderGridAux.JAuxAttID2) as VSaleOrderBill " & _
               "left outer join  " & _
               "(select TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGridAux.JGoodsID, " & _
               "TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2,JAuxQty=sum(TStockIOGridAux.JAuxQty) " & _
               "from TStockIOBill  left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
               "where TStockIOBill.JBillType = 1201 and TStockIOBill.JUseBillType=1302 and TStockIOBill.JUseID>0 " & _
               "group by TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID, " & _
               "TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2) as VSaleBill " & _
               "on VSaleBill.JUseID=VSaleOrderBill.JID and VSaleBill.JGoodsID=VSaleOrderBill.JGoodsID  " & _
               "and VSaleBill.JAuxAttID1=VSaleOrderBill.JAuxAttID1 and VSaleBill.JAuxAttID2=VSaleOrderBill.JAuxAttID2 " & _
               "left outer join TDepartment on TDepartment.JID=VSaleOrderBill.JDeptID " & _
               "left outer join TSupClient on TSupClient.JID=VSaleOrderBill.JSupClientID " & _
               "left outer join TGoods on TGoods.JID=VSaleOrderBill.JGoodsID " & _
               "left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on VSaleOrderBill.JAuxAttID1=TGoodsAuxAtt1.JID " & _
               "left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on VSaleOrderBill.JAuxAttID2=TGoodsAuxAtt2.JID "
        ' Balance, ID and status follow the same comparison as the purchase-order view. Example:
        ' ordered 5, shipped 5 gives balance 0, ID 1 and '完成'; shipped 2 gives balance 3, ID 0 and
        ' '未完成'.
        PRunTransCmd(sqlStr)

        ' The name test is an equality on sysobjects.name, so it follows the database collation
        ' for case.
        If PSelectDSWithTrans("sysobjects", " where name = 'VDeptOrderConfirmList'").Tables(0).Rows.Count > 0 Then
            sqlStr = " Drop View VDeptOrderConfirmList"
            PRunTransCmd(sqlStr)
        End If
        ' Produces one row per grid line of TOrderBill type 1301 with JSupplyType 1. Each grid
        ' row's JUseID points at a second TOrderBill, aliased TRepairBill. The WHERE tests
        ' TRepairBill columns, so grid rows with no linked bill, a linked bill not of type 1303,
        ' or a linked JUseID of -1 are dropped even though the join is outer. JInSup columns
        ' describe JSecondDeptID, and JInClient columns describe the linked bill's department.
        sqlStr = "CREATE VIEW VDeptOrderConfirmList as " & _
               "select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode,TOrderBill.JDeptID, " & _
               "JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,''), " & _
               "JInSupID=TOrderBill.JSecondDeptID,JInSupCode=isnull(TInSup.JClassCode,''),JInSupName=isnull(TInSup.JClassName,''), " & _
               "JInClientID=TRepairBill.JDeptID,JInClientCode=isnull(TInClient.JClassCode,''),JInClientName=isnull(TInClient.JClassName,''), " & _
               "TOrderBill.JHandleID,JHandleCode=isnull(TEmployee.JEmpCode,''),JHandleName=isnull(TEmployee.JEmpName,''), " & _
               "TOrderBill.JChkrID2,JChkrCode2=isnull(TEmployee2.JEmpCode,''),JChkrName2=isnull(TEmployee2.JEmpName,''), " & _
               "TOrderBill.JMemo,TOrderGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit, " & _
               "TOrderGrid.JGridQty,JConfirmQty=case when TOrderBill.JChkrID2>0 then TOrderGrid.JChkrQty else 0.0 end, " & _
               "JBillStatus=case when TOrderBill.JChkrID2>0 then '已确认' " & _
               "when TOrderBill.JChkrID2=0 then '未确认' else '' end, " & _
               "JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 end " & _
               "from TOrderBill " & _
               "left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID " & _
               "left outer join TOrderBill as TRepairBill on TRepairBill.JID=TOrderGrid.JUseID " & _
               "left outer join TDepartment on TDepartment.JID=TOrderBill.JDeptID " & _
               "left outer join TDepartment as TInSup on TInSup.JID=TOrderBill.JSecondDeptID " & _
               "left outer join TDepartment as TInClient on TInClient.JID=TRepairBill.JDeptID " & _
               "left outer join TEmployee on TEmployee.JID=TOrderBill.JHandleID " & _
               "left outer join TEmployee as TEmployee2 on TEmployee2.JID=TOrderBill.JChkrID2 " & _
               "left outer join TGoods on TGoods.JID=TOrderGrid.JGoodsID " & _
               "where TOrderBill.JBillType=1301 and TOrderBill.JSupplyType=1 and TOrderBill.JUseID<>-1  " & _
               "and TRepairBill.JBillType=1303 and TRepairBill.JUseID<>-1 "
        ' JConfirmQty takes JChkrQty only when JChkrID2 is positive, and is 0.0 otherwise.
        ' JBillStatus is '已确认' for a positive JChkrID2 and '未确认' for zero; a negative or NULL
        ' value matches neither label. JUseAuxID is 1 when any of the unqualified JAuxClassID1,
        ' JAuxClassID2 or JUseAuxID columns is positive, and 0 otherwise, including when all three
        ' are NULL.
        PRunTransCmd(sqlStr)

        ' The test must come before the DROP, since DROP VIEW on a name that does not exist raises
        ' an error.
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxDeptOrderConfirmList'").Tables(0).Rows.Count > 0 Then
            sqlStr = " Drop View VAuxDeptOrderConfirmList"
            PRunTransCmd(sqlStr)
        End If
        ' Aux counterpart of VDeptOrderConfirmList. TOrderGridAux is joined on both the bill id
        ' and the grid row's goods id, so a grid line with k aux rows yields k rows, and a line
        ' with none yields one row with NULL aux columns. Goods details still come from
        ' TOrderGrid.JGoodsID, and the WHERE filter is the same as in the non-aux view.
        sqlStr = "CREATE VIEW VAuxDeptOrderConfirmList as " & _
               "select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode,TOrderBill.JDeptID, " & _
               "JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,''), " & _
               "JInSupID=TOrderBill.JSecondDeptID,JInSupCode=isnull(TInSup.JClassCode,''),JInSupName=isnull(TInSup.JClassName,''), " & _
               "JInClientID=TRepairBill.JDeptID,JInClientCode=isnull(TInClient.JClassCode,''),JInClientName=isnull(TInClient.JClassName,''), " & _
               "TOrderBill.JHandleID,JHandleCode=isnull(TEmployee.JEmpCode,''),JHandleName=isnull(TEmployee.JEmpName,''), " & _
               "TOrderBill.JChkrID2,JChkrCode2=isnull(TEmployee2.JEmpCode,''),JChkrName2=isnull(TEmployee2.JEmpName,''), " & _
               "TOrderBill.JMemo,TOrderGridAux.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit, " & _
               "TOrderGridAux.JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''), " & _
               "JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),TOrderGridAux.JAuxAttID2, " & _
               "JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''),JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''), " & _
               "TOrderGridAux.JAuxQty,JConfirmQty=case when TOrderBill.JChkrID2>0 then TOrderGridAux.JAuxChkrQty else 0.0 end, " & _
               "JBillStatus=case when TOrderBill.JChkrID2>0 then '已确认' " & _
               "when TOrderBill.JChkrID2=0 then '未确认' else '' end " & _
               "from TOrderBill " & _
               "left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID " & _
               "left outer join TOrderGridAux on TOrderGridAux.JBillID=TOrderBill.JID and TOrderGridAux.JGoodsID=TOrderGrid.JGoodsID " & _
               "left outer join TOrderBill as TRepairBill on TRepairBill.JID=TOrderGrid.JUseID " & _
               "left outer join TDepartment on TDepartment.JID=TOrderBill.JDeptID " & _
               "left outer join TDepartment as TInSup on TInSup.JID=TOrderBill.JSecondDeptID " & _
               "left outer join TDepartment as TInClient on TInClient.JID=TRepairBill.JDeptID " & _
               "left outer join TEmployee on TEmployee.JID=TOrderBill.JHandleID " & _
               "left outer join TEmployee as TEmployee2 on TEmployee2.JID=TOrderBill.JChkrID2 " & _
               "left outer join TGoods on TGoods.JID=TOrderGrid.JGoodsID " & _
               "left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TOrderGridAux.JAuxAttID1=TGoodsAuxAtt1.JID " & _
               "left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TOrderGridAux.JAuxAttID2=TGoodsAuxAtt2.JID " & _
               "where TOrderBill.JBillType=1301 and TOrderBill.JSupplyType=1 and TOrderBill.JUseID<>-1  " & _
               "and TRepairBill.JBillType=1303 and TRepairBill.JUseID<>-1 "
        ' JConfirmQty reads JAuxChkrQty here. Example: with JChkrID2 = 0, the row shows 0.0 and
        ' '未确认' even when JAuxChkrQty holds a number.
        PRunTransCmd(sqlStr)

        ' Same drop-if-listed step, for VAuxLFlowSBillCarryOutStatus.
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxLFlowSBillCarryOutStatus'").Tables(0).Rows.Count > 0 Then
            sqlStr = " Drop View VAuxLFlowSBillCarryOutStatus"
            PRunTransCmd(sqlStr)
        End If
        ' The source is stock bills of type 1201 with JPurchSaleMethod 5001, or type 1199, for
        ' departments whose TDeptPara 7007 JPara is 1, with JUseID >= 0. They are summed per bill,
        ' goods and aux pair. The carried side sums type 1202 bills with JUseBillType 1201 or
        ' 1199. Its grouping also includes JBillType, JUseBillType and JOperType, so linked 1202
        ' bills with different JOperType values join as separate rows.
        sqlStr = "CREATE VIEW VAuxLFlowSBillCarryOutStatus as " & _
               "select VSaleBill.JID,VSaleBill.JBillType,VSaleBill.JBillDate,VSaleBill.JBillCode,VSaleBill.JDeptID, " & _
               "JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,''), " & _
               "VSaleBill.JStockID,VSaleBill.JHandleID,VSaleBill.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''), " & _
               "JSupClientName=isnull(TSupClient.JSupClientName,''),TGoods.JClassID,VSaleBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, " & _
               "TGoods.JModel,TGoods.JUnit,VSaleBill.JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''), " & _
               "JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),VSaleBill.JAuxAttID2, " & _
               "JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''),JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''), " & _
               "VSaleBill.JAuxQty,JCarryOutQty=isnull(VStockOutBill.JAuxQty,0.0), " & _
               "JBalanceQty=case VSaleBill.JBillType " & _
               "when 1201 then VSaleBill.JAuxQty-isnull(VStockOutBill.JAuxQty,0.0)  " & _
               "when 1199 then isnull(VStockOutBill.JAuxQty,0.0)-VSaleBill.JAuxQty " & _
               "end, " & _
               "JCarryOutID=case VSaleBill.JBillType " & _
               "when 1201 then case when VSaleBill.JAuxQty>isnull(VStockOutBill.JAuxQty,0.0) then 0 else 1 end  " & _
               "when 1199 then case when VSaleBill.JAuxQty<isnull(VStockOutBill.JAuxQty,0.0) then 0 else 1 end " & _
               "end, " & _
               "JCarryOutStatus=case VSaleBill.JBillType " & _
               "when 1201 then case when VSaleBill.JAuxQty>isnull(VStockOutBill.JAuxQty,0.0) then '未完成' else '完成' end  " & _
               "when 1199 then case when VSaleBill.JAuxQty<isnull(VStockOutBill.JAuxQty,0.0) then '未完成' else '完成' end " & _
               "end " & _
               "from  " & _
               "(select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode, " & _
               "TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JHandleID,TStockIOBill.JSupClientID, " & _
               "TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2, " & _
               "JAuxQty=sum(TStockIOGridAux.JAuxQty) from TStockIOBill  " & _
               "left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
               "where ((TStockIOBill.JBillType=1201 and TStockIOBill.JPurchSaleMethod=5001) " & _
               "or TStockIOBill.JBillType=1199) and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) " & _
               "and TStockIOBill.JUseID>=0 " & _
               "group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate, " & _
               "TStockIOBill.JBillCode,TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JHandleID,TStockIOBill.JSupClientID, " & _
               "TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2) as VSaleBill " & _
               "left outer join  " & _
               "(select TStockIOBill.JUseID,TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2, " & _
               "JAuxQty=sum(TStockIOGridAux.JAuxQty) from TStockIOBill  " & _
               "left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
               "where TStockIOBill.JBillType=1202 and TStockIOBill.JUseBillType in (1201,1199)  " & _
               "and TStockIOBill.JUseID>0 group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType, " & _
               "TStockIOBill.JOperType,TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2" & _
               ") as VStockOutBill on VStockOutBill.JUseID=VSaleBill.JID and VStockOutBill.JGoodsID=VSaleBill.JGoodsID  " & _
               "and VStockOutBill.JAuxAttID1=VSaleBill.JAuxAttID1 and VStockOutBill.JAuxAttID2=VSaleBill.JAuxAttID2 " & _
               "left outer join TDepartment on TDepartment.JID=VSaleBill.JDeptID " & _
               "left outer join TSupClient on TSupClient.JID=VSaleBill.JSupClientID " & _
               "left outer join TGoods on TGoods.JID=VSaleBill.JGoodsID " & _
               "left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on VSaleBill.JAuxAttID1=TGoodsAuxAtt1.JID " & _
               "left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on VSaleBill.JAuxAttID2=TGoodsAuxAtt2.JID "
        ' The direction depends on the source JBillType. For 1201, balance is bill minus carried,
        ' and the line is incomplete while bill > carried. For 1199, balance is carried minus
        ' bill, and the line is incomplete while bill < carried. Examples: 1201 with bill 8 and
        ' carried 3 gives 5 and ID 0; 1199 with bill 2 and carried 5 gives 3 and ID 0, while
        ' carried 2 gives 0 and ID 1. Only these two types pass the WHERE, so the CASEs without
        ' ELSE do not yield NULL here.
        PRunTransCmd(sqlStr)

        ' Same drop-if-listed step, for VAuxLFlowStockInCarryOutStatus.
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxLFlowStockInCarryOutStatus'").Tables(0).Rows.Count > 0 Then
            sqlStr = " Drop View VAuxLFlowStockInCarryOutStatus"
            PRunTransCmd(sqlStr)
        End If
        ' The source is type 1102 stock bills for departments whose TDeptPara 7007 JPara is 1,
        ' with JUseID >= 0. JRedKey is part of the grouping so the CASEs can read it. The carried
        ' side is type 1101 and 1299 bills with JUseBillType 1102 and a positive JUseID, matched
        ' on bill, goods and both aux ids.
        sqlStr = "CREATE VIEW VAuxLFlowStockInCarryOutStatus as " & _
               "select VStockInBill.JID,VStockInBill.JBillType,VStockInBill.JBillDate,VStockInBill.JBillCode, " & _
               "VStockInBill.JDeptID,JDeptCode=isnull(TDepartment.JClassCode,''), " & _
               "JDeptName=isnull(TDepartment.JClassName,''),VStockInBill.JStockID,VStockInBill.JHandleID, " & _
               "VStockInBill.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''), " & _
               "JSupClientName=isnull(TSupClient.JSupClientName,''),TGoods.JClassID,VStockInBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, " & _
               "TGoods.JModel,TGoods.JUnit,VStockInBill.JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''), " & _
               "JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),VStockInBill.JAuxAttID2, " & _
               "JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''),JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''), " & _
               "VStockInBill.JAuxQty,JCarryOutQty=isnull(VPurchBill.JAuxQty,0.0), " & _
               "JBalanceQty=case VStockInBill.JRedKey " & _
               "when 0 then VStockInBill.JAuxQty-isnull(VPurchBill.JAuxQty,0.0) " & _
               "else isnull(VPurchBill.JAuxQty,0.0)-VStockInBill.JAuxQty " & _
               "end, " & _
               "JCarryOutID=case VStockInBill.JRedKey " & _
               "when 0 then case when VStockInBill.JAuxQty>isnull(VPurchBill.JAuxQty,0) then 0 else 1 end " & _
               "else  " & _
               "case when VStockInBill.JAuxQty<isnull(VPurchBill.JAuxQty,0) then 0 else 1 end " & _
               "end, " & _
               "JCarryOutStatus=case VStockInBill.JRedKey " & _
               "when 0 then case when VStockInBill.JAuxQty>isnull(VPurchBill.JAuxQty,0) then '未完成' else '完成' end " & _
               "else  " & _
               "case when VStockInBill.JAuxQty<isnull(VPurchBill.JAuxQty,0) then '未完成' else '完成' end " & _
               "end " & _
               "from  " & _
               "(select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JRedKey,TStockIOBill.JBillDate, " & _
               "TStockIOBill.JBillCode,TStockIOBill.JDeptID,TStockIOBill.JStockID,JHandleID,TStockIOBill.JSupClientID, " & _
               "TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2," & _
               "JAuxQty=sum(TStockIOGridAux.JAuxQty) from TStockIOBill  " & _
               "left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
               "where TStockIOBill.JBillType=1102 and TStockIOBill.JDeptID  " & _
               "in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) and TStockIOBill.JUseID>=0 " & _
               "group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JRedKey,TStockIOBill.JBillDate, " & _
               "TStockIOBill.JBillCode,TStockIOBill.JDeptID, " & _
               "TStockIOBill.JStockID,TStockIOBill.JHandleID,TStockIOBill.JSupClientID, " & _
               "TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2) as VStockInBill " & _
               "left outer join  " & _
               "(select TStockIOBill.JUseID,TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1, " & _
               "TStockIOGridAux.JAuxAttID2,JAuxQty=sum(TStockIOGridAux.JAuxQty) from TStockIOBill  " & _
               "left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
               "where TStockIOBill.JBillType in (1101,1299) and TStockIOBill.JUseBillType=1102 and TStockIOBill.JUseID>0 " & _
               "group by TStockIOBill.JUseID,TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2" & _
               ") as VPurchBill on VPurchBill.JUseID=VStockInBill.JID and VPurchBill.JGoodsID=VStockInBill.JGoodsID  " & _
               "and VPurchBill.JAuxAttID1=VStockInBill.JAuxAttID1 and VPurchBill.JAuxAttID2=VStockInBill.JAuxAttID2 " & _
               "left outer join TDepartment on TDepartment.JID=VStockInBill.JDeptID " & _
               "left outer join TSupClient on TSupClient.JID=VStockInBill.JSupClientID " & _
               "left outer join TGoods on TGoods.JID=VStockInBill.JGoodsID " & _
               "left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on VStockInBill.JAuxAttID1=TGoodsAuxAtt1.JID " & _
               "left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on VStockInBill.JAuxAttID2=TGoodsAuxAtt2.JID "
        ' JRedKey 0 uses bill minus carried and is incomplete while bill > carried. Any other
        ' JRedKey, NULL included, falls to the ELSE: carried minus bill, incomplete while bill <
        ' carried. Examples: JRedKey 0 with bill 10 and carried 10 gives 0 and ID 1; JRedKey 1
        ' with bill 3 and carried 7 gives 4 and ID 0.
        PRunTransCmd(sqlStr)

        ' Same drop-if-listed step, for VAuxMoveOutCarryOutStatus.
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxMoveOutCarryOutStatus'").Tables(0).Rows.Count > 0 Then
            sqlStr = " Drop View VAuxMoveOutCarryOutStatus"
            PRunTransCmd(sqlStr)
        End If
        ' The source is type 1203 stock bills with JUseID >= 0, reporting the receiving department
        ' JSecondDeptID with its code and name. The carried side is type 1103 bills with
        ' JUseBillType 1203 and a positive JUseID, matched on bill, goods and both aux ids.
        sqlStr = "CREATE VIEW VAuxMoveOutCarryOutStatus as " & _
               "select VMoveOutBill.JID,VMoveOutBill.JBillType,VMoveOutBill.JBillDate,VMoveOutBill.JBillCode,VMoveOutBill.JDeptID, " & _
               "JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,''), " & _
               "VMoveOutBill.JStockID,VMoveOutBill.JHandleID, " & _
               "VMoveOutBill.JSecondDeptID,JSecondDeptCode=isnull(TSecondDept.JClassCode,''), " & _
               "JSecondDeptName=isnull(TSecondDept.JClassName,''),TGoods.JClassID,VMoveOutBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, " & _
               "TGoods.JModel,TGoods.JUnit,VMoveOutBill.JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''), " & _
               "JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),VMoveOutBill.JAuxAttID2, " & _
               "JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''),JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''), " & _
               "VMoveOutBill.JAuxQty,JCarryOutQty=isnull(VMoveInBill.JAuxQty,0.0), " & _
               "JBalanceQty=case when VMoveOutBill.JAuxQty>=0 " & _
               "then VMoveOutBill.JAuxQty-isnull(VMoveInBill.JAuxQty,0.0) " & _
               "else isnull(VMoveInBill.JAuxQty,0.0)-VMoveOutBill.JAuxQty end, " & _
               "JCarryOutID=case when VMoveOutBill.JAuxQty>=0 " & _
               "then case  " & _
               "when VMoveOutBill.JAuxQty>isnull(VMoveInBill.JAuxQty,0.0) then 0 else 1 end  " & _
               "else case when isnull(VMoveInBill.JAuxQty,0.0)>VMoveOutBill.JAuxQty then 0 else 1 end " & _
               "end, " & _
               "JCarryOutStatus=case when VMoveOutBill.JAuxQty>=0 " & _
               "then case  " & _
               "when VMoveOutBill.JAuxQty>isnull(VMoveInBill.JAuxQty,0.0) then '未完成' else '完成' end  " & _
               "else case when isnull(VMoveInBill.JAuxQty,0.0)>VMoveOutBill.JAuxQty then '未完成' else '完成' end " & _
               "end " & _
               "from  " & _
               "(select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate, " & _
               "TStockIOBill.JBillCode,TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JHandleID,TStockIOBill.JSecondDeptID, " & _
               "TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2," & _
               "JAuxQty=sum(TStockIOGridAux.JAuxQty) from TStockIOBill  " & _
               "left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
               "where TStockIOBill.JBillType=1203 and TStockIOBill.JUseID>=0 " & _
               "group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode, " & _
               "TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JHandleID,TStockIOBill.JSecondDeptID, " & _
               "TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2) as VMoveOutBill " & _
               "left outer join  " & _
               "(select TStockIOBill.JUseID,TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1, " & _
               "TStockIOGridAux.JAuxAttID2,JAuxQty=sum(TStockIOGridAux.JAuxQty) from TStockIOBill  " & _
               "left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
               "where TStockIOBill.JBillType =1103 and TStockIOBill.JUseBillType=1203 and TStockIOBill.JUseID>0 " & _
               "group by TStockIOBill.JUseID,TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2" & _
               ") as VMoveInBill on VMoveInBill.JUseID=VMoveOutBill.JID and VMoveInBill.JGoodsID=VMoveOutBill.JGoodsID  " & _
               "and VMoveInBill.JAuxAttID1=VMoveOutBill.JAuxAttID1 and VMoveInBill.JAuxAttID2=VMoveOutBill.JAuxAttID2 " & _
               "left outer join TDepartment on TDepartment.JID=VMoveOutBill.JDeptID " & _
               "left outer join TDepartment as TSecondDept on TSecondDept.JID=VMoveOutBill.JSecondDeptID " & _
               "left outer join TGoods on TGoods.JID=VMoveOutBill.JGoodsID " & _
               "left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on VMoveOutBill.JAuxAttID1=TGoodsAuxAtt1.JID " & _
               "left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on VMoveOutBill.JAuxAttID2=TGoodsAuxAtt2.JID "
        ' The branch follows the sign of the source quantity, not a bill flag. A source >= 0 uses
        ' source minus carried. A negative source uses carried minus source and is incomplete
        ' while carried > source. Examples: source -4 with nothing carried gives 0 - (-4) = 4 and
        ' ID 0; source -4 with carried -6 gives -2 and ID 1. A NULL source takes the ELSE branch:
        ' balance NULL, ID 1.
        PRunTransCmd(sqlStr)

        ' Same drop-if-listed step, for VInSBillCarryOutStatus.
        If PSelectDSWithTrans("sysobjects", " where name = 'VInSBillCarryOutStatus'").Tables(0).Rows.Count > 0 Then
            sqlStr = " Drop View VInSBillCarryOutStatus"
            PRunTransCmd(sqlStr)
        End If
        ' Non-aux version, working from TStockIOGrid.JGridQty per bill and goods. The source is
        ' type 1206 with JPurchSaleMethod 5001 and JUseID >= 0. The carried side is type 1106 with
        ' JUseBillType 1206, joined on JUseID and goods only, with no aux columns.
        sqlStr = "CREATE VIEW VInSBillCarryOutStatus as " & _
               "select VInSaleBill.JID,VInSaleBill.JBillType,VInSaleBill.JBillDate,VInSaleBill.JBillCode,VInSaleBill.JDeptID, " & _
               "JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,''), " & _
               "VInSaleBill.JStockID,VInSaleBill.JHandleID,VInSaleBill.JSecondDeptID,JSecondDeptCode=isnull(TSecondDepartment.JClassCode,''), " & _
               "JSecondDeptName=isnull(TSecondDepartment.JClassName,''),TGoods.JClassID,VInSaleBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, " & _
               "TGoods.JModel,TGoods.JUnit,VInSaleBill.JGridQty,JCarryOutQty=isnull(VInPurchBill.JGridQty,0.0), " & _
               "JBalanceQty=case VInSaleBill.JRedkey when 0 then VInSaleBill.JGridQty-isnull(VInPurchBill.JGridQty,0.0)  " & _
               "when 1 then isnull(VInPurchBill.JGridQty,0.0)-VInSaleBill.JGridQty end, " & _
               "JCarryOutID=case VInSaleBill.JRedkey when 0 then case when VInSaleBill.JGridQty>isnull(VInPurchBill.JGridQty,0.0) then 0 else 1 end  " & _
               "when 1 then case when VInSaleBill.JGridQty<isnull(VInPurchBill.JGridQty,0.0) then 0 else 1 end end, " & _
               "JCarryOutStatus=case VInSaleBill.JRedkey when 0 then case when VInSaleBill.JGridQty>isnull(VInPurchBill.JGridQty,0.0) " & _
               "then '未完成' else '完成' end  " & _
               "when 1 then case when VInSaleBill.JGridQty<isnull(VInPurchBill.JGridQty,0.0) then '未完成' else '完成' end end, " & _
               "JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 end " & _
               "from  " & _
               "(select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode, " & _
               "TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JSecondDeptID,TStockIOBill.JHandleID, " & _
               "TStockIOBill.JRedkey,TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty) from TStockIOBill  " & _
               "left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
               "where TStockIOBill.JBillType=1206 and TStockIOBill.JPurchSaleMethod=5001  and TStockIOBill.JUseID>=0 " & _
               "group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate, " & _
               "TStockIOBill.JBillCode,TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JSecondDeptID, " & _
               "TStockIOBill.JHandleID,TStockIOBill.JRedkey,TStockIOGrid.JGoodsID) as VInSaleBill " & _
               "left outer join  " & _
               "(select TStockIOBill.JUseID,TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty) from TStockIOBill  " & _
               "left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
               "where TStockIOBill.JBillType=1106 and TStockIOBill.JUseBillType=1206 and TStockIOBill.JUseID>0 " & _
               "group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType, " & _
               "TStockIOGrid.JGoodsID) as VInPurchBill " & _
               "on VInPurchBill.JUseID=VInSaleBill.JID and VInPurchBill.JGoodsID=VInSaleBill.JGoodsID  " & _
               "left outer join TDepartment on TDepartment.JID=VInSaleBill.JDeptID " & _
               "left outer join TDepartment as TSecondDepartment  " & _
               "on TSecondDepartment.JID=VInSaleBill.JSecondDeptID " & _
               "left outer join TGoods on TGoods.JID=VInSaleBill.JGoodsID "
        ' Only JRedkey 0 and 1 are handled. Any other value, NULL included, leaves balance, ID and
        ' status NULL because these CASEs have no ELSE. Examples: JRedkey 0 with bill 9 and
        ' carried 4 gives 5 and ID 0; JRedkey 1 with bill 1 and carried 3 gives 2 and ID 0.
        ' JUseAuxID is derived as in VDeptOrderConfirmList.
        PRunTransCmd(sqlStr)

        ' Same drop-if-listed step, for VAuxInSBillCarryOutStatus.
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxInSBillCarryOutStatus'").Tables(0).Rows.Count > 0 Then
            sqlStr = " Drop View VAuxInSBillCarryOutStatus"
            PRunTransCmd(sqlStr)
        End If
        ' Aux counterpart of VInSBillCarryOutStatus, with the same bill types and filters.
        ' Quantities come from TStockIOGridAux per bill, goods and aux pair, and the join also
        ' matches both aux ids. There is no JUseAuxID column here.
        sqlStr = "CREATE VIEW VAuxInSBillCarryOutStatus as " & _
               "select VInSaleBill.JID,VInSaleBill.JBillType,VInSaleBill.JBillDate,VInSaleBill.JBillCode,VInSaleBill.JDeptID, " & _
               "JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,''), " & _
               "VInSaleBill.JStockID,VInSaleBill.JHandleID,VInSaleBill.JSecondDeptID,JSecondDeptCode=isnull(TSecondDepartment.JClassCode,''), " & _
               "JSecondDeptName=isnull(TSecondDepartment.JClassName,''),TGoods.JClassID,VInSaleBill.JGoodsID, " & _
               "TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,VInSaleBill.JAuxAttID1, " & _
               "JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''),JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),VInSaleBill.JAuxAttID2, " & _
               "JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''),JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''), " & _
               "VInSaleBill.JAuxQty,JCarryOutQty=isnull(VInPurchBill.JAuxQty,0.0), " & _
               "JBalanceQty=case VInSaleBill.JRedkey when 0 then VInSaleBill.JAuxQty-isnull(VInPurchBill.JAuxQty,0.0)  " & _
               "when 1 then isnull(VInPurchBill.JAuxQty,0.0)-VInSaleBill.JAuxQty end, " & _
               "JCarryOutID=case VInSaleBill.JRedkey when 0 then case when VInSaleBill.JAuxQty>isnull(VInPurchBill.JAuxQty,0.0) then 0 else 1 end  " & _
               "when 1 then case when VInSaleBill.JAuxQty<isnull(VInPurchBill.JAuxQty,0.0) then 0 else 1 end end, " & _
               "JCarryOutStatus=case VInSaleBill.JRedkey " & _
               "when 0 then case when VInSaleBill.JAuxQty>isnull(VInPurchBill.JAuxQty,0.0) then '未完成' else '完成' end  " & _
               "when 1 then case when VInSaleBill.JAuxQty<isnull(VInPurchBill.JAuxQty,0.0) then '未完成' else '完成' end end " & _
               "from  " & _
               "(select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode, " & _
               "TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JSecondDeptID,TStockIOBill.JHandleID, " & _
               "TStockIOBill.JRedkey,TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2, " & _
               "JAuxQty=sum(TStockIOGridAux.JAuxQty) from TStockIOBill  " & _
               "left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
               "where TStockIOBill.JBillType=1206 and TStockIOBill.JPurchSaleMethod=5001  and TStockIOBill.JUseID>=0 " & _
               "group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate, " & _
               "TStockIOBill.JBillCode,TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JSecondDeptID, " & _
               "TStockIOBill.JHandleID,TStockIOBill.JRedkey,TStockIOGridAux.JGoodsID, " & _
               "TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2) as VInSaleBill " & _
               "left outer join  " & _
               "(select TStockIOBill.JUseID,TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1, " & _
               "TStockIOGridAux.JAuxAttID2,JAuxQty=sum(TStockIOGridAux.JAuxQty) from TStockIOBill  " & _
               "left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
               "where TStockIOBill.JBillType=1106 and TStockIOBill.JUseBillType=1206 and TStockIOBill.JUseID>0 " & _
               "group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType, " & _
               "TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2" & _
               ") as VInPurchBill " & _
               "on VInPurchBill.JUseID=VInSaleBill.JID and VInPurchBill.JGoodsID=VInSaleBill.JGoodsID  " & _
               "and VInPurchBill.JAuxAttID1=VInSaleBill.JAuxAttID1 and VInPurchBill.JAuxAttID2=VInSaleBill.JAuxAttID2 " & _
               "left outer join TDepartment on TDepartment.JID=VInSaleBill.JDeptID " & _
               "left outer join TDepartment as TSecondDepartment  " & _
               "on TSecondDepartment.JID=VInSaleBill.JSecondDeptID " & _
               "left outer join TGoods on TGoods.JID=VInSaleBill.JGoodsID " & _
               "left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on VInSaleBill.JAuxAttID1=TGoodsAuxAtt1.JID " & _
               "left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on VInSaleBill.JAuxAttID2=TGoodsAuxAtt2.JID "
        ' Uses the same JRedkey rules, with no ELSE. Example: JRedkey 0 with bill 6 and carried 6
        ' gives 0, ID 1 and '完成'.
        PRunTransCmd(sqlStr)

        ' Same drop-if-listed step, for VAuxGoodsStock.
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxGoodsStock'").Tables(0).Rows.Count > 0 Then
            sqlStr = " Drop View VAuxGoodsStock"
            PRunTransCmd(sqlStr)
        End If
        ' Six UNION ALL branches feed TAuxGoodsStock. The outer query sums JStockQty, JNowQty and
        ' JEnsendQty per department, stock, goods class, goods, aux pair and JNoUse. Period P is
        ' (JPara of TSystemPara 41006)*100 + (JPara of 41007). The next period adds 1, or 89 when
        ' the month is 12: 200605 gives 200606, and 200612 gives 200701. Each of these scalar
        ' subqueries may return at most one row. With none, P is NULL and the period-filtered
        ' branches match nothing.
        sqlStr = "CREATE VIEW VAuxGoodsStock as " & _
               "select TAuxGoodsStock.JDeptID,TAuxGoodsStock.JStockID,TGoods.JClassID,TAuxGoodsStock.JGoodsID, " & _
               "TAuxGoodsStock.JAuxAttID1,TAuxGoodsStock.JAuxAttID2,JStockQty=sum(TAuxGoodsStock.JStockQty), " & _
               "JNowQty=sum(TAuxGoodsStock.JNowQty),JEnsendQty=sum(TAuxGoodsStock.JEnsendQty),TGoods.JNoUse " & _
               "from " & _
               "(select TStockAcc.JDeptID,TStockAcc.JStockID,TStockAcc.JGoodsID,     " & _
               "JAuxAttID1=isnull(TStockAuxAcc.JAuxAttID1,0),JAuxAttID2=isnull(TStockAuxAcc.JAuxAttID2,0),     " & _
               "JStockQty=case isnull(TStockAuxAcc.JGoodsID,0) when 0 then TStockAcc.JOpenQty      " & _
               "else TStockAuxAcc.JOpenQty end,     " & _
               "JNowQty=case isnull(TStockAuxAcc.JGoodsID,0) when 0 then TStockAcc.JOpenQty      " & _
               "else TStockAuxAcc.JOpenQty end,     " & _
               "JEnsendQty=case isnull(TStockAuxAcc.JGoodsID,0) when 0 then TStockAcc.JOpenQty      " & _
               "else TStockAuxAcc.JOpenQty end     " & _
               "from TStockAcc     " & _
               "left outer join TStockAuxAcc     " & _
               "on TStockAuxAcc.JStockID=TStockAcc.JStockID and TStockAuxAcc.JGoodsID=TStockAcc.JGoodsID     " & _
               "and TStockAuxAcc.JStockID=TStockAcc.JStockID   " & _
               "union all     " & _
               "select TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOGrid.JGoodsID,     " & _
               "JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0),     " & _
               "JStockQty=case year(JBillDate)*100+month(JBillDate) " & _
               "when (select JPara      " & _
               "from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007)     " & _
               "then case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108)     " & _
               "then case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty      " & _
               "else isnull(TStockIOGridAux.JAuxQty,0) end else case isnull(TStockIOGridAux.JGoodsID,0) when 0     " & _
               " then -TStockIOGrid.JGridQty else -isnull(TStockIOGridAux.JAuxQty,0) end end else 0.0 end,     " & _
               "JNowQty=case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108)     " & _
               "then case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty      " & _
               "else isnull(TStockIOGridAux.JAuxQty,0) end else case isnull(TStockIOGridAux.JGoodsID,0) when 0      " & _
               "then -TStockIOGrid.JGridQty else -isnull(TStockIOGridAux.JAuxQty,0) end end,     " & _
               "JEnSendQty=case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108)     " & _
               "then case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty      " & _
               "else isnull(TStockIOGridAux.JAuxQty,0) end else case isnull(TStockIOGridAux.JGoodsID,0) when 0      " & _
               "then -TStockIOGrid.JGridQty else -isnull(TStockIOGridAux.JAuxQty,0) end end     " & _
               "from TStockIOBill      " & _
               "left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID     " & _
               "left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID     " & _
               "and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID     " & _
               "where TStockIOBill.JUseID>=0 and (TStockIOBill.JBillType      " & _
               "in (1102,1103,1104,1106,1108,1202,1203,1204,1205,1206,1208)      " & _
               "or (TStockIOBill.JBillType in (1101,1199,1201,1299) and TStockIOBill.JDeptID      " & _
               "in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))     " & _
               "and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)      " & _
               "in ((select JPara from TSystemPara where JID=41006)*100     " & _
               "+(select JPara from TSystemPara where JID=41007),     " & _
               "(select JPara from TSystemPara where JID=41006)*100     " & _
               "+(select JPara from TSystemPara where JID=41007)+case (select JPara from TSystemPara where JID=41007) when 12 then 89 else 1 end)   " & _
               "union all     " & _
               "select JDeptID=TStockIOBill.JSecondDeptID,JStockID=TStockIOBill.JMoveInStockID,     " & _
               "TStockIOGrid.JGoodsID,JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),     " & _
               "JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0),     " & _
               "JStockQty=case year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)      " & _
               "when (select JPara from TSystemPara where JID=41006)*100     " & _
               "+(select JPara from TSystemPara where JID=41007)     " & _
               "then case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty      " & _
               "else isnull(TStockIOGridAux.JAuxQty,0) end else 0.0 end,     " & _
               "JNowQty=case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty      " & _
               "else isnull(TStockIOGridAux.JAuxQty,0) end,     " & _
               "JEnSendQty=case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty      " & _
               "else isnull(TStockIOGridAux.JAuxQty,0) end     " & _
               "from TStockIOBill      " & _
               "left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID     " & _
               "left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID     " & _
               "and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID     " & _
               "where TStockIOBill.JBillType =1205 and TStockIOBill.JUseID>=0     " & _
               "and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)      " & _
               "in ((select JPara from TSystemPara where JID=41006)*100     " & _
               "+(select JPara from TSystemPara where JID=41007),     " & _
               "(select JPara from TSystemPara where JID=41006)*100     " & _
               "+(select JPara from TSystemPara where JID=41007)+case (select JPara from TSystemPara where JID=41007) when 12 then 89 else 1 end)   " & _
               "union all     " & _
               "select TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOGrid.JGoodsID,     " & _
               "JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0),     " & _
               "JStockQty=0.0,JNowQty=0.0,     " & _
               "JEnsendQty=-(case when case isnull(TStockIOGridAux.JGoodsID,0) when 0 then isnull(TStockIOGrid.JGridQty,0)      " & _
               "else isnull(TStockIOGridAux.JAuxQty,0) end-isnull(VStockOutBill.JGridQty,0)<0 then 0      " & _
               "else case isnull(TStockIOGridAux.JGoodsID,0) when 0 then isnull(TStockIOGrid.JGridQty,0)     " & _
               "else isnull(TStockIOGridAux.JAuxQty,0) end-isnull(VStockOutBill.JGridQty,0) end)     " & _
               "from TStockIOBill      " & _
               "left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID     " & _
               "left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID      " & _
               "and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID      " & _
               "left outer join (select TStockIOBill.JUseID,TStockIOGrid.JGoodsID,     " & _
               "JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0),     " & _
               "JGridQty=sum(case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty      " & _
               "else TStockIOGridAux.JAuxQty end)     from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID     " & _
               "left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID      " & _
               "and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID      group by TStockIOBill.JUseID,TStockIOGrid.JGoodsID,TStockIOGridAux.JAuxAttID1,     " & _
               "TStockIOGridAux.JAuxAttID2,TStockIOBill.JBillType     Having TStockIOBill.JBillType=1202)     as VStockOutBill     " & _
               "on VStockOutBill.JUseID=TStockIOBill.JID and VStockOutBill.JGoodsID=TStockIOGrid.JGoodsID     " & _
               "and VStockOutBill.JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0)      and VStockOutBill.JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0)     " & _
               "where TStockIOBill.JBillType in (1201,1206) and TStockIOBill.JUseID>=0     " & _
               "and TStockIOBill.JDeptID in (select JDeptID from TDeptPara " & _
               "where JParaID=7007 and JPara=1)   union all     select TStock.JDeptID,TPosBill.JStockID,TPosGrid.JGoodsID,     " & _
               "JAuxAttID1=isnull(TPosGrid.JAuxAttID1,0),JAuxAttID2=isnull(TPosGrid.JAuxAttID2,0),     " & _
               "JStockQty=case year(JBillDate)*100+month(JBillDate) " & _
               "when (select JPara      from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007)     " & _
               "then -TPosGrid.JGridQty else 0.0 end,     " & _
               "JNowQty=-TPosGrid.JGridQty,JEnsendQty=-TPosGrid.JGridQty     " & _
               "from TPosBill     " & _
               "left outer join TPosGrid on TPosGrid.JBillID=TPosBill.JID     " & _
               "left outer join TStock on TPosBill.JStockID=TStock.JID     where year(TPosBill.JBillDate)*100+month(TPosBill.JBillDate)      " & _
               ">=(select JPara from TSystemPara where JID=41006)*100     " & _
               "+(select JPara from TSystemPara where JID=41007)   union all     select TStock.JDeptID,TPosBillHist.JStockID,TPosGridHist.JGoodsID,     " & _
               "JAuxAttID1=isnull(TPosGridHist.JAuxAttID1,0),JAuxAttID2=isnull(TPosGridHist.JAuxAttID2,0),     " & _
               "JStockQty=case year(JBillDate)*100+month(JBillDate) " & _
               "when (select JPara      " & _
               "from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007)     " & _
               "then -TPosGridHist.JGridQty else 0.0 end,     JNowQty=-TPosGridHist.JGridQty,JEnsendQty=-TPosGridHist.JGridQty     " & _
               "from TPosBillHist     " & _
               "left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID     " & _
               "left outer join TStock on TPosBillHist.JStockID=TStock.JID     " & _
               "where year(TPosBillHist.JBillDate)*100+month(TPosBillHist.JBillDate)      " & _
               ">=(select JPara from TSystemPara where JID=41006)*100     " & _
               "+(select JPara from TSystemPara where JID=41007)) as TAuxGoodsStock     " & _
               "left outer join TGoods on TGoods.JID=TAuxGoodsStock.JGoodsID     " & _
               "group by TAuxGoodsStock.JDeptID,TAuxGoodsStock.JStockID,TGoods.JClassID,     " & _
               "TAuxGoodsStock.JGoodsID,TAuxGoodsStock.JAuxAttID1,TAuxGoodsStock.JAuxAttID2,TGoods.JNoUse "
        ' Branch 1 takes opening quantities from TStockAcc, or from its TStockAuxAcc row when one
        ' exists; aux ids are 0 otherwise. Branch 2 adds stock bills: positive for 1101, 1102,
        ' 1103, 1104, 1299, 1106 and 1108, negative for other types. JStockQty counts only P,
        ' while the other two count P and the next period. Branch 3 credits 1205 bills to
        ' JSecondDeptID and JMoveInStockID. Branch 4 lowers JEnsendQty by unshipped 1201/1206
        ' quantity: a bill of 10 with 4 shipped gives -6, and 12 shipped gives 0. Branches 5 and 6
        ' subtract POS quantities from P onward.
        PRunTransCmd(sqlStr)

        ' Same drop-if-listed step, for VAuxLFlowPurchStatus.
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxLFlowPurchStatus'").Tables(0).Rows.Count > 0 Then
            sqlStr = " Drop View VAuxLFlowPurchStatus"
            PRunTransCmd(sqlStr)
        End If
        ' Produces one row per stock bill (as JBillID), goods and aux pair. The source is type
        ' 1102 bills for departments whose TDeptPara 7007 JPara is 1, with JUseID >= 0, selected
        ' by HAVING after all TStockIOBill rows are grouped. The carried side is type 1101 and
        ' 1299 bills with JUseBillType 1102. Aux codes and names come out as JClassCode1/2 and
        ' JClassName1/2.
        sqlStr = "CREATE VIEW VAuxLFlowPurchStatus as " & _
                      "select JBillID=VStockInBill.JID,VStockInBill.JGoodsID,VStockInBill.JAuxAttID1,JClassCode1=isnull(TGoodsAuxAtt1.JClassCode,''), " & _
                      "JClassName1=isnull(TGoodsAuxAtt1.JClassName,''),VStockInBill.JAuxAttID2,JClassCode2=isnull(TGoodsAuxAtt2.JClassCode,''), " & _
                      "JClassName2=isnull(TGoodsAuxAtt2.JClassName,''),VStockInBill.JAuxQty,JCarryOutQty=isnull(VPurchBill.JAuxQty,0), " & _
                      "JBalanceQty=case VStockInBill.JRedKey " & _
                      "when 0 then case when VStockInBill.JAuxQty>isnull(VPurchBill.JAuxQty,0)  " & _
                      "then VStockInBill.JAuxQty-isnull(VPurchBill.JAuxQty,0) else 0 end " & _
                      "else case when VStockInBill.JAuxQty<isnull(VPurchBill.JAuxQty,0)  " & _
                      "then VStockInBill.JAuxQty-isnull(VPurchBill.JAuxQty,0) else 0 end " & _
                      "end, " & _
                      "JCarryOutStatus=case VStockInBill.JRedKey " & _
                      "when 0 then case when VStockInBill.JAuxQty>isnull(VPurchBill.JAuxQty,0) then 0 else 1 end " & _
                      "else  " & _
                      "case when VStockInBill.JAuxQty<isnull(VPurchBill.JAuxQty,0) then 0 else 1 end " & _
                      "end  " & _
                      "from " & _
                      "(select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JRedKey,TStockIOBill.JUseID,TStockIOGridAux.JGoodsID,    " & _
                      " TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2,JAuxQty=sum(TStockIOGridAux.JAuxQty)    " & _
                      " from TStockIOBill    " & _
                      " left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID    " & _
                      " group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JRedKey,TStockIOBill.JOperType,TStockIOBill.JDeptID,    " & _
                      " TStockIOBill.JUseID,TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2    " & _
                      " having TStockIOBill.JBillType=1102 and TStockIOBill.JDeptID     " & _
                      " in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) and TStockIOBill.JUseID>=0) as VStockInBill " & _
                      "left outer join     " & _
                      " (select TStockIOBill.JUseID,TStockIOGridAux.JGoodsID,    " & _
                      " TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2,JAuxQty=sum(TStockIOGridAux.JAuxQty)    " & _
                      " from TStockIOBill     " & _
                      " left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID    " & _
                      " where TStockIOBill.JBillType in (1101,1299) and TStockIOBill.JUseBillType=1102 and TStockIOBill.JUseID>0    " & _
                      " group by TStockIOBill.JUseID,TStockIOGridAux.JGoodsID,    " & _
                      " TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2)    " & _
                      " as VPurchBill on VPurchBill.JUseID=VStockInBill.JID and VPurchBill.JGoodsID=VStockInBill.JGoodsID    " & _
                      " and VPurchBill.JAuxAttID1=VStockInBill.JAuxAttID1 and VPurchBill.JAuxAttID2=VStockInBill.JAuxAttID2 " & _
                      "left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=VStockInBill.JAuxAttID1 " & _
                      "left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=VStockInBill.JAuxAttID2 "
        ' Unlike VAuxLFlowStockInCarryOutStatus, the balance is clamped. JRedKey 0 gives the
        ' positive remainder, or 0. Other keys give bill minus carried while bill < carried, or 0.
        ' JCarryOutStatus is the number 0 or 1 here, not text. Examples: JRedKey 0 with 10 against
        ' 4 gives 6 and 0, and 10 against 12 gives 0 and 1; JRedKey 1 with -10 against -4 gives -6
        ' and 0.
        PRunTransCmd(sqlStr)

        ' Same drop-if-listed step, for VAuxLFlowSaleStatus.
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxLFlowSaleStatus'").Tables(0).Rows.Count > 0 Then
            sqlStr = " Drop View VAuxLFlowSaleStatus"
            PRunTransCmd(sqlStr)
        End If
        ' Sale-side counterpart. The source is type 1201 with JPurchSaleMethod 5001, or type 1199,
        ' for departments whose TDeptPara 7007 JPara is 1, with JUseID >= 0. The carried side is
        ' type 1202 bills with JUseBillType 1201 or 1199 and a positive JUseID. Both sides are
        ' filtered by HAVING after grouping, and they are matched on bill, goods and both aux ids.
        sqlStr = "CREATE VIEW VAuxLFlowSaleStatus as " & _
                    "select JBillID=VSaleBill.JID,VSaleBill.JGoodsID,VSaleBill.JAuxAttID1,JClassCode1=isnull(TGoodsAuxAtt1.JClassCode,''), " & _
                    "JClassName1=isnull(TGoodsAuxAtt1.JClassName,''),VSaleBill.JAuxAttID2,JClassCode2=isnull(TGoodsAuxAtt2.JClassCode,''), " & _
                    "JClassName2=isnull(TGoodsAuxAtt2.JClassName,''),VSaleBill.JAuxQty, " & _
                    "JCarryOutQty=isnull(VStockOutBill.JAuxQty,0), " & _
                    "JBalanceQty=case VSaleBill.JBillType " & _
                    "when 1201 then case when VSaleBill.JAuxQty>isnull(VStockOutBill.JAuxQty,0)  " & _
                    "then VSaleBill.JAuxQty-isnull(VStockOutBill.JAuxQty,0) else 0 end  " & _
                    "when 1199 then case when VSaleBill.JAuxQty<isnull(VStockOutBill.JAuxQty,0)  " & _
                    "then VSaleBill.JAuxQty-isnull(VStockOutBill.JAuxQty,0) else 0 end " & _
                    "end, " & _
                    "JCarryOutStatus=case VSaleBill.JBillType " & _
                    "when 1201 then case when VSaleBill.JAuxQty>isnull(VStockOutBill.JAuxQty,0) then 0 else 1 end  " & _
                    "when 1199 then case when VSaleBill.JAuxQty<isnull(VStockOutBill.JAuxQty,0) then 0 else 1 end " & _
                    "end " & _
                    "from " & _
                    "(select TStockIOBill.JID,TStockIOBill.JBillType,    " & _
                    " TStockIOBill.JDeptID,TStockIOBill.JUseID,TStockIOGridAux.JGoodsID,    " & _
                    " TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2,JAuxQty=sum(TStockIOGridAux.JAuxQty)    " & _
                    " from TStockIOBill    " & _
                    " left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID    " & _
                    " group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JPurchSaleMethod,TStockIOBill.JBillDate,TStockIOBill.JBillCode,    " & _
                    " TStockIOBill.JOperType,TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JUseID,    " & _
                    " TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2    " & _
                    " having ((TStockIOBill.JBillType=1201 and TStockIOBill.JPurchSaleMethod=5001) or TStockIOBill.JBillType=1199)     " & _
                    " and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) and TStockIOBill.JUseID>=0) " & _
                    "as VSaleBill left outer join      (select TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGridAux.JGoodsID,    " & _
                    " TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2,JAuxQty=sum(TStockIOGridAux.JAuxQty)    " & _
                    " from TStockIOBill      " & _
                    "left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID    " & _
                    " group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,     " & _
                    "TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2     " & _
                    "having TStockIOBill.JBillType=1202 and TStockIOBill.JUseBillType in (1201,1199)      and TStockIOBill.JUseID>0)     as VStockOutBill " & _
                    "on VStockOutBill.JUseID=VSaleBill.JID and VStockOutBill.JGoodsID=VSaleBill.JGoodsID     and VStockOutBill.JAuxAttID1=VSaleBill.JAuxAttID1 " & _
                    "and VStockOutBill.JAuxAttID2=VSaleBill.JAuxAttID2 left outer join TGoodsAuxAtt as TGoodsAuxAtt1 " & _
                    "on TGoodsAuxAtt1.JID=VSaleBill.JAuxAttID1 left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=VSaleBill.JAuxAttID2 "
        ' For 1201, the balance is the remainder while bill > carried, else 0. For 1199, it is
        ' bill minus carried while bill < carried, else 0, with a numeric status. Example: a 1199
        ' bill of 2 with 5 carried gives -3 and status 0, where VAuxLFlowSBillCarryOutStatus
        ' reports +3 for the same line.
        PRunTransCmd(sqlStr)

    End Sub

End Class
