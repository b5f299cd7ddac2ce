' Applies one fixed batch of schema and metadata changes to the database by building each SQL
' statement as a string and passing it to PRunTransCmd, one statement per call, in source order.
' It adds a retail-amount column to the order grid view and its grid layouts, and registers bill
' type 1412 with its permissions, captions and layout. It then creates that bill's header and
' detail tables with two views over them, and redefines several browse views, including the audit
' list VChkBillBrow, so the new bill appears there. Later statements depend on objects made by
' earlier ones, so the order of calls matters.
Partial Public Class AccountSet

    ''' <summary>
    ''' Runs without parameters or return value. Only the VChkBillBrow step drops its view before
    ''' recreating it. The CREATE TABLE and CREATE VIEW steps fail on a database that already has
    ''' those objects, and the INSERT steps add their rows again on each run. The method is
    ''' therefore written for a single pass over a schema that does not yet contain bill type 1412.
    ''' </summary>
    Private Sub PAfterCreate2010_8_20100826()
        ' The one buffer is reused for every statement, and each assignment replaces the previous
        ' SQL completely before the next PRunTransCmd call.
        Dim mStr As String = ""

        ' Redefines VOrderGrid to add JPointSaleAmt, which is grid quantity times the goods'
        ' retail price. ISNULL turns a missing price into 0, so quantity 3 at price 12.5 gives
        ' 37.5, and quantity 3 with no matching TGoods row gives 0 instead of NULL. JBrandName is
        ' '' when JBrandID is 0. JUnit uses the goods' own unit when JMultiUnitID is 0, and
        ' otherwise the TMultiUnit unit or ''. JTaxGridPrice multiplies by 1 plus the tax rate, so
        ' price 100 at rate 0.13 gives 113. The LEFT JOINs keep grid lines whose goods, brand or
        ' unit rows are missing.
        mStr = "ALTER VIEW VOrderGrid " & _
                "AS " & _
                "SELECT TGoods.JGoodsCode,        TGoods.JGoodsName,        TGoods.JModel,        JBrandName = CASE TGoods.JBrandID                          WHEN 0 " & _
                       "THEN ''                          ELSE TBrand.JClassName                     END,        JUnit = CASE TOrderGrid.JMultiUnitID                     WHEN 0 " & _
                       "THEN TGoods.JUnit                     ELSE ISNULL(TMultiUnit.JUnit, '')                END,        TGoods.JBarCode,        TGoods.JPointSalePrice,       " & _
                       "JPointSaleAmt = TOrderGrid.JGridQty * ISNULL(TGoods.JPointSalePrice, 0.0),         TOrderGrid.JID,        TOrderGrid.JBillID,        TOrderGrid.JOrderID,        " & _
                       "TOrderGrid.JGoodsID,        TOrderGrid.JColorName,        TOrderGrid.JGridQty,        TOrderGrid.JChkrQty,        TOrderGrid.JGridAmt,        TOrderGrid.JGridPrice,        " & _
                       "JTaxGridPrice = CASE TOrderGrid.JTaxRate                             WHEN 0 THEN TOrderGrid.JGridPrice                             ELSE " & _
                       "TOrderGrid.JGridPrice * (1 + TOrderGrid.JTaxRate)                        END,        TOrderGrid.JDiscRate,        TOrderGrid.JTaxRate,        TOrderGrid.JUseID,        " & _
                       "TOrderGrid.JUseBillType,        TOrderGrid.JReceivingInform,        TOrderGrid.JMultiUnitID,        TOrderGrid.JMultiUnitText,        TOrderGrid.JTransRate,        " & _
                       "TOrderGrid.JDifferenceQty,        TOrderGrid.JConsignInfo,        TOrderGrid.JUseID2,        TOrderGrid.JUseBillType2,        TOrderGrid.JUseID3,        " & _
                       "TOrderGrid.JUseBillType3 FROM   TOrderGrid        LEFT OUTER JOIN TGoods             ON  TOrderGrid.JGoodsID = TGoods.JID        LEFT OUTER JOIN TBrand             " & _
                       "ON  TGoods.JBrandID = TBrand.JID        LEFT OUTER JOIN TMultiUnit             ON  TMultiUnit.JID = TOrderGrid.JmultiUnitID "
        ' ALTER VIEW only succeeds if VOrderGrid already exists, so this step assumes an earlier
        ' schema step created it.
        Call PRunTransCmd(mStr)

        ' Each of the eight inserts adds a 'JPointSaleAmt' layout row for a different bill type:
        ' 1302, 1301, 1201, 1202, 1303, 1199, 1304 and 1203. The second value varies between 86,
        ' 96, 94, 88 and 62, and the remaining values are the same in all eight. VALUES has no
        ' column list, so the ten values must match TBodyCol's column count and order exactly.
        mStr = "insert into TBodyCol values(1302,86,'JPointSaleAmt','零售金额','零售金额',20,0,0,7,80)"
        Call PRunTransCmd(mStr)

        ' Same layout row as above with the first value set to 1301. The three rows for 1301, 1302
        ' and 1303 all use 86 as the second value.
        mStr = "insert into TBodyCol values(1301,86,'JPointSaleAmt','零售金额','零售金额',20,0,0,7,80)"
        Call PRunTransCmd(mStr)

        mStr = "insert into TBodyCol values(1201,96,'JPointSaleAmt','零售金额','零售金额',20,0,0,7,80)"
        Call PRunTransCmd(mStr)

        mStr = "insert into TBodyCol values(1202,94,'JPointSaleAmt','零售金额','零售金额',20,0,0,7,80)"
        Call PRunTransCmd(mStr)

        mStr = "insert into TBodyCol values(1303,86,'JPointSaleAmt','零售金额','零售金额',20,0,0,7,80)"
        Call PRunTransCmd(mStr)

        ' This row, for 1199, is the only one of the eight that uses 88 as the second value.
        mStr = "insert into TBodyCol values(1199,88,'JPointSaleAmt','零售金额','零售金额',20,0,0,7,80)"
        Call PRunTransCmd(mStr)

        ' This row, for 1304, is the only one of the eight that uses 62 as the second value.
        mStr = "insert into TBodyCol values(1304,62,'JPointSaleAmt','零售金额','零售金额',20,0,0,7,80)"
        Call PRunTransCmd(mStr)

        mStr = "insert into TBodyCol values(1203,96,'JPointSaleAmt','零售金额','零售金额',20,0,0,7,80)"
        Call PRunTransCmd(mStr)

        ' Uses UNION ALL of constant SELECTs to insert six rows in one statement. The rows pair 1
        ' and 1412 with each of the codes 35010 through 35060 in steps of 10. The column order is
        ' taken from tuserfunc's definition, because no column list is given.
        mStr = "INSERT tuserfunc " & _
                "SELECT 1, 1412, 35010 UNION ALL " & _
                "SELECT 1, 1412, 35020 UNION ALL " & _
                "SELECT 1, 1412, 35030 UNION ALL " & _
                "SELECT 1, 1412, 35040 UNION ALL " & _
                "SELECT 1, 1412, 35050 UNION ALL " & _
                "SELECT 1, 1412, 35060 "
        Call PRunTransCmd(mStr)

        ' Writes exactly the same six (1, 1412, code) rows into TUserGroupFunc, so the user table
        ' and the group table hold matching entries for bill type 1412.
        mStr = "INSERT INTO TUserGroupFunc " & _
                "SELECT 1, 1412, 35010 UNION ALL " & _
                "SELECT 1, 1412, 35020 UNION ALL " & _
                "SELECT 1, 1412, 35030 UNION ALL " & _
                "SELECT 1, 1412, 35040 UNION ALL " & _
                "SELECT 1, 1412, 35050 UNION ALL " & _
                "SELECT 1, 1412, 35060 "
        Call PRunTransCmd(mStr)

        ' Registers id 1412 in TBillInfo with its display name, 'BS', 0 and the table name
        ' 'TSecondPromoleBill'. VChkBillBrow later joins TBillInfo.JID to a bill's JBillType to
        ' show this name in brackets, for example '[第二件优惠促销]'.
        mStr = "INSERT TBillInfo " & _
                "VALUES (1412, " & _
                "'第二件优惠促销', " & _
                "'BS', 0, 'TSecondPromoleBill') "
        Call PRunTransCmd(mStr)

        ' Defines ten grid columns for bill type 1412, ordered 10 through 100. Each name matches a
        ' column exposed by VSecondPromoleGrid: JGoodsCode, JGoodsName, JUnit and JModel come from
        ' TGoods, and the rest come from TSecondPromoleGrid. JMemo has width 300 and all the other
        ' columns have width 30 to 60. Renaming a view column without updating its row here would
        ' break that match.
        mStr = "INSERT tbodycol " & _
                "SELECT 1412, 10, 'JGoodsCode', '货品编码', '货品编码', 40, 1, 1, 1, 40 UNION ALL " & _
                "SELECT 1412, 20, 'JGoodsName', '货品名称', '货品名称', 60, 1, 1, 1, 60 UNION ALL " & _
                "SELECT 1412, 30, 'JUnit', '单位', '单位', 30, 1, 1, 1, 30 UNION ALL " & _
                "SELECT 1412, 40, 'JModel', '规格', '规格', 30, 1, 1, 1, 30 UNION ALL " & _
                "SELECT 1412, 50, 'JPointSalePrice', '原价', '原价', 40, 1, 1, 1, 40 UNION ALL " & _
                "SELECT 1412, 60, 'JFirst', '第一件优惠', '第一件优惠', 40, 1, 1, 1, 40 UNION ALL " & _
                "SELECT 1412, 70, 'JSecond', '第二件优惠', '第二件优惠', 40, 1, 1, 1, 40 UNION ALL " & _
                "SELECT 1412, 80, 'JThird', '第三件优惠', '第三件优惠', 40, 1, 1, 1, 40 UNION ALL " & _
                "SELECT 1412, 90, 'JQty', '优惠级次', '优惠级次', 40, 1, 1, 1, 40 UNION ALL " & _
                "SELECT 1412, 100, 'JMemo', '备注', '备注', 300, 1, 1, 1, 300 "
        Call PRunTransCmd(mStr)

        ' Creates the header table for bill type 1412, with JID as an identity primary key
        ' starting at 1. JBillCode is varchar but defaults to the integer 0, so an omitted code is
        ' stored as the string '0'. JUseID defaults to 0, which VSecondPromoleBill shows as normal
        ' and VChkBillBrow includes. This table must exist before VSecondPromoleBill and
        ' VChkBillBrow are created below, because both select from it.
        mStr = "CREATE TABLE TSecondPromoleBill ( " & _
                "	JID INT IDENTITY(1,1) PRIMARY KEY, " & _
                "	JDeptID INT DEFAULT 0, " & _
                "	JUseDept VARCHAR(500) DEFAULT '', " & _
                "    JBillCode varchar(20) DEFAULT 0, " & _
                "    JBillDate DATETIME, " & _
                "    JBillType INT DEFAULT 0, " & _
                "    JBeginDate DATETIME, " & _
                "    JEndDate DATETIME, " & _
                "    JBeginTime DATETIME, " & _
                "    JEndTime DATETIME, " & _
                "    JMemo VARCHAR(200) DEFAULT '', " & _
                "    JHandleID INT DEFAULT 0, " & _
                "    JPromoleType INT DEFAULT 0, " & _
                "    JChkrID INT DEFAULT 0, " & _
                "    JInputrID INT DEFAULT 0, " & _
                "    JUseID INT DEFAULT 0" & _
                " ) " & _
                " "
        Call PRunTransCmd(mStr)

        ' Creates the detail table. JBillID holds the header's JID and JGoodsID holds a
        ' TGoods.JID, but both are plain INT columns with no declared foreign key. The
        ' decimal(18,6) columns keep six fractional digits, leaving 12 digits for the integer
        ' part.
        mStr = "CREATE TABLE TSecondPromoleGrid ( " & _
                "    JID INT IDENTITY(1,1) PRIMARY KEY,          " & _
                "JBillID INT DEFAULT 0, " & _
                "    JGoodsID INT DEFAULT 0, " & _
                "    JPointSalePrice decimal(18,6) DEFAULT 0, " & _
                "    JFirst decimal(18,6) DEFAULT 0, " & _
                "    JSecond decimal(18,6) DEFAULT 0, " & _
                "    JThird decimal(18,6) DEFAULT 0, " & _
                "    JQty decimal(18,6) DEFAULT 0, " & _
                "    JMultiUnitID INT DEFAULT 0, " & _
                "    JTransRate decimal(18,6) DEFAULT 0, " & _
                "    JMemo VARCHAR(500) DEFAULT '', " & _
                "    JOrderID INT DEFAULT 0, " & _
                "    JUseID INT DEFAULT 0   " & _
                ") "
        Call PRunTransCmd(mStr)

        ' Header view for bill type 1412. JPromoleTypeName maps 0 and 1 to their labels and gives
        ' NULL for any other value. JUseState gives '作废' for -1 and '完成' for -2, '正常' for 0 or
        ' above, and NULL for any other negative value such as -5. A NULL JUseID counts as 0, so
        ' it shows as '正常'. Employee, user and department names fall back to '' when the
        ' referenced row is missing.
        mStr = "CREATE VIEW VSecondPromoleBill " & _
                "AS " & _
                "SELECT JID = ISNULL(b.JID, 0),        JDeptID = ISNULL(b.JDeptID, 0),        JDeptName = ISNULL(d.JClassName, ''),        JUseDept,        JBillCode,        JBillDate,        JBillType,        JBeginDate,        JEndDate,        JBeginTime,        JEndTime,        JPromoleType,        " & _
                "JPromoleTypeName = CASE JPromoleType                                WHEN 0 THEN '折扣率方式'                                WHEN 1 THEN '折扣额方式'                           END,        JMemo = ISNULL(b.JMemo, ''),        JHandleID,        " & _
                "JHandleName = ISNULL(e.JEmpName, ''),        JInputrID,        JInputrName = ISNULL(u1.JUserName, ''),        JChkrID,        JChkrName = ISNULL(u2.JUserName, ''),        JUseID = b.JUseID,        JUseState = CASE                         WHEN ISNULL(b.JUseID, 0) = -1 THEN '作废'                         " & _
                "WHEN ISNULL(b.JUseID, 0) = -2 THEN '完成'                         WHEN ISNULL(b.JUseID, 0) >= 0 THEN '正常'                    END FROM TSecondPromoleBill b      LEFT OUTER JOIN TEmployee e           ON  e.JID = b.JHandleID      " & _
                "LEFT OUTER JOIN TUser u1           ON  u1.JID = b.JInputrID      LEFT OUTER JOIN TUser u2           ON  u2.JID = b.JChkrID      LEFT OUTER JOIN TDepartment d           ON  d.JID = b.JDeptID "
        Call PRunTransCmd(mStr)

        ' Detail view joining each line to TGoods. JPointSalePrice and JMemo exist in both tables,
        ' so they are qualified with g; leaving them unqualified would make CREATE VIEW fail as
        ' ambiguous. Unlike VOrderGrid, JUnit here is always the goods' base unit, whatever
        ' JMultiUnitID holds.
        mStr = "CREATE VIEW VSecondPromoleGrid " & _
                "AS  SELECT g.JID,        JBillID,        JGoodsID,        JGoodsCode,        JGoodsName,        JUnit,        JModel,        g.JPointSalePrice,        JFirst,        JSecond,        JThird,        JQty,        JMultiUnitID,        JTransRate,        g.JMemo,        " & _
                "JOrderID = g.JOrderID,        JUseID = g.JUseID FROM TSecondPromoleGrid g      LEFT OUTER JOIN TGoods           ON  g.JGoodsID = TGoods.JID "
        Call PRunTransCmd(mStr)

        ' Passes the new bill type 1412 to PInsTBillNumberForNextYear, after its TBillInfo row and
        ' tables have been created above.
        Call PInsTBillNumberForNextYear(1412)


        ' Redefines the stock in/out browse view. JBillCode appends '/' and the custom code only
        ' when the trimmed custom code is non-empty: 'A001' with 'X9' gives 'A001/X9', and 'A001'
        ' with '  ' stays 'A001'. JGridQty is NULL for a bill with no grid lines, because SUM over
        ' zero rows returns NULL. JRelationFrom takes the related bill's code from a source table
        ' chosen by JUseBillType. Every related-bill join also matches on bill type, so an id
        ' shared by different bill types cannot pick up the wrong bill.
        mStr = " alter View VStockIOBillBrow " & _
            "             as select " & _
            "                 TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate, " & _
            "               JBillCode=case when  len(rtrim(ltrim(isnull(TStockIOBill.JCustomBillCode,''))))>0 then TStockIOBill.JBillCode+'/'+TStockIOBill.JCustomBillCode else TStockIOBill.JBillCode end, " & _
            "       TStockIOBill.JSupClientID,JSupClientClassID=isnull(TSupClient.JClassID,0), " & _
            "       JSupClientClassName = isnull(TBasicSort.JClassName,''), " & _
            "                  JSupClientName = case TStockIOBill.JSupClientID when 0 then '' else TSupClient.JSupClientName end,              " & _
            "JGridQty=(select sum(JGridQty) from TStockIOGrid where TStockIOGrid.JBillID = TStockIOBill.JID), " & _
            "             TStockIOBill.JBillAmt, TStockIOBill.JHandleID,                  JEmpName =case TStockIOBill.JHandleID when 0 then '' else TEmployee.JEmpName end,                  " & _
            "TStockIOBill.JDeptID,JDeptName =case TStockIOBill.JDeptID when 0 then '' else TDepartment.JClassName end,                " & _
            "TStockIOBill.JStockID,JStockName =case TStockIOBill.JStockID when 0 then '' else TStock.JClassName end,                  " & _
            "TStockIOBill.JMoveInStockID,                  JMoveInStockName =case TStockIOBill.JMoveInStockID when 0 then '' else TStockMove.JClassName end,                 " & _
            "TStockIOBill.JOperType,TStockIOBill.JPurchSaleMethod,TStockIOBill.JGridType,                  TStockIOBill.JSecondDeptID,TStockIOBill.JClientDisc,                 JSecondDeptName=case TStockIOBill.JSecondDeptID when " & _
            "0 then '' else TDeptMove.JClassName end,                TStockIOBill.JTransportID,                  JTransportName=case TStockIOBill.JTransportID when 0 then '' else JTransport.JSupClientName end,             TStockIOBill.JEscrowAmt,              " & _
            "TStockIOBill.JUseID,                 TStockIOBill.JUseBillType,          JRelationFrom =isnull(case when TStockIOBill.JUseBillType in (1301,1302,1303,1310,1304) then TOrderBill.JBillCode " & _
            "          when TStockIOBill.JUseBillType in (1101,1299,1201,1199,1205,1203,1103,1102,1202,1104,1204,1106,1206,1108,1208,1109,1209) then TStockIOBillRela.JBillCode " & _
            "          when TStockIOBill.JUseBillType in (1403) then TInventTableBill.JBillCode " & _
            "          when TStockIOBill.JUseBillType in (1309,1311) then TContractBill.JBillCode " & _
            "end,''),          JUseState=case when TStockIOBill.JChkrID>0 then '已审' " & _
            "when TStockIOBill.JChkrID=0 then case when TStockIOBill.JUseID=-1 then '作废' else '' end " & _
            "end,          TStockIOBill.JInputrID,JInputrName=TUser.JUserName,                  TStockIOBill.JChkrID, JChkrName = case TStockIOBill.JChkrID When 0 then '' else TUserChkrID.JUserName end," & _
            "                TStockIOBill.JRedKey,TStockIOBill.JMobile,TStockIOBill.JReceiverID,TStockIOBill.JMemo, " & _
            "       JPayCollID=case when TStockIObill.JTransPortID>0  then 1 " & _
            "               when isnull(tpaycollectgrid.JUseID,0)>0 then  1 " & _
            "               when  isnull(tprecollect.JBillID,0)>0 then 1 " & _
            "              else 0 end , " & _
            "       JPayCollName = case when case when TStockIObill.JTransPortID>0  then 1 " & _
            "               when isnull(tpaycollectgrid.JUseID,0)>0 then  1 " & _
            "               when  isnull(tprecollect.JBillID,0)>0 then 1 " & _
            "              else 0 end >0 then '已收款' else'未收款' end " & _
            "         From TStockIOBill " & _
            "LEFT OUTER JOIN TEmployee on TStockIOBill.JHandleID = TEmployee.JID                  LEFT OUTER JOIN TDepartment on TStockIOBill.JDeptID = TDepartment.JID                  LEFT OUTER JOIN TStock on TStockIOBill.JStockID = TStock.JID                  " & _
            "LEFT OUTER JOIN TStock as TStockMove on TStockIOBill.JMoveInStockID = TStockMove.JID                  LEFT OUTER JOIN TDepartment as TDeptMove on TStockIOBill.JSecondDeptID = TDeptMove.JID                  LEFT OUTER JOIN TUser on TStockIOBill.JInputrID = " & _
            "TUser.JID                  LEFT OUTER JOIN TUser as TUserChkrID on TStockIOBill.JChkrID = TUserChkrID.JID                  LEFT OUTER JOIN TSupClient on TStockIOBill.JSupClientID = TSupClient.JID            LEFT OUTER JOIN TSupClient as JTransport on TStockIOBill.JTransportID = JTransport.JID           LEFT OUTER JOIN TOrderBill on TStockIOBill.JUseID = TOrderBill.JID and TStockIOBill.JUseBillType = TOrderBill.JBillType          " & _
            "LEFT OUTER JOIN TStockIOBill as TStockIOBillRela on TStockIOBill.JUseID = TStockIOBillRela.JID and TStockIOBill.JUseBillType = TStockIOBillRela.JBillType          LEFT OUTER JOIN TContractBill on TStockIOBill.JUseID = TContractBill.JID and TStockIOBill.JUseBillType = TContractBill.JBillType          LEFT OUTER JOIN TInventTableBill on TStockIOBill.JUseID = TInventTableBill.JID and TStockIOBill.JUseBillType = " & _
            "TInventTableBill.JBillType          LEFT OUTER JOIN TBasicSort on TSupClient.JClassID=TBasicSort.JID        left outer join (select juseid,JUseBillType from tpaycollectgrid where JUseBillType=1201 group by juseid,JUseBillType) as tpaycollectgrid on tpaycollectgrid.JUseID = tstockiobill.JID         left outer join (select jbillid from tprecollect where jbilltype=1201 group by jbillid) as tprecollect on tprecollect.JBillID = tstockiobill.JID   "
        ' In the browse view, JUseState is '已审' when JChkrID > 0. When JChkrID is 0, it is '作废' if
        ' JUseID is -1 and '' otherwise, and a negative JChkrID gives NULL. JPayCollID is 1 when
        ' there is a transport id, or when a TPayCollectGrid or TPreCollect row for type 1201
        ' points at the bill. The two derived tables use GROUP BY, so each bill matches at most
        ' one row and the join cannot duplicate browse rows.
        Call PRunTransCmd(mStr)

        ' Adjustment bill browse view. It builds JBillCode with the same custom-code rule as
        ' above. JUseState is '作废' only for JUseID -1 and '' for every other value. Each name
        ' column is '' when its id is 0, except JInputrName, which comes straight from the TUser
        ' join and is NULL if no user matches.
        mStr = "alter View VAdjBillBrow " & _
            "         as select             " & _
            "TAdjBill.JID,             TAdjBill.JBillType,            TAdjBill.JBillDate,            JBillCode=case when  len(rtrim(ltrim(isnull(TAdjBill.JCustomBillCode,''))))>0 then TAdjBill.JBillCode+'/'+TAdjBill.JCustomBillCode else  TAdjBill.JBillCode end ,         " & _
            "TAdjBill.JSupClientID,            JSupClientName = case TAdjBill.JSupClientID when 0 then '' else TSupClient.JSupClientName end,            TAdjBill.JBillAmt,            TAdjBill.JHandleID,            JEmpName =case TAdjBill.JHandleID when " & _
            "0 then '' else TEmployee.JEmpName end,            TAdjBill.JDeptID,            JDeptName =case TAdjBill.JDeptID when 0 then '' else TDepartment.JClassName end,            TAdjBill.JInputrID,            JInputrName=TUser.JUserName,            TAdjBill.JChkrID,            JChkrName = case TAdjBill.JChkrID When" & _
            " 0 then '' else TUserChkrID.JUserName end,            TAdjBill.JUseID,            TAdjBill.JMemo,           JUseState=case TAdjBill.JUseID when -1 then '作废' else '' end           From TAdjBill " & _
            "LEFT OUTER JOIN TEmployee on TAdjBill.JHandleID = TEmployee.JID           LEFT OUTER JOIN TDepartment on TAdjBill.JDeptID = TDepartment.JID            LEFT OUTER JOIN TUser on TAdjBill.JInputrID = TUser.JID           LEFT OUTER JOIN TUser as TUserChkrID on TAdjBill.JChkrID = TUserChkrID.JID           " & _
            "LEFT OUTER JOIN TSupClient on TAdjBill.JSupClientID = TSupClient.JID "
        Call PRunTransCmd(mStr)

        ' Stock-take browse view. It has the same JBillCode rule and the same '' fallback for zero
        ' employee, department and stock ids. 'WHEN - 1' is the literal -1, so JUseState is '作废'
        ' only for JUseID -1 and '' otherwise.
        mStr = " alter view VInventTableBillBrow  " & _
            "as SELECT dbo.TInventTableBill.JID, dbo.TInventTableBill.JBillType, " & _
            "       dbo.TInventTableBill.JBillDate,        JBillCode=case when  len(rtrim(ltrim(isnull(TInventTableBill.JCustomBillCode,''))))>0 then TInventTableBill.JBillCode+'/'+TInventTableBill.JCustomBillCode else  TInventTableBill.JBillCode end,       " & _
            "dbo.TInventTableBill.JHandleID,        CASE TInventTableBill.JHandleID WHEN 0 THEN '' ELSE TEmployee.JEmpName END AS        " & _
            "JEmpName, dbo.TInventTableBill.JDeptID,        " & _
            "CASE TInventTableBill.JDeptID WHEN 0 THEN '' ELSE TDepartment.JClassName END AS        " & _
            "JDeptName, dbo.TInventTableBill.JStockID,        CASE TInventTableBill.JStockID WHEN 0 THEN '' ELSE" & _
            " TStock.JClassName END AS JStockName,        dbo.TInventTableBill.JInputrID, dbo.TUser.JUserName AS JInputrName,        dbo.TInventTableBill.JUseID,        CASE TInventTableBill.JUseID WHEN - 1 THEN '作废' ELSE '' END AS JUseState " & _
            "FROM dbo.TInventTableBill LEFT OUTER JOIN       " & _
            "dbo.TEmployee ON        " & _
            "dbo.TInventTableBill.JHandleID = dbo.TEmployee.JID LEFT OUTER JOIN       " & _
            "dbo.TDepartment ON        " & _
            "dbo.TInventTableBill.JDeptID = dbo.TDepartment.JID LEFT OUTER JOIN       " & _
            "dbo.TUser ON dbo.TInventTableBill.JInputrID = dbo.TUser.JID LEFT OUTER JOIN       " & _
            "dbo.TStock ON dbo.TInventTableBill.JStockID = dbo.TStock.JID "
        Call PRunTransCmd(mStr)

        ' Invoice browse view. JGridTypeName compares JGridType with the strings '3001', '3002'
        ' and '3003', and gives '' for any other value. JWarningDate adds the day count from the
        ' TSystemPara row with JID 41034 to the bill date. With a value of 30, a bill dated 1
        ' March gets 31 March, and if that row is missing the result is NULL. JCheckName shows
        ' '未核销' only for JCheckID 0, so a NULL JCheckID falls to the ELSE branch and shows '已核销'.
        mStr = "alter View VInvoiceBillBrow " & _
            "                 as select " & _
            "                     TInvoiceBill.JID,            TInvoiceBill.JBillType,            TInvoiceBill.JCheckID,           TInvoiceBill.JBillDate,            JBillCode=case when  len(rtrim(ltrim(isnull(TInvoiceBill.JCustomBillCode,''))))>0 then TInvoiceBill.JBillCode+'/'+TInvoiceBill.JCustomBillCode else  TInvoiceBill.JBillCode end,          " & _
            "TInvoiceBill.JDeptID,          " & _
            "JDeptName =case TInvoiceBill.JDeptID when 0 then '' else TDepartment.JClassName end,            " & _
            "TInvoiceBill.JSupClientID,JSupClientName = case TInvoiceBill.JSupClientID when 0 then '' else TSupClient.JSupClientName end,            " & _
            "TInvoiceBill.JSheetNumber,                                    " & _
            "TInvoiceBill.JGridType,            " & _
            "JGridTypeName=case TInvoiceBill.JGridType when '3001' then '收据'             " & _
            "when '3002' then '普通票' when '3003' then '增值税发票' else '' end ,               " & _
            "TInvoiceBill.JGridAmt,           TInvoiceBill.JTaxAmt,           TInvoiceBill.JBillAmt,                      " & _
            "TInvoiceBill.JUseID,                     " & _
            "JWarningDate=dateadd(day,(select JPara from TSystemPara where TSystemPara.JID=41034),TInvoiceBill.JBillDate),            " & _
            "JUseState=case when TInvoiceBill.JChkrID>0 then '已审' " & _
            "when TInvoiceBill.JChkrID=0 then case when TInvoiceBill.JUseID=-1 then '作废' else '' end " & _
            "end,              " & _
            "JCheckName=case  JCheckID when 0 then '未核销' else '已核销' end,          " & _
            "TInvoiceBill.JHandleID,                      " & _
            "JEmpName =case TInvoiceBill.JHandleID when 0 then '' else TEmployee.JEmpName end,           " & _
            "TInvoiceBill.JInputrID,JInputrName=TUser.JUserName,                      " & _
            "TInvoiceBill.JChkrID, JChkrName = case TInvoiceBill.JChkrID " & _
            "When 0 then '' else TUserChkrID.JUserName end,                    " & _
            "TInvoiceBill.JMemo           " & _
            "From TInvoiceBill             " & _
            "LEFT OUTER JOIN TEmployee on TInvoiceBill.JHandleID = TEmployee.JID                      " & _
            "LEFT OUTER JOIN TDepartment on TInvoiceBill.JDeptID = TDepartment.JID                                    " & _
            "LEFT OUTER JOIN TUser on TInvoiceBill.JInputrID = TUser.JID                      " & _
            "LEFT OUTER JOIN TUser as TUserChkrID on TInvoiceBill.JChkrID = TUserChkrID.JID                      " & _
            "LEFT OUTER JOIN TSupClient on TInvoiceBill.JSupClientID = TSupClient.JID    "
        Call PRunTransCmd(mStr)

        ' Drops VChkBillBrow only when an object with that name is listed in sysobjects. The
        ' CREATE VIEW that follows can then run whether or not the view already exists, which an
        ' ALTER-only approach would not allow.
        mStr = "if exists(select * from sysobjects where name = 'VChkBillBrow') drop view VChkBillBrow"
        Call PRunTransCmd(mStr)
        ' Builds the audit list as a UNION ALL of many bill tables reduced to one shape: id, type,
        ' date, code, department, amount, inputter, checker and use id. Every branch must keep the
        ' same column count and compatible types, or the view fails to create. Bank bills use ''
        ' as the code, and some branches use 0 as the amount. Settlement bills use JTotalSettleAmt
        ' minus JTotalSubAmt, so 500 and 120 give 380. The new TSecondPromoleBill contributes
        ' amount 0, and T100Add1Bill, which must already exist, contributes JBuyAmt.
        mStr = "create View VChkBillBrow as                              " & _
                                    "SELECT TChkBillBrow.JID, TChkBillBrow.JBillType, TChkBillBrow.JBillDate,                                     " & _
                                    "TChkBillBrow.JBillCode, TChkBillBrow.JDeptID,                                     " & _
                                    "JDeptCode = CASE TChkBillBrow.JDeptID WHEN 0 " & _
                                    "THEN '' ELSE TDepartment.JClassCode                                     " & _
                                    "END,                                     " & _
                                    "JDeptName = CASE TChkBillBrow.JDeptID WHEN 0 " & _
                                    "THEN '' ELSE TDepartment.JClassName                                     " & _
                                    "END,                                     " & _
                                    "JBillName = CASE TChkBillBrow.JBillType WHEN 0 " & _
                                    "THEN '' ELSE '[' + TBillInfo.JName +                                     " & _
                                    "']' END, TChkBillBrow.JBillAmt, TChkBillBrow.JInputrID,                                     " & _
                                    "JInputrCode = CASE TChkBillBrow.JInputrID WHEN 0 " & _
                                    "THEN '' ELSE TUser.JUserCode END,                                     " & _
                                    "JInputrName = CASE TChkBillBrow.JInputrID WHEN 0 " & _
                                    "THEN '' ELSE TUser.JUserName                                     " & _
                                    "END, TChkBillBrow.JChkrID,                                     " & _
                                    "JChkrCode = CASE TChkBillBrow.JChkrID WHEN 0 " & _
                                    "THEN '' ELSE TUserChkrID.JUserCode                                     " & _
                                    "END,                                     " & _
                                    "JChkrName = CASE TChkBillBrow.JChkrID WHEN 0 " & _
                                    "THEN '' ELSE TUserChkrID.JUserName                                     " & _
                                    "END ,                         JUseID= isnull(TChkBillBrow.JUseID,0)" & _
                                    "                                       FROM (SELECT JID, JBillType, JBillDate,                        JBillCode=case when  len(rtrim(ltrim(isnull(JCustomBillCode,''))))>0 then JBillCode+'/'+JCustomBillCode else  JBillCode end,                                JDeptID, JBillAmt, JInputrID," & _
                                    "                                            JChkrID ,JUseID" & _
                                    "                                     FROM TStockIOBill " & _
                                    "                                     WHERE (JUseID >= 0  or JUseID %10=-5) " & _
                                    "                              UNION ALL   " & _
                                    "                                   SELECT JID, JBillType, JBillDate,                           JBillCode=case when  len(rtrim(ltrim(isnull(JCustomBillCode,''))))>0 then JBillCode+'/'+JCustomBillCode else  JBillCode end,                                  JDeptID, JBillAmt, JInputrID,  " & _
                                    "                                           JChkrID,JUseID" & _
                                    "                                      FROM TAdjBill" & _
                                    "                                      WHERE (JUseID >= 0  or JUseID %10=-5) " & _
                                    "                                     UNION ALL" & _
                                    "                                      SELECT JID, JBillType, JBillDate,  			 JBillCode=case when  len(rtrim(ltrim(isnull(JCustomBillCode,''))))>0 then JBillCode+'/'+JCustomBillCode else  JBillCode end,  			 JDeptID, JBillAmt, JInputrID,  " & _
                                    "                                           JChkrID,JUseID" & _
                                    "                                  FROM TOrderBill " & _
                                    "                                     WHERE JUseID <> - 1 " & _
                                    "                                     UNION ALL                                      SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt, JInputrID,                                             JChkrID,JUseID" & _
                                    "                                    FROM TPayCollectBill " & _
                                    "                                     WHERE (JUseID >= 0  or JUseID %10=-5)" & _
                                    "                                     UNION ALL " & _
                                    "                                     SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt, JInputrID,                                             JChkrID,JUseID" & _
                                    "                                      FROM TIncomeExpensesBill " & _
                                    "                                     WHERE (JUseID >= 0  or JUseID %10=-5)" & _
                                    "                                     UNION ALL " & _
                                    "                                     SELECT JID, JBillType, JBillDate, JBillCode = '', JDeptID, JBillAmt, JInputrID,                                             JChkrID ,JUseID" & _
                                    "                                     FROM TBankIOBill " & _
                                    "                                     WHERE (JUseID >= 0  or JUseID %10=-5) " & _
                                    "                                     UNION ALL " & _
                                    "                                     SELECT JID, JBillType, JBillDate, JBillCode = '', JDeptID, JBillAmt, JInputrID,                                             JChkrID  ,JUseID" & _
                                    "                                    FROM TBankTransBill " & _
                                    "                                     WHERE (JUseID >= 0  or JUseID %10=-5)" & _
                                    "                                    UNION ALL " & _
                                    "                                     SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt, JInputrID,                                             JChkrID,JUseID" & _
                                    "                                      FROM TInOneAccBill" & _
                                    "                                      WHERE (JUseID >= 0  or JUseID %10=-5) " & _
                                    "                                     UNION ALL                                      SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt, JInputrID,                                             JChkrID ,JUseID" & _
                                    "                                     FROM TConstructionBill" & _
                                    "                                      WHERE (JUseID >= 0  or JUseID %10=-5) " & _
                                    "                                     UNION ALL " & _
                                    "                                     SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt, JInputrID,                                             JChkrID ,JUseID" & _
                                    "                                     FROM TContractBill" & _
                                    "                                      WHERE (JUseID >= 0  or JUseID %10=-5) " & _
                                    "                                     UNION ALL " & _
                                    "                                     SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt = 0, JInputrID, " & _
                                    "                                            JChkrID,JUseID" & _
                                    "                                      FROM TVerifyBill" & _
                                    "                                      WHERE (JUseID >= 0  or JUseID %10=-5) " & _
                                    "                                     UNION ALL " & _
                                    "                                     SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt = 0, JInputrID, " & _
                                    "                                            JChkrID ,JUseID" & _
                                    "                                     FROM TShiftClrBill" & _
                                    "                                      WHERE (JUseID >= 0  or JUseID %10=-5)" & _
                                    "                                   UNION ALL " & _
                                    "                                     SELECT JID, JBillType, JBillDate,  			 JBillCode=case when  len(rtrim(ltrim(isnull(JCustomBillCode,''))))>0 then JBillCode+'/'+JCustomBillCode else  JBillCode end,  			 JDeptID, JBillAmt, JInputrID,  " & _
                                    "                                           JChkrID,JUseID" & _
                                    "                                      FROM TInvoiceBill" & _
                                    "                                      WHERE (JUseID >= 0  or JUseID %10=-5)" & _
                                    "                                   UNION ALL " & _
                                    "                                     SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt=JTotalSettleAmt-JTotalSubAmt, JInputrID, " & _
                                    "                                            JChkrID ,JUseID" & _
                                    "                                     FROM TSettleBill" & _
                                    "                                      WHERE (JUseID >= 0  or JUseID %10=-5)" & _
                                    "                                UNION ALL " & _
                                    "                                     SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt=0.0, JInputrID, " & _
                                    "                                            JChkrID,JUseID" & _
                                    "                                 FROM TMemberCardIssueBill" & _
                                    "                                 WHERE (JUseID >= 0  or JUseID %10=-5)" & _
                                    "                               UNION ALL " & _
                                    "                             SELECT JID, JBillType, JBillDate, JBillCode, JDeptID, JBillAmt=0.0, JInputrID, " & _
                                    "                                           JChkrID ,JUseID" & _
                                    "                                       FROM  TProductCodeReplaceBill" & _
                                    "                                   WHERE (JUseID >= 0  or JUseID %10=-5)" & _
                                    "                 UNION ALL" & _
                                    "            SELECT JID, " & _
                                    "                  JBillType, " & _
                                    "                  JBillDate, " & _
                                    "                  JBillCode, " & _
                                    "                  JDeptID, " & _
                                    "                  JBillAmt = 0.0, " & _
                                    "                  JInputrID, " & _
                                    "                  JChkrID, " & _
                                    "                  JUseID " & _
                                    "           FROM   TSecondPromoleBill " & _
                                    "           WHERE  (JUseID >= 0 " & _
                                    "OR JUseID % 10 = -5) " & _
                                    "           UNION ALL " & _
                                    "           SELECT JID, " & _
                                    "                  JBillType, " & _
                                    "                  JBillDate, " & _
                                    "                  JBillCode, " & _
                                    "                  JDeptID, " & _
                                    "                  JBillAmt = JBuyAmt, " & _
                                    "                  JInputrID, " & _
                                    "                  JChkrID, " & _
                                    "                  JUseID " & _
                                    "           FROM   T100Add1Bill " & _
                                    "           WHERE  (JUseID >= 0 " & _
                                    "OR JUseID % 10 = -5) " & _
                                    "                       ) AS TChkBillBrow LEFT OUTER JOIN " & _
                                    "                                   TDepartment ON TChkBillBrow.JDeptID = TDepartment.JID LEFT OUTER JOIN " & _
                                    "                                   TBillInfo ON TChkBillBrow.JBillType = TBillInfo.JID LEFT OUTER JOIN " & _
                                    "                                   TUser ON TChkBillBrow.JInputrID = TUser.JID LEFT OUTER JOIN " & _
                                    "                                   TUser AS TUserChkrID ON TChkBillBrow.JChkrID = TUserChkrID.JID     "
        ' Most branches keep rows with JUseID >= 0 or JUseID % 10 = -5. In T-SQL the remainder
        ' takes the dividend's sign, so -5, -15 and -25 pass, while -1 and -2 are excluded.
        ' TOrderBill instead keeps everything except -1, so its -2 rows appear here. Outside the
        ' union, JBillName is '' for type 0, and the outer JUseID turns NULL into 0.
        Call PRunTransCmd(mStr)

        ' Redefines the order browse view. JSupClientName shows the second department's name for
        ' type 1303, or for type 1301 with JSupplyType 1, and shows the supplier name otherwise.
        ' JGridQty uses ISNULL, so an order with no lines shows 0. JIsUsed is 1 when any
        ' TStockIOBill has this order's id and bill type as its JUseID and JUseBillType.
        ' JFillInText and the two goods-confirm columns are filled only for type 1303 and are ''
        ' for every other type.
        mStr = "alter View VOrderBillBrow  " & _
            "                   as select    " & _
            "                 TOrderBill.JID,TOrderBill.JBillDate,     JBillCode=case when  len(rtrim(ltrim(isnull(TOrderBill.JCustomBillCode,''))))>0 then TOrderBill.JBillCode+'/'+TOrderBill.JCustomBillCode else  TOrderBill.JBillCode end," & _
            "     TOrderBill.JSupClientID,                     JSupClientName =case when TOrderBill.JBillType =1303 or (TOrderBill.JBillType=1301 and TOrderBill.JSupplyType=1)   " & _
            "                  then isnull(TDepartment1.JClassName,'') else isnull(TSupClient.JSupClientName,'') end,   " & _
            "                  JGridQty=(select isnull(sum(JGridQty),0) from TOrderGrid where JBillID = TOrderBill.JID)," & _
            "              " & _
            "TOrderBill.JBillAmt,TOrderBill.JHandleID,    " & _
            "                 JEmpName =case TOrderBill.JHandleID when 0 then '' else TEmployee.JEmpName end,  " & _
            "                   TOrderBill.JDeptID,  " & _
            "                   JDeptName =case TOrderBill.JDeptID when 0 then '' else TDepartment.JClassName end,  " & _
            "                   " & _
            "TOrderBill.JBillType, TOrderBill.JAskType, TOrderBill.JStockID,    " & _
            "                 JStockName=case TOrderBill.JStockID when 0 then '' else TStock.JClassName end, " & _
            "                    TOrderBill.JDeliveryDaten, TOrderBill.JUseID, TOrderBill.JClientDisc,   " & _
            "                 JUseState=case TOrderBill.JUseID when -2 then '完成' " & _
            "                                            when -1 then '中止' " & _
            "                  	   else  " & _
            "                  	       case  when TOrderBill.JChkrID = 0 then '待审' " & _
            "                  	             when TOrderBill.JChkrID > 0 then  " & _
            "                  	             case when TOrderBill.JBilltype =1301 then  " & _
            "                  	                  case isnull((Select top 1 JID from TStockIOBill where JUseID =TOrderBill.JID and JUseBillType=1301),0)                 " & _
            " 	                       when 0 then '已审'               " & _
            "  	                         else case isnull((Select top 1 JID from VPurchOrderCarryOutStatus where JID =TOrderBill.JID and JCarryoutStatus=0),0)                  " & _
            " 	                     	    when 0 then '完成' else '未完成'                " & _
            "  	                             end                 " & _
            "  	                  end                 " & _
            " 	              when TOrderBill.JBilltype =1302 then  " & _
            "                  	                  case isnull((Select top 1 JID from TStockIOBill where JUseID =TOrderBill.JID and JUseBillType=1302),0)                 " & _
            " 	                       when 0 then '已审'               " & _
            "  	                         else case isnull((Select top 1 JID from VSaleOrderCarryOutStatus where JID =TOrderBill.JID and JCarryoutStatus=0),0)                  " & _
            " 	                     	    when 0 then '完成' else '未完成'                " & _
            "  	                             end                 " & _
            "  	                  end           " & _
            " 	              when TOrderBill.JBilltype =1313 then         " & _
            " 	                  case when TOrderBill.JChkrID>0 then '已审' else '' end        " & _
            " 	              else '已审'                  " & _
            " 	             end                  " & _
            " 	       end                    " & _
            " 	  end,      " & _
            "                 TOrderBill.JInputrID,JInputrName=TUser.JUserName,TOrderBill.JChkrID,   " & _
            "                  TOrderBill.JChkrID2,TOrderBill.JSupplyType,TOrderBill.JSecondDeptID,                     " & _
            "JSecondDeptName= case TOrderBill.JSecondDeptID when 0 then '' else TDepartment1.JClassName end,                     " & _
            "JChkrName =case TOrderBill.JChkrID when 0 then '' else TUserChkrID.JUserName end,                     " & _
            "JIsUsed=case when (select count(*) from TStockIOBill where JUseID=TOrderBill.JID                     " & _
            "and JUseBillType=TOrderBill.JBillType) >0 then 1 else 0 end,                     " & _
            "JRelationFrom =isnull(case when TOrderBill.JBillType in (1301,1302) then TContractBill.JBillCode end,''),                     " & _
            "TOrderBill.JMaster,       " & _
            "TOrderBill.JMemo,             " & _
            "TOrderBill.JProductDaten,TOrderBill.JCompleteDaten,              " & _
            "JFeedBack =case when TOrderBill.JBilltype=1301 and TOrderBill.JSupplyType>0 then                       " & _
            "case when JChkrID2 >0 then '已反馈' else '未反馈' end                  " & _
            "else '' end,   " & _
            "TOrderBill.JReply,   " & _
            "JReplyText=case TOrderBill.JReply when 0 then '未回复' when 1 then '已回复' else '' end, " & _
            "JFillInID, JFillInText = " & _
            "case TOrderBill.JBillType                " & _
            "when 1303               " & _
            "then case TOrderBill.JFillInID when 0 then '手工填制' " & _
            "when 1 then '汇总下属机构生成' " & _
            "when 2 then '合并本机构生成' " & _
            "else '' end                " & _
            "else ''               " & _
            "end, " & _
            "JGoodsConfirmID,                 " & _
            "JGoodsConfirmText =case TOrderBill.JBillType " & _
            "when 1303 " & _
            "then case when JGoodsConfirmID >0 then '已确认发货' else '未确认发货' end " & _
            "else '' end, " & _
            "JGoodsConfirmOperName =case TOrderBill.JBillType " & _
            "when 1303 " & _
            "then case when JGoodsConfirmID >0 then TGoodsConfirmID.JUserName else '' end " & _
            "else '' end " & _
            "From TOrderBill " & _
            "LEFT OUTER JOIN TEmployee on TOrderBill.JHandleID = TEmployee.JID                     " & _
            "LEFT OUTER JOIN TDepartment on TOrderBill.JDeptID = TDepartment.JID                     " & _
            "LEFT OUTER JOIN TDepartment as TDepartment1 on TOrderBill.JSecondDeptID = TDepartment1.JID                     " & _
            "LEFT OUTER JOIN TStock on TOrderBill.JStockID = TStock.JID                     " & _
            "LEFT OUTER JOIN TUser on TOrderBill.JInputrID = TUser.JID                     " & _
            "LEFT OUTER JOIN TUser as TUserChkrID on TOrderBill.JChkrID = TUserChkrID.JID                     " & _
            "LEFT OUTER JOIN TUser as TGoodsConfirmID on TOrderBill.JGoodsConfirmID = TGoodsConfirmID.JID  " & _
            "LEFT OUTER JOIN TSupClient on TOrderBill.JSupClientID = TSupClient.JID                     " & _
            "LEFT OUTER JOIN TContractBill on TOrderBill.JUseID = TContractBill.JID and TOrderBill.JUseBillType = TContractBill.JBillType      " & _
            "  "
        ' In the view just run, JUseState is '完成' for -2 and '中止' for -1, and unchecked orders
        ' show '待审'. For checked type 1301, it shows '已审' if no stock bill references the order.
        ' Otherwise it shows '未完成' if VPurchOrderCarryOutStatus has a row with JCarryoutStatus 0,
        ' and '完成' if not. Type 1302 follows the same steps with VSaleOrderCarryOutStatus, and all
        ' other checked types show '已审'. A negative JChkrID gives NULL.
        Call PRunTransCmd(mStr)


    End Sub

End Class
