' Upgrades an existing SQL Server database for 7.4 in three dated steps, each built from SQL text
' passed to PRunTransCmd. Columns are added only when their table exists and the column does not.
' Existing rows are then back-filled by an UPDATE. Views are rebuilt by looking the name up in
' sysobjects through PSelectDSWithTrans, dropping any match, and issuing CREATE VIEW. Permission
' rows are seeded by loading the shared iArr1, iArr2 and iArr3 fields as equal-length arrays and
' passing them to PInsUserFuncValue or PInsUserGroupFuncValue. Order matters: a column must exist
' before the UPDATE that fills it and before any view that selects it, within a step and across
' steps.
Partial Public Class AccountSet

#Region "数据库7.4"

    ''' <summary>
    ''' Runs the 20080105 step, with no early exit and statements executed in order. It seeds a
    ''' department parameter and adds and back-fills three columns. It creates the card-replacement
    ''' table and its view, and reseeds the custom field names. It registers function rights and
    ''' bill info for ID 1903. It rebuilds the supplier agreed-price view, which reads a column
    ''' added earlier in this same method.
    ''' </summary>
    Private Sub PAfterCreate7_4_20080105()
        '在写单时，是否允许正负库存时，提示“库存不足,是否继续？” 
        Call PInsTDeptParaValue(7027, 1)

        'TSupClientGoodsPrice（供应商协议价格）添加字段：含税单价
        Dim strSql As String = "if exists (Select * From sysobjects where name ='TSupClientGoodsPrice')  " & _
                               " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JDefaultTaxPrice' and id = (Select id From sysobjects  " & _
                               " where name ='TSupClientGoodsPrice')) ALTER TABLE TSupClientGoodsPrice ADD JDefaultTaxPrice decimal(18,6) DEFAULT 0 "
        ' The nested IF makes the ALTER repeatable. The outer test skips it when
        ' TSupClientGoodsPrice does not exist. The inner test skips it when syscolumns already
        ' lists JDefaultTaxPrice under that table's id, so a second run does not fail on a
        ' duplicate column.
        Call PRunTransCmd(strSql)

        ' SQL Server leaves a newly added nullable column NULL in existing rows even when it has a
        ' DEFAULT, so this back-fills them. With no WHERE clause every row is set, e.g. a row with
        ' JDefaultPrice 12.5 ends with JDefaultTaxPrice 12.5.
        strSql = "update TSupClientGoodsPrice set JDefaultTaxPrice=JDefaultPrice "
        Call PRunTransCmd(strSql)

        ' Same guarded pattern for TSupClient.JParentID. The unfiltered UPDATE that follows sets
        ' JParentID to 0 on every row, including any row that held another value before this ran.
        strSql = "if exists (Select * From sysobjects where name ='TSupClient')  " & _
                  " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JParentID' and id = (Select id From sysobjects  " & _
                  " where name ='TSupClient')) ALTER TABLE TSupClient ADD JParentID int DEFAULT 0 "
        Call PRunTransCmd(strSql)

        strSql = "update TSupClient set JParentID=0 "
        Call PRunTransCmd(strSql)

        strSql = "if exists (Select * From sysobjects where name ='TMemberCard')  " & _
                  " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JOldCardID' and id = (Select id From sysobjects  " & _
                  " where name ='TMemberCard')) ALTER TABLE TMemberCard ADD JOldCardID int DEFAULT 0 "
        ' JOldCardID is added to TMemberCard here. The replacement table created below keeps the
        ' old and new card IDs of each exchange in separate columns.
        Call PRunTransCmd(strSql)

        strSql = "update TMemberCard set JOldCardID=0 "
        Call PRunTransCmd(strSql)

        '创建换卡单据表
        strSql = "CREATE TABLE TMemberCardReplace ( " & _
                      "  JID int IDENTITY (1, 1) PRIMARY KEY, " & _
                      "  JBillDate datetime, " & _
                      " JDeptID int default 0, " & _
                      "JBillType int default 0, " & _
                      "JCardType int default 0, " & _
                      "JOldCardID int default 0, " & _
                      "JNewCardID int default 0, " & _
                      "JReplaceReason varchar (100) default '', " & _
                      "  JHandleID int default 0, " & _
                      "JInputrID int default 0, " & _
                      "JChkrID int default 0, " & _
                      "JMemo varchar (200) default '', " & _
                      "     JUseID int default 0 " & _
                      ") " & _
                      "  "
        ' Creates the table that the VMemberCardReplace view at the end of this method reads. JID
        ' comes from IDENTITY starting at 1. Every other column has a default, so an insert naming
        ' only some columns gets 0 or an empty string for the rest.
        Call PRunTransCmd(strSql)

        '零售换货时，显示6、7价，在TBodyCol表中添加单价6、单价7
        strSql = "insert into tbodycol values(30900,115,'JSale6Price','单价6','单价6',80,1,1,0) " & _
                 "insert into tbodycol values(30900,120,'JSale7Price','单价7','单价7',80,1,1,0) "
        ' Both INSERTs travel in one command string and fill TBodyCol positionally. The nine
        ' values must therefore match TBodyCol's column count and order, and both rows share the
        ' first value 30900.
        Call PRunTransCmd(strSql)

        '零售价格设置其它字段修改字段名
        If PSelectDSWithTrans("sysobjects", " where name = 'TCustomFieldsName'").Tables(0).Rows.Count > 0 Then
            ' Reached only when the sysobjects lookup by name returns a row. Dropping the table
            ' discards any custom names saved earlier, so afterwards it holds just the seven rows
            ' inserted below.
            strSql = "drop TABLE TCustomFieldsName"
            Call PRunTransCmd(strSql)
        End If
        ' JID is the primary key and is not an IDENTITY, so each seed insert supplies it and a
        ' repeated JID is rejected. JFieldName and JFieldName2 hold two spellings of one field:
        ' equal in the first two seed rows, different from the third on, e.g. JSalePrice3 versus
        ' JSale3Price.
        strSql = "CREATE TABLE TCustomFieldsName(   " & _
                 "  JID int not null,     " & _
                 "   JFieldName varchar(60) default '' , " & _
                 "     JFieldName2 varchar(60) default '' ,  " & _
                 "  JSystemName varchar(60) default '' ,	  " & _
                 "    JCustomName varchar(60) default '' ,  " & _
                 "  PRIMARY KEY(JID)) " & _
                 " "
        Call PRunTransCmd(strSql)
        '添加系统默认项(比如：商品档案：零售价调整成零售价)
        strSql = "insert into TCustomFieldsName values(12429,'JPointSalePrice','JPointSalePrice','零售价','零售价')  " & _
                 " insert into TCustomFieldsName values(12430,'JWholesaleprice','JWholesaleprice','批发价','批发价')  " & _
                 " insert into TCustomFieldsName values(12431,'JSalePrice3','JSale3Price','会员价','会员价')  " & _
                 " insert into TCustomFieldsName values(12432,'JSalePrice4','JSale4Price','单价4','单价4')  " & _
                 " insert into TCustomFieldsName values(12433,'JSalePrice5','JSale5Price','单价5','单价5')  " & _
                 " insert into TCustomFieldsName values(12449,'JSalePrice6','JSale6Price','单价6','单价6')  " & _
                 " insert into TCustomFieldsName values(12450,'JSalePrice7','JSale7Price','单价7','单价7')  " & _
                 " "
        ' Seeds seven rows, IDs 12429 to 12433 then 12449 and 12450. In each row the custom name
        ' starts out equal to the system name.
        Call PRunTransCmd(strSql)

        'TUserFuncValue表 Insert function data '供应商商品协议价格
        iArr1 = New Integer(1) {1, 1}
        ' iArr1, iArr2 and iArr3 are shared fields that every permission call in this region
        ' reloads before use. They are built as parallel arrays of equal length. New Integer(1)
        ' gives an upper bound of 1, i.e. two elements.
        iArr2 = New Integer(1) {30186, 80014}
        iArr3 = New Integer(1) {35010, 35010}
        Call PInsUserFuncValue(iArr1, iArr2, iArr3)

        'TUserGroupFuncValue表 Insert function data '供应商商品协议价格
        iArr1 = New Integer(3) {1, 2, 1, 2}
        ' Four entries for the group table: 30186 and 80014 each appear once with 1 and once with
        ' 2 in iArr1, all paired with 35010.
        iArr2 = New Integer(3) {30186, 30186, 80014, 80014}
        iArr3 = New Integer(3) {35010, 35010, 35010, 35010}
        Call PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        'TUserFuncValue表 Insert function data '会员卡槽换卡
        iArr1 = New Integer(6) {1, 1, 1, 1, 1, 1, 1}
        iArr2 = New Integer(6) {1903, 1903, 1903, 1903, 1903, 1903, 1903}
        ' Seven entries, all for 1903 and all with 1 in iArr1, one for each iArr3 value.
        ' Integer(6) gives indexes 0 to 6.
        iArr3 = New Integer(6) {35010, 35020, 35030, 35040, 35050, 35051, 35060}
        Call PInsUserFuncValue(iArr1, iArr2, iArr3)

        'TUserGroupFuncValue表 Insert function data '会员卡槽换卡
        iArr1 = New Integer(13) {1, 1, 1, 1, 1, 1, 1, 2, 2, 2, 2, 2, 2, 2}
        iArr2 = New Integer(13) {1903, 1903, 1903, 1903, 1903, 1903, 1903, 1903, 1903, 1903, 1903, 1903, 1903, 1903}
        ' Fourteen entries: the same seven iArr3 values for 1903, repeated for iArr1 values 1 and
        ' 2, following the pairing used for the supplier price rights above.
        iArr3 = New Integer(13) {35010, 35020, 35030, 35040, 35050, 35051, 35060, 35010, 35020, 35030, 35040, 35050, 35051, 35060}
        Call PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        '在单据信息表中添加会员卡槽
        strSql = " if not Exists (select * from TBillInfo where JID =1903) " & _
                 "insert into TBillInfo values(1903,'充值卡换卡','MR',0) "
        ' The lookup on JID 1903 keeps a rerun from inserting a second TBillInfo row. The insert
        ' is positional, four values in TBillInfo's column order.
        Call PRunTransCmd(strSql)

        '添加会员卡槽编号
        Call PInsTBillNumber(1903)

        '创建视图供应商协议价格(用于显示范围为其协议供应商的商品)
        If PSelectDSWithTrans("sysobjects", " where name = 'VSupClientGoodsPrice'").Tables(0).Rows.Count > 0 Then
            ' Dropping first lets the CREATE VIEW below succeed on databases that already have the
            ' view, and replaces its definition with this text.
            strSql = " Drop View VSupClientGoodsPrice"
            Call PRunTransCmd(strSql)
        End If
        ' Selects JDefaultTaxPrice, so it must run after that column is added at the start of this
        ' method. JMultiUnitID 0 takes barcode and unit from TGoods; any other value takes them
        ' from the TMultiUnit row matching both the goods ID and that ID. For example, 5 shows the
        ' unit of TMultiUnit row 5 for the same goods, and NULL if no such row exists.
        strSql = "Create view VSupClientGoodsPrice  " &
                 " as SELECT TSupClientGoodsPrice.JID,TSupClientGoodsPrice.JSupClientID,   " &
                 " JSupClientName=TSupClient.JSupClientName,TSupClientGoodsPrice.JGoodsID,   " &
                 " TGoods.JGoodsCode,   " &
                 " JBarCode=case TSupClientGoodsPrice.JMultiUnitID when 0 then TGoods.JBarCode else TMultiUnit.JBarCode end,   " &
                 " TGoods.JGoodsName,        " &
                 " TGoods.JModel,      " &
                 " JUnit=case TSupClientGoodsPrice.JMultiUnitID when 0 then TGoods.JUnit else TMultiUnit.JUnit end,    " &
                 " TSupClientGoodsPrice.JDefaultPrice,         " &
                 " TSupClientGoodsPrice.JDefaultTaxPrice," &
                 " TSupClientGoodsPrice.JMultiUnitID    " &
                 " FROM TSupClientGoodsPrice" &
                 " LEFT OUTER JOIN        " &
                 " TGoods ON TGoods.JID = TSupClientGoodsPrice.JGoodsID        " &
                 " LEFT OUTER JOIN TSupClient on TSupClientGoodsPrice.JSupClientID= TSupClient.JID     " &
                 " left outer join TMultiUnit on TMultiUnit.JGoodsID=TSupClientGoodsPrice.JGoodsID" &
                 "                            and TMultiUnit.JID=TSupClientGoodsPrice.JMultiUnitID "
        Call PRunTransCmd(strSql)
        '创建换卡单据表视图
        If PSelectDSWithTrans("sysobjects", " where name = 'VMemberCardReplace'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VMemberCardReplace"
            Call PRunTransCmd(strSql)
        End If
        ' Joins TMembercard twice (old and new aliases) so each bill shows both card codes, and
        ' TUser twice for inputter and checker. Names are set to an empty string when their ID is
        ' 0 rather than left to the outer join. The JCardType CASE covers only 1 and 2, and the
        ' JUseID CASE only -1 and 0. With no ELSE, any other value yields NULL, e.g. JUseID 1
        ' gives a NULL JUseState.
        strSql = "CREATE view VMemberCardReplace " & _
                   " as select  " & _
                   "  TMemberCardReplace.JID, " & _
                   "  TMemberCardReplace.JBillDate," & _
                   "  TMemberCardReplace.JDeptID," & _
                   " TMemberCardReplace.JBillType," & _
                   " JDeptName =case TMemberCardReplace.JDeptID when 0 then '' else TDepartment.JClassName end," & _
                   " TMemberCardReplace.JCardType," & _
                   " JCardName =case TMemberCardReplace.JCardType when 1 then '储值卡' when 2 then '会员卡' end," & _
                   " TMemberCardReplace.JOldCardID," & _
                   " JOldCardCode = TOldMembercard.JEmpCode," & _
                   " TMemberCardReplace.JNewCardID," & _
                   " JNewCardCode =TNewMembercard.JEmpCode," & _
                   " TMemberCardReplace.JReplaceReason,  " & _
                   " TMemberCardReplace.JHandleID," & _
                   " JHandleName =case TMemberCardReplace.JHandleID when 0 then '' else TEmployee.JEmpName end," & _
                   " TMemberCardReplace.JInputrID," & _
                   " JInputrName =case TMemberCardReplace.JInputrID when 0 then '' else TUser.JUserName end," & _
                   " TMemberCardReplace.JChkrID," & _
                   " JChkrName =case TMemberCardReplace.JChkrID when 0 then '' else TChkUser.JUserName end," & _
                   " TMemberCardReplace.JMemo,     " & _
                   " TMemberCardReplace.JUseID," & _
                   " JUseState =case TMemberCardReplace.JUseID when -1 then '作废' when 0 then '' end" & _
                   " from TMemberCardReplace" & _
                   " left outer join TMembercard as TOldMembercard on TMemberCardReplace.JOldCardID =TOldMembercard.JID" & _
                   " left outer join TMembercard as TNewMembercard on TMemberCardReplace.JNewCardID =TNewMembercard.JID" & _
                   " left outer join TDepartment on TMemberCardReplace.JDeptID =TDepartment.JID" & _
                   " left outer join TEmployee on TMemberCardReplace.JHandleID =TEmployee.JID" & _
                   " left outer join TUser on TMemberCardReplace.JInputrID =TUser.JID" & _
                   " left outer join TUser as TChkUser on TMemberCardReplace.JChkrID =TChkUser.JID "
        Call PRunTransCmd(strSql)


    End Sub

    ''' <summary>
    ''' Runs the 20080111 step. It adds three TBodyCol layout rows, and adds and back-fills one
    ''' TShiftClrBill column and two TShiftRecordGrid columns. It then rebuilds the stock-in balance
    ''' view used by the purchase query.
    ''' </summary>
    Private Sub PAfterCreate7_4_20080111()
        '添加销售货单默认摆放列的 "颜色和尺码"
        Dim strSql As String = "If Not Exists (select * from TBodyCol where JFunctionID=1408 and JFieldName='JAuxAttName1') " & _
                 "insert into tbodycol values(1408,41,'JAuxAttName1','颜色','颜色',50,1,1,0) "
        ' The check matches on JFunctionID and JFieldName, not on the position value. A rerun
        ' therefore leaves one JAuxAttName1 row for 1408 even if that row's position was changed
        ' in the meantime.
        Call PRunTransCmd(strSql)
        strSql = "If Not Exists (select * from TBodyCol where JFunctionID=1408 and JFieldName='JAuxAttName2') " & _
                 "insert into tbodycol values(1408,42,'JAuxAttName2','尺码','尺码',50,1,1,0)"
        Call PRunTransCmd(strSql)

        '添加零售结算明细默认摆放列 "收款员2"
        strSql = "insert into TBodyCol values(1509,15,'JPosOperatorName2','收款员','收款员',25,1,1,1) "
        Call PRunTransCmd(strSql)
        '在TShiftClrBill中添加JClearType字段
        strSql = "if exists (Select * From sysobjects where name ='TShiftClrBill')  " & _
                  " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JClearType' and id = (Select id From sysobjects  " & _
                  " where name ='TShiftClrBill')) ALTER TABLE TShiftClrBill ADD JClearType int DEFAULT 0 "
        Call PRunTransCmd(strSql)
        ' Every row present when this runs gets 1. Later inserts that leave JClearType out get the
        ' column default 0 instead.
        strSql = "update TShiftClrBill set JClearType=1 "
        Call PRunTransCmd(strSql)

        '在TShiftRecordGrid中添加JPosOperatorID2，JTeamDescID
        strSql = "if exists (Select * From sysobjects where name ='TShiftRecordGrid')  " & _
                  " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JPosOperatorID2' and id = (Select id From sysobjects  " & _
                  " where name ='TShiftRecordGrid')) " & _
                  " ALTER TABLE TShiftRecordGrid ADD JPosOperatorID2 int DEFAULT 0 "
        ' Same test as the other guarded ALTERs, only split over more lines: the table must be
        ' present and the column absent.
        Call PRunTransCmd(strSql)
        strSql = "update TShiftRecordGrid set JPosOperatorID2=0 "
        Call PRunTransCmd(strSql)

        strSql = "if exists (Select * From sysobjects where name ='TShiftRecordGrid')  " & _
                  " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JTeamDescID' and id = (Select id From sysobjects  " & _
                  " where name ='TShiftRecordGrid')) ALTER TABLE TShiftRecordGrid ADD JTeamDescID int DEFAULT 0 "
        Call PRunTransCmd(strSql)
        ' Unlike the updates above, this touches only NULL rows. Right after the ALTER, those are
        ' exactly the rows that existed before the column was added, and a rerun leaves values
        ' already set alone.
        strSql = "update TShiftRecordGrid set JTeamDescID=0 where JTeamDescID is null "
        Call PRunTransCmd(strSql)

        '采购进货_流量表   采购查询报表添加 "商品大类" 对应视图 (查询)
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxLFlowPurchStatus2'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VAuxLFlowPurchStatus2"
            Call PRunTransCmd(strSql)
        End If
        ' VStockInBill sums TStockIOGridAux.JAuxQty per bill of type 1299, goods and attribute
        ' pair. It keeps only JUseID of 0 or more, in departments whose TDeptPara row for
        ' parameter 7007 has JPara 1. VPurchBill sums type-1102 rows whose JUseBillType is 1299,
        ' grouped per referenced bill (JUseID) and the same keys. The join needs all four keys to
        ' match, so a line with NULL attribute IDs finds no match and gets JCarryOutQty 0.
        strSql = "CREATE VIEW VAuxLFlowPurchStatus2  " & _
                    " as select JBillID=VStockInBill.JID,VStockInBill.JGoodsID,VStockInBill.JAuxAttID1," & _
                    "JClassCode1=isnull(TGoodsAuxAtt1.JClassCode,''),  " & _
                    " JClassName1=isnull(TGoodsAuxAtt1.JClassName,''),VStockInBill.JAuxAttID2," & _
                    "JClassCode2=isnull(TGoodsAuxAtt2.JClassCode,''),  " & _
                    " JClassName2=isnull(TGoodsAuxAtt2.JClassName,''),VStockInBill.JAuxQty," & _
                    "JCarryOutQty=isnull(VPurchBill.JAuxQty,0),  " & _
                    " JBalanceQty=case VStockInBill.JRedKey when 0 then case when VStockInBill.JAuxQty>isnull(VPurchBill.JAuxQty,0)   " & _
                    " then VStockInBill.JAuxQty-isnull(VPurchBill.JAuxQty,0) else 0 end else  " & _
                    " case when VStockInBill.JAuxQty<isnull(VPurchBill.JAuxQty,0)   " & _
                    " then VStockInBill.JAuxQty-isnull(VPurchBill.JAuxQty,0) else 0 end end,  " & _
                    " JCarryOutStatus=case VStockInBill.JRedKey when 0 then  " & _
                    " case when VStockInBill.JAuxQty>isnull(VPurchBill.JAuxQty,0) then 0 else 1 end else   " & _
                    " case when VStockInBill.JAuxQty<isnull(VPurchBill.JAuxQty,0) then 0 else 1 end end   " & _
                    " from (select TStockIOBill.JID,TStockIOBill.JBillType,JRedKey=TStockIOBill.JRedKey,TStockIOBill.JUseID,TStockIOGridAux.JGoodsID, " & _
                    "      TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2,JAuxQty=sum(TStockIOGridAux.JAuxQty) " & _
                    "      from TStockIOBill " & _
                    "      left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
                    "      group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JRedKey,TStockIOBill.JOperType,TStockIOBill.JDeptID, " & _
                    "      TStockIOBill.JUseID,TStockIOGridAux.JGoodsID,TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2 " & _
                    "      having TStockIOBill.JBillType=1299 and TStockIOBill.JDeptID " & _
                    "       in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) and TStockIOBill.JUseID>=0)  " & _
                    " as VStockInBill  " & _
                    " left outer join " & _
                    "       (select TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGridAux.JGoodsID, " & _
                    "      TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2,JAuxQty=sum(TStockIOGridAux.JAuxQty) " & _
                    "      from TStockIOBill  " & _
                    "      left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
                    "      group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGridAux.JGoodsID, " & _
                    "      TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2 " & _
                    "      having TStockIOBill.JBillType in (1102) and TStockIOBill.JUseBillType=1299 and TStockIOBill.JUseID>0) " & _
                    "      as VPurchBill on VPurchBill.JUseID=VStockInBill.JID and VPurchBill.JGoodsID=VStockInBill.JGoodsID " & _
                    "      and VPurchBill.JAuxAttID1=VStockInBill.JAuxAttID1 and VPurchBill.JAuxAttID2=VStockInBill.JAuxAttID2  " & _
                    " left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=VStockInBill.JAuxAttID1  " & _
                    " left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=VStockInBill.JAuxAttID2  "
        ' With JRedKey 0, balance is stock-in minus carried-out, floored at 0, and status becomes
        ' 1 once carried-out reaches stock-in. For example, 10 in and 4 out gives balance 6,
        ' status 0; 10 out gives 0 and 1. Any other JRedKey mirrors the test for negative
        ' quantities: -10 in and -4 out gives -6 and 0, and -10 out gives 0 and 1.
        Call PRunTransCmd(strSql)
    End Sub

    ''' <summary>
    ''' Runs the 20080118 step. It adds the clearing-time column to TShiftClrBill and seven
    ''' tax-inclusive price columns to TGoods, each seeded from its untaxed counterpart. It then
    ''' rebuilds three query views.
    ''' </summary>
    Private Sub PAfterCreate7_4_20080118()
        '在TShiftClrBill添加JPosClrBillDate 为清零实际时间，JBillDate为添加单据的时间 (执行及查询)
        Dim strSql As String = "if exists (Select * From sysobjects where name ='TShiftClrBill')  " & _
                  " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JPosClrBillDate' and id = (Select id From sysobjects  " & _
                  " where name ='TShiftClrBill')) ALTER TABLE TShiftClrBill ADD JPosClrBillDate datetime DEFAULT getdate() "
        ' The getdate() default stamps later inserts that leave the column out with their insert
        ' time. The UPDATE that follows gives pre-existing rows, which the ALTER leaves NULL, the
        ' time of this upgrade instead.
        Call PRunTransCmd(strSql)
        strSql = "update TShiftClrBill set JPosClrBillDate=getdate() where JPosClrBillDate is null "
        Call PRunTransCmd(strSql)

        '商品档案 增加 含税零售价  JTaxPointSalePrice  含税批发  JTaxWholesalePrice (执行及查询)
        strSql = "if exists (Select * From sysobjects where name ='TGoods')  " & _
                  " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JTaxPointSalePrice' and id = (Select id From sysobjects  " & _
                  " where name ='TGoods')) " & _
                  "ALTER TABLE TGoods ADD JTaxPointSalePrice decimal(18,6) DEFAULT 0 "
        ' Each tax-inclusive price column is added by a guarded ALTER and then copied from its
        ' untaxed column by an unfiltered UPDATE, so the two match on every goods row afterwards.
        ' For example, JPointSalePrice 9.9 gives JTaxPointSalePrice 9.9. Each UPDATE must follow
        ' its own ALTER, or it would name a column that does not exist yet.
        Call PRunTransCmd(strSql)

        strSql = "Update TGoods set JTaxPointSalePrice =JPointSalePrice "
        Call PRunTransCmd(strSql)
        strSql = "if exists (Select * From sysobjects where name ='TGoods')  " & _
                  " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JTaxWholesalePrice' and id = (Select id From sysobjects  " & _
                  " where name ='TGoods')) " & _
                  "ALTER TABLE TGoods ADD JTaxWholesalePrice decimal(18,6) DEFAULT 0 "
        Call PRunTransCmd(strSql)

        strSql = "Update TGoods set JTaxWholesalePrice =JWholesalePrice "
        Call PRunTransCmd(strSql)

        ' 增加 含税会员价  JTaxSale3Price 
        strSql = "if exists (Select * From sysobjects where name ='TGoods')  " & _
                  " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JTaxSale3Price' and id = (Select id From sysobjects  " & _
                  " where name ='TGoods')) " & _
                  "ALTER TABLE TGoods ADD JTaxSale3Price decimal(18,6) DEFAULT 0 "
        Call PRunTransCmd(strSql)
        ' The same ALTER-then-copy pair repeats for JSale3Price through JSale7Price. Each pair
        ' reads only its own source column, so the order among pairs is free, but each ALTER must
        ' precede its UPDATE.
        strSql = "Update TGoods set JTaxSale3Price =JSale3Price "
        Call PRunTransCmd(strSql)

        '增加 含税单价4  JTaxSale4Price    
        strSql = "if exists (Select * From sysobjects where name ='TGoods')  " & _
                  " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JTaxSale4Price' and id = (Select id From sysobjects  " & _
                  " where name ='TGoods')) " & _
                  "ALTER TABLE TGoods ADD JTaxSale4Price decimal(18,6) DEFAULT 0 "
        Call PRunTransCmd(strSql)
        strSql = "Update TGoods set JTaxSale4Price =JSale4Price "
        Call PRunTransCmd(strSql)

        '增加 含税单价5  JTaxSale5Price 
        strSql = "if exists (Select * From sysobjects where name ='TGoods')  " & _
                  " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JTaxSale5Price' and id = (Select id From sysobjects  " & _
                  " where name ='TGoods')) " & _
                  "ALTER TABLE TGoods ADD JTaxSale5Price decimal(18,6) DEFAULT 0 "
        Call PRunTransCmd(strSql)
        strSql = "Update TGoods set JTaxSale5Price =JSale5Price "
        Call PRunTransCmd(strSql)

        '增加 含税单价6  JTaxSale6Price 
        strSql = "if exists (Select * From sysobjects where name ='TGoods')  " & _
                  " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JTaxSale6Price' and id = (Select id From sysobjects  " & _
                  " where name ='TGoods')) " & _
                  "ALTER TABLE TGoods ADD JTaxSale6Price decimal(18,6) DEFAULT 0 "
        Call PRunTransCmd(strSql)
        strSql = "Update TGoods set JTaxSale6Price =JSale6Price "
        Call PRunTransCmd(strSql)

        '增加 含税单价7  JTaxSale7Price 
        strSql = "if exists (Select * From sysobjects where name ='TGoods')  " & _
                  " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JTaxSale7Price' and id = (Select id From sysobjects  " & _
                  " where name ='TGoods')) " & _
                  "ALTER TABLE TGoods ADD JTaxSale7Price decimal(18,6) DEFAULT 0 "
        Call PRunTransCmd(strSql)
        strSql = "Update TGoods set JTaxSale7Price =JSale7Price "
        Call PRunTransCmd(strSql)

        '零售清收历史表视图
        If PSelectDSWithTrans("sysobjects", " where name = 'VShiftClrGridBrow'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VShiftClrGridBrow"
            Call PRunTransCmd(strSql)
        End If
        ' Selects TShiftRecordGrid.JTeamDescID, which the 20080111 step adds, so this view can be
        ' created only once that column exists. The WHERE tests grid columns only, dropping grid
        ' rows not linked to both a clear bill and a shift record bill. Settlement ID 0 gets a
        ' fixed label instead of a TPosSettlement name.
        strSql = "Create view VShiftClrGridBrow as " & _
                     " SELECT TShiftRecordGrid.JID,  " & _
                     " TShiftRecordGrid.JBillID," & _
                     " TShiftRecordGrid.JShiftClrBillID,  " & _
                     " TShiftClrBill.JBillDate," & _
                     " TShiftClrBill.JBillCode," & _
                     " TShiftClrBill.JDeptID," & _
                     " TShiftClrBill.JPosOperatorID, " & _
                     " JPosOperatorCode =case TShiftClrBill.JPosOperatorID when 0 then '' else TUser.JUserCode end," & _
                     " JPosOperatorName =case TShiftClrBill.JPosOperatorID when 0 then '' else TUser.JUserName end," & _
                     " TShiftRecordGrid.JSettlementID,  " & _
                     " JSettlementName =case TShiftRecordGrid.JSettlementID when 0 then '团购' else TPosSettlement.JClassName end," & _
                     " TShiftRecordGrid.JSettleAmt,  " & _
                     " TShiftRecordGrid.JClrAmt,  " & _
                     " JDebitAmt=case " & _
                     "           when TShiftRecordGrid.JSettleAmt>TShiftRecordGrid.JClrAmt then 0 " & _
                     "           else TShiftRecordGrid.JClrAmt-TShiftRecordGrid.JSettleAmt end ,  " & _
                     " JCreditAmt=case " & _
                     "           when TShiftRecordGrid.JSettleAmt<TShiftRecordGrid.JClrAmt then 0 " & _
                     "           else TShiftRecordGrid.JSettleAmt-TShiftRecordGrid.JClrAmt end ," & _
                     " TShiftClrBill.JInputrID,TShiftClrBill.JChkrID," & _
                     " TShiftRecordBill.JBeginTime," & _
                     " TShiftRecordBill.JEndTime," & _
                     " TShiftRecordGrid.JMemo,TShiftRecordGrid.JTeamDescID," & _
                     " TShiftClrBill.JUseID" & _
                     " FROM TShiftRecordGrid " & _
                     " LEFT OUTER JOIN TShiftClrBill ON TShiftRecordGrid.JShiftClrBillID=TShiftClrBill.JID" & _
                     " LEFT OUTER JOIN TShiftRecordBill ON TShiftRecordBill.JID=TShiftRecordGrid.JBillID" & _
                     " LEFT OUTER JOIN TUser ON TUser.JID = TShiftClrBill.JPosOperatorID" & _
                     " LEFT OUTER JOIN TPosSettlement ON TPosSettlement.JID = TShiftRecordGrid.JSettlementID" & _
                     " where TShiftRecordGrid.JShiftClrBillID<>0 " & _
                     " and TShiftRecordGrid.JBillID<>0 "
        ' JDebitAmt and JCreditAmt split the gap between cleared and settled amounts, so at most
        ' one is non-zero. Settled 100 and cleared 120 gives debit 20, credit 0; settled 120 and
        ' cleared 100 gives debit 0, credit 20; equal amounts give 0 for both.
        Call PRunTransCmd(strSql)

        '查询的往来发生表=VBillSettlementList   添加过滤条件
        If PSelectDSWithTrans("sysobjects", " where name = 'VBillSettlementList'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VBillSettlementList"
            Call PRunTransCmd(strSql)
        End If
        ' The inner TStockIOBill unions four sources: listed stock bills net of escrow; a second
        ' row for the escrow amount under JTransportID when that is above 0; linked 1199 or 1299
        ' return bills, carrying the related bill's code as JBillRelationCode; and retail bills
        ' with a client from TPosBill and TPosBillHist, typed 1207 and given their TStock's
        ' department. For example, JBillAmt 1000, JEscrowAmt 200 and JTransportID 7 yield 800 for
        ' the client and 200 for party 7.
        strSql = "Create  View VBillSettlementList " & _
                 "                 as select " & _
                 "                 TStockIOBill.JID," & _
                  "                 TStockIOBill.JBillType," & _
                  "                 TStockIOBill.JBillRelationCode," & _
                  "                  TStockIOBill.JDeptID,    " & _
                  "	JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName," & _
                  "                TStockIOBill.JSupClientID,         " & _
                  " TSupClient.JSupClientCode,TSupClient.JSupClientName," & _
                  "                TStockIOBill.JBillDate,  " & _
                  "                TStockIOBill.JBillCode," & _
                  "                TStockIOBill.JBillAmt," & _
                  "                JClrID=isnull(TmpPayCollectBill.JID,0), " & _
                  "                JClrBillType=isnull(TmpPayCollectBill.JBillType,0)," & _
                  "                JClrDate=TmpPayCollectBill.JBillDate," & _
                  "                JClrCode=isnull(TmpPayCollectBill.JBillCode,'')," & _
                  "                JClrAmt=isnull(TmpPayCollectBill.JCurClrAmt,0.0)+isnull(TmpPayCollectBill.JCurDiscAmt,0.0)" & _
                  "              +isnull(TmpPayCollectBill.JCurExpensesAmt,0.0) " & _
                  "                 from  " & _
                  "                     (select JID,JBillType,JBillCode as JBillRelationCode,JDeptID,JSupClientID, " & _
                  "                     JBillDate,JBillCode,JBillAmt=JBillAmt-JEscrowAmt from TStockIOBill where JUseID>=0 and  " & _
                  "                      (JBillType in (1101,1201,1109,1209) or (JBillType in (1199,1299) and JRelationID=0))" & _
                  "                     union all " & _
                  "                     select JID,JBillType,JBillCode as JBillRelationCode,JDeptID,JSupClientID=JTransportID, " & _
                  "                     JBillDate,JBillCode,JBillAmt=JEscrowAmt from TStockIOBill where JUseID>=0 and  " & _
                  "                      (JBillType in (1101,1201,1109,1209) or (JBillType in (1199,1299) and JRelationID=0))" & _
                  "                     and JTransportID>0" & _
                  "                     union all " & _
                  "                     select TStockBackBill.JID,TStockBackBill.JBillType,TStockIOBill.JBillCode " & _
                  "                      as JBillRelationCode,TStockBackBill.JDeptID,TStockBackBill.JSupClientID, " & _
                  "                     TStockBackBill.JBillDate,TStockBackBill.JBillCode,TStockBackBill.JBillAmt " & _
                  "                      from TStockIOBill as TStockBackBill " & _
                  "                     left outer join TStockIOBill on TStockBackBill.JRelationID=TStockIOBill.JID" & _
                  "                     where TStockBackBill.JUseID>=0 and ((TStockBackBill.JBillType=1299" & _
                  "                     and TStockBackBill.JRelationID>0) or (TStockBackBill.JBillType=1199 " & _
                  "                      and TStockBackBill.JRelationID>0))" & _
                  "                  union all" & _
                  "                  select TPosBill.JID,TPosBill.JBillType,TPosBill.JBillCode as JBillRelationCode," & _
                  "            JDeptID=TStock.JDeptID,TPosBill.JSupClientID," & _
                  "                  TPosBill.JBillDate,TPosBill.JBillCode,TPosBill.JBillAmt" & _
                  "                  from " & _
                  "                   (select JID,JMachineID,JStockID,JBillType=1207,JBillDate,JBillCode=CONVERT(varchar(20),JSequenceID)+'[零售单据]'," & _
                  "                  JSupClientID,JDeptID=0,JSecondDeptID=0,JUseID=0,JBillAmt" & _
                  "                  from TPosBill where JSupClientID >0" & _
                  "                  union all " & _
                  "                   select JID=JBillID,JMachineID,JStockID,JBillType=1207,JBillDate,JBillCode=CONVERT(varchar(20),JSequenceID)+'[零售单据]'," & _
                  "                  JSupClientID,JDeptID=0,JSecondDeptID=0,JUseID=0,JBillAmt" & _
                  "                  from TPosBillHist where JSupClientID >0) as TPosBill" & _
                  "                  left outer join TStock on TStock.JID=TPosBill.JStockID" & _
                  "                  ) as TStockIOBill" & _
                  "              left outer join" & _
                  "              (select TPayCollectBill.JID,TPayCollectGrid.JUseID,TPayCollectBill.JSupClientID," & _
                  "              	TPayCollectBill.JBillType,TPayCollectBill.JBillDate,TPayCollectBill.JBillCode," & _
                  "              	TPayCollectGrid.JCurClrAmt,TPayCollectGrid.JCurDiscAmt,TPayCollectGrid.JCurExpensesAmt" & _
                  "              	from TPayCollectGrid " & _
                  "              	left outer join TPayCollectBill on TPayCollectBill.JID=TPayCollectGrid.JBillID " & _
                  "              	where TPayCollectGrid.JUseID>0" & _
                  "         union all" & _
                  "     	select TStockIOBill.JID,JUseID=TStockIOBill.JID,TStockIOBill.JSupClientID," & _
                  "              	TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode," & _
                  "              	JCurClrAmt=sum(JPreCollectAmt),JCurDiscAmt=0.0,JCurExpensesAmt=0.0" & _
                  "              	from TPreCollect" & _
                  "              	left outer join TStockIOBill on TStockIOBill.JID=TPreCollect.JBillID and TStockIOBill.JBillType =TPreCollect.JBillType" & _
                  "              	where TStockIOBill.JUseID>=0" & _
                  "     	group by TStockIOBill.JID,TStockIOBill.JUseID,TStockIOBill.JSupClientID," & _
                  "     	TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode" & _
                  "         union all" & _
                  "             select TOrderBill.JID,JUseID=TStockIOBill.JID,TStockIOBill.JSupClientID," & _
                  "              	TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode," & _
                  "              	JCurClrAmt=sum(JPreCollectAmt),JCurDiscAmt=0.0,JCurExpensesAmt=0.0" & _
                  "              	from TPreCollect" & _
                  "              	left outer join TOrderBill on TOrderBill.JID=TPreCollect.JBillID and TOrderBill.JBillType =TPreCollect.JBillType" & _
                  "              	left outer join TStockIOBill on TOrderBill.JID=TStockIOBill.JUseID and TOrderBill.JBillType =TStockIOBill.JUseBillType" & _
                  "        	where TOrderBill.JUseID>=0 and TOrderBill.JID in (Select JUseID from TStockIOBill Where JUseID >0 and JBillType=1201)" & _
                  "     	group by TOrderBill.JID,TStockIOBill.JID,TStockIOBill.JSupClientID," & _
                  "     	TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode" & _
                  "     ) as TmpPayCollectBill " & _
                  " on TmpPayCollectBill.JUseID=TStockIOBill.JID " & _
                  "         and TmpPayCollectBill.JSupClientID=TStockIOBill.JSupClientID     " & _
                  " inner join TDepartment on TStockIOBill.JDeptID=TDepartment.JID " & _
                  " left outer join TSupClient on TSupClient.JID=TStockIOBill.JSupClientID "
        ' TmpPayCollectBill unions grid payments that point at a bill through JUseID,
        ' pre-collections summed on the bill itself, and order-bill pre-collections mapped to the
        ' type-1201 stock bill that uses the order. Matching also requires the same JSupClientID,
        ' so an escrow row for a transport party pairs only with that party's payments. JClrAmt
        ' adds cleared, discount and expense amounts, treating NULL as 0. The inner join to
        ' TDepartment drops bill rows whose JDeptID has no department.
        Call PRunTransCmd(strSql)

        '查询的"VAccPayList" 视图
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccPayList'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VAccPayList"
            Call PRunTransCmd(strSql)
        End If
        strSql = "CREATE View VAccPayList  " & _
                      " as select TAccPayList.JID,TAccPayList.JBillType,  " & _
                      " TAccPayList.JBillDate,TAccPayList.JBillCode,  " & _
                      " TAccPayList.JDeptID, JDeptCode=TDepartMent.JClassCode,   " & _
                      " JDeptName=TDepartMent.JClassName, TAccPayList.JSupClientID,  " & _
                      " JSupClientCode=TSupClient.JSupClientCode, JSupClientName=TSupClient.JSupClientName, " & _
                      " JMemo=TAccPayList.JMemo,  " & _
                      " JSummary='['+TBillInfo.JName+']'+case TAccPayList.JHandleID when 0 then '' " & _
                      "   else '['+TEmployee.JEmpName+']' end+TAccPayList.JMemo,  " & _
                      " TAccPayList.JCurrentInAmt,TAccPayList.JCurrentOutAmt,JBalanceAmt=0.0  " & _
                      " from " & _
                      "      (select JID,JDeptID,JSupClientID,JBillDate,JBillCode,JBillType,JHandleID,JMemo,JBillAmt as JCurrentInAmt, " & _
                      "      0.0 as JCurrentOutAmt from TStockIOBill where JUseID>=0 and JBillType in (1101,1299,1109) " & _
                      "    union all " & _
                      "      select JID,JDeptID,JSupClientID,JBillDate,JBillCode,JBillType,JHandleID,JMemo,JBillAmt as JCurrentInAmt, " & _
                      "      0.0 as JCurrentOutAmt from TAdjBill where JUseID>=0 and JBillType=1404 " & _
                      "    union all " & _
                      "      select JID,JDeptID,JSupClientID,JBillDate,JBillCode,JBillType,JHandleID,JMemo,0.0 as JCurrentInAmt, " & _
                      "      JBillAmt as JCurrentOutAmt from TPayCollectBill where JUseID>=0 and JBillType=1501) " & _
                      "  as TAccPayList " & _
                      "      left outer join TBillInfo on TAccPayList.JBillType=TBillInfo.JID " & _
                      "      left outer join TEmployee on TEmployee.JID=TAccPayList.JHandleID " & _
                      "     left outer join TSupClient  on TSupClient.JID=TAccPayList.JSupClientID " & _
                      "     left outer join TDepartMent on TDepartMent.JID=TAccPayList.JDeptID "
        ' Stock bills 1101, 1299 and 1109 and adjustment bills 1404 fill JCurrentInAmt;
        ' pay-collect bills 1501 fill JCurrentOutAmt; each puts 0.0 in the other column.
        ' JBalanceAmt is a constant 0.0 here. JSummary brackets the TBillInfo name and, when
        ' JHandleID is not 0, the employee name, then appends the memo, e.g. name A, employee B
        ' and memo m give [A][B]m.
        Call PRunTransCmd(strSql)
    End Sub

#End Region
End Class
