Partial Public Class AccountSet

#Region "7.3.20070824"


    ''' <summary>
    ''' Registers function and grid-column metadata, adds four integer or decimal columns and
    ''' zero-fills them, then rebuilds VPerSalePresentBill and VPayCollectGrid. The JSupClientID
    ''' column must be added before VPerSalePresentBill is created, because the view selects it and
    ''' CREATE VIEW fails on an unknown column.
    ''' </summary>
    Private Sub PAfterCreate7_3_20070824()
        '系统功能
        Me.iArr1 = New Integer() {1} : Me.iArr2 = New Integer() {31207} : Me.iArr3 = New Integer() {35010}
        ' The arrays are shared member fields, not locals, so the helper receives whatever they
        ' hold at the moment of the call; one-element arrays register a single entry.
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        '内置用户工作组
        Me.iArr1 = New Integer() {1, 2} : Me.iArr2 = New Integer() {31207, 31207} : Me.iArr3 = New Integer() {35010, 35010}
        ' Two entries share the same second and third values and differ only in the first value (1
        ' and 2), so one function pair is registered under two first-array values.
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        '1、单据自定义列
        Me.iArr1 = New Integer() {1201} : Me.iArr2 = New Integer() {180} : Me.sArr3 = New String() {"'JIsPresentName'"} : Me.sArr4 = New String() {"'赠'"}
        Me.sArr5 = New String() {"'赠'"} : Me.iArr6 = New Integer() {20} : Me.iArr7 = New Integer() {1} : Me.iArr8 = New Integer() {1} : Me.iArr9 = New Integer() {1}
        ' Nine arrays are passed, each with one entry; the string entries carry their own single
        ' quotes inside the value, so the text reaches the helper already quoted as SQL literals.
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8, iArr9)


        ' Four entries, two column names for each of the two first-array values; every array here
        ' is built with exactly four elements so that position i in each describes the same entry,
        ' and an edit to one array needs the matching edit in all nine.
        Me.iArr1 = New Integer() {1301, 1301, 1302, 1302} : Me.iArr2 = New Integer() {63, 66, 63, 66} : Me.sArr3 = New String() {"'JTaxRate'", "'JTaxGridPrice'", "'JTaxRate'", "'JTaxGridPrice'"}
        Me.sArr4 = New String() {"'税率'", "'含税单价'", "'税率'", "'含税单价'"} : Me.sArr5 = New String() {"'税率'", "'含税单价'", "'税率'", "'含税单价'"} : Me.iArr6 = New Integer() {20, 50, 20, 50}
        Me.iArr7 = New Integer() {0, 0, 0, 0} : Me.iArr8 = New Integer() {0, 0, 0, 0} : Me.iArr9 = New Integer() {7, 7, 7, 7}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8, iArr9)

        ' One string is reused for every statement in this batch; each assignment replaces the
        ' previous text before it is run.
        Dim sql As String


        'TPerSalePresentBill中增加供应客户内码
        sql = "if exists (Select * From sysobjects where name ='TPerSalePresentBill') " & _
              "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JSupClientID' and id = " & _
              "(Select id From sysobjects  where name ='TPerSalePresentBill')) " & _
              "ALTER TABLE TPerSalePresentBill ADD JSupClientID int DEFAULT 0 "
        ' The outer IF skips everything when the table is absent, and the inner IF NOT EXISTS on
        ' syscolumns skips the ALTER when the column is already there, so a second run does not
        ' fail on a duplicate column.
        PRunTransCmd(sql)
        ' In SQL Server, adding a nullable column with a DEFAULT leaves existing rows NULL, so
        ' this update fills them with 0; because it has no WHERE clause it also resets to 0 any
        ' value written after an earlier run.
        sql = "update TPerSalePresentBill set JSupClientID =0"
        PRunTransCmd(sql)

        'TStockIOGrid中增加字段赠品标识
        sql = "if exists (Select * From sysobjects where name ='TStockIOGrid')  " & _
              " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JIsPresent' and id = " & _
              "(Select id From sysobjects   where name ='TStockIOGrid')) " & _
              "ALTER TABLE TStockIOGrid ADD JIsPresent int default 0"
        ' Same guarded pattern: the flag column is added only when TStockIOGrid exists and lacks
        ' it.
        PRunTransCmd(sql)
        sql = "update TStockIOGrid set JIsPresent =0"
        ' Fills pre-existing rows, which the DEFAULT does not reach, with 0 across the whole
        ' table.
        PRunTransCmd(sql)

        'TStockIOGrid中增加字段JSetID
        sql = "if exists (Select * From sysobjects where name ='TStockIOGrid')" & _
              " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JSetID' and id = " & _
              "(Select id From sysobjects  where name ='TStockIOGrid')) " & _
              "ALTER TABLE TStockIOGrid ADD JSetID int default 0"
        ' Adds a second integer column to the same table under the same two guards.
        PRunTransCmd(sql)
        sql = "update TStockIOGrid set JSetID =0"
        PRunTransCmd(sql)


        'TOrderBill相关
        sql = "if exists (Select * From sysobjects where name ='TOrderGrid') " & _
              "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JTaxRate' and id = " & _
              "(Select id From sysobjects   where name ='TOrderGrid')) " & _
              "ALTER TABLE TOrderGrid ADD JTaxRate decimal (18,6) default 0"
        ' Adds a decimal(18,6) column, holding up to twelve digits before the point and six after,
        ' under the same two guards.
        PRunTransCmd(sql)
        sql = "update TOrderGrid set JTaxRate =0 "
        ' Sets every row's new rate to 0, so later reads of JTaxRate see a number rather than
        ' NULL.
        PRunTransCmd(sql)

        '2、进销存单据自定义列名、菜单功能宽度
        Me.iArr1 = New Integer() {600} : Me.sArr1 = New String() {"'图标'"} : Me.sArr2 = New String() {"''"} : Me.iArr2 = New Integer() {1} : Me.iArr3 = New Integer() {1}
        Me.iArr4 = New Integer() {0} : Me.iArr5 = New Integer() {0} : Me.sArr3 = New String() {"''"}
        ' Single-entry arrays again; this call and the next differ only in the leading argument
        ' and in the first integer entry (600 here, 179 below).
        PInsTopBottomValue(1302, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5, sArr3)

        Me.iArr1 = New Integer() {179} : Me.sArr1 = New String() {"'图标'"} : Me.sArr2 = New String() {"''"} : Me.iArr2 = New Integer() {1} : Me.iArr3 = New Integer() {1}
        Me.iArr4 = New Integer() {0} : Me.iArr5 = New Integer() {0} : Me.sArr3 = New String() {"''"}
        PInsTopBottomValue(1201, iArr1, iArr2, sArr1, sArr2, iArr3, iArr4, iArr5, sArr3)


        '3、视图建立
        If PSelectDSWithTrans("sysobjects", " where name = 'VPerSalePresentBill'").Tables(0).Rows.Count > 0 Then
            sql = " Drop View VPerSalePresentBill"
            PRunTransCmd(sql)
        End If
        ' Left joins keep every TPerSalePresentBill row even when its department, goods or
        ' multi-unit row is missing. Barcode and unit come from TGoods when JMultiUnitID is 0 and
        ' otherwise from the TMultiUnit row with that JID; for example JMultiUnitID 0 gives
        ' TGoods.JUnit, while JMultiUnitID 5 gives the unit of TMultiUnit row 5, or NULL if that
        ' row is absent.
        sql = "Create view VPerSalePresentBill as " & _
          " SELECT TPerSalePresentBill.JID, TPerSalePresentBill.JDeptID, TPerSalePresentBill.JSupClientID," & _
          "       JDeptName = TDepartment.JClassName, TPerSalePresentBill.JGoodsID, " & _
          "       JBarCode = CASE TPerSalePresentBill.JMultiUnitID WHEN 0 THEN TGoods.JBarCode ELSE " & _
          "       TMultiUnit.JBarCode END, TGoods.JGoodsCode, TGoods.JGoodsName, " & _
          "       TGoods.JModel, " & _
          "       JUnit = CASE TPerSalePresentBill.JMultiUnitID WHEN 0 THEN TGoods.JUnit ELSE TMultiUnit.JUnit " & _
          "       END, TPerSalePresentBill.JMultiUnitID, TPerSalePresentBill.JGridQty, " & _
          "       TPerSalePresentBill.JGridPrice, TPerSalePresentBill.JBeginDate, " & _
          "       TPerSalePresentBill.JEndDate, TPerSalePresentBill.JInputrID" & _
          " FROM TPerSalePresentBill LEFT OUTER JOIN" & _
          "       TDepartment ON TPerSalePresentBill.JDeptID = TDepartment.JID LEFT OUTER JOIN" & _
          "       TGoods ON TPerSalePresentBill.JGoodsID = TGoods.JID LEFT OUTER JOIN" & _
          "       TMultiUnit ON TPerSalePresentBill.JMultiUnitID = TMultiUnit.JID "
        PRunTransCmd(sql)

        '欠款余额取单据金额
        If PSelectDSWithTrans("sysobjects", " where name = 'VPayCollectGrid'").Tables(0).Rows.Count > 0 Then
            sql = " Drop View VPayCollectGrid"
            PRunTransCmd(sql)
        End If
        ' For each TPayCollectGrid row, the view picks the referenced bill's code, date and amount
        ' by JUseBillType group: one group reads TPayCollectBill1, others read TOrderBill,
        ' TSettleBill or TAdjBill, and every other type falls through to the derived TStockIOBill
        ' union. JBalanceAmt is that amount minus JClredAmt. With an amount of 500 and 200 cleared
        ' the balance is 300; when no join matches, isnull turns the amount into 0 and the balance
        ' becomes -200.
        sql = "Create  View VPayCollectGrid " & _
              "                 as select  " & _
              "                  TPayCollectGrid.JID, " & _
              "                  TPayCollectGrid.JBillID, " & _
              "                 TPayCollectGrid.JCurClrAmt, " & _
              "                  TPayCollectGrid.JCurDiscAmt, " & _
              "                  TPayCollectGrid.JCurExpensesAmt, " & _
              "               JBillCode=isnull(case when TPayCollectGrid.JUseBillType in (1501,1502,1507,1508) then  " & _
              "              " & vbTab & "TPayCollectBill1.JBillCode when TPayCollectGrid.JUseBillType in (1303,1301,1302) then  " & _
              "              " & vbTab & "TOrderBill.JBillCode  " & _
              "                  when TPayCollectGrid.JUseBillType in (1513,1514) then  " & _
              "              " & vbTab & "TSettleBill.JBillCode when TPayCollectGrid.JUseBillType in (1402,1404) then  " & _
              "              " & vbTab & "TAdjBill.JBillCode else TStockIOBill.JBillCode end,''), " & _
              "                JBillDaten=isnull(case when TPayCollectGrid.JUseBillType in (1501,1502,1507,1508) then  " & _
              "              " & vbTab & "TPayCollectBill1.JBillDate when TPayCollectGrid.JUseBillType in (1303,1301,1302) then  " & _
              "              " & vbTab & "TOrderBill.JBillDate  " & _
              "                  when TPayCollectGrid.JUseBillType in (1513,1514) then  " & _
              "              " & vbTab & "TSettleBill.JBillDate " & _
              "                when TPayCollectGrid.JUseBillType in (1402,1404) then  " & _
              "              " & vbTab & "TAdjBill.JBillDate else TStockIOBill.JBillDate end,''), " & _
              "              " & _
              "                   JBillAmt=isnull(case when TPayCollectGrid.JUseBillType in (1501,1502,1507,1508) then  " & _
              "              " & vbTab & "TPayCollectBill1.JBillAmt " & _
              "                 when TPayCollectGrid.JUseBillType in (1303,1301,1302) then TOrderBill.JBillAmt " & _
              "                 when TPayCollectGrid.JUseBillType in (1402,1404) then TAdjBill.JBillAmt " & _
              "                 when TPayCollectGrid.JUseBillType in (1513,1514) then  " & _
              "              " & vbTab & "TSettleBill.JTotalSettleAmt-TSettleBill.JTotalSubAmt else TStockIOBill.JBillAmt end, 0), " & _
              "              " & _
              "                   TPayCollectGrid.JClredAmt, " & _
              "                    " & _
              "                 " & _
              "                  JBalanceAmt=isnull(case when TPayCollectGrid.JUseBillType in (1501,1502,1507,1508) then  " & _
              "              " & vbTab & "TPayCollectBill1.JBillAmt " & _
              "                 when TPayCollectGrid.JUseBillType in (1303,1301,1302) then  TOrderBill.JBillAmt " & _
              "                 when TPayCollectGrid.JUseBillType in (1402,1404) then  TAdjBill.JBillAmt " & _
              "                 when TPayCollectGrid.JUseBillType in (1513,1514) then TSettleBill.JTotalSettleAmt-TSettleBill.JTotalSubAmt " & _
              "                 else TStockIOBill.JBillAmt end, 0)-TPayCollectGrid.JClredAmt, " & _
              "              " & _
              "                  TPayCollectGrid.JUseID, " & _
              "                   " & _
              "                 TPayCollectGrid.JUseBillType " & _
              "                   " & _
              "                 From TPayCollectGrid" & _
              "                LEFT OUTER JOIN TPayCollectBill on TPayCollectGrid.JBillID = TPayCollectBill.JID" & _
              "                LEFT OUTER JOIN  " & _
              "                (select JID,JBillType,JBillDate,JBillCode,JSupClientID=case when " & _
              "                      JBillType in (1106,1206) then JSecondDeptID else JSupClientID end,  " & _
              "                       JUseID,JBillAmt=JBillAmt-JEscrowAmt     " & _
              "                         from TStockIOBill  where JUseID>=0" & _
              "                         union all " & _
              "                          select JID,JBillType,JBillDate,JBillCode,JSupClientID=JTransportID,JUseID,JBillAmt=JEscrowAmt " & _
              "                     from TStockIOBill                        " & _
              "                         where JUseID>=0 and JTransportID>0" & _
              "                     union all" & _
              "                     select JID,JBillType=1207,JBillDate,JBillCode=convert(varchar(20),  " & _
              "                     JSequenceID),JSupClientID,JUseID=0,JBillAmt from TPosBill where JSupClientID>0" & _
              "                     union all" & _
              "                     select JID=JBillID,JBillType=1207,JBillDate,JBillCode=convert(varchar(20),  " & _
              "                     JSequenceID),JSupClientID,JUseID=0,JBillAmt from TPosBillhist where JSupClientID>0" & _
              "                     union all " & _
              "                     select JID,JBillType,JBillDate,JBillCode,JSupClientID,JUseID,JBillAmt=JTotalSettleAmt-JTotalSubAmt" & _
              "                     from TSettleBill" & _
              "                     " & _
              "                   )   " & _
              "                     as TStockIOBill on TPayCollectGrid.JUseID = TStockIOBill.JID and  " & _
              "                     TPayCollectGrid.JUseBillType=TStockIOBill.JBillType  " & _
              "                   and  " & _
              "                     TPayCollectBill.JSupClientID = TStockIOBill.JSupClientID " & _
              "                LEFT OUTER JOIN TOrderBill on TPayCollectGrid.JUseID = TOrderBill.JID  and " & _
              "              TPayCollectGrid.JUseBillType=TOrderBill.JBillType     " & _
              "                LEFT OUTER JOIN TPayCollectBill as TPayCollectBill1 on TPayCollectGrid.JUseID = TPayCollectBill1.JID " & _
              "            and TPayCollectGrid.JUseBillType=TPayCollectBill1.JBillType  " & _
              "            " & _
              "            " & _
              "              LEFT OUTER JOIN TSettleBill on TPayCollectGrid.JUseID = TSettleBill.JID  and " & _
              "              TPayCollectGrid.JUseBillType=TSettleBill.JBillType" & _
              "            " & _
              "          LEFT OUTER JOIN TAdjBill on TPayCollectGrid.JUseID = TAdjBill.JID  and " & _
              "              TPayCollectGrid.JUseBillType=TAdjBill.JBillType" & _
              "  "
        ' The derived TStockIOBill union splits a stock bill in two: one row under its client with
        ' JBillAmt minus JEscrowAmt, and, when JTransportID > 0, a second row under JTransportID
        ' with JEscrowAmt. A bill of 1000 with escrow 150 and transport 7 therefore yields 850 for
        ' its client and 150 for party 7. Rows match only when the id, bill type and the
        ' collection bill's JSupClientID all agree.
        PRunTransCmd(sql)

        '增加抵用券收款的汇总
        sql = "alter  View VPayCollectGrid" & _
              "                 as select  " & _
              "                  TPayCollectGrid.JID, " & _
              "                  TPayCollectGrid.JBillID, " & _
              "                 TPayCollectGrid.JCurClrAmt, " & _
              "                  TPayCollectGrid.JCurDiscAmt, " & _
              "                  TPayCollectGrid.JCurExpensesAmt, " & _
              "               JBillCode=isnull(case when TPayCollectGrid.JUseBillType in (1501,1502,1507,1508) then  " & _
              "              " & vbTab & "TPayCollectBill1.JBillCode when TPayCollectGrid.JUseBillType in (1303,1301,1302) then  " & _
              "              " & vbTab & "TOrderBill.JBillCode  " & _
              "                  when TPayCollectGrid.JUseBillType in (1513,1514) then  " & _
              "              " & vbTab & "TSettleBill.JBillCode when TPayCollectGrid.JUseBillType in (1402,1404) then  " & _
              "              " & vbTab & "TAdjBill.JBillCode else TStockIOBill.JBillCode end,''), " & _
              "                JBillDaten=isnull(case when TPayCollectGrid.JUseBillType in (1501,1502,1507,1508) then  " & _
              "              " & vbTab & "TPayCollectBill1.JBillDate when TPayCollectGrid.JUseBillType in (1303,1301,1302) then  " & _
              "              " & vbTab & "TOrderBill.JBillDate  " & _
              "                  when TPayCollectGrid.JUseBillType in (1513,1514) then  " & _
              "              " & vbTab & "TSettleBill.JBillDate " & _
              "                when TPayCollectGrid.JUseBillType in (1402,1404) then  " & _
              "              " & vbTab & "TAdjBill.JBillDate else TStockIOBill.JBillDate end,''), " & _
              "              " & _
              "                   JBillAmt=isnull(case when TPayCollectGrid.JUseBillType in (1501,1502,1507,1508) then  " & _
              "              " & vbTab & "TPayCollectBill1.JBillAmt " & _
              "                 when TPayCollectGrid.JUseBillType in (1303,1301,1302) then TOrderBill.JBillAmt " & _
              "                 when TPayCollectGrid.JUseBillType in (1402,1404) then TAdjBill.JBillAmt " & _
              "                 when TPayCollectGrid.JUseBillType in (1513,1514) then  " & _
              "              " & vbTab & "TSettleBill.JTotalSettleAmt-TSettleBill.JTotalSubAmt else TStockIOBill.JBillAmt end, 0), " & _
              "              " & _
              "                   TPayCollectGrid.JClredAmt, " & _
              "                    " & _
              "                 " & _
              "                  JBalanceAmt=isnull(case when TPayCollectGrid.JUseBillType in (1501,1502,1507,1508) then  " & _
              "              " & vbTab & "TPayCollectBill1.JBillAmt " & _
              "                 when TPayCollectGrid.JUseBillType in (1303,1301,1302) then  TOrderBill.JBillAmt " & _
              "                 when TPayCollectGrid.JUseBillType in (1402,1404) then  TAdjBill.JBillAmt " & _
              "                 when TPayCollectGrid.JUseBillType in (1513,1514) then TSettleBill.JTotalSettleAmt-TSettleBill.JTotalSubAmt " & _
              "                 else TStockIOBill.JBillAmt end, 0)-TPayCollectGrid.JClredAmt, " & _
              "              " & _
              "                  TPayCollectGrid.JUseID, " & _
              "                   " & _
              "                 TPayCollectGrid.JUseBillType " & _
              "                   " & _
              "                 From TPayCollectGrid" & _
              "                LEFT OUTER JOIN TPayCollectBill on TPayCollectGrid.JBillID = TPayCollectBill.JID" & _
              "                LEFT OUTER JOIN  " & _
              "                (select JID,JBillType,JBillDate,JBillCode,JSupClientID=case when " & _
              "                      JBillType in (1106,1206) then JSecondDeptID else JSupClientID end,  " & _
              "                       JUseID,JBillAmt=JBillAmt-JEscrowAmt     " & _
              "                         from TStockIOBill  where JUseID>=0" & _
              "                         union all " & _
              "                          select JID,JBillType,JBillDate,JBillCode,JSupClientID=JTransportID,JUseID,JBillAmt=JEscrowAmt " & _
              "                     from TStockIOBill                        " & _
              "                         where JUseID>=0 and JTransportID>0" & _
              "                     union all" & _
              "                     select JID,JBillType=1207,JBillDate,JBillCode=convert(varchar(20),  " & _
              "                     JSequenceID),JSupClientID,JUseID=0,JBillAmt=isnull(JCollectAmt,0) from TPosBill " & _
              "              left outer join (select JBillID,JCollectAmt from tposcollectgrid " & _
              " " & vbTab & vbTab & "         where JSettlementID IN(select JID from TPosSettlement where JMarkID=2)) as tposcollectgrid " & _
              " " & vbTab & vbTab & vbTab & "     on tposcollectgrid.JBillID=TPosBill.JID" & _
              "                  where JSupClientID>0" & _
              "                     union all" & _
              "                     select JID=TPosBillHist.JBillID,JBillType=1207,JBillDate,JBillCode=convert(varchar(20),  " & _
              "                     JSequenceID),JSupClientID,JUseID=0,JBillAmt=isnull(JCollectAmt,0) from TPosBillhist " & _
              "              left outer join (select JBillID,JCollectAmt from tposcollectgridhist " & _
              " " & vbTab & "         where JSettlementID IN(select JID from TPosSettlement where JMarkID=2)) as tposcollectgridhist " & _
              " " & vbTab & vbTab & "     on tposcollectgridhist.JBillID=TPosBillHist.JBillID" & _
              "              where JSupClientID>0" & _
              "                     union all " & _
              "                     select JID,JBillType,JBillDate,JBillCode,JSupClientID,JUseID,JBillAmt=JTotalSettleAmt-JTotalSubAmt" & _
              "                     from TSettleBill" & _
              "                     " & _
            "                   )   " & _
            "                     as TStockIOBill on TPayCollectGrid.JUseID = TStockIOBill.JID and  " & _
            "                     TPayCollectGrid.JUseBillType=TStockIOBill.JBillType  " & _
            "                   and  " & _
            "                     TPayCollectBill.JSupClientID = TStockIOBill.JSupClientID " & _
            "               LEFT OUTER JOIN TOrderBill on TPayCollectGrid.JUseID = TOrderBill.JID  and " & _
            "             TPayCollectGrid.JUseBillType=TOrderBill.JBillType     " & _
            "                    LEFT OUTER JOIN TPayCollectBill as TPayCollectBill1 on TPayCollectGrid.JUseID = TPayCollectBill1.JID " & _
            "           and TPayCollectGrid.JUseBillType=TPayCollectBill1.JBillType  " & _
            "            " & _
            "            " & _
            "              LEFT OUTER JOIN TSettleBill on TPayCollectGrid.JUseID = TSettleBill.JID  and " & _
            "             TPayCollectGrid.JUseBillType=TSettleBill.JBillType" & _
            "            " & _
            "         LEFT OUTER JOIN TAdjBill on TPayCollectGrid.JUseID = TAdjBill.JID  and " & _
            "             TPayCollectGrid.JUseBillType=TAdjBill.JBillType" & _
            "    "
        ' Because ALTER VIEW replaces the whole definition, this text is the one the view keeps
        ' after the batch; the CREATE above only makes sure the name exists first.
        PRunTransCmd(sql)

    End Sub

#End Region

#Region "7.3.20070828"
    ''' <summary>
    ''' Adds a settlement row, registers function entries, creates TEleTicket and
    ''' TReturnContractJoinGrid, adds settlement columns with zero-fill, and rebuilds two views.
    ''' </summary>
    Private Sub PAfterCreate7_3_20070828()

        Dim sql As String
        ' The new class code is built from the longest existing JClassCode with '1' appended; if
        ' the longest codes have length 2 and the server returns '01' first, the new code is
        ' '011'. When several codes share that length, TOP 1 without ORDER BY takes whichever row
        ' the server returns first. If the table is empty, the subquery yields NULL and so does
        ' the concatenation.
        sql = "insert TPosSettlement SELECT (select top 1 JClassCode from TPosSettlement where len(jclasscode)=(select max(len(jclasscode)) from TPosSettlement))+'1','抵用券',0,3"
        PRunTransCmd(sql)

        'Pos机盒子行内容
        Me.iArr1 = New Integer() {1, 1, 1, 1, 1} : Me.iArr2 = New Integer() {85045, 85045, 85045, 85045, 85045}
        ' Five entries share the same first and second values and differ only in the third.
        Me.iArr3 = New Integer() {35010, 35030, 35040, 35045, 35060}
        ' The three arrays each hold five elements, one per entry.
        PInsUserFuncValue(iArr1, iArr2, iArr3)
        ' Ten entries: the same five third values repeated for first-array values 1 and 2, so
        ' positions 0–4 and 5–9 mirror each other.
        Me.iArr1 = New Integer() {1, 1, 1, 1, 1, 2, 2, 2, 2, 2} : Me.iArr2 = New Integer() {85045, 85045, 85045, 85045, 85045, 85045, 85045, 85045, 85045, 85045}
        Me.iArr3 = New Integer() {35010, 35030, 35040, 35045, 35060, 35010, 35030, 35040, 35045, 35060}
        ' Call with the group arrays just loaded; the second array holds the same value in all ten
        ' positions.
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        '创建抵用券表
        sql = "CREATE TABLE TEleTicket(" & _
              "     JID int IDENTITY(1,1), " & _
              "     JBillDate smalldatetime, " & _
              "  JEndDate smalldatetime, " & _
              " JCardCode varchar(60) DEFAULT '', " & _
              "    JDeptID int DEFAULT 0, " & _
              "    JInDeptID int DEFAULT 0, JValue decimal(18,6) DEFAULT 0, " & _
              "   JHandleID int DEFAULT 0, " & _
              " JInputrID int DEFAULT 0, " & _
              "   JChkrID int DEFAULT 0, " & _
              " JStateID int default 0, JIsSelected int default 0  " & _
              " PRIMARY KEY(JID)" & _
              ") " & _
              " "
        ' This CREATE TABLE has no existence guard, so it succeeds only when TEleTicket is absent.
        ' JCardCode defaults to ''; the unique index added in the next batch allows only one row
        ' with any given code, including ''.
        PRunTransCmd(sql)

        '业务合同表新增折扣率的合同相关
        If PSelectDSWithTrans("sysobjects", " where name = 'TReturnContractJoinGrid'").Tables(0).Rows.Count = 0 Then
            ' Runs only when sysobjects has no table of this name, so rerunning the batch skips
            ' creation instead of failing.
            sql = "CREATE TABLE TReturnContractJoinGrid(" & _
                   "    JID int IDENTITY(1,1), " & _
                   "    JBillID int DEFAULT 0, JGoodsID int DEFAULT 0, " & _
                   "    JReturnRate decimal(18,6) DEFAULT 0 PRIMARY KEY(JID)" & _
                   ")  " & _
                   " "
            ' JID is an identity primary key, and JBillID and JGoodsID default to 0 when an insert
            ' omits them.
            PRunTransCmd(sql)
        End If

        '表结构改变
        sql = "if exists (Select * From sysobjects where name ='TSettleBill')  " & _
              " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JContractBillID' and id = " & _
              "(Select id From sysobjects   where name ='TSettleBill')) " & _
              "ALTER TABLE TSettleBill ADD JContractBillID int  "
        ' This column is added with no DEFAULT, so existing and future rows that omit it hold NULL
        ' until the update below sets it.
        PRunTransCmd(sql)
        sql = "update  TSettleBill set JContractBillID=0 "
        ' Sets JContractBillID to 0 on every row in TSettleBill.
        PRunTransCmd(sql)

        sql = "if exists (Select * From sysobjects where name ='TSettleJointSaleGrid')  " & _
               " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JGridQty' and id = " & _
               "(Select id From sysobjects   where name ='TSettleJointSaleGrid')) " & _
               "ALTER TABLE TSettleJointSaleGrid ADD JGridQty decimal(18,6)  "
        ' Both new columns are decimal(18,6) without defaults, each under its own pair of
        ' existence guards.
        PRunTransCmd(sql)
        sql = "if exists (Select * From sysobjects where name ='TSettleJointSaleGrid')  " & _
               " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JGridPrice' and id = " & _
               "(Select id From sysobjects   where name ='TSettleJointSaleGrid')) " & _
               "ALTER TABLE TSettleJointSaleGrid ADD JGridPrice decimal(18,6)  "
        PRunTransCmd(sql)
        ' Zero-fills both new columns together, since neither has a DEFAULT to fall back on.
        sql = "update TSettleJointSaleGrid set JGridQty=0,JGridPrice=0 "
        PRunTransCmd(sql)

        '视图
        If PSelectDSWithTrans("sysobjects", " where name = 'VReturnContractJoinGrid'").Tables(0).Rows.Count > 0 Then
            ' Drop the view if it exists so the CREATE below can reuse the name.
            sql = " Drop View VReturnContractJoinGrid"
            PRunTransCmd(sql)
        End If
        ' Adds goods code and name from TGoods through a left join, so grid rows whose JGoodsID
        ' has no match still appear with NULL goods fields.
        sql = "Create  View VReturnContractJoinGrid " & _
              "    as select    " & _
              "     TReturnContractJoinGrid.JID, " & _
              "        TReturnContractJoinGrid.JBillID, " & _
              " TReturnContractJoinGrid.JGoodsID, TGoods.JGoodsCode, " & _
              "      TGoods.JGoodsName, " & _
              "TReturnContractJoinGrid.JReturnRate " & _
              "       From TReturnContractJoinGrid " & _
              "     LEFT OUTER JOIN TGoods on TReturnContractJoinGrid.JGoodsID = TGoods.JID" & _
              " "
        PRunTransCmd(sql)

        '删掉一个级联判断

        If PSelectDSWithTrans("sysobjects", " where name = 'VSettleJointSaleGrid'").Tables(0).Rows.Count > 0 Then
            ' Same drop-first step before recreating the joint-sale view.
            sql = " Drop View VSettleJointSaleGrid"
            PRunTransCmd(sql)
        End If
        ' TMySaleGrid unions POS history grid lines, given bill type 1207 and their sequence
        ' number as code, with stock grid lines of types 1201 and 1199 whose bill has JUseID >= 0.
        ' The match uses grid-line ids, so JUseID on TSettleJointSaleGrid is read as a line id
        ' paired with JUseBillType. The view also exposes the JGridQty and JGridPrice columns
        ' added earlier in this batch.
        sql = "Create  View VSettleJointSaleGrid " & _
              "         as select    " & _
              "        TSettleJointSaleGrid.JID,    " & _
              "        TSettleJointSaleGrid.JBillID,    " & _
              "        TMySaleGrid.JBillCode,  " & _
              " JBillDaten=TMySaleGrid.JBillDate,  " & _
              "   TSettleJointSaleGrid.JGoodsID,  " & _
              "   TGoods.JGoodsCode,  " & _
              " TGoods.JGoodsName,  " & _
              " TGoods.JModel,  " & _
              " TGoods.JUnit,  " & _
              " TSettleJointSaleGrid.JGridQty," & _
              " TSettleJointSaleGrid.JGridPrice," & _
              " TSettleJointSaleGrid.JBillAmt,    " & _
              " TSettleJointSaleGrid.JJointDisc,  " & _
              " TSettleJointSaleGrid.JReturnAmt,  " & _
              " TSettleJointSaleGrid.JUseID,       " & _
              " TSettleJointSaleGrid.JUseBillType   " & _
              " From TSettleJointSaleGrid   " & _
              " LEFT OUTER JOIN   " & _
              " (Select TPosGridHist.JID,JBillType=1207,JBillDate,JBillCode=convert(varchar(20),JSequenceID)" & _
              " " & vbTab & "from TPosGridHist   " & _
              " " & vbTab & "LEFT OUTER JOIN TPosBillHist on TPosGridHist.JBillID = TPosBillHist.JBillID" & _
              "         " & _
              "   union all   " & _
              " Select TStockIOGrid.JID,JBillType,JBillDate,JBillCode  " & _
              " " & vbTab & "from TStockIOGrid   " & _
              " " & vbTab & "LEFT OUTER JOIN TStockIOBill on TStockIOGrid.JBillID = TStockIOBill.JID   " & _
              " " & vbTab & "Where JBillType in (1201,1199)  and TStockIOBill.JUseID >=0)  " & _
              " as TMySaleGrid on TSettleJointSaleGrid.JUseID = TMySaleGrid.JID and    " & _
              "         TSettleJointSaleGrid.JUseBillType=TMySaleGrid.JBillType     " & _
              " left outer join TGoods on TSettleJointSaleGrid.JGoodsID = TGoods.JID  "
        ' The view selects the JGridQty and JGridPrice columns added above, so it must be created
        ' after those ALTER statements.
        PRunTransCmd(sql)


    End Sub

#End Region

#Region "7.3.20070831"

    ''' <summary>
    ''' Replaces NULLs in POS bill and grid columns, adds two invoice amount columns, registers two
    ''' department parameters, and adds a unique index on TEleTicket.
    ''' </summary>
    Private Sub PAfterCreate7_3_20070831()
        Dim sql As String

        'pos销售单表头null更新为""
        sql = "update TPosBill set JClientAddress = '' where JClientAddress is null "
        ' Only rows that are NULL are touched, so rows already holding an address keep it and
        ' rerunning the statement changes nothing.
        PRunTransCmd(sql, 240)

        sql = "update TPosBill set JClientName = '' where JClientName is null  "
        PRunTransCmd(sql, 240)

        ' The history table gets the same replacement as the live table, so code reading either
        ' one finds '' rather than NULL.
        sql = "update TPosBillHist set JClientAddress = '' where JClientAddress is null "
        PRunTransCmd(sql, 240)

        sql = "update TPosBillHist set JClientName = '' where JClientName is null"
        PRunTransCmd(sql, 240)

        ' Grid client ids that are NULL become 0, matching the 0 used elsewhere in this code for
        ' "no client".
        sql = "update TPosGrid set JSupClientID = 0 where JSupClientID is null  "
        PRunTransCmd(sql, 240)

        ' Same replacement on the history grid table.
        sql = "update TPosGridHist set JSupClientID = 0 where JSupClientID is null"
        PRunTransCmd(sql, 240)

        '发票中添加 发票金额、税额字段
        sql = "if exists (Select * From sysobjects where name ='TInvoiceBill')  " & _
              "   If Not Exists (SELECT * FROM syscolumns WHERE name = 'JGridAmt' and id = " & _
              "(Select id From sysobjects    where name ='TInvoiceBill')) " & _
              "ALTER TABLE TInvoiceBill ADD JGridAmt decimal(18,6) DEFAULT 0  "
        ' Unlike the columns in earlier batches, no update follows, so rows that existed before
        ' the column was added hold NULL, while new rows that omit it get 0.
        PRunTransCmd(sql)

        sql = "if exists (Select * From sysobjects where name ='TInvoiceBill')  " & _
              "   If Not Exists (SELECT * FROM syscolumns WHERE name = 'JTaxAmt' and id = " & _
              "(Select id From sysobjects    where name ='TInvoiceBill')) " & _
              "ALTER TABLE TInvoiceBill ADD JTaxAmt decimal(18,6) DEFAULT 0  "
        ' Tax amount column added under the same two guards and with the same NULL/0 behaviour as
        ' the column above.
        PRunTransCmd(sql)


        '部门'非我方质量不合格数'、'我方质量不合格数'
        PInsTDeptParaValue(7024, 0)
        ' Both department parameters are registered with the same second argument, 0.
        PInsTDeptParaValue(7025, 0)

        '添加索引
        sql = "if not exists (select * from sysindexes where name = 'TEleTicket_JCardCode') " & _
        "Create unique Index TEleTicket_JCardCode on TEleTicket (JCardCode) "
        ' The index name is checked in sysindexes so a rerun skips creation. TEleTicket must
        ' already exist from the previous batch. If two rows share a JCardCode, including two left
        ' at the default '', the index creation fails, and once it exists any insert or update
        ' that would duplicate a code fails too.
        PRunTransCmd(sql)

    End Sub

#End Region




End Class
