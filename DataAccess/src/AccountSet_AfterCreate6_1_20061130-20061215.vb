' Upgrades an account-set database in dated steps for PSubAfterCreate6_1: SQL Server views are
' dropped and rebuilt, columns are added behind existence guards, configuration rows are set, and
' one XML settings file is patched. Every SQL statement goes through PRunTransCmd, and every
' existence check goes through PSelectDSWithTrans against sysobjects. The PIns helpers take
' parallel arrays, where each index is one entry, and the later step reuses the same class-level
' arrays for every call. Each ReDim drops the previous contents, so each array set must be resized
' and fully filled before the helper call that consumes it.
Imports SystemShare
Imports System.io
Imports DBUtility

Partial Public Class AccountSet

#Region "根据版本执行的操作(供PSubAfterCreate6_1调用)"

    '此处操作无论新老帐套都执行
    Private Sub PAfterCreate6_1_20061130()
        ' Rebuilds the two carry-out tracking views for bills of type 1303 and moves one TInDeAcc
        ' serial number. Each view is dropped if present and then created again, so running this
        ' step twice leaves the same result.
        Dim sSql As String

        '将代购退货单精能页设置为一行 
        sSql = "update TInDeAcc set JSerialNumber=1121 where JReportID=62000 and JSerialNumber=3751"
        ' Only rows still holding 3751 match, so once the update has run, a rerun changes nothing.
        PRunTransCmd(sSql)

        ' 委外成品跟单视图 
        Dim bIsExist As Boolean = PSelectDSWithTrans("sysobjects", " where name = 'VRepairBillCarryOutStatus'").Tables(0).Rows.Count > 0
        If bIsExist Then  '先删除
            ' CREATE VIEW fails when the name is already taken, so the old definition has to go
            ' first.
            sSql = " Drop View VRepairBillCarryOutStatus"
            PRunTransCmd(sSql)
        End If
        ' The view compares, per bill and goods, the summed checked quantity against the summed
        ' quantity on stock bills of types 1106, 1203 and 1206 that point back to the bill through
        ' JUseID. Example: checked 10 and drawn 4 gives carried 4, balance 6, JCarryOutID 0 and
        ' '未完成'. No match gives 0 through isnull, so the balance is 10. Drawn 10 or 12 gives
        ' JCarryOutID 1, '完成' and a balance of 0 or -2. A bill without grid rows has a null
        ' JChkrQty, so the comparison is not true and the bill counts as '完成'.
        sSql = "CREATE VIEW VRepairBillCarryOutStatus as " _
       & "select VRepairBill.JID,VRepairBill.JBillType,VRepairBill.JBillDate,VRepairBill.JBillCode, " _
       & "VRepairBill.JDeptID,JDeptCode=isnull(TDepartment.JClassCode,''), " _
       & "JDeptName=isnull(TDepartment.JClassName,''),VRepairBill.JStockID,VRepairBill.JHandleID, " _
       & "VRepairBill.JSecondDeptID,JSecondDeptCode=isnull(TSecondDept.JClassCode,''), " _
       & "JSecondDeptName=isnull(TSecondDept.JClassName,''),JUseBillType=isnull(VUseRepairBill.JBillType,0), " _
       & "TGoods.JClassID,VRepairBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, " _
       & "TGoods.JModel,TGoods.JUnit,VRepairBill.JChkrQty,JCarryOutQty=isnull(VUseRepairBill.JGridQty,0.0), " _
       & "JBalanceQty=VRepairBill.JChkrQty-isnull(VUseRepairBill.JGridQty,0.0), " _
       & "JCarryOutID=case when VRepairBill.JChkrQty>isnull(VUseRepairBill.JGridQty,0) then 0 else 1 end, " _
       & "JCarryOutStatus=case when VRepairBill.JChkrQty>isnull(VUseRepairBill.JGridQty,0) then '未完成' else '完成' end, " _
       & "JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 end " & _
       "from  " _
       & "(select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode, " _
       & "TOrderBill.JDeptID,TOrderBill.JStockID,JHandleID,TOrderBill.JSecondDeptID, " _
       & "TOrderGrid.JGoodsID,JChkrQty=sum(TOrderGrid.JChkrQty) from TOrderBill " _
       & " left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID " _
       & "where TOrderBill.JBillType=1303 and TOrderBill.JChkrID>0 and TOrderBill.JUseID<>-1 " _
       & "group by TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode, " _
       & "TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JHandleID,TOrderBill.JSecondDeptID," _
       & "TOrderGrid.JGoodsID) as VRepairBill " _
       & "left outer join " _
       & " " _
       & "(select TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID, " _
       & "TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty) from TStockIOBill " _
       & " left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " _
       & "where TStockIOBill.JBillType in (1106,1203,1206)  and TStockIOBill.JUseBillType=1303 " _
       & "and TStockIOBill.JUseID>0 " _
       & "group by TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID) " _
       & "as VUseRepairBill " & _
       "on VUseRepairBill.JUseID=VRepairBill.JID and VUseRepairBill.JGoodsID=VRepairBill.JGoodsID  " _
       & "left outer join TDepartment on TDepartment.JID=VRepairBill.JDeptID " _
       & "left outer join TDepartment as TSecondDept on TSecondDept.JID=VRepairBill.JSecondDeptID " _
       & "left outer join TGoods on TGoods.JID=VRepairBill.JGoodsID " _
       & ""
        ' The view is sent as its own command because CREATE VIEW must be the first statement of a
        ' SQL Server batch.
        PRunTransCmd(sSql)

        ' 委外成品跟单辅助核算视图
        bIsExist = PSelectDSWithTrans("sysobjects", " where name = 'VAuxRepairBillCarryOutStatus'").Tables(0).Rows.Count > 0
        If bIsExist Then  '先删除
            sSql = " Drop View VAuxRepairBillCarryOutStatus"
            PRunTransCmd(sSql)
        End If
        ' Both attribute IDs must be equal for a draw to match. A null attribute never satisfies
        ' '=', so that line shows carried 0 and its full checked quantity as balance. The inner
        ' sum is also grouped by stock bill type, so a line drawn by two of the listed types
        ' appears once per type, each with its own carried quantity.
        sSql = "CREATE VIEW VAuxRepairBillCarryOutStatus as " _
       & "select VRepairBill.JID,VRepairBill.JBillType,VRepairBill.JBillDate,VRepairBill.JBillCode, " _
       & "VRepairBill.JDeptID,JDeptCode=isnull(TDepartment.JClassCode,''), " _
       & "JDeptName=isnull(TDepartment.JClassName,''),VRepairBill.JStockID,VRepairBill.JHandleID, " _
       & "VRepairBill.JSecondDeptID,JSecondDeptCode=isnull(TSecondDept.JClassCode,''), " _
       & "JSecondDeptName=isnull(TSecondDept.JClassName,''),JUseBillType=isnull(VUseRepairBill.JBillType,0), " _
       & "TGoods.JClassID,VRepairBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, " _
       & "TGoods.JModel,TGoods.JUnit,VRepairBill.JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''), " _
       & "JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),VRepairBill.JAuxAttID2, " _
       & "JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''),JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''), " _
       & "VRepairBill.JAuxChkrQty,JCarryOutQty=isnull(VUseRepairBill.JAuxQty,0.0), " _
       & "JBalanceQty=VRepairBill.JAuxChkrQty-isnull(VUseRepairBill.JAuxQty,0.0), " _
       & "JCarryOutID=case when VRepairBill.JAuxChkrQty>isnull(VUseRepairBill.JAuxQty,0) then 0 else 1 end, " _
       & "JCarryOutStatus=case when VRepairBill.JAuxChkrQty>isnull(VUseRepairBill.JAuxQty,0) then '未完成' else '完成' end " _
       & "from  " _
       & "(select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode, " _
       & "TOrderBill.JDeptID,TOrderBill.JStockID,JHandleID,TOrderBill.JSecondDeptID, " _
       & "TOrderGridAux.JGoodsID,TOrderGridAux.JAuxAttID1,TOrderGridAux.JAuxAttID2,JAuxChkrQty=sum(TOrderGridAux.JAuxChkrQty) from TOrderBill " _
       & " left outer join TOrderGridAux on TOrderGridAux.JBillID=TOrderBill.JID " _
       & "where TOrderBill.JBillType=1303 and TOrderBill.JChkrID>0 and TOrderBill.JUseID<>-1 " _
       & "group by TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode, " _
       & "TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JHandleID,TOrderBill.JSecondDeptID, " _
       & "TOrderGridAux.JGoodsID,TOrderGridAux.JAuxAttID1,TOrderGridAux.JAuxAttID2) as VRepairBill " _
       & "left outer join " _
       & " " _
       & "(select TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGridAux.JGoodsID, " _
       & "TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2,JAuxQty=sum(TStockIOGridAux.JAuxQty) from TStockIOBill " _
       & " left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " _
       & "where TStockIOBill.JBillType in (1106,1203,1206)  and TStockIOBill.JUseBillType=1303 " _
       & "and TStockIOBill.JUseID>0 " _
       & "group by TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID, " _
       & "TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2) " _
       & "as VUseRepairBill " _
       & "on VUseRepairBill.JUseID=VRepairBill.JID and VUseRepairBill.JGoodsID=VRepairBill.JGoodsID  " _
       & "and VUseRepairBill.JAuxAttID1=VRepairBill.JAuxAttID1 and VUseRepairBill.JAuxAttID2=VRepairBill.JAuxAttID2 " _
       & "left outer join TDepartment on TDepartment.JID=VRepairBill.JDeptID " _
       & "left outer join TDepartment as TSecondDept on TSecondDept.JID=VRepairBill.JSecondDeptID " _
       & "left outer join TGoods on TGoods.JID=VRepairBill.JGoodsID " _
       & "left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on VRepairBill.JAuxAttID1=TGoodsAuxAtt1.JID " _
       & "left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on VRepairBill.JAuxAttID2=TGoodsAuxAtt2.JID "
        PRunTransCmd(sSql)
    End Sub


    Private Sub PAfterCreate6_1_20061207()
    End Sub

    ''' <summary>
    ''' Patches SpermitStation.xml first, then seeds layout, page, header/footer and menu rows
    ''' through the PIns helpers. After that it adds guarded columns and rebuilds the two
    ''' one-time-investment views. The array groups must stay in their order because each ReDim
    ''' discards the previous group.
    ''' </summary>
    Private Sub PAfterCreate6_1_20061215()
        '门店建小票(默认可录单)
        Dim oDs As DataSet = oTransXml.PReadXml("SpermitStation.xml")
        '从11.4 开始门店接口 门店资料增加属性列
        If Not oDs.Tables(0).Columns.Contains("JDescribe") Then
            ' Tables(0) is indexed without a check, so the DataSet read from the file must hold at
            ' least one table.
            oDs.Tables(0).Columns.Add("JDescribe", Type.GetType("System.String"))
            ' A column added to a DataTable with rows already in it leaves those rows as DBNull,
            ' so each row is set to an empty string explicitly.
            For Each row As DataRow In oDs.Tables(0).Rows
                row("JDescribe") = ""
            Next
        End If

        ' The file is written back even when JDescribe was already present.
        oTransXml.PWriteXml("SpermitStation.xml", oDs)

        'F713 生产管理 
        ReDim iArr1(3), iArr2(3)
        ' Four entries: index i of every array below describes one entry, so all eight arrays need
        ' the same length.
        iArr1(0) = 1205
        iArr1(1) = 30900
        iArr1(2) = 1309
        iArr1(3) = 1311
        iArr2(0) = 100
        iArr2(1) = 37
        iArr2(2) = 120
        iArr2(3) = 120
        ' ReDim without Preserve clears these arrays, so any values left from an earlier step
        ' cannot leak into this call.
        ReDim sArr3(3), sArr4(3), sArr5(3), iArr6(3), iArr7(3), iArr8(3)

        ' The string values carry their own single quotes, as do those passed to the other PIns
        ' helpers below; keep that form when adding entries.
        sArr3(0) = "'JMemo'"
        sArr3(1) = "'JDrawingNumber'"
        sArr3(2) = "'JMemo'"
        sArr3(3) = "'JMemo'"
        sArr4(0) = "'备注'"
        sArr4(1) = "'图纸号'"
        sArr4(2) = "'备注'"
        sArr4(3) = "'备注'"
        sArr5(0) = "'备注'"
        sArr5(1) = "'图纸号'"
        sArr5(2) = "'备注'"
        sArr5(3) = "'备注'"
        iArr6(0) = 20
        iArr6(1) = 80
        iArr6(2) = 70
        iArr6(3) = 70
        iArr7(0) = 1
        iArr7(1) = 0
        iArr7(2) = 1
        iArr7(3) = 1
        iArr8(0) = 1
        iArr8(1) = 0
        iArr8(2) = 1
        iArr8(3) = 1
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        '移动平均调价单和移动平均下柜单
        'F7123 移动平均调价单
        ReDim iArr1(4), iArr2(4), sArr3(4), sArr4(4), sArr5(4), iArr6(4), iArr7(4), iArr8(4)
        ' Five entries, all for 61524, at positions 10 to 50; the third text array is empty
        ' literals here, not headings.
        iArr1(0) = 61524
        iArr1(1) = 61524
        iArr1(2) = 61524
        iArr1(3) = 61524
        iArr1(4) = 61524
        iArr2(0) = 10
        iArr2(1) = 20
        iArr2(2) = 30
        iArr2(3) = 40
        iArr2(4) = 50
        sArr3(0) = "'JProductCode'"
        sArr3(1) = "'JGoodsCode'"
        sArr3(2) = "'JGoodsName'"
        sArr3(3) = "'JBillDate'"
        sArr3(4) = "'JSummary'"
        sArr4(0) = "'序列号'"
        sArr4(1) = "'货品编码'"
        sArr4(2) = "'货品名称'"
        sArr4(3) = "'日期'"
        sArr4(4) = "'备注'"
        sArr5(0) = "''"
        sArr5(1) = "''"
        sArr5(2) = "''"
        sArr5(3) = "''"
        sArr5(4) = "''"
        iArr6(0) = 25
        iArr6(1) = 25
        iArr6(2) = 50
        iArr6(3) = 30
        iArr6(4) = 40
        iArr7(0) = 1
        iArr7(1) = 1
        iArr7(2) = 1
        iArr7(3) = 1
        iArr7(4) = 1
        iArr8(0) = 1
        iArr8(1) = 1
        iArr8(2) = 1
        iArr8(3) = 1
        iArr8(4) = 1
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        'F7121 移动平均下柜汇总单
        ReDim iArr1(1), iArr2(1), sArr3(1), sArr4(1), sArr5(1), iArr6(1), iArr7(1), iArr8(1)
        ' Two entries for 31120, with widths 45 and 130.
        iArr1(0) = 31120
        iArr1(1) = 31120
        iArr2(0) = 10
        iArr2(1) = 20
        sArr3(0) = "'JClassCode'"
        sArr3(1) = "'JClassName'"
        sArr4(0) = "'摘要编码'"
        sArr4(1) = "'摘要内容'"
        sArr5(0) = "'摘要编码'"
        sArr5(1) = "'摘要内容'"
        iArr6(0) = 45
        iArr6(1) = 130
        iArr7(0) = 1
        iArr7(1) = 1
        iArr8(0) = 1
        iArr8(1) = 1
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        ' The earlier method's sSql is local to that method, so this step needs its own.
        Dim sSql As String = String.Empty

        ' 31120移动平均月结单 没有判断是因为这张表是后加的(2月语句加到此处)
        sSql = " if not Exists (select * from TBodyLocation where JFunctionID =31120) " _
                & "insert into TBodyLocation values(31120,15,28,28,8,1,1,0,1,'本页小计','合  计') "
        PRunTransCmd(sSql)
        ' end 31120移动平均月结单 

        '153
        ReDim iArr1(0), sArr2(0), iArr2(0), iArr3(0), iArr4(0), iArr5(0), iArr6(0)
        ' Single-element arrays; sArr2 here holds the page-size literal, a different role from its
        ' later use as heading text.
        iArr1(0) = 61524
        sArr2(0) = "'A4'"
        iArr2(0) = 0
        iArr3(0) = 150
        iArr4(0) = 150
        iArr5(0) = 200
        iArr6(0) = 200
        PInsTPageSetupValue(iArr1, sArr2, iArr2, iArr3, iArr4, iArr5, iArr6)

        '153
        ReDim iArr1(3), iArr2(3), iArr3(3), iArr4(3), iArr5(3)
        ReDim sArr1(3), sArr2(3), sArr3(3)
        ' Four header/footer entries at positions 0, 10, 20 and 30; the function ID is passed as
        ' the separate first argument rather than in an array.
        iArr1(0) = 0 : iArr1(1) = 10 : iArr1(2) = 20 : iArr1(3) = 30
        sArr1(0) = "'摘要'" : sArr1(1) = "'制表人'" : sArr1(2) = "'页码'" : sArr1(3) = "'打印时间'"
        sArr2(0) = "'摘  要'" : sArr2(1) = "'制表人：'" : sArr2(2) = "'页码：'" : sArr2(3) = "'打印时间：'"
        iArr2(0) = 100 : iArr2(1) = 30 : iArr2(2) = 175 : iArr2(3) = 160
        iArr3(0) = 15 : iArr3(1) = 25 : iArr3(2) = 25 : iArr3(3) = 150
        iArr4(0) = 1 : iArr4(1) = 1 : iArr4(2) = 1 : iArr4(3) = 1
        iArr5(0) = 1 : iArr5(1) = 1 : iArr5(2) = 1 : iArr5(3) = 1
        sArr3(0) = "'JAccName'" : sArr3(1) = "'JInputrName'" : sArr3(2) = "'JPageNum'" : sArr3(3) = "'JPrintTime'"
        PInsTopBottomValue(31120, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5, sArr3)

        '150
        ReDim iArr1(1), iArr2(1), iArr3(1), iArr4(1), iArr5(1)
        ReDim sArr1(1), sArr2(1), sArr3(1)
        ' Two entries at positions 0 and 10 for 35060.
        iArr1(0) = 0 : iArr1(1) = 10 : sArr1(0) = "'凭证浏览'" : sArr1(1) = "'日期'"
        sArr2(0) = "'凭 证 浏 览'" : sArr2(1) = "'日期：'" : iArr2(0) = 100 : iArr2(1) = 100 : iArr3(0) = 12 : iArr3(1) = 12
        iArr4(0) = 1 : iArr4(1) = 1 : iArr5(0) = 1 : iArr5(1) = 1 : sArr3(0) = "'JAccName'" : sArr3(1) = "'JBillDate'"
        PInsTopBottomValue(35060, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5, sArr3)

        '系统参数赋默认值
        sSql = "Update TSystempara set JPara =1 where JID =41032"
        PRunTransCmd(sSql)

        '配方关系表排序字段
        sSql = "if exists (Select * From sysobjects where name ='TClassRelation') " _
                & " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JOrderID' and id = (Select id From sysobjects  " _
                & " where name ='TClassRelation')) alter table TClassRelation add JOrderID int default 0 "
        PRunTransCmd(sSql)
        ' This sets JOrderID to 0 only on rows where it is still null, such as rows that had just
        ' got the column.
        sSql = "update TClassRelation set JOrderID=0 where JOrderID is null "
        PRunTransCmd(sSql)

        ' 代购单表体分录 增加摘要列
        sSql = "if exists (Select * From sysobjects where name ='TContractGrid') " _
                & " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JMemo' and id = (Select id From sysobjects  " _
                & " where name ='TContractGrid')) alter table TContractGrid add JMemo varchar(300) default '' "
        PRunTransCmd(sSql)
        ' SQL Server leaves existing rows NULL when a nullable column with a default is added
        ' without WITH VALUES, so the empty string is written explicitly.
        sSql = "update TContractGrid set JMemo = '' where JMemo is null"
        PRunTransCmd(sSql)

        '会员发卡日期
        sSql = "if exists (Select * From sysobjects where name ='TMemberCard')  " _
                & "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JSendOutDaten' and id = (Select id From sysobjects  " _
                & "   where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JSendOutDaten smalldatetime DEFAULT 0 "
        PRunTransCmd(sSql)
        ' Only cards whose issue date is still null are set to 2000-01-01; dates entered after
        ' the column was added are kept.
        sSql = "update TMemberCard set JSendOutDaten ='2000-01-01' where JSendOutDaten is null "
        PRunTransCmd(sSql)

        'F70 供应链子系统菜单,"其他"菜单下加"其他出入库单打印"
        'F712 财务子系统菜单,"其他"菜单下加"分录模板"
        ReDim iArr1(2), iArr2(2), iArr3(2)
        ' Three entries pairing 1 and 61524 with 35050, 35051 and 35060.
        iArr1(0) = 1 : iArr1(1) = 1 : iArr1(2) = 1
        iArr2(0) = 61524 : iArr2(1) = 61524 : iArr2(2) = 61524
        iArr3(0) = 35050 : iArr3(1) = 35051 : iArr3(2) = 35060
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        'F612 采购订单
        'F711 总账子系统菜单,"其他"菜单下加"分录模板"
        ReDim iArr1(5), iArr2(5), iArr3(5)
        ' Six entries: the same three IDs once with 1 and once with 2 in the first array.
        iArr1(0) = 1 : iArr1(1) = 1 : iArr1(2) = 1
        iArr1(3) = 2 : iArr1(4) = 2 : iArr1(5) = 2
        iArr2(0) = 61524 : iArr2(1) = 61524 : iArr2(2) = 61524
        iArr2(3) = 61524 : iArr2(4) = 61524 : iArr2(5) = 61524
        iArr3(0) = 35050 : iArr3(1) = 35051 : iArr3(2) = 35060
        iArr3(3) = 35050 : iArr3(4) = 35051 : iArr3(5) = 35060
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        '一次性投入 Start 
        Dim bIsExist As Boolean = PSelectDSWithTrans("sysobjects", " where name = 'VInOneAccBillBrow'").Tables(0).Rows.Count > 0
        If bIsExist Then  '先删除
            sSql = " Drop View VInOneAccBillBrow"
            PRunTransCmd(sSql)
        End If
        ' Empty names are shown for a handler, department or checker ID of 0, and '作废' marks
        ' JUseID -1. Operation types 0 to 4 map to labels, and anything else maps to ''. A nonzero
        ' ID with no matching row yields NULL, and JInputrName has no zero case.
        sSql = "Create View VInOneAccBillBrow  " _
                & " as select TInOneAccBill.JID,TInOneAccBill.JBillType,TInOneAccBill.JBillDate," _
                & " TInOneAccBill.JBillCode,TInOneAccBill.JBillAmt,TInOneAccBill.JHandleID,  " _
                & " JEmpName =case TInOneAccBill.JHandleID when 0 then ''" _
                & " else TEmployee.JEmpName end,  " _
                & " TInOneAccBill.JDeptID,  " _
                & " JDeptName =case TInOneAccBill.JDeptID when 0 then ''" _
                & " else TDepartment.JClassName end,  " _
                & " TInOneAccBill.JUseID,  " _
                & " JUseState=case TInOneAccBill.JUseID when -1 then '作废' else '' end,  " _
                & " TInOneAccBill.JOperType, " _
                & " JOperTypeName=case TInOneAccBill.JOperType when 0 then '固定资产购买' when 1 then '固定资产折旧' when 2 then '固定资产变卖' when 3 then '待摊费用发生' " _
                & " when 4 then '待摊费用摊销' else '' end," _
                & "  TInOneAccBill.JInputrID,JInputrName=TUser.JUserName,TInOneAccBill.JChkrID,  " _
                & " JChkrName = case TInOneAccBill.JChkrID When 0 then '' else TUserChkrID.JUserName end, TInOneAccBill.JMemo" _
                & " From TInOneAccBill " _
                & " LEFT OUTER JOIN TEmployee on TInOneAccBill.JHandleID = TEmployee.JID  " _
                & " LEFT OUTER JOIN TDepartment on TInOneAccBill.JDeptID = TDepartment.JID  " _
                & " LEFT OUTER JOIN TUser on TInOneAccBill.JInputrID = TUser.JID  " _
                & " LEFT OUTER JOIN TUser as TUserChkrID on TInOneAccBill.JChkrID = TUserChkrID.JID "
        PRunTransCmd(sSql)
        ' Same drop-then-create sequence for the list view.
        bIsExist = PSelectDSWithTrans("sysobjects", " where name = 'VInOneAccList'").Tables(0).Rows.Count > 0
        If bIsExist Then '先删除
            sSql = " Drop View VInOneAccList"
            PRunTransCmd(sSql)
        End If
        '摘要
        sSql = "Create View VInOneAccList as select " _
               & " TInOneAccBill.JID,TInOneAccBill.JBillDate,TInOneAccBill.JBillCode," _
               & " TInOneAccBill.JBillType,TInOneAccBill.JDeptID," _
               & "TInOneAccount.JClassID," _
               & " JAccID=TInOneAccGrid.JInOneAccID,TInOneAccGrid.JGridAmt as JCurrentInAmt," _
               & " 0.0 as JCurrentOutAmt,0.0 as JBalanceAmt, JMemo=TInOneAccBill.JMemo," _
               & " JSummary='['+TBillInfo.JName+']'+case TInOneAccBill.JHandleID when 0 then '' " _
               & " else '['+TEmployee.JEmpName+']' end+TInOneAccBill.JMemo " _
               & " from TInOneAccBill left outer join TInOneAccGrid on TInOneAccGrid.JBillID=TInOneAccBill.JID left outer join" _
               & " TInOneAccount on TInOneAccGrid.JInOneAccID=TInOneAccount.JID left outer join TBillInfo on TInOneAccBill.JBillType=TBillInfo.JID" _
               & " left outer join TEmployee on TEmployee.JID=TInOneAccBill.JHandleID where TInOneAccBill.JUseID>=0 and TInOneAccBill.JOperType in (0,3)" _
               & " union all" _
               & " select " _
               & " TInOneAccBill.JID,TInOneAccBill.JBillDate,TInOneAccBill.JBillCode," _
               & " TInOneAccBill.JBillType,TInOneAccBill.JDeptID," _
               & "JClassID=(select JClassID " _
               & " from TInOneAccount where JID=case JOperType when 4 then TInOneAccBill.JInOneAccID " _
               & " else TInOneAccGrid.JInOneAccID end)," _
               & " JAccID=case JOperType when 4 then TInOneAccBill.JInOneAccID " _
               & " else TInOneAccGrid.JInOneAccID end," _
               & "0.0 as JCurrentInAmt, JCurrentOutAmt=case TInOneAccBill.JOperType when 2 then TInOneAccGrid.JBalanceAmt " _
               & " else TInOneAccGrid.JGridAmt end,"
        ' Continues the same statement: outflow uses the grid's JBalanceAmt for type 2 and
        ' JGridAmt otherwise. The account is the header's JInOneAccID for type 4 and the grid's
        ' for the others, and JClassID is looked up from that account.
        sSql = sSql _
               & "0.0 as JBalanceAmt, JMemo=TInOneAccBill.JMemo," _
               & " JSummary='['+TBillInfo.JName+']'+case TInOneAccBill.JHandleID when 0 then '' " _
               & " else '['+TEmployee.JEmpName+']' end+TInOneAccBill.JMemo " _
               & " from TInOneAccBill left outer join TInOneAccGrid on TInOneAccGrid.JBillID=TInOneAccBill.JID left outer join" _
               & " TInOneAccount on TInOneAccGrid.JInOneAccID=TInOneAccount.JID left outer join TBillInfo on TInOneAccBill.JBillType=TBillInfo.JID" _
               & " left outer join TEmployee on TEmployee.JID=TInOneAccBill.JHandleID where TInOneAccBill.JUseID>=0 and TInOneAccBill.JOperType in (1,2,4) "

        ' The whole union is sent as one command, so the view's text must stay one statement.
        PRunTransCmd(sSql)
        '一次性投入 End 
    End Sub

#End Region

End Class
