' Applies a fixed sequence of schema and data changes to a SQL Server database. It adds price
' columns to TPosAdjGrid and caption rows to tbodycol, rebuilds several stock, order and client
' views, recreates TAccountClass and refills TPreSetAccount, adds discount columns that it fills
' with 1.00, grants function rights, and recreates the CPosPriceAdjust procedure. Each statement
' is built in strSql and sent through PRunTransCmd. Each client-side existence test is a
' PSelectDSWithTrans call, and the row count of its first result table decides whether a drop or
' insert runs. Steps that create views or the procedure come after the columns they name have been
' added.
Partial Public Class AccountSet
    ''' <summary>
    ''' Takes no input and returns nothing. The order of steps matters because SQL Server checks the
    ''' column names of an existing table when a view or procedure is created. The TPosAdjGrid
    ''' columns must exist before CPosPriceAdjust is created. JDefaultDisc must exist before
    ''' VSupClient is created. TAccountClass must be rebuilt before the TPreSetAccount rows that use
    ''' its numbering are inserted. Moving any of these steps earlier would make the later create or
    ''' insert statement fail or point at the wrong data.
    ''' </summary>
    Private Sub PAfterCreate2009_7_20090714()
        ' Reused for every statement. Each assignment replaces the previous text, so only the
        ' string built just before a PRunTransCmd call is sent.
        Dim strSql As String = ""

        ' PSelectDSWithTrans gets a table name and a where clause that starts with a space, and
        ' the first table of the returned DataSet is counted. Zero rows means no tbodycol entry
        ' pairs function 61811 with JBarCode yet, so a rerun of this method does not add that pair
        ' twice.
        If PSelectDSWithTrans("tbodycol", " where JFunctionID=61811 and JFieldName='JBarCode' ").Tables(0).Rows.Count = 0 Then
            ' The insert names no columns, so its nine values must match the count and order of
            ' tbodycol's columns. Every tbodycol insert in this method is built the same way.
            strSql = "insert into tbodycol values(61811,14,'JBarCode','条形码','',20,0,0,0)"
            PRunTransCmd(strSql)
        End If

        ' Twelve ALTER TABLE statements are joined with trailing spaces into one batch. None of
        ' them is guarded, so the batch assumes none of these columns exists yet; SQL Server
        ' rejects adding a column that is already there. The columns are nullable and the DEFAULT
        ' is not declared WITH VALUES. Rows already in TPosAdjGrid therefore get NULL in them, and
        ' only rows inserted later without a value get 0.
        strSql = "alter table  TPosAdjGrid add JSale4Price decimal(18,6) default 0 " + _
                 "alter table TPosAdjGrid add JNewSale4Price decimal(18,6) default 0 " + _
                 "alter table TPosAdjGrid add JSale5Price decimal(18,6) default 0 " + _
                 "alter table TPosAdjGrid add JNewSale5Price decimal(18,6) default 0 " + _
                 "alter table TPosAdjGrid add JSale6Price decimal(18,6) default 0 " + _
                 "alter table TPosAdjGrid add JNewSale6Price decimal(18,6) default 0 " + _
                 "alter table TPosAdjGrid add JSale7Price decimal(18,6) default 0 " + _
                 "alter table TPosAdjGrid add JNewSale7Price decimal(18,6) default 0 " + _
                 "alter table TPosAdjGrid add JRefCostPrice decimal(18,6) default 0 " + _
                 "alter table TPosAdjGrid add JNewRefCostPrice decimal(18,6) default 0 " + _
                 "alter table TPosAdjGrid add JWholesalePrice decimal(18,6) default 0 " + _
                 "alter table TPosAdjGrid add JNewWholesalePrice decimal(18,6) default 0 "
        ' Must run before CPosPriceAdjust is created, because that procedure's cursors select the
        ' JNew columns added here.
        PRunTransCmd(strSql)
        ' Registers the twelve new TPosAdjGrid columns under function 1409, one row each, in
        ' old/new pairs. The second values run from 105 to 160 in steps of 5 in the order the rows
        ' are listed. The sixth value is 25 for the price 4 pair and 20 for every other row.
        ' Unlike the barcode insert above, nothing checks for existing rows first.
        strSql = "insert into tbodycol values(1409,105,'JSale4Price','旧价格4','旧价格4',25,0,0,0) " + _
                "insert into tbodycol values(1409,110,'JNewSale4Price','价格4','价格4',25,0,0,0) " + _
                "insert into tbodycol values(1409,115,'JSale5Price','旧价格5','旧价格5',20,0,0,0) " + _
                "insert into tbodycol values(1409,120,'JNewSale5Price','价格5','价格5',20,0,0,0) " + _
                "insert into tbodycol values(1409,125,'JSale6Price','旧价格6','旧价格6',20,0,0,0) " + _
                "insert into tbodycol values(1409,130,'JNewSale6Price','价格6','价格6',20,0,0,0) " + _
                "insert into tbodycol values(1409,135,'JSale7Price','旧价格7','旧价格7',20,0,0,0) " + _
                "insert into tbodycol values(1409,140,'JNewSale7Price','价格7','价格7',20,0,0,0) " + _
                "insert into tbodycol values(1409,145,'JWholesalePrice','旧批发价','旧批发价',20,0,0,0) " + _
                "insert into tbodycol values(1409,150,'JNewWholesalePrice','批发价','批发价',20,0,0,0) " + _
                "insert into tbodycol values(1409,155,'JRefCostPrice','旧参考成本价','旧参考成本价',20,0,0,0) " + _
                "insert into tbodycol values(1409,160,'JNewRefCostPrice','参考成本价','参考成本价',20,0,0,0) "
        PRunTransCmd(strSql)

        ' Any object in sysobjects named VMoveInOutList counts, whatever its type. CREATE VIEW
        ' fails when the name is taken and must be the first statement of its batch. For that
        ' reason the drop is sent as its own command and the create follows in a separate one. The
        ' same drop-then-create pattern is used for every view below.
        If PSelectDSWithTrans("sysobjects", " where name = 'VMoveInOutList'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VMoveInOutList"
            PRunTransCmd(strSql)
        End If

        ' Lists each TStockIOGrid line of bills of type 1103 or 1203 whose JUseID is at least 0.
        ' Department, second department and handler codes and names come back as '' when the ID is
        ' 0, without relying on the join. JMoveInStockID links the two bill types. A 1103 bill
        ' takes the stock of the 1203 bill whose JID equals its own JUseID. A 1203 bill takes the
        ' stock of the 1103 bill whose JUseID equals its own JID. If no partner bill exists, the
        ' value is 0 and the stock code and name are ''.
        strSql = "create VIEW VMoveInOutList" + _
           "           as select VStockIOBill.JID,VStockIOBill.JBillDate,VStockIOBill.JBillCode,VStockIOBill.JBillType, " + _
           "            VStockIOBill.JDeptID,JDeptCode=case VStockIOBill.JDeptID when 0 then '' else TDepartment.JClassCode end, " + _
           "            JDeptName=case VStockIOBill.JDeptID when 0 then '' else TDepartment.JClassName end, " + _
           "            VStockIOBill.JStockID,JStockCode=isnull(TStock.JClassCode,''), " + _
           "           JStockName=isnull(TStock.JClassName,''), " + _
           "           VStockIOBill.JSecondDeptID, " + _
           "            JSecondDeptCode=case VStockIOBill.JSecondDeptID when 0 then '' else TSecondDept.JClassCode end, " + _
           "            JSecondDeptName=case VStockIOBill.JSecondDeptID when 0 then '' else TSecondDept.JClassName end, " + _
           "           JMoveInStockID,JMoveInStockCode=isnull(TMoveInStock.JClassCode ,''), " + _
           "           JMoveInStockName=isnull(TMoveInStock.JClassName ,''), " + _
           "           TGoods.JClassID,TStockIOGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JBarCode, " + _
           "            TGoods.JModel,TGoods.JUnit,TStockIOGrid.JGridQty,isnull(TGoodsPrice.JPointSalePrice ,0) as JDeptPrice , " + _
           "         TStockIOGrid.JPointSalePrice,JGridAmt=case when year(VStockIOBill.JBillDate)*100+month(VStockIOBill.JBillDate) " + _
           "             <(select JPara from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007) " + _
           "             then TStockIOGrid.JGridAmt else round(TStockIOGrid.JGridQty*isnull(VCurCostPrice.JCostPrice,0),2) end, " + _
           "            VStockIOBill.JHandleID, " + _
           "            JHandleCode=case VStockIOBill.JHandleID when 0 then '' else TEmployee.JEmpCode end, " + _
           "            JHandleName=case VStockIOBill.JHandleID when 0 then '' else TEmployee.JEmpName end, " + _
           "           VStockIOBill.JUseID " + _
           "            from " + _
           "            (select JID, JInputrID, JChkrID, JBillType, JDeptID, JStockID, JSupClientID, JHandleID, " + _
           "            JBillDate, JBillCode, JBillAmt, JGridType, JPurchSaleMethod, JOperType, JMoveType,JSecondDeptID, " + _
           "            JMoveInStockID=case TStockIOBill.JBillType when 1103 then " + _
           "             isnull((select top 1 JStockID from TStockIOBill as TMoveOutBill  where TMoveOutBill.JBillType=1203 " + _
           "            and TMoveOutBill.JUseID>=0 and TMoveOutBill.JID=TStockIOBill.JUseID),0) " + _
           "              when 1203 then " + _
           "             isnull((select top 1 JStockID from TStockIOBill as TMoveInBill where TMoveInBill.JBillType=1103 " + _
           "            and TMoveInBill.JUseID>=0  and TMoveInBill.JUseID=TStockIOBill.JID),0) else 0 end , " + _
           "             JMInStockOrSupClient, JInventType, JReceiveDaten, JUseID, " + _
           "            JUseBillType, JRelationID, JRedkey, JMemo, JExpensesAmt, JTransportID, JEscrowAmt, " + _
           "            JEscrowReceiveDaten, JAccBillID from " + _
           "            TStockIOBill where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1103,1203)) " + _
           "            as VStockIOBill " + _
           "               left outer join TStockIOGrid on TStockIOGrid.JBillID=VStockIOBill.JID " + _
           "            left outer join VCurCostPrice on VCurCostPrice.JYear=year(VStockIOBill.JBillDate) " + _
           "                and VCurCostPrice.JMonth=month(VStockIOBill.JBillDate) and VCurCostPrice.JDeptID=case VStockIOBill.JBillType " + _
           "               when 1103 then VStockIOBill.JSecondDeptID when 1203 then VStockIOBill.JDeptID end " + _
           "              and VCurCostPrice.JGoodsID=TStockIOGrid.JGoodsID " + _
           "            left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID " + _
           "            left outer join TEmployee on TEmployee.JID=VStockIOBill.JHandleID " + _
           "            left outer join TDepartment on TDepartment.JID=VStockIOBill.JDeptID " + _
           "            left outer join TDepartment as TSecondDept on TSecondDept.JID=VStockIOBill.JSecondDeptID " + _
           "            left outer join TStock on TStock.JID=VStockIOBill.JStockID " + _
           "            left outer join TStock as TMoveInStock on TMoveInStock.JID=VStockIOBill.JMoveInStockID " + _
           "           left outer join TGoodsPrice on (VStockIOBill.JDeptID = TGoodsPrice.JDeptID " + _
           "         and TStockIOGrid.JGoodsID = TGoodsPrice.JGoodsID  ) "
        ' JGridAmt compares year*100+month of the bill date with the TSystemPara values
        ' 41006*100+41007. Take a bill in month 3 of year Y, with parameters Y and 5. Y*100+3 is
        ' below Y*100+5, so the stored grid amount is used. From month 5 on, the amount is
        ' recomputed as quantity times VCurCostPrice, rounded to 2 places: 3 × 12.345 = 37.035
        ' becomes 37.04. It is 0 when no cost row matches. The cost department is JSecondDeptID
        ' for type 1103 and JDeptID for type 1203. JDeptPrice is 0 when TGoodsPrice has no row for
        ' the bill department and goods.
        PRunTransCmd(strSql)

        ' The existence test and the insert run together on the server in one batch. This does the
        ' same work as the client-side check for 61811 with a single round trip. Function 61206
        ' gets a JBillDate row only if it has none.
        strSql = " if not exists(select * from tbodycol  where jfunctionid=61206 and jfieldname='JBillDate') " + _
                 " insert tbodycol values(61206,90,'JBillDate','开单日期','',25,1,1,0) "
        PRunTransCmd(strSql)

        ' Same guarded insert for function 61212, with the same values as for 61206.
        strSql = " if not exists(select * from tbodycol  where jfunctionid=61212 and jfieldname='JBillDate') " + _
                 " insert tbodycol values(61212,90,'JBillDate','开单日期','',25,1,1,0) "
        PRunTransCmd(strSql)

        ' Drops TAccountClass with all its rows whenever the name exists. Any class added or
        ' changed in an existing database is lost, and the table is rebuilt from the six rows
        ' below.
        If PSelectDSWithTrans("sysobjects", " where name = 'TAccountClass'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop table TAccountClass"
            PRunTransCmd(strSql)
        End If

        ' JID is an identity with the default seed and step of 1, and the table is new. The six
        ' inserts below therefore get JID 1 to 6 in the order written: '001' gets 1 and '006' gets
        ' 6. The unique constraint on JClassCode rejects a second row with the same code.
        strSql = "Create table TAccountClass (" + _
                 " JID int identity , " + _
                 " JClassCode varchar(30) default '' unique, " + _
                 " JClassName varchar(60) default '', " + _
                 ") "
        PRunTransCmd(strSql)

        ' These inserts name no columns. Because the identity JID is skipped, the two values fill
        ' JClassCode and JClassName. The same batch grants function 30222 with operation 35010 to
        ' user 1 and to user group 1. Unlike the grants for 30601 further down, these are not
        ' guarded by an existence check.
        strSql = "insert into TAccountClass values('001','资产类') " + _
                 "insert into TAccountClass values('002','负债类') " + _
                 "insert into TAccountClass values('003','所有者权益类') " + _
                 "insert into TAccountClass values('004','成本类') " + _
                 "insert into TAccountClass values('005','损益类') " + _
                 "insert into TAccountClass values('006','共同类') " + _
                 "insert tuserfunc values(1,30222,35010) " + _
                 "insert tusergroupfunc values(1,30222,35010) "
        PRunTransCmd(strSql)

        ' Empties TPreSetAccount before the full set is inserted. After the next batch, the table
        ' holds exactly the rows listed there, and rows it held before this step are gone.
        strSql = "delete from TPreSetAccount "
        PRunTransCmd(strSql)
        ' Rows are inserted by position, so the value order must follow TPreSetAccount's column
        ' order. The fifth value is -1 for all 2xxx and 4xxx codes, for 6001 to 6301, and for
        ' 1231, 1471, 1502, 1512, 1602, 1603, 1702 and 1703; every other row has 1. The sixth value
        ' follows the TAccountClass numbering set up above.
        strSql = "insert TPreSetAccount values('1001','库存现金',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1002','银行存款',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1012','其他货币资金',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1121','应收票据',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1122','应收账款',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1123','预付账款',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1131','应收股利',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1132','应收利息',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1221','其他应收款',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1231','坏账准备',0,0,-1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1321','代理业务资产',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1401','材料采购',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1402','在途物资',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1403','原材料',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1404','材料成本差异',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1405','库存商品',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1406','发出商品',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1407','商品进销差价',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1408','委托加工物资',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1411','包装物及低值易耗品',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1471','存货跌价准备',0,0,-1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1501','持有至到期投资',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1502','持有至到期投资减值准备',0,0,-1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1503','可供出售金融资产',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1511','长期股权投资',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1512','长期股权投资减值准备',0,0,-1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1521','投资性房地产',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1531','长期应收款',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1532','未实现融资收益',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1601','固定资产',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1602','累计折旧',0,0,-1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1603','固定资产减值准备',0,0,-1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1604','在建工程',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1605','工程物资',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1606','固定资产清理',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1701','无形资产',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1702','累计摊销',0,0,-1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1703','无形资产减值准备',0,0,-1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1711','商誉',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1801','长期待摊费用',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1811','递延所得税资产',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('1901','待处理财产损溢',0,0,1,1,0,'',0,0)   " + _
                "insert TPreSetAccount values('2001','短期借款',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2101','交易性金融负债',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2201','应付票据',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2202','应付账款',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2203','预收账款',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2211','应付职工薪酬',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2221','应交税费',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2231','应付利息',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2232','应付股利',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2241','其他应付款',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2314','代理业务负债',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2401','预提费用',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2411','预计负债',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2501','长期借款',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2502','应付债券',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2701','长期应付款',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2702','未确认融资费用',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2711','专项应付款',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2801','预计负债',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('2901','递延所得税负债',0,0,-1,2,0,'',0,0)   " + _
                "insert TPreSetAccount values('3101','衍生工具',0,0,1,6,0,'',0,0)   " + _
                "insert TPreSetAccount values('3201','套期工具',0,0,1,6,0,'',0,0)   " + _
                "insert TPreSetAccount values('3202','被套期项目',0,0,1,6,0,'',0,0)   " + _
                "insert TPreSetAccount values('4001','实收资本',0,0,-1,3,0,'',0,0)   " + _
                "insert TPreSetAccount values('4002','资本公积',0,0,-1,3,0,'',0,0)   " + _
                "insert TPreSetAccount values('4101','盈余公积',0,0,-1,3,0,'',0,0)   " + _
                "insert TPreSetAccount values('4103','本年利润',0,0,-1,3,0,'',0,0)   " + _
                "insert TPreSetAccount values('4104','利润分配',0,0,-1,3,0,'',0,0)   " + _
                "insert TPreSetAccount values('4201','库存股',0,0,-1,3,0,'',0,0)   " + _
                "insert TPreSetAccount values('5001','生产成本',0,0,1,4,0,'',0,0)   " + _
                "insert TPreSetAccount values('5101','制造费用',0,0,1,4,0,'',0,0)   " + _
                "insert TPreSetAccount values('5201','劳务成本',0,0,1,4,0,'',0,0)   " + _
                "insert TPreSetAccount values('5301','研发支出',0,0,1,4,0,'',0,0)   " + _
                "insert TPreSetAccount values('6001','主营业务收入',0,0,-1,5,0,'',0,0)   " + _
                "insert TPreSetAccount values('6051','其他业务收入',0,0,-1,5,0,'',0,0)   " + _
                "insert TPreSetAccount values('6061','汇兑损益',0,0,-1,5,0,'',0,0)   " + _
                "insert TPreSetAccount values('6101','公允价值变动损益',0,0,-1,5,0,'',0,0)   " + _
                "insert TPreSetAccount values('6111','投资收益',0,0,-1,5,0,'',0,0)   " + _
                "insert TPreSetAccount values('6301','营业外收入',0,0,-1,5,0,'',0,0)   " + _
                "insert TPreSetAccount values('6401','主营业务成本',0,0,1,5,0,'',0,0)   " + _
                "insert TPreSetAccount values('6402','其他业务成本',0,0,1,5,0,'',0,0)   " + _
                "insert TPreSetAccount values('6403','营业税金及附加',0,0,1,5,0,'',0,0)   " + _
                "insert TPreSetAccount values('6601','销售费用',0,0,1,5,0,'',0,0)   " + _
                "insert TPreSetAccount values('6602','管理费用',0,0,1,5,0,'',0,0)   " + _
                "insert TPreSetAccount values('6603','财务费用',0,0,1,5,0,'',0,0)   " + _
                "insert TPreSetAccount values('6701','资产减值损失',0,0,1,5,0,'',0,0)   " + _
                "insert TPreSetAccount values('6711','营业外支出',0,0,1,5,0,'',0,0)   " + _
                "insert TPreSetAccount values('6801','所得税',0,0,1,5,0,'',0,0)   " + _
                "insert TPreSetAccount values('6901','以前年度损益调整',0,0,1,5,0,'',0,0)   "
        ' All the TPreSetAccount inserts go to the server as one batch. The third and fourth
        ' values are 0 on every row, and the last four are 0, '', 0 and 0 on every row.
        PRunTransCmd(strSql)
        ' Looks in syscolumns for a JDefaultDisc column whose id is that of the object named
        ' tsupclient. The column is added only when it is missing, so this step can run again
        ' without error. The column has no default, so rows inserted later without a value hold
        ' NULL.
        strSql = "if not exists(select id from syscolumns where name = 'JDefaultDisc' and id = (select id from sysobjects where name = 'tsupclient')) " + _
                 " alter table tsupclient add JDefaultDisc decimal(18,6)  "
        PRunTransCmd(strSql)

        ' Must be sent as its own batch. SQL Server compiles a whole batch before running it, and
        ' an UPDATE that names JDefaultDisc in the same batch as the ALTER that adds it would fail
        ' to compile. With no where clause, each run sets every client's discount to 1.00 and
        ' overwrites any value stored earlier.
        strSql = "update tsupclient set  JDefaultDisc=1.00 "
        PRunTransCmd(strSql)

        ' Same guarded column add, here for JClientDisc on tstockiobill.
        strSql = "if not exists(select id from syscolumns where name = 'JClientDisc' and id = (select id from sysobjects where name = 'tstockiobill')) " + _
                 " alter table tstockiobill add JClientDisc decimal(18,6)  "
        PRunTransCmd(strSql)

        ' A separate batch for the same compile reason. It resets JClientDisc to 1.00 on every
        ' stock bill each time the method runs.
        strSql = "update tstockiobill set  JClientDisc=1.00 "
        PRunTransCmd(strSql)

        ' Same guarded add of JClientDisc, on TOrderBill.
        strSql = "if not exists(select id from syscolumns where name = 'JClientDisc' and id = (select id from sysobjects where name = 'TOrderBill')) " + _
                 " alter table TOrderBill add JClientDisc decimal(18,6)  "
        PRunTransCmd(strSql)

        ' Resets JClientDisc to 1.00 on every order bill, in its own batch after the ALTER.
        strSql = "update TOrderBill set  JClientDisc=1.00 "
        PRunTransCmd(strSql)

        ' Runs only after JDefaultDisc has been added above, because the recreated view selects
        ' TSupClient.JDefaultDisc.
        If PSelectDSWithTrans("sysobjects", " where name = 'VSupClient'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VSupClient"
            PRunTransCmd(strSql)
        End If

        ' TSupplyDept is narrowed to the rows whose JID is the smallest for their JSupplyID. If
        ' JID is unique, a client linked to several departments gives one view row. A client with
        ' no link has a NULL JSupplyID, which matches no WHEN branch, so JDeptName falls to
        ' TDepartment.JClassName, which is NULL too. JClassName is '' when JClassID is 0.
        strSql = "create View VSupClient  " + _
                    " as select      " + _
                    " TSupClient.JID,    " + _
                    " TSupClient.JSupClientCode,  " + _
                    " TSupClient.JSupClientName,  " + _
                    " TSupClient.JPYCode,      " + _
                    " TSupClient.JTele,      " + _
                    " TSupClient.JAddress,    " + _
                    " TSupClient.JClassID,      " + _
                    " JClassName=case TSupClient.JClassID when 0 then '' else TBasicsort.JClassName end,  " + _
                    " TSupClient.JDeptID,      " + _
                    " JDeptName=case TSupplyDept.JSupplyID when 0 then '' else TDepartment.JClassName end,  " + _
                    " TSupClient.JFunctionID,      " + _
                    " TSupClient.JSimpName,TSupClient.JArtPerson,TSupClient.JPostCode,TSupClient.JContact,TSupClient.JFax, " + _
                    "  TSupClient.JEmail,TSupClient.JWebSite,TSupClient.JStartDaten,TSupClient.JBank,TSupClient.JTaxCode,  " + _
                    " TSupClient.JAreaID, TSupClient.JMemo, TSupClient.JBankAccount,     " + _
                    " TSupClient.JNoUse,TSupClient.JToAddress,TSupClient.JTranStation,     " + _
                    " TSupClient.JPropertiesID, TSupClient.JDefaultDisc, " + _
                    "   JPropertiesName=case TSupClient.JFunctionID when 30800 then '' else case TSupClient.JPropertiesID When 0 then '一般客户' else " + _
                    " '货运公司' end end, " + _
                    "   JUseState=case TSupClient.JNoUse When 0 then '' else '停用' end " + _
                    "     From TSupClient LEFT OUTER JOIN TBasicsort on TSupClient.JClassID = TBasicsort.JID " + _
                    "      LEFT OUTER JOIN (select * from TSupplyDept where jid in (select min(jid) as JID from TSupplyDept group by jsupplyid))  " + _
                    "       as TSupplyDept on TSupplyDept.JSupplyID = TSupClient.JID   " + _
                    " LEFT OUTER JOIN TDepartment on TSupplyDept.JDeptID = TDepartment.JID  "
        ' JPropertiesName is '' for function 30800. Otherwise it is one caption when JPropertiesID
        ' is 0 and another for any other value. JUseState is '' when JNoUse is 0 and a caption
        ' otherwise.
        PRunTransCmd(strSql)

        If PSelectDSWithTrans("sysobjects", " where name = 'VSaleOrderCarryOutStatus'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop VIEW VSaleOrderCarryOutStatus"
            PRunTransCmd(strSql)
        End If

        ' Order side: type 1302 order bills with JUseID at least 0, summed per bill, goods, unit
        ' fields and JDiscRate. JGridPrice is the summed amount over the summed quantity, to 6
        ' places. For example, amounts 30 and 20 over quantities 4 and 1 give 50/5 = 10; it is 0
        ' when the quantity sum is 0. Delivered side: type 1201 stock bills whose JUseBillType is
        ' 1302 and whose JUseID is above 0, summed per JUseID and goods. These are joined back on
        ' order JID and goods.
        strSql = "create VIEW VSaleOrderCarryOutStatus  " + _
                "  as select VSaleOrderBill.JID,VSaleOrderBill.JBillType,VSaleOrderBill.JBillDate,                  " + _
                "  VSaleOrderBill.JBillCode,VSaleOrderBill.JDeptID,JDeptName=isnull(TDepartment.JClassName,''),            " + _
                "  VSaleOrderBill.JStockID,JStockName=isnull(TStock.JClassName,''),VSaleOrderBill.JSupClientID,       " + _
                "  JSupClientName=isnull(TSupClient.JSupClientName,''),JUseBillType=isnull(VSaleBill.JBillType,0),  " + _
                "  VSaleOrderBill.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode,TGoods.JGoodsName,   " + _
                "  TGoods.JModel,JDiscRate,  JUnit=case VSaleOrderBill.JMultiUnitID when 0 then TGoods.JUnit else  TMultiUnit.JUnit  end, " + _
                " VSaleOrderBill.JMultiUnitID,VSaleOrderBill.JMultiUnitText,VSaleOrderBill.JTransRate, " + _
                " VSaleOrderBill.JGridQty,VSaleOrderBill.JGridPrice,JCarryOutQty=isnull(VSaleBill.JGridQty,0.0),  " + _
                "  JBalanceQty=case when VSaleOrderBill.JGridQty>isnull(VSaleBill.JGridQty,0.0)    " + _
                "  then VSaleOrderBill.JGridQty-isnull(VSaleBill.JGridQty,0.0) else 0 end,   " + _
                " JCarryOutStatus=case when VSaleOrderBill.JGridQty>isnull(VSaleBill.JGridQty,0) then 0 else 1 end,  " + _
                " VSaleOrderBill.JChkrID  " + _
                " from   " + _
                " (  	select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode,  " + _
                " 	TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JSupClientID,TOrderGrid.JGoodsID,  " + _
                " 	JGridQty=sum(TOrderGrid.JGridQty),  " + _
                " 	JGridPrice=case sum(TOrderGrid.JGridQty) when 0 then 0.0    " + _
                " 	else round(sum(TOrderGrid.JGridAmt)/sum(TOrderGrid.JGridQty),6) end,  " + _
                " TOrderGrid.JMultiUnitID,TOrderGrid.JMultiUnitText,TOrderGrid.JTransRate,JDiscRate, " + _
                " 	TOrderBill.JChkrID  " + _
                " 	from TOrderBill    " + _
                " 	left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID  " + _
                " 	where TOrderBill.JBillType=1302 and TOrderBill.JUseID>=0  " + _
                " 	group by TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode,  " + _
                " 	TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JSupClientID,TOrderGrid.JGoodsID,TOrderBill.JChkrID, " + _
                " TOrderGrid.JMultiUnitID,TOrderGrid.JMultiUnitText,TOrderGrid.JTransRate,JDiscRate " + _
                " )  " + _
                " as VSaleOrderBill  " + _
                " left outer join   " + _
                " (select TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID,  " + _
                "  JGridQty=sum(TStockIOGrid.JGridQty)  " + _
                "  from TStockIOBill    " + _
                "  left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " + _
                "  where TStockIOBill.JBillType = 1201 and TStockIOBill.JUseBillType=1302 and TStockIOBill.JUseID>0  " + _
                "  group by TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID)  " + _
                " as VSaleBill  " + _
                " on VSaleBill.JUseID=VSaleOrderBill.JID and VSaleBill.JUseBillType=VSaleOrderBill.JBillType   " + _
                " and VSaleBill.JGoodsID=VSaleOrderBill.JGoodsID    " + _
                " left outer join TDepartment on TDepartment.JID=VSaleOrderBill.JDeptID  " + _
                " left outer join TStock on TStock.JID=VSaleOrderBill.JStockID  " + _
                " left outer join TSupClient on TSupClient.JID=VSaleOrderBill.JSupClientID  " + _
                " left outer join TGoods on TGoods.JID=VSaleOrderBill.JGoodsID  " + _
                " LEFT outer join TMultiUnit on TMultiUnit.JID=VSaleOrderBill.JMultiUnitID "
        ' Take an order of 10 with 4 delivered: JBalanceQty is 6 and JCarryOutStatus is 0. With 12
        ' delivered, the balance stops at 0 and the status is 1. An order line with no delivery
        ' shows 0 carried out and JUseBillType 0. JUnit comes from TMultiUnit whenever
        ' JMultiUnitID is not 0.
        PRunTransCmd(strSql)

        If PSelectDSWithTrans("sysobjects", " where name = 'VPurchOrderCarryOutStatus'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop VIEW VPurchOrderCarryOutStatus"
            PRunTransCmd(strSql)
        End If

        ' Order side: type 1301 order bills with JUseID at least 0, summed per bill, goods,
        ' JTaxRate and JDiscRate. Which receipts count depends on parameter 7007 of the receiving
        ' bill's department in TDeptPara. Type 1101 counts only where that JPara is 0, type 1102
        ' only where it is 1, and type 1108 counts in any department. If a department has no 7007
        ' row, none of its 1101 or 1102 bills count.
        strSql = "create VIEW VPurchOrderCarryOutStatus  " + _
        "       as select VPurchOrderBill.JID,VPurchOrderBill.JBillType,VPurchOrderBill.JBillDate,  " + _
        "        VPurchOrderBill.JBillCode,VPurchOrderBill.JDeptID,JDeptName=isnull(TDepartment.JClassName,''), " + _
        "        VPurchOrderBill.JStockID,JStockName=isnull(TStock.JClassName,''),VPurchOrderBill.JSupClientID,  " + _
        "        JSupClientName=isnull(TSupClient.JSupClientName,''),JUseBillType=isnull(VPurchBill.JBillType,0),  " + _
        "        VPurchOrderBill.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode,TGoods.JGoodsName,  " + _
        "        TGoods.JModel,TGoods.JUnit,VPurchOrderBill.JGridQty,VPurchOrderBill.JGridPrice,VPurchOrderBill.JTaxRate,  " + _
        "        JCarryOutQty=isnull(VPurchBill.JGridQty,0.0), JDiscRate, " + _
        "       JBalanceQty=case when VPurchOrderBill.JGridQty>isnull(VPurchBill.JGridQty,0.0)  " + _
        "         then VPurchOrderBill.JGridQty-isnull(VPurchBill.JGridQty,0.0) else 0 end,  " + _
        "        JCarryOutStatus=case when VPurchOrderBill.JGridQty>isnull(VPurchBill.JGridQty,0) then 0 else 1 end,  " + _
        "        VPurchOrderBill.JChkrID  " + _
        "        from  " + _
        "         	(select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode,  " + _
        " 	 TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JSupClientID,TOrderGrid.JGoodsID, " + _
        " 	 JGridQty=sum(TOrderGrid.JGridQty), " + _
        "     JGridPrice=case sum(TOrderGrid.JGridQty) when 0 then 0.0   " + _
        " 	 else round(sum(TOrderGrid.JGridAmt)/sum(TOrderGrid.JGridQty),6) end,    " + _
        "   TOrderGrid.JTaxRate, JDiscRate, " + _
        " 	 TOrderBill.JChkrID   " + _
        " 	 from TOrderBill    " + _
        " 	 left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID  " + _
        " 	 where TOrderBill.JBillType=1301 and TOrderBill.JUseID>=0  " + _
        "    group by TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode,JDiscRate, " + _
        " 	 TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JSupClientID,TOrderGrid.JGoodsID,TOrderGrid.JTaxRate,TOrderBill.JChkrID) " + _
        " 	 as VPurchOrderBill  " + _
        " 	 left outer join   " + _
        " 	 (select TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID,  " + _
        " 	 JGridQty=sum(TStockIOGrid.JGridQty)  " + _
        " 	 from TStockIOBill   " + _
        " 	 left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " + _
        "     where ((TStockIOBill.JBillType = 1101 and JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0))  " + _
        "               or (TStockIOBill.JBillType = 1108) " + _
        "        or (TStockIOBill.JBillType = 1102 and JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1)))   " + _
        " 	 and TStockIOBill.JUseBillType=1301 and TStockIOBill.JUseID>0  " + _
        " 	 group by TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID)  " + _
        " 	 as VPurchBill  " + _
        " 	 on VPurchBill.JUseID=VPurchOrderBill.JID and VPurchBill.JUseBillType=VPurchOrderBill.JBillType   " + _
        " 	 and VPurchBill.JGoodsID=VPurchOrderBill.JGoodsID    " + _
        " 	 left outer join TDepartment on TDepartment.JID=VPurchOrderBill.JDeptID  " + _
        " 	 left outer join TStock on TStock.JID=VPurchOrderBill.JStockID  " + _
        " 	 left outer join TSupClient on TSupClient.JID=VPurchOrderBill.JSupClientID  " + _
        " 	 left outer join TGoods on TGoods.JID=VPurchOrderBill.JGoodsID    " + _
        ""
        ' Receipts are summed per bill type, JUseID and goods, and JUseBillType reports the
        ' receipt bill type, or 0 when nothing was received. Balance and status follow the sales
        ' order view: an order of 8 with 8 received gives balance 0 and status 1.
        PRunTransCmd(strSql)

        If PSelectDSWithTrans("sysobjects", " where name = 'VLFlowPurchStatus'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop VIEW VLFlowPurchStatus"
            PRunTransCmd(strSql)
        End If

        ' Source side: type 1102 bills with JUseID at least 0 in departments whose parameter 7007
        ' is 1. They are grouped per bill, goods, unit, tax and discount, with the filter placed
        ' in HAVING on grouped columns. Carried-out side: type 1101 and 1299 bills whose
        ' JUseBillType is 1102 and whose JUseID is above 0, summed per JUseID and goods.
        strSql = "create VIEW VLFlowPurchStatus   " + _
            "         as select VStockInBill.JID,VStockInBill.JBillType,VStockInBill.JRedKey,VStockInBill.JBillDate,  " + _
            "         VStockInBill.JBillCode,VStockInBill.JDeptID,JDeptName=TDepartment.JClassName,VStockInBill.JStockID,  " + _
            "         JStockName=TStock.JClassName,VStockInBill.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode,  " + _
            "         TGoods.JGoodsName,TGoods.JModel, " + _
            "       JUnit=case VStockInBill.JMultiUnitID when 0 then TGoods.JUnit else  TMultiUnit.JUnit  end, " + _
            "       VStockInBill.JMultiUnitID,VStockInBill.JMultiUnitText,VStockInBill.JTransRate,JDiscRate,   " + _
            "         VStockInBill.JGridQty,  " + _
            "         VStockInBill.JGridPrice,VStockInBill.JTaxRate,JCarryOutQty=isnull(VPurchBill.JGridQty,0),  " + _
            "         JBalanceQty=case VStockInBill.JRedKey when 0 then case when VStockInBill.JGridQty>isnull(VPurchBill.JGridQty,0)  " + _
            "          then VStockInBill.JGridQty-isnull(VPurchBill.JGridQty,0) else 0 end else  " + _
            "         case when VStockInBill.JGridQty<isnull(VPurchBill.JGridQty,0)  " + _
            "          then VStockInBill.JGridQty-isnull(VPurchBill.JGridQty,0) else 0 end end,  " + _
            "         JCarryOutStatus=case VStockInBill.JRedKey when 0 then  " + _
            "         case when VStockInBill.JGridQty>isnull(VPurchBill.JGridQty,0) then 0 else 1 end else   " + _
            "          case when VStockInBill.JGridQty<isnull(VPurchBill.JGridQty,0) then 0 else 1 end end  " + _
            "         from  " + _
            "         (  " + _
            "            select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JRedKey,TStockIOBill.JBillDate,  " + _
            "                      TStockIOBill.JBillCode,TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JUseID,  " + _
            "                      TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty),  " + _
            "                      TStockIOGrid.JMultiUnitID,TStockIOGrid.JMultiUnitText,TStockIOGrid.JTransRate,JDiscRate,  " + _
            "                   JGridPrice=case sum(TStockIOGrid.JGridQty) when 0 then 0  " + _
            "                       else round(sum(TStockIOGrid.JGridAmt)/sum(TStockIOGrid.JGridQty),6) end,TStockIOGrid.JTaxRate  " + _
            "                      from TStockIOBill  " + _
            "                      left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " + _
            "                      group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JRedKey,TStockIOBill.JBillDate,  " + _
            "                      TStockIOBill.JBillCode,TStockIOBill.JOperType,TStockIOBill.JDeptID,TStockIOBill.JStockID,  " + _
            "                      TStockIOBill.JUseID,TStockIOGrid.JGoodsID,TStockIOGrid.JTaxRate,JDiscRate, " + _
            "                     TStockIOGrid.JMultiUnitID,TStockIOGrid.JMultiUnitText,TStockIOGrid.JTransRate  " + _
            "                      having TStockIOBill.JBillType=1102 and TStockIOBill.JDeptID  " + _
            "                       in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) and TStockIOBill.JUseID>=0  " + _
            "        )  " + _
            "          as VStockInBill  " + _
            "          left outer join   " + _
            "               (select TStockIOBill.JUseID,TStockIOGrid.JGoodsID,  " + _
            "              JGridQty=sum(TStockIOGrid.JGridQty)  " + _
            "              from TStockIOBill   " + _
            "              left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " + _
            "              where TStockIOBill.JBillType in (1101,1299) and TStockIOBill.JUseBillType=1102 and TStockIOBill.JUseID>0  " + _
            "              group by TStockIOBill.JUseID,TStockIOGrid.JGoodsID)  " + _
            "              as VPurchBill on VPurchBill.JUseID=VStockInBill.JID and VPurchBill.JGoodsID=VStockInBill.JGoodsID  " + _
            "          left outer join TStock on TStock.JID=VStockInBill.JStockID  " + _
            "          left outer join TDepartment on TDepartment.JID=VStockInBill.JDeptID  " + _
            "          left outer join TGoods on TGoods.JID=VStockInBill.JGoodsID " + _
            "         LEFT outer join TMultiUnit on TMultiUnit.JID=VStockInBill.JMultiUnitID "
        ' JRedKey 0 compares upward, and any other JRedKey compares downward for negative
        ' quantities. Take a red bill of -5 with -2 carried out: -5 < -2, so the balance is -3 and
        ' the status is 0. Once -5 has been carried out, the balance is 0 and the status is 1.
        ' JDeptName and JStockName are NULL, not '', when the join finds no row.
        PRunTransCmd(strSql)

        If PSelectDSWithTrans("sysobjects", " where name = 'VDeptInPurchStatus'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop VIEW VDeptInPurchStatus"
            PRunTransCmd(strSql)
        End If

        ' Order side: type 1301 bills with JChkrID2 above 0, JUseID at least 0 and JSupplyType 1.
        ' Only grid lines with JChkrQty above 0 are kept, and lines are grouped per
        ' TOrderGrid.JID, so each line gives its own row. JChkrAmt sums round(qty × price ×
        ' discount, 2). For example, 3 × 9.99 × 0.9 = 26.973 becomes 26.97, and JChkrPrice is then
        ' 26.97/3 = 8.99.
        strSql = "create VIEW VDeptInPurchStatus" + _
            "         as select VDeptOrderBill.JID,VDeptOrderBill.JBillType,VDeptOrderBill.JBillDate,  " + _
            "         VDeptOrderBill.JBillCode,VDeptOrderBill.JDeptID,JDeptName=TDepartment.JClassName,  " + _
            "         VDeptOrderBill.JStockID,JStockName=TStock.JClassName,VDeptOrderBill.JSecondDeptID,  " + _
            "         SecondDeptName=isnull(TSecondDepartment.JClassName,''),VDeptOrderBill.JGridID,JDiscRate,  " + _
            "         VDeptOrderBill.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode,TGoods.JGoodsName,  " + _
            "         TGoods.JModel,   " + _
            "       JUnit =case VDeptOrderBill.JMultiUnitID when 0 then TGoods.JUnit else TMultiUnit.JUnit end, " + _
            "       VDeptOrderBill.JMultiUnitID,VDeptOrderBill.JMultiUnitText,VDeptOrderBill.JTransRate, " + _
            "       VDeptOrderBill.JChkrQty,VDeptOrderBill.JChkrPrice,  " + _
            "         VDeptOrderBill.JChkrAmt,JCarryOutQty=isnull(VDeptInPurchBill.JGridQty,0),  " + _
            "         JCarryOutAmt=round(isnull(VDeptInPurchBill.JGridQty,0)*VDeptOrderBill.JChkrPrice,2),  " + _
            "         JBalanceQty=case when VDeptOrderBill.JChkrQty>=0 then case  " + _
            "          when VDeptOrderBill.JChkrQty>isnull(VDeptInPurchBill.JGridQty,0)  " + _
            "          then VDeptOrderBill.JChkrQty-isnull(VDeptInPurchBill.JGridQty,0) else 0 end else  " + _
            "         case when VDeptOrderBill.JChkrQty<isnull(VDeptInPurchBill.JGridQty,0)  " + _
            "          then VDeptOrderBill.JChkrQty-isnull(VDeptInPurchBill.JGridQty,0) else 0 end end,  " + _
            "         JBalanceAmt=case when VDeptOrderBill.JChkrAmt>=0 then  " + _
            "         case when VDeptOrderBill.JChkrAmt>round(isnull(VDeptInPurchBill.JGridQty,0)*VDeptOrderBill.JChkrPrice,2)  " + _
            "         then VDeptOrderBill.JChkrAmt-round(isnull(VDeptInPurchBill.JGridQty,0)*VDeptOrderBill.JChkrPrice,2) else 0 end   " + _
            "          else case when VDeptOrderBill.JChkrAmt<round(isnull(VDeptInPurchBill.JGridQty,0)*VDeptOrderBill.JChkrPrice,2)  " + _
            "         then VDeptOrderBill.JChkrAmt-round(isnull(VDeptInPurchBill.JGridQty,0)*VDeptOrderBill.JChkrPrice,2) else 0 end end,  " + _
            "         JCarryOutStatus=case when VDeptOrderBill.JChkrQty>=0 then  " + _
            "         case when VDeptOrderBill.JChkrQty>isnull(VDeptInPurchBill.JGridQty,0) then 0 else 1 end else   " + _
            "          case when VDeptOrderBill.JChkrQty<isnull(VDeptInPurchBill.JGridQty,0) then 0 else 1 end end  " + _
            "         from  " + _
            "         (select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode,  " + _
            "         TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JSecondDeptID,JGridID=TOrderGrid.JID,  " + _
            "         TOrderGrid.JGoodsID,TOrderGrid.JMultiUnitID,TOrderGrid.JMultiUnitText,TOrderGrid.JTransRate,JDiscRate, " + _
            "       TOrderGrid.JUseID,JGridQty=sum(TOrderGrid.JGridQty),JGridPrice=case sum(TOrderGrid.JGridQty) when 0 then 0  " + _
            "          else sum(TOrderGrid.JGridAmt)/sum(TOrderGrid.JGridQty) end,JGridAmt=sum(TOrderGrid.JGridAmt),  " + _
            "         JChkrQty=sum(TOrderGrid.JChkrQty),JChkrPrice=case sum(TOrderGrid.JChkrQty) when 0 then 0  " + _
            "          else sum(round(TOrderGrid.JChkrQty*TOrderGrid.JGridPrice*TOrderGrid.JDiscRate,2))/sum(TOrderGrid.JChkrQty) end,  " + _
            "         JChkrAmt=sum(round(TOrderGrid.JChkrQty*TOrderGrid.JGridPrice*TOrderGrid.JDiscRate,2))  " + _
            "         from TOrderBill   " + _
            "         left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID  " + _
            "         where TOrderBill.JBillType=1301 and TOrderBill.JChkrID2>0 and TOrderBill.JUseID>=0  " + _
            "          and TOrderBill.JSupplyType=1 and TOrderGrid.JChkrQty>0  " + _
            "         group by TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode,  " + _
            "         TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JSecondDeptID,TOrderBill.JUseID,TOrderGrid.JID,JDiscRate, " + _
            "       TOrderGrid.JGoodsID,TOrderGrid.JUseID,TOrderGrid.JMultiUnitID,TOrderGrid.JMultiUnitText,TOrderGrid.JTransRate)  " + _
            "         as VDeptOrderBill  " + _
            "         left outer join   " + _
            "          (select TStockIOGrid.JUseBillType,TStockIOGrid.JGoodsID,TStockIOGrid.JUseID,  " + _
            "         JGridQty=sum(TStockIOGrid.JGridQty)  " + _
            "         from TStockIOBill   " + _
            "         left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " + _
            "         where TStockIOBill.JBillType=1106 and TStockIOBill.JUseBillType=1301 and TStockIOBill.JUseID>0   " + _
            "         group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOGrid.JUseBillType,TStockIOGrid.JGoodsID,TStockIOGrid.JUseID)  " + _
            "         as VDeptInPurchBill   " + _
            "         on VDeptInPurchBill.JUseBillType=VDeptOrderBill.JBillType and VDeptInPurchBill.JUseID=VDeptOrderBill.JGridID   " + _
            "         and VDeptInPurchBill.JGoodsID=VDeptOrderBill.JGoodsID  " + _
            "         left outer join TStock on TStock.JID=VDeptOrderBill.JStockID  " + _
            "         left outer join TDepartment on TDepartment.JID=VDeptOrderBill.JDeptID  " + _
            "         left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=VDeptOrderBill.JSecondDeptID  " + _
            "         left outer join TGoods on TGoods.JID=VDeptOrderBill.JGoodsID " + _
            "        left outer join TMultiUnit on TMultiUnit.JID=VDeptOrderBill.JMultiUnitID  "
        ' Carried-out quantities come from type 1106 bills whose bill JUseBillType is 1301. They
        ' are summed per grid JUseID and matched to the order grid line ID, so carry-out is
        ' tracked per line, not per bill. JCarryOutAmt is the carried quantity times JChkrPrice,
        ' rounded to 2 places: 2 × 8.99 = 17.98, which leaves a JBalanceAmt of 8.99 against 26.97.
        PRunTransCmd(strSql)

        If PSelectDSWithTrans("sysobjects", " where name = 'VClientInPurchStatus2'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop VIEW VClientInPurchStatus2"
            PRunTransCmd(strSql)
        End If

        ' Same arithmetic as the department view, for type 1303 order bills with JChkrID above 0;
        ' JUseID is not filtered here. Lines are grouped per bill, goods, unit and discount, not
        ' per grid line. Carried-out quantities are type 1106 bills whose JUseBillType is 1303,
        ' matched on bill JID and goods. With JChkrQty 4 and 1 carried out, JBalanceQty is 3 and
        ' JCarryOutStatus is 0.
        strSql = "create VIEW VClientInPurchStatus2" + _
            "         as select VClientRepairBill.JID,VClientRepairBill.JBillType,VClientRepairBill.JBillDate,  " + _
            "         VClientRepairBill.JBillCode,VClientRepairBill.JDeptID,JDeptName=TDepartment.JClassName,  " + _
            "         VClientRepairBill.JStockID,JStockName=TStock.JClassName,VClientRepairBill.JSecondDeptID,  " + _
            "         JSecondDeptName=isnull(TSecondDepartment.JClassName,''),VClientRepairBill.JGoodsID,  " + _
            "         TGoods.JBarCode,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel, " + _
            "       JUnit =case VClientRepairBill.JMultiUnitID when 0 then TGoods.JUnit else TMultiUnit.JUnit end, " + _
            "       VClientRepairBill.JMultiUnitID,VClientRepairBill.JMultiUnitText,VClientRepairBill.JTransRate,  " + _
            "         VClientRepairBill.JChkrQty,VClientRepairBill.JChkrPrice,JDiscRate, " + _
            "         VClientRepairBill.JChkrAmt,JCarryOutQty=isnull(VClientInPurchBill.JGridQty,0),  " + _
            "         JCarryOutAmt=round(isnull(VClientInPurchBill.JGridQty,0)*VClientRepairBill.JChkrPrice,2),  " + _
            "         JBalanceQty=case when VClientRepairBill.JChkrQty>=0 then case  " + _
            "          when VClientRepairBill.JChkrQty>isnull(VClientInPurchBill.JGridQty,0)  " + _
            "          then VClientRepairBill.JChkrQty-isnull(VClientInPurchBill.JGridQty,0) else 0 end else  " + _
            "         case when VClientRepairBill.JChkrQty<isnull(VClientInPurchBill.JGridQty,0)  " + _
            "          then VClientRepairBill.JChkrQty-isnull(VClientInPurchBill.JGridQty,0) else 0 end end,  " + _
            "         JBalanceAmt=case when VClientRepairBill.JChkrAmt>=0 then  " + _
            "         case when VClientRepairBill.JChkrAmt>round(isnull(VClientInPurchBill.JGridQty,0)*VClientRepairBill.JChkrPrice,2)  " + _
            "         then VClientRepairBill.JChkrAmt-round(isnull(VClientInPurchBill.JGridQty,0)*VClientRepairBill.JChkrPrice,2) else 0 end   " + _
            "          else case when VClientRepairBill.JChkrAmt<round(isnull(VClientInPurchBill.JGridQty,0)*VClientRepairBill.JChkrPrice,2)  " + _
            "         then VClientRepairBill.JChkrAmt-round(isnull(VClientInPurchBill.JGridQty,0)*VClientRepairBill.JChkrPrice,2) else 0 end end,  " + _
            "         JCarryOutStatus=case when VClientRepairBill.JChkrQty>=0 then  " + _
            "         case when VClientRepairBill.JChkrQty>isnull(VClientInPurchBill.JGridQty,0) then 0 else 1 end else   " + _
            "          case when VClientRepairBill.JChkrQty<isnull(VClientInPurchBill.JGridQty,0) then 0 else 1 end end  " + _
            "         from  " + _
            "         (select TRepairBill.JID,TRepairBill.JBillType,TRepairBill.JBillDate,TRepairBill.JBillCode,  " + _
            "         TRepairBill.JDeptID,TRepairBill.JStockID,TRepairBill.JSecondDeptID,TRepairBill.JUseID,  " + _
            "         TRepairGrid.JGoodsID,JDiscRate, " + _
            "       TRepairGrid.JMultiUnitID,TRepairGrid.JMultiUnitText,TRepairGrid.JTransRate, " + _
            "       JGridQty=sum(TRepairGrid.JGridQty),JGridPrice=case sum(TRepairGrid.JGridQty) when 0 then 0  " + _
            "          else sum(TRepairGrid.JGridAmt)/sum(TRepairGrid.JGridQty) end,JGridAmt=sum(TRepairGrid.JGridAmt),  " + _
            "         JChkrQty=sum(TRepairGrid.JChkrQty),JChkrPrice=case sum(TRepairGrid.JChkrQty) when 0 then 0  " + _
            "          else sum(round(TRepairGrid.JChkrQty*TRepairGrid.JGridPrice*TRepairGrid.JDiscRate,2))/sum(TRepairGrid.JChkrQty) end,  " + _
            "         JChkrAmt=sum(round(TRepairGrid.JChkrQty*TRepairGrid.JGridPrice*TRepairGrid.JDiscRate,2))  " + _
            "         from TOrderBill as TRepairBill  " + _
            "         left outer join TOrderGrid as TRepairGrid on TRepairGrid.JBillID=TRepairBill.JID  " + _
            "         where TRepairBill.JBillType=1303 and TRepairBill.JChkrID>0  " + _
            "         group by TRepairBill.JID,TRepairBill.JBillType,TRepairBill.JBillDate,TRepairBill.JBillCode,JDiscRate, " + _
            "         TRepairBill.JDeptID,TRepairBill.JStockID,TRepairBill.JSecondDeptID,TRepairBill.JUseID,TRepairGrid.JGoodsID, " + _
            "       TRepairGrid.JMultiUnitID,TRepairGrid.JMultiUnitText,TRepairGrid.JTransRate) " + _
            "         as VClientRepairBill  " + _
            "         left outer join   " + _
            "          (select TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGrid.JGoodsID,  " + _
            "         JGridQty=sum(TStockIOGrid.JGridQty)  " + _
            "         from TStockIOBill   " + _
            "         left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " + _
            "         where TStockIOBill.JBillType=1106 and TStockIOBill.JUseBillType=1303 and TStockIOBill.JUseID>0   " + _
            "         group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGrid.JGoodsID)  " + _
            "         as VClientInPurchBill   " + _
            "         on VClientInPurchBill.JUseID=VClientRepairBill.JID and VClientInPurchBill.JUseBillType=VClientRepairBill.JBillType   " + _
            "         and VClientInPurchBill.JGoodsID=VClientRepairBill.JGoodsID  " + _
            "         left outer join TStock on TStock.JID=VClientRepairBill.JStockID  " + _
            "         left outer join TDepartment on TDepartment.JID=VClientRepairBill.JDeptID  " + _
            "         left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=VClientRepairBill.JSecondDeptID  " + _
            "         left outer join TGoods on TGoods.JID=VClientRepairBill.JGoodsID " + _
            "        left outer join TMultiUnit on TMultiUnit.JID=VClientRepairBill.JMultiUnitID  "
        ' A negative JChkrQty compares downward. With -4 ordered and -1 carried out, -4 < -1, so
        ' the balance is -3; once -4 has been carried out, the status is 1. JBalanceAmt follows
        ' the sign of JChkrAmt in the same way.
        PRunTransCmd(strSql)

        ' The grant is inserted only when user 1 lacks function 30601 with operation 35010, so
        ' reruns add no duplicates.
        strSql = "if not exists(select * from tuserfunc where juserid=1 and jfunctionid=30601 and joperationid=35010)  " + _
                  " insert tuserfunc values(1,30601,35010)"
        PRunTransCmd(strSql)
        ' Same guard for user group 1, checked in TUserGroupFunc before inserting.
        strSql = "if not exists( select * from TUserGroupFunc where jusergroupid=1 and jfunctionid=30601 and joperationid=35010)  " + _
                  " insert tusergroupfunc values(1,30601,35010) "
        PRunTransCmd(strSql)

        If PSelectDSWithTrans("sysobjects", " where name = 'VPosGridByPrint'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VPosGridByPrint"
            PRunTransCmd(strSql)
        End If

        ' Returns every TPosGrid column plus goods details. The TMultiUnit join needs both the
        ' unit ID and the goods ID to match. JBarCode comes from TMultiUnit when JMultiUnitID is
        ' not 0 and falls back to '' when no barcode is found. JauxCode repeats the goods code,
        ' and JPriceStatus is always ''.
        strSql = " " + _
        " create view VPosGridByPrint " + _
        "                      as " + _
        "                      SELECT TPosGrid.*, TGoods.JGoodsCode, TGoods.JGoodsName, " + _
        "                             TGoods.JModel,JauxCode=TGoods.JGoodsCode, " + _
        "                             isnull(case when TPosGrid.JMultiUnitID = 0 then TGoods.JBarCode else " + _
        "                             TMultiUnit.JBarCode end,'') as JBarCode, " + _
        "                           CASE TPosGrid.JMultiUnitID WHEN 0 THEN TGoods.JUnit ELSE TMultiUnit.JUnit END AS " + _
        "                             JUnit, " + _
        "                             CASE TPosGrid.JAuxAttID1 WHEN 0 THEN '' ELSE TGoodsAuxAtt1.JClassName END AS " + _
        "                             JAuxAttName1, " + _
        "                             CASE TPosGrid.JAuxAttID2 WHEN 0 THEN '' ELSE TGoodsAuxAtt2.JClassName END AS " + _
        "                             JAuxAttName2, " + _
        "                             CASE TPosGrid.JGridQty WHEN 0 THEN 0 ELSE round(TPosGrid.JGridAmt / TPosGrid.JGridQty, " + _
        "                             6) END AS JDiscRate, " + _
        "                             CASE TPosGrid.JGridQty WHEN 0 THEN 0.0 ELSE round(TPosGrid.JGridAmt / TPosGrid.JGridQty, " + _
        "                             2) END AS JGridPrice, '' AS JPriceStatus " + _
        "                      FROM TPosGrid LEFT OUTER JOIN " + _
        "                           TGoods ON TPosGrid.JGoodsID = TGoods.JID LEFT OUTER JOIN " + _
        "                           TMultiUnit ON TMultiUnit.JID = TPosGrid.JMultiUnitID AND " + _
        "                             TMultiUnit.JGoodsID = TPosGrid.JGoodsID LEFT OUTER JOIN " + _
        "                           TGoodsAuxAtt TGoodsAuxAtt1 ON " + _
        "                             TPosGrid.JAuxAttID1 = TGoodsAuxAtt1.JID LEFT OUTER JOIN " + _
        "                           TGoodsAuxAtt TGoodsAuxAtt2 ON TPosGrid.JAuxAttID2 = TGoodsAuxAtt2.JID " + _
        " "
        ' JGridPrice and JDiscRate are the same amount-per-quantity quotient, rounded to 2 and to
        ' 6 places. For example, an amount of 10 over a quantity of 3 gives 3.33 and 3.333333.
        ' Both are 0 when the quantity is 0, which avoids a division by zero.
        PRunTransCmd(strSql)

        ' Dropped first because CREATE PROCEDURE fails when the name is taken and must begin its
        ' batch. sysobjects is searched by name only.
        If PSelectDSWithTrans("sysobjects", " where name = 'CPosPriceAdjust'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop proc CPosPriceAdjust"
            PRunTransCmd(strSql)
        End If

        ' CPosPriceAdjust copies the JNew price columns of every TPosAdjGrid row of bill @iBillID.
        ' Type 0 writes them into TGoodsPrice for @iDeptID: it updates the row for that department
        ' and goods if there is one and inserts one otherwise, so it never adds a second row for a
        ' pair. Type 1 writes them into the TGoods row and never inserts, so a goods ID with no
        ' TGoods row is passed over without error. Any other type does nothing. The variables are
        ' decimal(16,8), which holds 8 integer digits, while the TPosAdjGrid columns are
        ' decimal(18,6), which holds 12. A stored price of 100000000 or more therefore raises an
        ' arithmetic overflow on fetch. A NULL in one of the six JNew columns added above, as left
        ' on rows that existed before they were added, keeps the stored price on update.
        strSql = " create PROCEDURE CPosPriceAdjust " + _
        "                 (	@iAdjustType	int, " + _
        "                 	@iBillID	bigint, " + _
        "                         @iDeptID        bigint " + _
        "                 ) " + _
        "                 AS" + _
        "	" + _
        "                    Declare @GoodsID	int " + _
        "                         Declare @PointSalePrice decimal(16,8) " + _
        "                         Declare @Sale3Price decimal(16,8) " + _
        "                         Declare @Sale4Price decimal(16,8) " + _
        "                         Declare @Sale5Price decimal(16,8) " + _
        "                         Declare @Sale6Price decimal(16,8) " + _
        "                         Declare @Sale7Price decimal(16,8) " + _
        "                         Declare @RefCostPrice decimal(16,8) " + _
        "                         Declare @WholesalePrice decimal(16,8) " + _
        " 	" + _
        "                    Select @GoodsID	=0 " + _
        "                         Select @PointSalePrice	=0.0 " + _
        "                         Select @Sale3Price	=0.0 " + _
        "                         Select @Sale4Price	=0.0 " + _
        "                         Select @Sale5Price	=0.0 " + _
        "                        Select @Sale6Price	=0.0 " + _
        "                         Select @Sale7Price	=0.0 " + _
        "                        Select @RefCostPrice	=0.0 " + _
        "                         Select @WholesalePrice	=0.0 " + _
        "                 if @iAdjustType=0 " + _
        "                 begin " + _
        " 	Set Nocount On " + _
        " 	Declare TPosAdjGrid_Cursor Cursor for " + _
        "                           Select JGoodsID,JNewPointSalePrice,JNewSale3Price,JNewSale4Price,JNewSale5Price,JNewSale6Price,JNewSale7Price,JNewRefCostPrice,JNewWholesalePrice From TPosAdjGrid " + _
        "                                Where JBillID=@iBillID " + _
        " 	Open TPosAdjGrid_Cursor " + _
        " 	Fetch Next From TPosAdjGrid_Cursor " + _
        "                         into @GoodsID,@PointSalePrice,@Sale3Price,@Sale4Price,@Sale5Price,@Sale6Price,@Sale7Price,@RefCostPrice,@WholesalePrice " + _
        "	While @@Fetch_STATUS=0 " + _
        " 	begin " + _
        "                      	If  exists(Select JID From TGoodsPrice Where JDeptID=@iDeptID and JGoodsID=@GoodsID)  " + _
        " 	    begin " + _
        "                              Update TGoodsPrice set JPointSalePrice=@PointSalePrice,JSale3Price=@Sale3Price,JSale4Price=isnull(@Sale4Price,JSale4Price), " + _
        "              JSale5Price=isnull(@Sale5Price,JSale5Price),JSale6Price=isnull(@Sale6Price,JSale6Price),JSale7Price=isnull(@Sale7Price,JSale7Price),JRefCostPrice=isnull(@RefCostPrice,JRefCostPrice),JWholesalePrice=isnull(@WholesalePrice,JWholesalePrice) " + _
        "                                   where JDeptID=@iDeptID and JGoodsID=@GoodsID " + _
        "                              end " + _
        "                         else " + _
        "                              begin  " + _
        "                              Insert into TGoodsPrice(JGoodsID,JDeptID,JPointSalePrice,JSale3Price,JSale4Price,JSale5Price,JSale6Price,JSale7Price,JRefCostPrice,JWholesalePrice) " + _
        "                             values(@GoodsID,@iDeptID,@PointSalePrice,@Sale3Price,@Sale4Price,@Sale5Price,@Sale6Price,@Sale7Price,@RefCostPrice,@WholesalePrice) " + _
        "                             end " + _
        " 	Fetch Next From TPosAdjGrid_Cursor " + _
        " 	into @GoodsID,@PointSalePrice,@Sale3Price,@Sale4Price,@Sale5Price,@Sale6Price,@Sale7Price,@RefCostPrice,@WholesalePrice " + _
        " 	end " + _
        " 	Close TPosAdjGrid_Cursor " + _
        " 	Deallocate TPosAdjGrid_Cursor " + _
        "	Set Nocount Off " + _
        "                 end " + _
        "                 if @iAdjustType=1 " + _
        "                 begin " + _
        "                  Set Nocount On " + _
        " 	Declare TPosAdjGrid_Cursor Cursor for " + _
        "                           Select JGoodsID,JNewPointSalePrice,JNewSale3Price,JNewSale4Price,JNewSale5Price,JNewSale6Price,JNewSale7Price,JNewRefCostPrice,JNewWholesalePrice From TPosAdjGrid " + _
        "                               Where JBillID=@iBillID " + _
        " 	Open TPosAdjGrid_Cursor " + _
        " 	Fetch Next From TPosAdjGrid_Cursor " + _
        "                         into @GoodsID,@PointSalePrice,@Sale3Price,@Sale4Price,@Sale5Price,@Sale6Price,@Sale7Price,@RefCostPrice,@WholesalePrice " + _
        "	While @@Fetch_STATUS=0 " + _
        " 	begin " + _
        "                              Update TGoods Set JPointSalePrice=@PointSalePrice,JSale3Price=@Sale3Price,JSale4Price=isnull(@Sale4Price,JSale4Price), " + _
        "              JSale5Price=isnull(@Sale5Price,JSale5Price),JSale6Price=isnull(@Sale6Price,JSale6Price),JSale7Price=isnull(@Sale7Price,JSale7Price),JRefCostPrice=isnull(@RefCostPrice,JRefCostPrice),JWholesalePrice=isnull(@WholesalePrice,JWholesalePrice) " + _
        "                                     where JID=@GoodsID " + _
        "                              Fetch Next From TPosAdjGrid_Cursor " + _
        "                             into @GoodsID,@PointSalePrice,@Sale3Price,@Sale4Price,@Sale5Price,@Sale6Price,@Sale7Price,@RefCostPrice,@WholesalePrice " + _
        " 	end " + _
        " 	Close TPosAdjGrid_Cursor " + _
        " 	Deallocate TPosAdjGrid_Cursor " + _
        "	Set Nocount Off " + _
        "                 end  " + _
        ""
        ' Creating the procedure only stores it; nothing in this method runs it.
        ' JNewPointSalePrice and JNewSale3Price are written without isnull, so a NULL in either
        ' column replaces the stored price with NULL. The variables start at 0, but every fetch
        ' overwrites them. A bill with no TPosAdjGrid rows fails its first fetch, so the loop
        ' never runs and nothing changes. Each branch declares, opens, closes and deallocates its
        ' own cursor of the same name, and only one branch runs per call. Set Nocount On
        ' suppresses the row-count message of each update and insert.
        PRunTransCmd(strSql)

    End Sub
End Class
