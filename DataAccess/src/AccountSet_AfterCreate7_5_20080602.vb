' Brings an existing database forward by one step: it adds columns, inserts column-layout,
' page-setup and permission rows, and rebuilds a chain of reporting views. Most column and row
' additions are guarded by "if not exists" checks against syscolumns, tbodycol, topbottom or
' tpagesetup, so running the step again leaves those rows unchanged. Each view is instead dropped
' whenever sysobjects lists its name and then created anew. Every SQL statement goes through
' PRunTransCmd, and row data for the PIns helpers travels in the class-level iArr/sArr fields. The
' order of view creation matters because later views select from earlier ones.
Imports System.Data.SqlClient


Partial Public Class AccountSet

    ''' <summary>
    ''' Takes no parameters; every input is a literal in the body. The shared array fields are
    ''' overwritten before each helper call, so after the method ends they hold only the last
    ''' assignment.
    ''' </summary>
    Private Sub PAfterCreate7_5_20080602()

        ' The nine arrays each hold six entries and line up by position, one entry per function ID
        ' in iArr1, with the same column name, captions and settings repeated for each ID. They
        ' are class-level fields rather than locals, so all nine must be assigned before
        ' PInsBodyColValue is called.
        iArr1 = New Integer() {1101, 1201, 1199, 1299, 1106, 1206}
        iArr2 = New Integer() {82, 82, 82, 82, 82, 82}
        ' Each name and caption already carries its own single quotes, which fits splicing them
        ' unchanged into SQL text as string literals; removing the quotes would change what the
        ' helper receives.
        sArr3 = New String() {"'JTaxGridPrice'", "'JTaxGridPrice'", "'JTaxGridPrice'", "'JTaxGridPrice'", "'JTaxGridPrice'", "'JTaxGridPrice'"}
        sArr4 = New String() {"'含税单价'", "'含税单价'", "'含税单价'", "'含税单价'", "'含税单价'", "'含税单价'"}
        sArr5 = New String() {"'含税单价'", "'含税单价'", "'含税单价'", "'含税单价'", "'含税单价'", "'含税单价'"}
        ' iArr6 through iArr9 use one value for all six positions; editing one position alone
        ' gives that function ID different settings from the other five.
        iArr6 = New Integer() {25, 25, 25, 25, 25, 25}
        iArr7 = New Integer() {0, 0, 0, 0, 0, 0}
        iArr8 = New Integer() {0, 0, 0, 0, 0, 0}
        iArr9 = New Integer() {1, 1, 1, 1, 1, 1}

        ' All nine arrays go in one call, and the positional pairing depends on each of them
        ' staying the same length as iArr1.
        PInsBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8, iArr9)

        Dim sSql As String

        ' The syscolumns lookup, scoped to the table through object_id, lets the ALTER run only
        ' when the column is missing, so a repeat run does not fail on a duplicate column.
        sSql = "if not exists (select * from syscolumns where name = 'JClientAddr' and id=object_id('TStockIOBill')) alter table tstockiobill add JClientAddr varchar(200) default '' "
        PRunTransCmd(sSql)

        ' SQL Server leaves existing rows NULL when a nullable column with a default is added;
        ' this update gives those rows an empty address.
        sSql = "update tstockiobill set JClientAddr ='' where JClientAddr is null "
        PRunTransCmd(sSql)

        ' Inserts without a column list, so the nine values must match the count and order of
        ' topbottom's columns. The guard checks only the pair 1201/401.
        sSql = "if not exists(select * from topbottom where JFunctionID=1201 and JNameNumber=401) insert into topbottom values(1201,401,'代收','代收:',20,175,0,1,'') "
        PRunTransCmd(sSql)
        '----------------------
        sSql = "if not exists(select * from syscolumns where name='JPointSalePrice' and id=object_id('TStockIOGrid')) alter table TStockIOGrid add JPointSalePrice decimal(18,6) default 0 "
        PRunTransCmd(sSql)

        ' Needs no guard of its own: on later runs it simply matches no rows.
        sSql = "update TStockIoGrid set JPointSalePrice=0 where JPointSalePrice is null "
        PRunTransCmd(sSql)

        ' Each of the seven tbodycol inserts from here on adds a single JPointSaleAmt row for one
        ' function ID. Each is guarded by exactly the JFunctionID/JNameNumber pair it inserts, so
        ' the guard and the insert agree. The JNameNumber varies per function ID (96, 76, 88,
        ' 104), and the number in the guard must be edited together with the one in the values
        ' list.
        sSql = "if not exists(select * from tbodycol where JFunctionID=1102 and JNameNumber=96) insert into tbodycol values(1102,96,'JPointSaleAmt','零售金额','零售金额',20,0,0,7)  "
        PRunTransCmd(sSql)
        sSql = "if not exists(select * from tbodycol where JFunctionID=1109 and JNameNumber=76) insert into tbodycol values(1109,76,'JPointSaleAmt','零售金额','零售金额',20,0,0,7)  "
        PRunTransCmd(sSql)
        sSql = "if not exists(select * from tbodycol where JFunctionID=1106 and JNameNumber=88) insert into tbodycol values(1106,88,'JPointSaleAmt','零售金额','零售金额',20,0,0,7)  "
        PRunTransCmd(sSql)
        sSql = "if not exists(select * from tbodycol where JFunctionID=1101 and JNameNumber=104) insert into tbodycol values(1101,104,'JPointSaleAmt','零售金额','零售金额',20,0,0,7)  "
        PRunTransCmd(sSql)

        sSql = "if not exists(select * from tbodycol where JFunctionID=1299 and JNameNumber=88) insert into tbodycol values(1299,88,'JPointSaleAmt','零售金额','零售金额',20,0,0,7)  "
        PRunTransCmd(sSql)

        sSql = "if not exists(select * from tbodycol where JFunctionID=1103 and JNameNumber=96) insert into tbodycol values(1103,96,'JPointSaleAmt','零售金额','零售金额',20,0,0,7)  "
        PRunTransCmd(sSql)

        sSql = "if not exists(select * from tbodycol where JFunctionID=1205 and JNameNumber=96) insert into tbodycol values(1205,96,'JPointSaleAmt','零售金额','零售金额',20,0,0,7)  "
        PRunTransCmd(sSql)

        '--新品发布单
        sSql = "if not exists(select * from tbodycol where JFunctionID=61813 and JNameNumber=7) begin " _
                    & " insert into tbodycol values(61813,7,'JPointSalePrice','零售价','',20,0,0,0) " _
                    & "insert into tbodycol values(61813,8,'JPointSaleAmt','零售金额','',20,0,0,0) " _
                    & "end  "
        PRunTransCmd(sSql)
        '--新品发布分析
        sSql = "if not exists(select * from tbodycol where JFunctionID=61815 and JNameNumber=81) begin " _
                    & " insert into tbodycol values(61815,81,'JPointSalePrice','零售价','',20,0,0,0) " _
                    & "insert into tbodycol values(61815,82,'JPointSaleAmt','零售金额','',20,0,0,0) " _
                    & "end  "
        PRunTransCmd(sSql)
        '-----------------插入新的页面设置
        sSql = "if not exists(select * from tpagesetup where JReportID=61323) insert into tpagesetup values(61323,'A4',1,150,150,200,200) "
        PRunTransCmd(sSql)

        sSql = "if not exists(select * from tpagesetup where JReportID=61324) insert into tpagesetup values(61324,'A4',1,150,150,200,200) "
        PRunTransCmd(sSql)
        '-----------------增加用户权限（功能权限表）-----------------------
        iArr1 = New Integer() {1, 1, 1}
        iArr2 = New Integer() {61323, 61323, 61323}
        iArr3 = New Integer() {35050, 35051, 35060}

        PInsUserFuncValue(iArr1, iArr2, iArr3)

        ' Built as every pairing of {1, 2} with the three iArr3 values, so position k pairs
        ' iArr1(k) with iArr3(k); all three arrays must stay at six entries and in this order.
        iArr1 = New Integer() {1, 1, 1, 2, 2, 2}
        iArr2 = New Integer() {61323, 61323, 61323, 61323, 61323, 61323}
        iArr3 = New Integer() {35050, 35051, 35060, 35050, 35051, 35060}

        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        '-----------------增加用户权限（功能权限表）-----------------------
        iArr1 = New Integer() {1, 1, 1}
        iArr2 = New Integer() {61324, 61324, 61324}
        iArr3 = New Integer() {35050, 35051, 35060}

        PInsUserFuncValue(iArr1, iArr2, iArr3)

        iArr1 = New Integer() {1, 1, 1, 2, 2, 2}
        iArr2 = New Integer() {61324, 61324, 61324, 61324, 61324, 61324}
        iArr3 = New Integer() {35050, 35051, 35060, 35050, 35051, 35060}

        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)


        ' The check on the first column row of 61323 and of 61324 keeps a second run against the
        ' same database from adding them again.
        sSql = "if not exists(select * from tbodycol where JFunctionID=61323 and JNameNumber=1) begin " _
                    & " insert into tbodycol values(61323,1,'JGoodsCode','货品编码','',25,1	,1,0)" _
                    & " insert into tbodycol values(61323,2,'JGoodsName','货品名称','',40,1	,1,0)" _
                    & " insert into tbodycol values(61323,3,'JModel','规格','',20,1,1,0)" _
                    & " insert into tbodycol values(61323,4,'JUnit','单位','',15,1,1,0)" _
                    & " insert into tbodycol values(61323,5,'JGridQty','数量','',20,1,1,0)" _
                    & " insert into tbodycol values(61323,6,'JGridPrice','单价','',20,1,1,0)" _
                    & " insert into tbodycol values(61323,7,'JGridAmt','金额','',25,1,1,0)" _
                    & " insert into tbodycol values(61323,8,'JChkrQty','审批数量','',20,1,1,0)" _
                    & " insert into tbodycol values(61323,9,'JChkrAmt','审批金额','',25,1,1,0) " _
                    & " end "

        ' The tab characters before some commas in the strings above are plain whitespace to SQL
        ' Server and leave the values unchanged. The nine 61323 rows all end in 1,1,0.
        PRunTransCmd(sSql)

        ' Guards on JNameNumber 10, the first row of this set, so the other twelve rows are added
        ' or skipped together with it. The JChkrQty row at 81 is the only one here whose last
        ' three values are 0,0,0 rather than 1,1,0.
        sSql = "if not exists(select * from tbodycol where JFunctionID=61324 and JNameNumber=10) begin " _
                & " insert into TBodyCol values(61324,10,'JBillDate','开单日期','',20,1,1,0)" _
                & " insert into TBodyCol values(61324,20,'JBillCode','单据编号','',30,1,1,0)" _
                & " insert into TBodyCol values(61324,30,'JGoodsCode','货品编码','',25,1,1,0) " _
                & "insert into TBodyCol values(61324,40,'JGoodsName','货品名称','',40,1,1,0)" _
                & " insert into TBodyCol values(61324,50,'JModel','规格','',20,1,1,0)" _
                & " insert into TBodyCol values(61324,60,'JUnit','单位','',15,1,1,0) " _
                & "insert into TBodyCol values(61324,70,'JGridQty','数量','',20,1,1,0)" _
                & " insert into TBodyCol values(61324,75,'JGridPrice','单价','',20,1,1,0)" _
                & " insert into TBodyCol values(61324,80,'JGridAmt','金额','',25,1,1,0)" _
                & " insert into TBodyCol values(61324,81,'JChkrQty','审批数量','',20,0,0,0)" _
                & " insert into TBodyCol values(61324,82,'JChkrAmt','审批金额','',20,1,1,0)" _
                & " insert into TBodyCol values(61324,83,'JSummary','备注','',20,1,1,0)" _
                & " insert into TBodyCol values(61324,84,'JBillStatus','状态','',20,1,1,0) " _
                & " end "

        PRunTransCmd(sSql)

        'VOrderInList
        If PSelectDSWithTrans("sysobjects", " where name = 'VOrderInList'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VOrderInList"
            PRunTransCmd(sSql)
        End If

        ' CREATE VIEW must be the first statement in its batch, so it is sent as a separate
        ' command after the drop. This view lists lines of bills of type 1303 whose JUseID is not
        ' negative. JChkrAmt is recomputed from checked quantity × price × discount rate: 10 ×
        ' 5.00 × 0.9 gives 45.00.
        sSql = "create VIEW VOrderInList " _
                & "   as  " _
                & "  select 	TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode, " _
                & "  	TOrderBill.JDeptID,JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName, " _
                & " 	TOrderBill.JStockID,TOrderBill.JSupClientID, " _
                & " 	TOrderBill.JInputrID,TOrderBill.JChkrID,TOrderBill.JHandleID,TGoods.JClassID, " _
                & "       " _
                & " 	TOrderGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, " _
                & " 	TGoods.JModel,TGoods.JUnit,TOrderGrid.JGridQty,JGridPrice=TOrderGrid.JGridPrice , " _
                & "      " _
                & " 	JDiscRate=TOrderGrid.JDiscRate,JGridAmt=TOrderGrid.JGridAmt,TOrderGrid.JChkrQty, " _
                & "        " _
                & " 	JChkrAmt=TOrderGrid.JChkrQty*TOrderGrid.JGridPrice*TOrderGrid.JDiscRate, " _
                & "        " _
                & "        TOrderBill.JMemo,TOrderBill.JUseID, " _
                & "          " _
                & " JBillStatus=case when TOrderBill.JChkrID>0 then '已审批' else  " _
                & "                 case when TOrderBill.JUseID>=0 then '未审批' else '已作废' end end " _
                & "                     " _
                & "   from 	TOrderBill " _
                & "        	left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID " _
                & "        	left outer join TGoods on TGoods.JID=TOrderGrid.JGoodsID " _
                & "        	left outer join TSupClient on TSupClient.JID=TOrderBill.JSupClientID " _
                & "   	inner join TDepartment on TOrderBill.JDeptID =  TDepartment.JID " _
                & "   where TOrderBill.JBillType in (1303) and TOrderBill.JUseID>=0   "

        ' In JBillStatus, JChkrID > 0 is tested first. The where clause already keeps only JUseID
        ' >= 0, so the innermost else label never appears in this view. The inner join to
        ' TDepartment drops any bill whose JDeptID has no department row, while the left joins
        ' keep bills that have no grid or goods rows, with NULL item columns.
        PRunTransCmd(sSql)
        'VAuxOrderInList
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxOrderInList'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAuxOrderInList"
            PRunTransCmd(sSql)
        End If

        ' Same shape as VOrderInList, but quantities come from TOrderGridAux when a matching row
        ' exists and fall back to TOrderGrid otherwise. Both JGridAmt and JChkrAmt are recomputed
        ' from whichever quantity was chosen. Attribute IDs default to 0 and attribute names to an
        ' empty string when no aux row or attribute row matches.
        sSql = "create VIEW VAuxOrderInList " _
                & "   as  " _
                & "  select 	TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode, " _
                & "  	TOrderBill.JDeptID,JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName, " _
                & " 	TOrderBill.JStockID,TOrderBill.JSupClientID, " _
                & " 	TOrderBill.JInputrID,TOrderBill.JChkrID,TOrderBill.JHandleID,TGoods.JClassID, " _
                & "       " _
                & " 	TOrderGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, " _
                & " 	TGoods.JModel,TGoods.JUnit, " _
                & "       JAuxAttID1=isnull(TOrderGridAux.JAuxAttID1,0),JAuxAttName1=isnull(TGoodsAuxatt1.JClassName,''), " _
                & "         JAuxAttID2=isnull(TOrderGridAux.JAuxAttID2,0),JAuxAttName2=isnull(TGoodsAuxatt2.JClassName,''), " _
                & "         JGridQty=isnull(TOrderGridAux.JAuxQty,TOrderGrid.JGridQty),JGridPrice=TOrderGrid.JGridPrice ,       " _
                & " 	JDiscRate=TOrderGrid.JDiscRate, " _
                & "        JGridAmt=isnull(TOrderGridAux.JAuxQty,TOrderGrid.JGridQty)*TOrderGrid.JGridPrice*TOrderGrid.JDiscRate, " _
                & "        JChkrQty=isnull(TOrderGridAux.JAuxChkrQty,TOrderGrid.JChkrQty), " _
                & "        " _
                & " 	JChkrAmt=isnull(TOrderGridAux.JAuxChkrQty,TOrderGrid.JChkrQty)*TOrderGrid.JGridPrice*TOrderGrid.JDiscRate, " _
                & "        " _
                & "        TOrderBill.JMemo,TOrderBill.JUseID, " _
                & "          " _
                & " JBillStatus=case when TOrderBill.JChkrID>0 then '已审批' else  " _
                & "                 case when TOrderBill.JUseID>=0 then '未审批' else '已作废' end end " _
                & "                     " _
                & "   from 	TOrderBill " _
                & "        	left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID " _
                & "       	left outer join TGoods on TGoods.JID=TOrderGrid.JGoodsID " _
                & "        	left outer join TSupClient on TSupClient.JID=TOrderBill.JSupClientID " _
                & "   	inner join TDepartment on TOrderBill.JDeptID =  TDepartment.JID " _
                & "   	left outer join TOrderGridAux on  TOrderGridAux.JBillID=TOrderBill.JID " _
                & "        	left outer join TGoodsAuxatt as TGoodsAuxatt1 on TGoodsAuxatt1.JID=TOrderGridAux.JAuxAttID1" _
                & "        	left outer join TGoodsAuxatt as TGoodsAuxatt2 on TGoodsAuxatt2.JID=TOrderGridAux.JAuxAttID2" _
                & "   where TOrderBill.JBillType in (1303) and TOrderBill.JUseID>=0   "

        ' TOrderGridAux is joined on the bill ID alone, not on the grid row, so each grid row of a
        ' bill pairs with each aux row of that bill: a bill with 2 grid rows and 3 aux rows yields
        ' 6 view rows.
        PRunTransCmd(sSql)
        '----
        If PSelectDSWithTrans("sysobjects", " where name = 'VSaveValueDetail'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VSaveValueDetail"
            PRunTransCmd(sSql)
        End If

        ' Each TSaveBill of type 1901 with JUseID >= 0 becomes one row with JSaleType 2 and
        ' quantity 1.0. The TMemberCard and TSaveCard joins each carry a JCardType condition, so
        ' type 1 fills only member-card columns and type 2 only save-card columns. The JCustom
        ' columns come from the member card linked to the save card, and only for type 2.
        sSql = "CREATE VIEW VSaveValueDetail " _
                    & " as " _
                    & " select TSaveBill.JID,JGridID=TSaveBill.JID,TSaveBill.JBillDate,TSaveBill.JBillCode, " _
                    & "         JSaleType=2,JSaleTypeName='卡充值',TSaveBill.JDeptID, " _
                    & "         JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName, " _
                    & "         JCustomID=case TSaveBill.JCardType when 2 then TSaveCard.JMemCardID else 0 end, " _
                    & "         JCustomCode=case TSaveBill.JCardType when 2 then isnull(TMemberCard2.JEmpCode,'') else '' end, " _
                    & "         JCustomName=case TSaveBill.JCardType when 2 then isnull(TMemberCard2.JEmpName,'') else '' end, " _
                    & "         TSaveBill.JCardType, " _
                    & "         JCardTypeName=case TSaveBill.JCardType when 1  then '会员卡' when 2 then  '储值卡' else '' end , " _
                    & "          JCardID=JSaveCardID, " _
                    & "         JCardCode=case TSaveBill.JCardType when 1 then isnull(TMemberCard.JEmpCode,'')" _
                    & "           when 2 then isnull(TSaveCard.JSaveCardCode,'') else '' end , " _
                    & "         JCardName=case TSaveBill.JCardType when 1 then " _
                    & "                    case when isnull(TMemberCard.JEmpName,'')='' then TMemberCardClass.JClassName " _
                    & "                    else  isnull(TMemberCard.JEmpName,'') end  " _
                    & "                  when 2 then  " _
                    & "                   case when  isnull(TSaveCard.JSaveCardName,'')='' then TSaveCardClass.JClassName " _
                    & "                   else isnull(TSaveCard.JSaveCardName,'') end  " _
                    & "                   else '' end, " _
                    & "           " _
                    & "         JGridQty=1.0,JGridPrice=JBillAmt,JDiscedPrice=JCashAmt, " _
                    & "          JActualAmt=JCashAmt,TSaveBill.JDiscRate, " _
                    & " 	JGridAmt=JBillAmt,JDiscAmt=JBillAmt-JCashAmt,TSaveBill.JHandleID, " _
                    & "         JHandleCode=isnull(TEmployee.JEmpCode,''), JHandleName=isnull(TEmployee.JEmpName,''), " _
                    & "         TSaveBill.JInputrID, " _
                    & "         JInputrCode=isnull(TUser.JUserCode,''),JInputrName=isnull(TUser.JUserName,''), " _
                    & " 	TSaveBill.JMemo " _
                    & " 	from TSaveBill " _
                    & "         left outer join TDepartment on TDepartment.JID=TSaveBill.JDeptID " _
                    & "         left outer join TEmployee  on TEmployee.JID=TSaveBill.JHandleID " _
                    & "         left outer join TUser  on TUser.JID=TSaveBill.JInputrID " _
                    & "         left outer join TMemberCard on TMemberCard.JID=TSaveBill.JSaveCardID " _
                    & "         and TSaveBill.JCardType=1 " _
                    & "         left outer join TSaveCard on TSaveCard.JID=TSaveBill.JSaveCardID " _
                    & "         and TSaveBill.JCardType=2" _
                    & "         left outer join TMemberCard as TMemberCard2 on TMemberCard2.JID=TSaveCard.JMemCardID " _
                    & "         left outer join TMemberCardClass on TMemberCardClass.JID=TMemberCard.JCardClassID" _
                    & "        left outer join TSaveCardClass on TSaveCardClass.JID=TSaveCard.JCardClassID" _
                    & "	where TSaveBill.JBillType=1901 and TSaveBill.JUseID>=0  "

        ' JCardName falls back to the card's class name when the card's own name is empty or NULL.
        ' JGridPrice and JGridAmt both take JBillAmt, the actual amount is JCashAmt, and JDiscAmt
        ' is their difference: 500 billed and 450 in cash gives 50. Any JCardType other than 1 or
        ' 2 gets empty code, name and type text.
        PRunTransCmd(sSql)

        '-----
        If PSelectDSWithTrans("sysobjects", " where name = 'VCardSaleDetail'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VCardSaleDetail"
            PRunTransCmd(sSql)
        End If

        ' Mirrors VSaveValueDetail for TSaveCardSaleBill with JSaleType 3, using JDiscedAmt where
        ' that view uses JCashAmt. This view has no where clause, so it includes every
        ' TSaveCardSaleBill row whatever its bill type or JUseID.
        sSql = "CREATE VIEW VCardSaleDetail  " _
                & " as " _
                & " select TSaveCardSaleBill.JID,JGridID=TSaveCardSaleBill.JID,JBillDate,TSaveCardSaleBill.JBillCode, " _
                & "          JSaleType=3,JSaleTypeName='卡销售', " _
                & "          TSaveCardSaleBill.JDeptID, JDeptCode=TDepartment.JClassCode, " _
                & "          JDeptName=TDepartment.JClassName, " _
                & "          JCustomID=case TSaveCardSaleBill.JCardType when 2 then TSaveCard.JMemCardID else 0 end, " _
                & "          JCustomCode=case TSaveCardSaleBill.JCardType when 2 then isnull(TMemberCard2.JEmpCode,'') else '' end, " _
                & "          JCustomName=case TSaveCardSaleBill.JCardType when 2 then isnull(TMemberCard2.JEmpName,'') else '' end, " _
                & "          TSaveCardSaleBill.JCardType, " _
                & "          JCardTypeName=case TSaveCardSaleBill.JCardType when 1  then '会员卡' when 2 then  '储值卡' else '' end , " _
                & "          JCardID, " _
                & "          JCardCode=case TSaveCardSaleBill.JCardType when 1 then isnull(TMemberCard.JEmpCode,'') " _
                & "            when 2 then isnull(TSaveCard.JSaveCardCode,'') else '' end , " _
                & "          JCardName=case TSaveCardSaleBill.JCardType when 1 then  " _
                & "          case when isnull(TMemberCard.JEmpName,'')='' then TMemberCardClass.JClassName  " _
                & "              else  isnull(TMemberCard.JEmpName,'') end  " _
                & "          when 2 then " _
                & "         case when  isnull(TSaveCard.JSaveCardName,'')='' then TSaveCardClass.JClassName  " _
                & "              else isnull(TSaveCard.JSaveCardName,'') end " _
                & "         else '' end,             " _
                 & " JGridQty=1.0,JGridPrice=TSaveCardSaleBill.JBillAmt,JDiscedPrice=TSaveCardSaleBill.JDiscedAmt, " _
                & "          JActualAmt=TSaveCardSaleBill.JDiscedAmt,TSaveCardSaleBill.JDiscRate, " _
                & "          JGridAmt=TSaveCardSaleBill.JBillAmt,JDiscAmt= TSaveCardSaleBill.JBillAmt- TSaveCardSaleBill.JDiscedAmt, " _
                & "       	TSaveCardSaleBill.JHandleID,JHandleCode=isnull(TEmployee.JEmpCode,''), " _
                & "           JHandleName=isnull(TEmployee.JEmpName,''), " _
                & "          TSaveCardSaleBill.JInputrID,JInputrCode=isnull(TUser.JUserCode,''), " _
                & "          JInputrName=isnull(TUser.JUserName,''), TSaveCardSaleBill.JMemo " _
                & "   	from TSaveCardSaleBill " _
                & "          left outer join TDepartment on TDepartment.JID=TSaveCardSaleBill.JDeptID " _
                & "          left outer join TEmployee  on TEmployee.JID=TSaveCardSaleBill.JHandleID " _
                & "          left outer join TUser on TUser.JID=TSaveCardSaleBill.JInputrID " _
                & "          left outer join TMemberCard on TMemberCard.JID=TSaveCardSaleBill.JCardID " _
                & "         and TSaveCardSaleBill.JCardType=1 " _
                & "      left outer join TSaveCard on TSaveCard.JID=TSaveCardSaleBill.JCardID " _
                & "         and TSaveCardSaleBill.JCardType=2" _
                & "          left outer join TMemberCard  as TMemberCard2 on TMemberCard2.JID=TSaveCard.JMemCardID " _
                & "         left outer join TMemberCardClass on TMemberCardClass.JID=TMemberCard.JCardClassID" _
                & "         left outer join TSaveCardClass on TSaveCardClass.JID=TSaveCard.JCardClassID "

        ' Both card views expose the same column names, which lets VPosSaleGridCollect further
        ' down select one identical column list from each.
        PRunTransCmd(sSql)
        '-----

        If PSelectDSWithTrans("sysobjects", " where name = 'VGoodSaleDetail'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VGoodSaleDetail"
            PRunTransCmd(sSql)
        End If

        ' Lists product sale lines (JSaleType 0) from the live TPosBill/TPosGrid tables and,
        ' through union all, from TPosBillHist/TPosGridHist. The history branch takes JID from
        ' TPosBillHist.JBillID and joins grid rows on that column. JGridAmt is point price ×
        ' quantity and JActualAmt is the charged amount: price 20, quantity 3, charged 54 gives
        ' JGridAmt 60, JDiscAmt 6, JDiscRate 0.9, JDiscedPrice 18. Both divisions yield 0.0 when
        ' their divisor is zero.
        sSql = "CREATE VIEW VGoodSaleDetail  " _
                   & "as select TPosBill.JID,JGridID=TPosGrid.JID,JBillDate, " _
                   & "         JBillCode=convert(varchar(30),TPosBill.JSequenceID), " _
                   & "          JSaleType=0,JSaleTypeName='产品销售',JDeptID=TStock.JDeptID,  " _
                   & " 	JDeptCode=isnull(TDepartment.JClassCode,''),  " _
                   & " 	JDeptName=isnull(TDepartment.JClassName,''),  " _
                   & "          TPosBill.JCustomID,JCustomCode=isnull(TMemberCard.JEmpCode,''), " _
                   & "          JCustomName=isnull(TMemberCard.JEmpName,''),  " _
                   & " 	TPosGrid.JGoodsID,JGoodsCode=isnull(TGoods.JGoodsCode,''),   " _
                   & " 	JGoodsName=isnull(TGoods.JGoodsName,''),TGoods.JClassID,  " _
                   & " 	JClassCode=isnull(TBasicSort.JClassCode,''),  " _
                   & " 	JClassName=isnull(TBasicSort.JClassName,''),  " _
                   & " 	JMaxClassID=case when TBasicSort.JParentID<>0 then   " _
                   & " 	TBasicSort.JParentID else TBasicSort.JID end,    " _
                   & " 	JMaxClassCode=isnull(TBasicSort2.JClassCode,isnull(TBasicSort.JClassCode,'')),  " _
                   & " 	JMaxClassName=isnull(TBasicSort2.JClassName,isnull(TBasicSort.JClassName,''))," _
                   & " 	TPosGrid.JGridQty,JGridPrice=TPosGrid.JPointSalePrice,  " _
                   & "          JDiscedPrice=case when TPosGrid.JGridQty=0 then 0.0 else TPosGrid.JGridAmt/TPosGrid.JGridQty end , " _
                   & "          JActualAmt=TPosGrid.JGridAmt,  " _
                   & " 	JGridAmt=TPosGrid.JPointSalePrice*TPosGrid.JGridQty, " _
                   & "          JDiscAmt=TPosGrid.JPointSalePrice*TPosGrid.JGridQty-TPosGrid.JGridAmt, " _
                   & "          JDiscRate=case when TPosGrid.JPointSalePrice*TPosGrid.JGridQty=0 then 0.0 " _
                   & "                   else TPosGrid.JGridAmt/(TPosGrid.JPointSalePrice*TPosGrid.JGridQty) end, " _
                   & "          JCardID=JSaveCardID,JCardCode=JCreditCardNO, " _
                   & "          JCardSubAmt=case when JSaveCardID >0 then JGridAmt else 0.0 end ,  " _
                   & " 	TPosGrid.JHandleID,   " _
                   & "        JHandleCode=isnull(TEmployee.JEmpCode,''), JHandleName=isnull(TEmployee.JEmpName,''), " _
                   & "       JSex=case TEmployee.JSex when 0 then '男' when 1 then '女' else '不区分' end, " _
                   & "       JAge=isnull(DateDIFF(year,TEmployee.JBirthDay,getdate()),0), " _
                   & "        TEmployee.JPosition,TEmployee.JEducation, " _
                   & "       TPosBill.JInputrID, " _
                   & "      JInputrCode=isnull(TUser.JUserCode,''),JInputrName=isnull(TUser.JUserName,''), " _
                   & "      JWeather,JHighestTemp,JLowestTemp  " _
                   & " 	from TPosBill  " _
                   & " 	left outer join TPosGrid on TPosGrid.JBillID=TPosBill.JID  " _
                   & " 	left outer join TStock on TStock.JID=TPosBill.JStockID  " _
                   & " 	left outer join TDepartment on TDepartment.JID=TStock.JDeptID   " _
                   & " 	left outer join TGoods on TGoods.JID=TPosGrid.JGoodsID  " _
                   & " 	left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID          " _
                   & " 	and TBasicSort.JFunctionID=30600  " _
                   & " 	left outer join TBasicSort as TBasicSort2 on TBasicSort2.JID=TBasicSort.JParentID  " _
                   & " 	and TBasicSort2.JFunctionID=30600          " _
                   & " 	left outer join  TMemberCard on TMemberCard.JID=TPosBill.JCustomID          " _
                   & " 	left outer join TEmployee  on TEmployee.JID=TPosGrid.JHandleID          " _
                   & " 	left outer join TUser on TUser.JID= TPosBill.JInputrID          " _
                   & " 	where TPosBill.JSaleType=0  " _
                   & " union all         " _
                   & " select  JID=TPosBillHist.JBillID,JGridID=TPosGridHist.JID,JBillDate,  " _
                   & "         JBillCode=convert(varchar(30),TPosBillHist.JSequenceID), " _
                   & "          JSaleType=0,JSaleTypeName='产品销售',JDeptID=TStock.JDeptID,  " _
                   & " 	JDeptCode=isnull(TDepartment.JClassCode,''),  " _
                   & " 	JDeptName=isnull(TDepartment.JClassName,''),  " _
                   & "          TPosBillHist.JCustomID,JCustomCode=isnull(TMemberCard.JEmpCode,''), " _
                   & "         JCustomName=isnull(TMemberCard.JEmpName,''), " _
                   & " 	TPosGridHist.JGoodsID,JGoodsCode=isnull(TGoods.JGoodsCode,''),   " _
                   & " 	JGoodsName=isnull(TGoods.JGoodsName,''),TGoods.JClassID,  " _
                   & " 	JClassCode=isnull(TBasicSort.JClassCode,''),  " _
                   & " 	JClassName=isnull(TBasicSort.JClassName,''),  " _
                   & " 	JMaxClassID=case when TBasicSort.JParentID<>0 then   " _
                   & " 	TBasicSort.JParentID else TBasicSort.JID end,    " _
                   & " 	JMaxClassCode=isnull(TBasicSort2.JClassCode,isnull(TBasicSort.JClassCode,'')),  " _
                   & " 	JMaxClassName=isnull(TBasicSort2.JClassName,isnull(TBasicSort.JClassName,''))," _
                   & " 	TPosGridHist.JGridQty,JGridPrice=TPosGridHist.JPointSalePrice,  " _
                   & "          JDiscedPrice=case when TPosGridHist.JGridQty=0 then 0.0 else TPosGridHist.JGridAmt/TPosGridHist.JGridQty end , " _
                   & "          JActualAmt=TPosGridHist.JGridAmt,  " _
                   & " 	JGridAmt=TPosGridHist.JPointSalePrice*TPosGridHist.JGridQty, " _
                   & "          JDiscAmt=TPosGridHist.JPointSalePrice*TPosGridHist.JGridQty-TPosGridHist.JGridAmt, " _
                   & "          JDiscRate=case when TPosGridHist.JPointSalePrice*TPosGridHist.JGridQty=0 then 0.0 else " _
                   & "              TPosGridHist.JGridAmt/(TPosGridHist.JPointSalePrice*TPosGridHist.JGridQty) end, " _
                   & "          JCardID=JSaveCardID,JCardCode=JCreditCardNO, " _
                   & "          JCardSubAmt=case when JSaveCardID >0 then JGridAmt else 0.0 end ,  " _
                   & " 	TPosGridHist.JHandleID,   " _
                   & "        JHandleCode=isnull(TEmployee.JEmpCode,''), JHandleName=isnull(TEmployee.JEmpName,''), " _
                   & "        JSex=case TEmployee.JSex when 0 then '男' when 1 then '女' else '不区分' end, " _
                   & "        JAge=isnull(DateDIFF(year,TEmployee.JBirthDay,getdate()),0), " _
                   & "        TEmployee.JPosition,TEmployee.JEducation, " _
                   & "       TPosBillHist.JInputrID, " _
                   & "      JInputrCode=isnull(TUser.JUserCode,''),JInputrName=isnull(TUser.JUserName,''), " _
                   & "      JWeather,JHighestTemp,JLowestTemp  " _
                   & " 	from TPosBillHist  " _
                   & " 	left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID  " _
                   & " 	left outer join TStock on TStock.JID=TPosBillHist.JStockID  " _
                   & " 	left outer join TDepartment on TDepartment.JID=TStock.JDeptID   " _
                   & " 	left outer join TGoods on TGoods.JID=TPosGridHist.JGoodsID  " _
                   & " 	left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID          " _
                   & " 	and TBasicSort.JFunctionID=30600  " _
                   & " 	left outer join TBasicSort as TBasicSort2 on TBasicSort2.JID=TBasicSort.JParentID  " _
                   & " 	and TBasicSort2.JFunctionID=30600          " _
                   & " 	left outer join  TMemberCard on TMemberCard.JID=TPosBillHist.JCustomID          " _
                   & " 	left outer join TEmployee  on TEmployee.JID=TPosGridHist.JHandleID          " _
                   & " 	left outer join TUser on TUser.JID= TPosBillHist.JInputrID          " _
                   & " 	where TPosBillHist.JSaleType=0   "

        ' JMaxClassID takes the parent class when JParentID is non-zero and the class itself
        ' otherwise; JMaxClassCode and JMaxClassName fall back the same way through isnull.
        ' JCardSubAmt names JGridAmt without a prefix, which resolves to a column of the joined
        ' tables, not to the alias computed earlier, because a select list cannot reference its
        ' own aliases. DATEDIFF(year) counts year boundaries crossed, so JAge can exceed completed
        ' years by one. A NULL JSex falls to the last label.
        PRunTransCmd(sSql)


        '服务项目
        If PSelectDSWithTrans("sysobjects", " where name = 'VServiceSaleDetail'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VServiceSaleDetail"
            PRunTransCmd(sSql)
        End If

        ' Same live-plus-history structure as VGoodSaleDetail, for JSaleType 1. Goods are
        ' classified through JClassID2 and JClassID3, joined against TBasicSort rows of two other
        ' function IDs, rather than through a parent/child class pair. JPerQty is the constant 1.0
        ' on every row.
        sSql = "CREATE VIEW VServiceSaleDetail  " _
                   & "as select TPosBill.JID,JGridID=TPosGrid.JID,JBillDate, " _
                   & "         JBillCode=convert(varchar(30),TPosBill.JSequenceID), " _
                   & "          JSaleType=1,JSaleTypeName='服务项目',JDeptID=TStock.JDeptID,  " _
                   & " 	JDeptCode=isnull(TDepartment.JClassCode,''),  " _
                   & " 	JDeptName=isnull(TDepartment.JClassName,''),  " _
                   & "          TPosBill.JCustomID,JCustomCode=isnull(TMemberCard.JEmpCode,''), " _
                   & "          JCustomName=isnull(TMemberCard.JEmpName,''),  " _
                   & " 	TPosGrid.JGoodsID,JGoodsCode=isnull(TGoods.JGoodsCode,''),   " _
                   & " 	JGoodsName=isnull(TGoods.JGoodsName,''), " _
                   & "          TGoods.JClassID2,JClassCode2=isnull(TBasicSort2.JClassCode,''),  " _
                   & " 	JClassName2=isnull(TBasicSort2.JClassName,''), " _
                   & "          JClassID3,JClassCode3=isnull(TBasicSort3.JClassCode,''),  " _
                   & " 	JClassName3=isnull(TBasicSort3.JClassName,''), " _
                   & "          JPerQty=1.0,  " _
                   & " 	TPosGrid.JGridQty, JGridPrice=TPosGrid.JPointSalePrice,  " _
                   & "          JDiscedPrice=case when TPosGrid.JGridQty=0 then 0.0 else TPosGrid.JGridAmt/TPosGrid.JGridQty end , " _
                   & "          JActualAmt=TPosGrid.JGridAmt,  " _
                   & " 	JGridAmt=TPosGrid.JPointSalePrice*TPosGrid.JGridQty, " _
                   & "          JDiscAmt=TPosGrid.JPointSalePrice*TPosGrid.JGridQty-TPosGrid.JGridAmt, " _
                   & "          JDiscRate=case when TPosGrid.JPointSalePrice*TPosGrid.JGridQty=0 then 0.0" _
                   & "                  else TPosGrid.JGridAmt/(TPosGrid.JPointSalePrice*TPosGrid.JGridQty) end , " _
                   & "          JCardID=JSaveCardID,JCardCode=JCreditCardNO, " _
                   & "          JCardSubAmt=case when JSaveCardID >0 then JGridAmt else 0.0 end ,  " _
                   & " 	TPosGrid.JHandleID,   " _
                   & "        JHandleCode=isnull(TEmployee.JEmpCode,''), JHandleName=isnull(TEmployee.JEmpName,''), " _
                   & "       JSex=case TEmployee.JSex when 0 then '男' when 1 then '女' else '不区分' end, " _
                   & "       JAge=isnull(DateDIFF(year,TEmployee.JBirthDay,getdate()),0), " _
                   & "        TEmployee.JPosition,TEmployee.JEducation, " _
                   & "       TPosBill.JInputrID, " _
                   & "      JInputrCode=isnull(TUser.JUserCode,''),JInputrName=isnull(TUser.JUserName,''), " _
                   & "        JWeather,JHighestTemp,JLowestTemp  " _
                   & " 	from TPosBill  " _
                   & " 	left outer join TPosGrid on TPosGrid.JBillID=TPosBill.JID  " _
                   & " 	left outer join TStock on TStock.JID=TPosBill.JStockID  " _
                   & " 	left outer join TDepartment on TDepartment.JID=TStock.JDeptID   " _
                   & " 	left outer join TGoods on TGoods.JID=TPosGrid.JGoodsID  " _
                   & " 	left outer join TBasicSort as TBasicSort2 on TGoods.JClassID2=TBasicSort2.JID" _
                   & "               and TBasicSort2.JFunctionID=30192  " _
                   & "          left outer join TBasicSort as TBasicSort3 on TGoods.JClassID3=TBasicSort3.JID" _
                   & "               and TBasicSort3.JFunctionID=30194  " _
                   & " 	left outer join  TMemberCard on TMemberCard.JID=TPosBill.JCustomID          " _
                   & " 	left outer join TEmployee  on TEmployee.JID=TPosGrid.JHandleID          " _
                   & " 	left outer join TUser on TUser.JID= TPosBill.JInputrID          " _
                   & " 	where TPosBill.JSaleType=1  " _
                   & " union all         " _
                   & " select  JID=TPosBillHist.JBillID,JGridID=TPosGridHist.JID,JBillDate,  " _
                   & "         JBillCode=convert(varchar(30),TPosBillHist.JSequenceID), " _
                   & "          JSaleType=1,JSaleTypeName='服务项目',JDeptID=TStock.JDeptID,  " _
                   & " 	JDeptCode=isnull(TDepartment.JClassCode,''),  " _
                   & " 	JDeptName=isnull(TDepartment.JClassName,''),  " _
                   & "          TPosBillHist.JCustomID,JCustomCode=isnull(TMemberCard.JEmpCode,''), " _
                   & "         JCustomName=isnull(TMemberCard.JEmpName,''), " _
                   & " 	TPosGridHist.JGoodsID,JGoodsCode=isnull(TGoods.JGoodsCode,''),   " _
                   & " 	JGoodsName=isnull(TGoods.JGoodsName,''), " _
                   & "          TGoods.JClassID2,JClassCode2=isnull(TBasicSort2.JClassCode,''),  " _
                   & " 	JClassName2=isnull(TBasicSort2.JClassName,''), " _
                   & "          JClassID3,JClassCode3=isnull(TBasicSort3.JClassCode,''),  " _
                   & " 	JClassName3=isnull(TBasicSort3.JClassName,''), " _
                   & "           JPerQty=1.0,  " _
                   & " 	TPosGridHist.JGridQty,JGridPrice=TPosGridHist.JPointSalePrice,  " _
                   & "          JDiscedPrice=case when TPosGridHist.JGridQty=0 then 0.0 else TPosGridHist.JGridAmt/TPosGridHist.JGridQty end , " _
                   & "           JActualAmt=TPosGridHist.JGridAmt,  " _
                   & " 	JGridAmt=TPosGridHist.JPointSalePrice*TPosGridHist.JGridQty, " _
                   & "          JDiscAmt=TPosGridHist.JPointSalePrice*TPosGridHist.JGridQty-TPosGridHist.JGridAmt, " _
                   & "          JDiscRate=case when TPosGridHist.JPointSalePrice*TPosGridHist.JGridQty=0 then 0.0" _
                   & "                  else TPosGridHist.JGridAmt/(TPosGridHist.JPointSalePrice*TPosGridHist.JGridQty) end , " _
                   & "          JCardID=JSaveCardID,JCardCode=JCreditCardNO, " _
                   & "          JCardSubAmt=case when JSaveCardID >0 then JGridAmt else 0.0 end ,  " _
                   & " 	TPosGridHist.JHandleID,   " _
                   & "        JHandleCode=isnull(TEmployee.JEmpCode,''), JHandleName=isnull(TEmployee.JEmpName,''), " _
                   & "       JSex=case TEmployee.JSex when 0 then '男' when 1 then '女' else '不区分' end, " _
                   & "       JAge=isnull(DateDIFF(year,TEmployee.JBirthDay,getdate()),0), " _
                   & "        TEmployee.JPosition,TEmployee.JEducation, " _
                   & "       TPosBillHist.JInputrID, " _
                   & "      JInputrCode=isnull(TUser.JUserCode,''),JInputrName=isnull(TUser.JUserName,''), " _
                   & "        JWeather,JHighestTemp,JLowestTemp  " _
                   & " 	from TPosBillHist  " _
                   & " 	left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID  " _
                   & " 	left outer join TStock on TStock.JID=TPosBillHist.JStockID  " _
                   & " 	left outer join TDepartment on TDepartment.JID=TStock.JDeptID   " _
                   & " 	left outer join TGoods on TGoods.JID=TPosGridHist.JGoodsID  " _
                   & " 	left outer join TBasicSort as TBasicSort2 on TGoods.JClassID2=TBasicSort2.JID" _
                   & "               and TBasicSort2.JFunctionID=30192  " _
                   & "          left outer join TBasicSort as TBasicSort3 on TGoods.JClassID3=TBasicSort3.JID" _
                   & "               and TBasicSort3.JFunctionID=30194  " _
                   & " 	left outer join  TMemberCard on TMemberCard.JID=TPosBillHist.JCustomID          " _
                   & " 	left outer join TEmployee  on TEmployee.JID=TPosGridHist.JHandleID          " _
                   & " 	left outer join TUser on TUser.JID= TPosBillHist.JInputrID          " _
                   & " 	where TPosBillHist.JSaleType=1  "

        ' The four detail views must exist before VPosSaleGridCollect is created next, because SQL
        ' Server resolves a view's referenced objects when the view is created.
        PRunTransCmd(sSql)

        ' The earlier drops of detail views that this view reads are not blocked by it; this drop
        ' and the create below then rebuild it against the new definitions.
        If PSelectDSWithTrans("sysobjects", " where name = 'VPosSaleGridCollect'").Tables(0).Rows.Count > 0 Then
            sSql = "drop View VPosSaleGridCollect "
            PRunTransCmd(sSql)
        End If

        ' Combines the four detail views into one 21-column list, told apart by JSaleType: 2 and 3
        ' from the card views, 0 and 1 from the sale views. The card views have one row per bill,
        ' so JGridID repeats JID, and the card ID, code and name are exposed under the JGoods
        ' column names.
        sSql = "create view VPosSaleGridCollect as " _
           & "	select JID,JGridID=JID,JBillDate,JBillCode,JCustomID,JCustomCode,JCustomName, " _
           & "         JSaleType,JSaleTypeName,JDeptID,JGoodsID=JCardID,JGoodsCode=JCardCode,JGoodsName=JCardName, " _
           & "         JGridQty,JGridPrice,JDiscedPrice,JActualAmt,JGridAmt,JHandleID,JHandleCode,JHandleName " _
           & " 	from VSaveValueDetail union all" _
           & "	select JID,JGridID=JID,JBillDate,JBillCode,JCustomID,JCustomCode,JCustomName, " _
           & "         JSaleType,JSaleTypeName,JDeptID,JGoodsID=JCardID,JGoodsCode=JCardCode,JGoodsName=JCardName, " _
           & "         JGridQty,JGridPrice,JDiscedPrice,JActualAmt,JGridAmt,JHandleID,JHandleCode,JHandleName " _
           & " 	from VCardSaleDetail  union all" _
           & "	select JID,JGridID,JBillDate,JBillCode,JCustomID,JCustomCode,JCustomName, " _
           & "         JSaleType,JSaleTypeName,JDeptID,JGoodsID,JGoodsCode,JGoodsName, " _
           & "         JGridQty,JGridPrice,JDiscedPrice,JActualAmt,JGridAmt,JHandleID,JHandleCode,JHandleName " _
           & " 	from VGoodSaleDetail union all" _
           & "	select JID,JGridID,JBillDate,JBillCode,JCustomID,JCustomCode,JCustomName, " _
           & "         JSaleType,JSaleTypeName,JDeptID,JGoodsID,JGoodsCode,JGoodsName, " _
           & "         JGridQty,JGridPrice,JDiscedPrice,JActualAmt,JGridAmt,JHandleID,JHandleCode,JHandleName " _
           & " 	from VServiceSaleDetail "

        ' Union all matches columns by position, not by name, and takes the names from the first
        ' branch. A column added to one branch must go in the same place in all four.
        PRunTransCmd(sSql)

        If PSelectDSWithTrans("sysobjects", " where name = 'VServiceGoodsList'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VServiceGoodsList"
            PRunTransCmd(sSql)
        End If

        ' Turns each service sale line into the product quantities it consumes.
        ' TServiceProductRelation maps the service item to products, and JCurrentOutQty = JGridQty
        ' × JUseQty / JTotalUseQty: 2 services with JUseQty 3 and JTotalUseQty 6 give 1.0. A zero
        ' or NULL JTotalUseQty yields 0.0. Inbound and money columns are fixed at zero so the rows
        ' fit the movement union in VCurStockAcc.
        sSql = "Create view VServiceGoodsList as " _
                & " select * from         " _
                & " (select JID=0,JBillDate,JBillCode='',JBillType=1207,TStock.JDeptID,TPosBill.JStockID,TGoods.JClassID,  " _
                & " 	JGoodsID=isnull(TServiceProductRelation.JGoodsID,0), TGoods.JGoodsCode ,TGoods.JGoodsName, " _
                & "        TGoods.JModel,TGoods.JUnit,JCurrentInQty=0.0,JCurrentInPrice=0.0,JCurrentInAmt=0.0," _
                & " 	JCurrentOutQty=case when isnull(TGoods.JTotalUseQty,0)=0 then 0.0   " _
                & "	else  JGridQty*(TServiceProductRelation.JUseQty/isnull(TGoods.JTotalUseQty,0.0)) end , " _
                & "        JCurrentOutPrice=0.0,JCurrentOutAmt=0.0,JUseID=0,JChkrID=0,JSupClientID=0,JMemo='', " _
                & "        JOperType=0,JSummary='零售单据'   " _
                & " 	from TPosBill  " _
                & " 	left outer join TPosGrid on TPosGrid.JBillID=TPosBill.JID  " _
                & " 	left outer join TStock on TStock.JID=TPosBill.JStockID  " _
                & " 	left outer join TServiceProductRelation   " _
                & "         on TServiceProductRelation.JServiceItemID=TPosGrid.JGoodsID  " _
                & " 	left outer join TGoods on TGoods.JID=TServiceProductRelation.JGoodsID  " _
                & " 	where TPosBill.JSaleType=1  " _
                & " 	union all  " _
                & " 	select JID=0,JBillDate,JBillCode='',JBillType=1207,TStock.JDeptID,TPosBillHist.JStockID,  " _
                & " 	TGoods.JClassID,JGoodsID=isnull(TServiceProductRelation.JGoodsID,0), " _
                & "        TGoods.JGoodsCode ,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit, " _
                & "         JCurrentInQty=0.0,JCurrentInPrice=0.0,JCurrentInAmt=0.0, " _
                & " 	JCurrentOutQty=case when isnull(TGoods.JTotalUseQty,0)=0 then 0.0   " _
                & "	else  JGridQty*(TServiceProductRelation.JUseQty/isnull(TGoods.JTotalUseQty,0.0)) end , " _
                & "        JCurrentOutPrice=0.0,JCurrentOutAmt=0.0,JUseID=0,JChkrID=0,JSupClientID=0,JMemo='', " _
                & "        JOperType=0,JSummary='零售单据'   " _
                & " 	from TPosBillHist  " _
                & " 	left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID  " _
                & " 	left outer join TStock on TStock.JID=TPosBillHist.JStockID  " _
                & " 	left outer join TServiceProductRelation   " _
                & "         on TServiceProductRelation.JServiceItemID=TPosGridHist.JGoodsID  " _
                & " 	left outer join TGoods on TGoods.JID=TServiceProductRelation.JGoodsID  " _
                & " 	where TPosBillHist.JSaleType=1) as TServiceSaleGrid where TServiceSaleGrid.JGoodsID<>0    "

        ' The outer filter JGoodsID <> 0 removes service lines without a relation row, because
        ' isnull turned their missing product ID into 0.
        PRunTransCmd(sSql)

        '----------------------------------------------------

        'VCurStockAcc
        If PSelectDSWithTrans("sysobjects", " where name = 'VCurStockAcc'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VCurStockAcc"
            PRunTransCmd(sSql)
        End If
        ' Builds stock per year, month, department, stock and goods from three unioned sources.
        ' Opening rows come from TStockAcc, with JStockQty starting at JOpenQty. Movement rows
        ' come from VGoodsIOSList and VServiceGoodsList, with quantity in minus out. VGoodsIOSList
        ' and VCurCostPrice must already exist in the database when this runs; VServiceGoodsList
        ' was just rebuilt above.
        sSql = "Create View VCurStockAcc " _
           & "  as select VCurrentStockAcc.JYear,VCurrentStockAcc.JMonth,VCurrentStockAcc.JDeptID, " _
           & "  VCurrentStockAcc.JStockID,VCurrentStockAcc.JGoodsID,JOpenQty=sum(VCurrentStockAcc.JOpenQty), " _
           & "  JOpenAmt=sum(VCurrentStockAcc.JOpenAmt),JCurrentInQty=sum(VCurrentStockAcc.JCurrentInQty), " _
           & "  JCurrentInAmt=sum(VCurrentStockAcc.JCurrentInAmt),JCurrentOutQty=sum(VCurrentStockAcc.JCurrentOutQty), " _
           & "  JCurrentOutAmt=sum(VCurrentStockAcc.JOpenAmt)+sum(VCurrentStockAcc.JCurrentInAmt)  " _
           & "  -round(sum(VCurrentStockAcc.JStockQty*isnull(VCurCostPrice.JCostPrice,0)),2), " _
           & "  JStockQty=sum(VCurrentStockAcc.JStockQty),JStockPrice=isnull(VCurCostPrice.JCostPrice,0), " _
           & "  JStockAmt=round(sum(VCurrentStockAcc.JStockQty*isnull(VCurCostPrice.JCostPrice,0)),2) " _
           & "  from (select JYear,JMonth,JBillType=0,JDeptID,JStockID,JGoodsID,JOpenQty,JOpenAmt,JCurrentInQty=0.0," _
           & "  JCurrentInAmt=0.0,JCurrentOutQty=0.0,JCurrentOutAmt=0.0,JStockQty=JOpenQty,JStockAmt=0.0 " _
           & "  from TStockAcc " _
           & " union all " _
           & "  select JYear=year(JBillDate),JMonth=month(JBillDate),JBillType,JDeptID,JStockID,JGoodsID, " _
           & "  JOpenQty=0.0,JOpenAmt=0.0,VGoodsIOSList.JCurrentInQty,VGoodsIOSList.JCurrentInAmt," _
           & "  JCurrentOutQty,JCurrentOutAmt=0.0,JStockQty=JCurrentInQty-JCurrentOutQty, " _
           & "  JStockAmt=0.0 from VGoodsIOSList " _
           & "  where year(JBillDate)=(select JPara from TSystemPara where JID=41006) " _
           & "  and month(JBillDate)=(select JPara from TSystemPara where JID=41007)" _
           & "		union all" _
           & "  select JYear=year(JBillDate),JMonth=month(JBillDate),JBillType,JDeptID,JStockID,JGoodsID, " _
           & "  JOpenQty=0.0,JOpenAmt=0.0,VServiceGoodsList.JCurrentInQty,VServiceGoodsList.JCurrentInAmt," _
           & "  JCurrentOutQty,JCurrentOutAmt=0.0,JStockQty=JCurrentInQty-JCurrentOutQty, " _
           & "  JStockAmt=0.0 from VServiceGoodsList " _
           & "  where year(JBillDate)=(select JPara from TSystemPara where JID=41006) " _
           & "  and month(JBillDate)=(select JPara from TSystemPara where JID=41007)" _
           & " )  " _
           & "  as VCurrentStockAcc left outer join VCurCostPrice on VCurCostPrice.JDeptID=VCurrentStockAcc.JDeptID  " _
           & "  and VCurCostPrice.JGoodsID=VCurrentStockAcc.JGoodsID  " _
           & "  group by VCurrentStockAcc.JYear,VCurrentStockAcc.JMonth,VCurrentStockAcc.JDeptID, " _
           & "  VCurrentStockAcc.JStockID,VCurrentStockAcc.JGoodsID,VCurCostPrice.JCostPrice "

        ' Movements are kept only for the year and month held in TSystemPara rows 41006 and 41007;
        ' a subquery returning several rows raises an error. Opening rows have no period filter.
        ' Stock value is quantity × cost price rounded to 2 places, and JCurrentOutAmt = opening
        ' amount + inbound amount − stock value: 100 + 50 with 6 left at cost 15 gives 90 and 60.
        ' A goods item with no price row groups under a NULL price and is valued at 0.
        PRunTransCmd(sSql)


    End Sub


End Class
