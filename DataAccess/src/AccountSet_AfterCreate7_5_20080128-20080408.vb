' Each private Sub in this part of AccountSet is one database upgrade step that builds T-SQL
' strings and runs them in turn through PRunTransCmd. The steps add columns, create tables and
' views, seed rows and register grid columns and print layouts for bill types. Some statements
' check sysobjects, syscolumns or the target rows first, or call PSelectDSWithTrans, so that they
' run only when their object or row is missing. Permission grants reuse the shared iArr1, iArr2
' and iArr3 fields as parallel arrays. These fields are reassigned right before each
' PInsUserFuncValue or PInsUserGroupFuncValue call. Within a step, tables and columns are created
' before the updates, inserts and views that use them.
Imports System.Data.SqlClient

Partial Public Class AccountSet

  ''' <summary>
  ''' Adds four goods attribute columns, creates TCurrency with four seed rates, grants permissions
  ''' on function ids 30184, 30188 and 30120, and adds currency fields to the stock bill, the stock
  ''' grid and the grid column definitions of four bill ids.
  ''' </summary>
  Private Sub PAfterCreate7_5_20080128()
    Dim sSql As String

    ' The outer IF needs TGoods to exist, and the inner IF needs no syscolumns row named
    ' JMaterialID under that table's id, so running the step again adds nothing and raises no
    ' duplicate-column error.
    sSql = "if exists (Select * From sysobjects where name ='TGoods') " & _
      "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JMaterialID' and id = (Select id From sysobjects " & _
      "  where name ='TGoods')) ALTER TABLE TGoods ADD JMaterialID int DEFAULT 0 "
    PRunTransCmd(sSql)

    sSql = "if exists (Select * From sysobjects where name ='TGoods') " & _
      "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JSize' and id = (Select id From sysobjects " & _
      "  where name ='TGoods')) ALTER TABLE TGoods ADD JSize varchar(30) DEFAULT '' "
    PRunTransCmd(sSql)

    sSql = "if exists (Select * From sysobjects where name ='TGoods') " & _
      "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JColorID' and id = (Select id From sysobjects " & _
      "  where name ='TGoods')) ALTER TABLE TGoods ADD JColorID int DEFAULT 0 "
    PRunTransCmd(sSql)

    sSql = "if exists (Select * From sysobjects where name ='TGoods') " & _
      "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JHuaJianID' and id = (Select id From sysobjects " & _
      "  where name ='TGoods')) ALTER TABLE TGoods ADD JHuaJianID int DEFAULT 0 "
    PRunTransCmd(sSql)

    ' SQL Server fills a DEFAULT only for rows inserted later, so rows that already existed hold
    ' NULL in the new columns until this update sets them to 0 or an empty string.
    sSql = "update TGoods set JMaterialID=0,JSize='',JColorID=0,JHuaJianID=0 "
    PRunTransCmd(sSql)

    ' JID is an IDENTITY key that starts at 1 and steps by 1, so the seed inserts below get ids 1
    ' to 4 in the order they run.
    sSql = "CREATE TABLE TCurrency " & _
      "(" & _
      "   JID int IDENTITY (1, 1) PRIMARY KEY, " & _
      "  JClassCode varchar(30) default '', JClassName varchar(60) default '', JExchangeRate decimal(18,6) default 0, JParentID int default 0) " & _
      "  "
    PRunTransCmd(sSql)

    ' The inserts give no column list, so their four values fill JClassCode, JClassName,
    ' JExchangeRate and JParentID in declared order while the identity JID is skipped. For
    ' example, the first row gets code '001' with rate 7.1982 and parent 0. All four statements go
    ' to the server as one batch.
    sSql = "insert into TCurrency values('001','美元',7.1982,0) " & _
    "insert into TCurrency values('002','欧元',10.6280,0) " & _
    "insert into TCurrency values('003','英磅',14.270,0) " & _
    "insert into TCurrency values('004','港币',0.9223,0)"
    PRunTransCmd(sSql)

    ' New Integer(2) has upper bound 2 and therefore holds three elements. Element i of iArr1,
    ' iArr2 and iArr3 together forms one grant triple, so all three arrays must keep the same
    ' length.
    iArr1 = New Integer(2) {1, 1, 1}
    iArr2 = New Integer(2) {30184, 30188, 30120}   '本帐套在供应链系统里授予权限值在功能模块注册表K3TFuncCat.dbo中确定：0-目录/1-单据/2-报表/3-操作
    iArr3 = New Integer(2) {35010, 35010, 35010}   '用户权限一般情况下是35010,但特殊情况如帐套不一样时的权限就不是登陆帐套35010了
    '例如在微向创得公司账套中连接帐套B即别的账套时B帐套的权限就不是35010而是31010有些只有查询权限的可以以查询权限进行控制，权限数值大小排序参照基础资料的数据字典

    PInsUserFuncValue(iArr1, iArr2, iArr3)

    ' Six triples: function ids 30184 and 30120 each appear with first values 1 and 2, and 30188
    ' appears twice with first value 1, all at permission 35010.
    iArr1 = New Integer(5) {1, 2, 1, 2, 1, 2}
    iArr2 = New Integer(5) {30184, 30184, 30188, 30120, 30188, 30120}   '本帐套在供应链系统里授予权限值在功能模块注册表K3TFuncCat.dbo中确定：0-目录/1-单据/2-报表/3-操作
    iArr3 = New Integer(5) {35010, 35010, 35010, 35010, 35010, 35010}   '用户权限一般情况下是35010,但特殊情况如帐套不一样时的权限就不是登陆帐套35010了
    '例如在微向创得公司账套中连接帐套B即别的账套时B帐套的权限就不是35010而是31010有些只有查询权限的可以以查询权限进行控制，权限数值大小排序参照基础资料的数据字典

    PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

    ' JCurrencyID is added to TStockIOBill and then set to 0 on existing rows, for the same NULL
    ' reason as the TGoods columns.
    sSql = "if exists (Select * From sysobjects where name ='TStockIOBill') " & _
         "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JCurrencyID' and id = (Select id From sysobjects " & _
         "  where name ='TStockIOBill')) ALTER TABLE TStockIOBill ADD JCurrencyID int DEFAULT 0 "
    PRunTransCmd(sSql)
    sSql = "update TStockIOBill set JCurrencyID=0 "
    PRunTransCmd(sSql)

    sSql = "if exists (Select * From sysobjects where name ='TStockIOGrid') " & _
         "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JExchangeRate' and id = (Select id From sysobjects " & _
         "  where name ='TStockIOGrid')) ALTER TABLE TStockIOGrid ADD JExchangeRate decimal(18,6) DEFAULT 0 "
    PRunTransCmd(sSql)
    sSql = "update TStockIOGrid set JExchangeRate=0 "
    PRunTransCmd(sSql)

    sSql = "if exists (Select * From sysobjects where name ='TStockIOBill') " & _
       "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JMemberCardID' and id = (Select id From sysobjects " & _
       "  where name ='TStockIOBill')) ALTER TABLE TStockIOBill ADD JMemberCardID int DEFAULT 0 "
    PRunTransCmd(sSql)
    sSql = "update TStockIOBill set JMemberCardID=0 "
    PRunTransCmd(sSql)

    ' JFCurrencyPrice and JFCurrencyAmt are added one at a time because the syscolumns check tests
    ' a single column name, and one shared update then fills both on existing rows.
    sSql = "if exists (Select * From sysobjects where name ='TStockIOGrid') " & _
         "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JFCurrencyPrice' and id = (Select id From sysobjects " & _
         "  where name ='TStockIOGrid')) ALTER TABLE TStockIOGrid ADD JFCurrencyPrice decimal(18,6) DEFAULT 0 "
    PRunTransCmd(sSql)
    sSql = "if exists (Select * From sysobjects where name ='TStockIOGrid') " & _
         "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JFCurrencyAmt' and id = (Select id From sysobjects " & _
         "  where name ='TStockIOGrid')) ALTER TABLE TStockIOGrid ADD JFCurrencyAmt decimal(18,6) DEFAULT 0 "
    PRunTransCmd(sSql)
    sSql = "update TStockIOGrid set JFCurrencyPrice=0,JFCurrencyAmt=0 "
    PRunTransCmd(sSql)

    ' Registers the same three currency fields, at positions 73, 75 and 101, for each of function
    ' ids 1101, 1299, 1201 and 1199, which makes twelve rows sent in a single batch.
    sSql = "insert into tbodycol values(1101,73,'JFCurrencyPrice','外币单价','外币单价',25,0,1,1) " & _
           "insert into tbodycol values(1101,75,'JExchangeRate','汇率','汇率',25,0,1,1) " & _
           "insert into tbodycol values(1101,101,'JFCurrencyAmt','外币金额','外币金额',25,0,1,1) " & _
           "insert into tbodycol values(1299,73,'JFCurrencyPrice','外币单价','外币单价',25,0,1,1) " & _
           "insert into tbodycol values(1299,75,'JExchangeRate','汇率','汇率',25,0,1,1) " & _
           "insert into tbodycol values(1299,101,'JFCurrencyAmt','外币金额','外币金额',25,0,1,1) " & _
           "insert into tbodycol values(1201,73,'JFCurrencyPrice','外币单价','外币单价',25,0,1,1) " & _
           "insert into tbodycol values(1201,75,'JExchangeRate','汇率','汇率',25,0,1,1) " & _
           "insert into tbodycol values(1201,101,'JFCurrencyAmt','外币金额','外币金额',25,0,1,1) " & _
           "insert into tbodycol values(1199,73,'JFCurrencyPrice','外币单价','外币单价',25,0,1,1) " & _
           "insert into tbodycol values(1199,75,'JExchangeRate','汇率','汇率',25,0,1,1) " & _
           "insert into tbodycol values(1199,101,'JFCurrencyAmt','外币金额','外币金额',25,0,1,1) "
    PRunTransCmd(sSql)
  End Sub

  Private Sub PAfterCreate7_5_20080215()
    ' The whole step is one call to PInsTDeptParaValue with id 7028 and value 0.
    PInsTDeptParaValue(7028, 0)
  End Sub

  Private Sub PAfterCreate7_5_20080219()
    Dim sSql As String

    ' Only rows whose JStateID is NULL change. Rows that already have any state, 0 included, keep
    ' it.
    sSql = "Update TMemberCard set JStateID=3 where JStateID is null"
    PRunTransCmd(sSql)
  End Sub

  Private Sub PAfterCreate7_5_20080301()
  End Sub

  Private Sub PAfterCreate7_5_20080324()
    '增加零售调价单
    Dim sSql As String
    ' Two updates go in one batch: row 12430 gets JFieldName2 set to JWholesalePrice, and row
    ' 12449 gets a new JSystemName.
    sSql = "Update TCustomFieldsName Set JFieldName2 = 'JWholesalePrice' Where JID=12430  Update TCustomFieldsName Set JSystemName='单价6' Where JID=12449"
    PRunTransCmd(sSql)
    ' PSelectDSWithTrans looks up sysobjects by name, and zero rows means the name is free, so
    ' CREATE TABLE runs only once. The lookup matches the name alone, not the object type.
    If PSelectDSWithTrans("sysobjects", " where name = 'TPosAdjBill'").Tables(0).Rows.Count <= 0 Then
      sSql = "CREATE TABLE TPosAdjBill ( " & _
      "	JID int IDENTITY (1, 1) NOT NULL PRIMARY KEY , " & _
      "	JBillType int DEFAULT 0 , " & _
      "        JBillDate smalldatetime , " & _
      "	JBillCode varchar (20) , " & _
      "	JDeptID int DEFAULT 0 , " & _
      "	JSecondDeptID int DEFAULT 0 , " & _
      "        JAdjustType int DEFAULT 0 , " & _
      "        JInputrID int DEFAULT 0 , " & _
      "        JHandleID int DEFAULT 0, " & _
      " 	JChkrID int DEFAULT 0 , " & _
      "	JUseID int DEFAULT 0 , " & _
      "	JMemo varchar (200) DEFAULT '' " & _
      ") "
      PRunTransCmd(sSql)
    End If

    ' TPosAdjGrid holds one row per goods item in an adjustment bill, linked to the header by
    ' JBillID. It keeps old and new values side by side for both the point sale price and the
    ' Sale3 price.
    If PSelectDSWithTrans("sysobjects", " where name = 'TPosAdjGrid'").Tables(0).Rows.Count <= 0 Then
      sSql = "CREATE TABLE TPosAdjGrid ( " & _
      "	JID int IDENTITY (1, 1) NOT NULL PRIMARY KEY , " & _
      "	JBillID int DEFAULT 0 , " & _
      "	JGoodsID int DEFAULT 0 , " & _
      "	JPointSalePrice decimal(18, 6) DEFAULT 0 , " & _
      "        JNewPointSalePrice decimal(18, 6) DEFAULT 0 , " & _
      "        JSale3Price decimal(18, 6) DEFAULT 0 , " & _
      "	JNewSale3Price decimal(18, 6) DEFAULT 0 , " & _
      "        JMemo varchar (200) DEFAULT '', " & _
      "	JOrderID int DEFAULT 0  " & _
      ")  "
      PRunTransCmd(sSql)
    End If
    ' Bill id 1409 is registered in TBillInfo only if absent. This guard and the one on
    ' PInsTBillNumber's input keep a rerun from duplicating the row.
    sSql = " if not Exists (select * from TBillInfo where JID =1409) insert into TBillInfo values(1409,'零售调价单','PA',0) "
    PRunTransCmd(sSql)
    PInsTBillNumber(1409)
    ' Seven user grants all on function 1409, one for each permission value from 35010 to 35060,
    ' including 35051.
    iArr1 = New Integer(6) {1, 1, 1, 1, 1, 1, 1}
    iArr2 = New Integer(6) {1409, 1409, 1409, 1409, 1409, 1409, 1409}
    iArr3 = New Integer(6) {35010, 35020, 35030, 35040, 35050, 35051, 35060}
    '用户权限一般情况下是35010(普通权限),用户权限一般情况下是35010查看/增加/修改/删除/审核/反授/关闭,35000总账套最高权限;但特殊情况如帐套不一样时的权限就不是登陆帐套35010
    '例如在微向创得公司账套中连接帐套B即别的账套时B帐套的权限就不是35010而是31010有些只有查询权限的可以以查询权限进行控制，权限数值大小排序参照基础资料的数据字典
    PInsUserFuncValue(iArr1, iArr2, iArr3)

    ' The group grants repeat the same seven permission values twice, first with 1 and then with 2
    ' in iArr1, which gives 14 triples whose arrays are index-aligned.
    iArr1 = New Integer(13) {1, 1, 1, 1, 1, 1, 1, 2, 2, 2, 2, 2, 2, 2}
    iArr2 = New Integer(13) {1409, 1409, 1409, 1409, 1409, 1409, 1409, 1409, 1409, 1409, 1409, 1409, 1409, 1409}   '本帐套在供应链系统里授予权限值在功能模块注册表K3TFuncCat.dbo中确定：0-目录/1-单据/2-报表/3-操作
    iArr3 = New Integer(13) {35010, 35020, 35030, 35040, 35050, 35051, 35060, 35010, 35020, 35030, 35040, 35050, 35051, 35060}   '用户权限一般情况下是35010,但特殊情况如帐套不一样时的权限就不是登陆帐套35010了
    '例如在微向创得公司账套中连接帐套B即别的账套时B帐套的权限就不是35010而是31010有些只有查询权限的可以以查询权限进行控制，权限数值大小排序参照基础资料的数据字典

    PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

    ' Ten grid columns for bill 1409, ordered by the second value from 10 to 100. The four price
    ' columns carry 7 in the last position while the text columns carry 1.
    sSql = "insert into tbodycol values(1409,10,'JGoodsCode','货品编码','货品编码',25,1,1,1) " & _
      "insert into tbodycol values(1409,20,'JGoodsName','货品名称','货品名称',25,1,1,1) " & _
      "insert into tbodycol values(1409,30,'JBarCode','条形码','条形码',25,1,1,1) " & _
      "insert into tbodycol values(1409,40,'JModel','规格','规格',25,1,1,1) " & _
      "insert into tbodycol values(1409,50,'JUnit','单位','单位',25,1,1,1) " & _
      "insert into tbodycol values(1409,60,'JPointSalePrice','旧零售价','旧零售价',25,1,1,7) " & _
      "insert into tbodycol values(1409,70,'JNewPointSalePrice','零售价','零售价',25,1,1,7) " & _
      "insert into tbodycol values(1409,80,'JSale3Price','旧会员价','旧会员价',25,1,1,7) " & _
      "insert into tbodycol values(1409,90,'JNewSale3Price','会员价','会员价',25,1,1,7) " & _
      "insert into tbodycol values(1409,100,'JMemo','备注','备注',25,1,1,1) "
    PRunTransCmd(sSql)

    sSql = "insert into TBodyLocation values(1409,15,36,10,8,1,1,0,0,'本页小计','合    计',0) "
    PRunTransCmd(sSql)

    ' Header and footer layout for bill 1409, with items 0 to 24 (25 rows). Items 10 to 24 share
    ' position 20,135 and carry 0 in the second-to-last numeric field. Only item 24 names a data
    ' field, JPrintTime, in the last column.
    sSql = "insert into TopBottom values(1409,0,'零售调价单','零售调价单',85,10,0,1,'') " & _
    "insert into TopBottom values(1409,1,'机构','机    构:',20,25,0,1,'') " & _
    "insert into TopBottom values(1409,2,'日期','日    期:',75,25,0,1,'') " & _
    "insert into TopBottom values(1409,3,'单据编号','单据编号:',130,25,0,1,'') " & _
    "insert into TopBottom values(1409,4,'调价类型','调价类型:',20,31,0,1,'') " & _
    "insert into TopBottom values(1409,5,'调价机构','调价机构:',75,31,0,1,'') " & _
    "insert into TopBottom values(1409,6,'经办人','经 办 人:',130,31,0,1,'') " & _
    "insert into TopBottom values(1409,7,'制单人','制 单 人:',20,130,1,1,'') " & _
    "insert into TopBottom values(1409,8,'审核人','审 核 人:',75,130,1,1,'') " & _
    "insert into TopBottom values(1409,9,'备注','备    注:',20,140,1,1,'') " & _
    "insert into TopBottom values(1409,10,'页码','第n页，共m页',20,131,0,0,'') " & _
    "insert into TopBottom values(1409,11,'公司名称','公司名称:',20,135,0,0,'') " & _
    "insert into TopBottom values(1409,12,'电话','电话:',20,135,0,0,'') " & _
    "insert into TopBottom values(1409,13,'自定义1','自定义文本1',20,135,0,0,'') " & _
    "insert into TopBottom values(1409,14,'自定义2','自定义文本2',20,135,0,0,'') " & _
    "insert into TopBottom values(1409,15,'自定义3','自定义文本3',20,135,0,0,'') " & _
    "insert into TopBottom values(1409,16,'自定义4','自定义文本4',20,135,0,0,'') " & _
    "insert into TopBottom values(1409,17,'自定义5','自定义文本5',20,135,0,0,'') " & _
    "insert into TopBottom values(1409,18,'自定义6','自定义文本6',20,135,0,0,'') " & _
    "insert into TopBottom values(1409,19,'自定义7','自定义文本7',20,135,0,0,'') " & _
    "insert into TopBottom values(1409,20,'自定义8','自定义文本8',20,135,0,0,'') " & _
    "insert into TopBottom values(1409,21,'自定义9','自定义文本9',20,135,0,0,'') " & _
    "insert into TopBottom values(1409,22,'自定义10','自定义文本10',20,135,0,0,'') " & _
    "insert into TopBottom values(1409,23,'地址','地    址：',20,135,0,0,'') " & _
    "insert into TopBottom values(1409,24,'打印时间','打印时间：',20,135,0,0,'JPrintTime') "
    PRunTransCmd(sSql)

    ' INSERT ... SELECT copies every TBottomMemo row of function 1101, putting the literal 1409 in
    ' the first column. Because no column list is given, the select order must match TBottomMemo's
    ' column order. If 1101 has no rows, nothing is copied.
    sSql = "insert into TBottomMemo  select 1409,JNameNumber,JText,JxLocation,JyLocation, JWidth,JIsMove,JIsPrint " & _
        "from TBottomMemo where JFunctionID=1101 "
    PRunTransCmd(sSql)

  End Sub


  Private Sub PAfterCreate7_5_20080402()
    Dim sSql As String
    ' Each of the four inserts below checks both JFieldName and JFunctionID, so the same field
    ' name can exist under 1104 and 1204 at once, but never twice under one function.
    sSql = "if not exists (select * from TBodyCol where JFieldName='JAuxCode' and JFunctionID=1104)" & _
    " insert into TBodyCol values(1104,16,'JAuxCode','属性条码','属性条码',20,0,0,1) "
    PRunTransCmd(sSql)
    '零售出货单要增加零售金额字段TBodyCol
    sSql = "if not exists (select * from TBodyCol where JFieldName='JPointSaleAmt' and JFunctionID=1104)" & _
    " insert into TBodyCol values(1104,96,'JPointSaleAmt','零售金额','零售金额',20,0,0,7) "
    PRunTransCmd(sSql)
    sSql = "if not exists (select * from TBodyCol where JFieldName='JAuxCode' and JFunctionID=1204)" & _
    " insert into TBodyCol values(1204,16,'JAuxCode','属性条码','属性条码',20,0,0,1) "
    PRunTransCmd(sSql)
    '零售出货单要增加零售金额字段TBodyCol
    sSql = "if not exists (select * from TBodyCol where JFieldName='JPointSaleAmt' and JFunctionID=1204)" & _
    " insert into TBodyCol values(1204,96,'JPointSaleAmt','零售金额','零售金额',20,0,0,7) "
    PRunTransCmd(sSql)
  End Sub


  Private Sub PAfterCreate7_5_20080408()
    '序列号转换单
    Dim sSql As String
    ' Registers bill id 1215 with prefix XC before PInsTBillNumber and the permission grants use
    ' that id.
    sSql = "INSERT INTO TBillInfo VALUES (1215,'序列号转换单','XC',0)"
    PRunTransCmd(sSql)
    PInsTBillNumber(1215)

    ' Grants the same seven permission values as the retail price adjustment bill, this time on
    ' function 1215.
    iArr1 = New Integer(6) {1, 1, 1, 1, 1, 1, 1}
    iArr2 = New Integer(6) {1215, 1215, 1215, 1215, 1215, 1215, 1215}
    iArr3 = New Integer(6) {35010, 35020, 35030, 35040, 35050, 35051, 35060}
    '用户权限一般情况下是35010(普通权限),用户权限一般情况下是35010查看/增加/修改/删除/审核/反授/关闭,35000总账套最高权限;但特殊情况如帐套不一样时的权限就不是登陆帐套35010
    '例如在微向创得公司账套中连接帐套B即别的账套时B帐套的权限就不是35010而是31010有些只有查询权限的可以以查询权限进行控制，权限数值大小排序参照基础资料的数据字典
    PInsUserFuncValue(iArr1, iArr2, iArr3)

    iArr1 = New Integer(13) {1, 1, 1, 1, 1, 1, 1, 2, 2, 2, 2, 2, 2, 2}
    iArr2 = New Integer(13) {1215, 1215, 1215, 1215, 1215, 1215, 1215, 1215, 1215, 1215, 1215, 1215, 1215, 1215}   '本帐套在供应链系统里授予权限值在功能模块注册表K3TFuncCat.dbo中确定：0-目录/1-单据/2-报表/3-操作
    iArr3 = New Integer(13) {35010, 35020, 35030, 35040, 35050, 35051, 35060, 35010, 35020, 35030, 35040, 35050, 35051, 35060}   '用户权限一般情况下是35010,但特殊情况如帐套不一样时的权限就不是登陆帐套35010了
    '例如在微向创得公司账套中连接帐套B即别的账套时B帐套的权限就不是35010而是31010有些只有查询权限的可以以查询权限进行控制，权限数值大小排序参照基础资料的数据字典

    PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

    ' Header table for 1215 bills. JBillType and JUseID are the fields that the stock view below
    ' filters on, with JBillType=1215 and JUseID>=0.
    sSql = "CREATE TABLE TProductCodeReplaceBill  ( JID int IDENTITY (1, 1) PRIMARY KEY,   " & _
          "  JBillDate datetime,  " & _
          "  JBillCode  varchar(20) default '', " & _
          "  JBillType int default 0, " & _
          "  JDeptID int default 0, " & _
          "  JStockID int default 0, " & _
          "  JSupClientID int default 0, " & _
          "  JHandleID int default 0, " & _
          "  JInputrID int default 0, " & _
          "  JChkrID int default 0, " & _
          "  JMemo varchar (200) default '',JUseID int default 0, JUseBillType int default 0 ) "
    PRunTransCmd(sSql)

    ' Each grid row pairs the outgoing serial JProductCode with the incoming serial JInProductCode
    ' for one goods id.
    sSql = "CREATE TABLE TProductCodeReplaceGrid  " & _
          "( JID int IDENTITY (1, 1) PRIMARY KEY,JBillID int default 0,JGoodsID int default 0, " & _
          "JProductCode nvarchar(60) default '', JInProductCode nvarchar(60) default '', " & _
          "JMemo varchar (200) default '', JUseID int default 0 )  "
    PRunTransCmd(sSql)

    ' CREATE VIEW fails if the view exists and must be the only statement in its batch. So an
    ' existing view is dropped in its own command, and the create is then sent alone.
    If PSelectDSWithTrans("sysobjects", " where name = 'VProductCodeReplaceGrid'").Tables(0).Rows.Count > 0 Then
      sSql = " Drop View VProductCodeReplaceGrid"
      PRunTransCmd(sSql)
    End If
    ' The LEFT OUTER JOIN keeps grid rows whose JGoodsID has no TGoods match, and those rows show
    ' NULL code, name, model and unit.
    sSql = "CREATE view VProductCodeReplaceGrid  as " & _
      "select  TProductCodeReplaceGrid.JID, TProductCodeReplaceGrid.JBillID, TProductCodeReplaceGrid.JGoodsID, " & _
       "TGoods.JGoodsCode, TGoods.JGoodsName, TGoods.JModel, TGoods.JUnit, " & _
       "TProductCodeReplaceGrid.JProductCode, TProductCodeReplaceGrid.JInProductCode, " & _
       "TProductCodeReplaceGrid.JMemo, TProductCodeReplaceGrid.JUseID " & _
       "from TProductCodeReplaceGrid  " & _
       "left outer join TGoods  on TProductCodeReplaceGrid.JGoodsID=TGoods.JID "
    PRunTransCmd(sSql)

    ' Dropping first lets each run replace VProductCodeStock with this definition even when an
    ' older one is present.
    If PSelectDSWithTrans("sysobjects", " where name = 'VProductCodeStock'").Tables(0).Rows.Count > 0 Then
      sSql = " Drop View VProductCodeStock"
      PRunTransCmd(sSql)
    End If
    ' Each union branch yields dept, stock, goods, serial and two quantities. TProductCodeStock
    ' rows each add 1. Serials on stock bills of types 1101 to 1299 add 1 for 1101 to 1199 and
    ' subtract 1 for other types. Type 1205 adds 1 at JSecondDeptID and JMoveInStockID. A 1215
    ' bill subtracts 1 for JProductCode and adds 1 for JInProductCode. Current and history POS
    ' grids with a non-empty serial subtract JGridQty. Bill branches need JUseID>=0 and a Y*100+M
    ' on or after the TSystemPara 41006*100 + 41007 value. JCurQty counts stock bills only when
    ' the values match exactly, while JProductCodeQty counts them for every later month too.
    sSql = "Create view VProductCodeStock as   " & _
  "SELECT TmpIDStock.JDeptID, JDeptCode = TDepartment.JClassCode,   " & _
  "  JDeptName = TDepartment.JClassName, TmpIDStock.JStockID,   " & _
  "  JStockCode = TStock.JClassCode, JStockName = TStock.JClassName,   " & _
  "  TmpIDStock.JGoodsID, TGoods.JGoodsCode, TGoods.JGoodsName,   " & _
  "  TmpIDStock.JProductCode, JCurQty = SUM(TmpIDStock.JCurQty),   " & _
  "  JProductCodeQty = SUM(TmpIDStock.JProductCodeQty)   " & _
  "FROM (   " & _
  "SELECT JDeptID, JStockID, JGoodsID, JProductCode, JCurQty = 1,   " & _
  "  JProductCodeQty = 1 FROM TProductCodeStock   " & _
  " UNION ALL   " & _
  " SELECT TStockIOBill.JDeptID, TStockIOBill.JStockID, TProductCode.JGoodsID,   " & _
  "  TProductCode.JProductCode, JCurQty = CASE year(TStockIOBill.JBillDate) * 100 + month(TStockIOBill.JBillDate)" & _
  " WHEN   " & _
  " (SELECT JPara FROM TSystemPara WHERE JID = 41006) * 100 +   " & _
  " (SELECT JPara FROM TSystemPara WHERE JID = 41007) " & _
  "THEN CASE WHEN TStockIOBill.JBillType BETWEEN     " & _
  "1101 AND 1199 THEN 1 ELSE - 1 END ELSE 0 END,JProductCodeQty = CASE WHEN TStockIOBill.JBillType BETWEEN 1101 AND     " & _
  "1199 THEN 1 ELSE - 1 END FROM TProductCode    " & _
  " LEFT OUTER JOIN TStockIOBill ON TProductCode.JBillID = TStockIOBill.JID    " & _
  "WHERE year(TStockIOBill.JBillDate) * 100 + month(TStockIOBill.JBillDate)    " & _
  " >=(SELECT JPara FROM TSystemPara WHERE JID = 41006) * 100 + (SELECT JPara FROM TSystemPara   " & _
  " WHERE JID = 41007) AND TStockIOBill.JUseID >= 0 AND TStockIOBill.JBillType BETWEEN 1101 AND 1299  " & _
  " UNION ALL   " & _
  " SELECT JDeptID = TStockIOBill.JSecondDeptID, JStockID = TStockIOBill.JMoveInStockID, TProductCode.JGoodsID,   " & _
  "  TProductCode.JProductCode, JCurQty = CASE year(TStockIOBill.JBillDate)* 100 + month(TStockIOBill.JBillDate) WHEN   " & _
  " (SELECT JPara FROM TSystemPara  WHERE JID = 41006) * 100 +(SELECT JPara FROM TSystemPara    " & _
  " WHERE JID = 41007) " & _
  "THEN 1 ELSE 0 END, JProductCodeQty = 1   " & _
  " FROM TProductCode   " & _
  " LEFT OUTER JOIN TStockIOBill ON TProductCode.JBillID = TStockIOBill.JID  " & _
  "  WHERE year(TStockIOBill.JBillDate) * 100 + month(TStockIOBill.JBillDate)" & _
  " >=(SELECT JPara FROM TSystemPara  " & _
  "  WHERE JID = 41006) * 100 + (SELECT JPara FROM TSystemPara  " & _
  "  WHERE JID = 41007) AND TStockIOBill.JUseID >= 0 AND    " & _
  "  TStockIOBill.JBillType = 1205  " & _
  " UNION ALL " & _
  " SELECT TProductCodeReplaceBill.JDeptID, TProductCodeReplaceBill.JStockID,  " & _
  " TProductCodeReplaceGrid.JGoodsID,   " & _
  "  JProductCode=TProductCodeReplaceGrid.JProductCode,  " & _
  " JCurQty =-1," & _
        "JProductCodeQty=-1  " & _
  " FROM TProductCodeReplaceBill   " & _
  "  LEFT OUTER JOIN TProductCodeReplaceGrid ON TProductCodeReplaceGrid.JBillID = TProductCodeReplaceBill.JID   " & _
  "  WHERE year(TProductCodeReplaceBill.JBillDate) * 100 + month(TProductCodeReplaceBill.JBillDate)     " & _
  " >=(SELECT JPara FROM TSystemPara WHERE JID = 41006) * 100 + (SELECT JPara FROM TSystemPara    " & _
  " WHERE JID = 41007) AND TProductCodeReplaceBill.JUseID >= 0 AND TProductCodeReplaceBill.JBillType=1215  " & _
  " UNION ALL  " & _
  " SELECT TProductCodeReplaceBill.JDeptID, TProductCodeReplaceBill.JStockID,   TProductCodeReplaceGrid.JGoodsID,    " & _
  "  JProductCode=TProductCodeReplaceGrid.JInProductCode,   " & _
  " JCurQty =1,JProductCodeQty=1 " & _
        " FROM TProductCodeReplaceBill     " & _
  "  LEFT OUTER JOIN TProductCodeReplaceGrid ON TProductCodeReplaceGrid.JBillID = TProductCodeReplaceBill.JID   " & _
  "   WHERE year(TProductCodeReplaceBill.JBillDate) * 100 + month(TProductCodeReplaceBill.JBillDate)   " & _
  "  >=(SELECT JPara FROM TSystemPara WHERE JID = 41006) * 100 + (SELECT JPara FROM TSystemPara   " & _
  "  WHERE JID = 41007) AND TProductCodeReplaceBill.JUseID >= 0 AND TProductCodeReplaceBill.JBillType=1215  " & _
  " UNION ALL   " & _
  "	Select JDeptID,JStockID,JGoodsID,JProductCode,sum(JCurQty)JCurQty,   " & _
  "	sum(JProductCodeQty)JProductCodeQty   " & _
  "	FROM(    	 select JDeptID = TStock.JDeptID,JStockID,  " & _
  "  JGoodsID,JProductCode,  " & _
  "  JCurQty = JGridQty * -1 ,JProductCodeQty = JGridQty * -1  " & _
  "  from TPosGrid   " & _
  "  Left outer join TPosBill ON TPosGrid.JBillID = TPosBill.JID   " & _
  "  Left outer join TStock ON TPosBill.JStockID = TStock.JID  " & _
  "  where JProductCode <>''   " & _
  "	UNION ALL  " & _
  "  select JDeptID = TStock.JDeptID,JStockID,  " & _
  "  JGoodsID,JProductCode,  " & _
  "  JCurQty = JGridQty * -1 ,JProductCodeQty = JGridQty * -1  " & _
  "  from TPosGridHist   " & _
  "  Left outer join TPosBillHist ON TPosGridHist.JBillID = TPosBillHist.JBillID   " & _
  "  Left outer join TStock ON TPosBillHist.JStockID = TStock.JID  " & _
  "  where JProductCode <>''   " & _
  "	)as ThisGrid   " & _
  "	group by JDeptID,JStockID,JGoodsID,JProductCode " & _
  "  ) AS TmpIDStock  " & _
  "  LEFT OUTER JOIN TDepartment ON TDepartment.JID = TmpIDStock.JDeptID  " & _
  "  LEFT OUTER JOIN TStock ON TStock.JID = TmpIDStock.JStockID  " & _
  "  LEFT OUTER JOIN TGoods ON TGoods.JID = TmpIDStock.JGoodsID  " & _
  " GROUP BY TmpIDStock.JDeptID, TDepartment.JClassCode, TDepartment.JClassName,    " & _
  "  TmpIDStock.JStockID, TStock.JClassCode, TStock.JClassName,    " & _
  "  TmpIDStock.JGoodsID, TGoods.JGoodsCode, TGoods.JGoodsName,    " & _
  "  TmpIDStock.JProductCode  " & _
  " HAVING SUM(TmpIDStock.JCurQty) > 0 OR SUM(TmpIDStock.JProductCodeQty) > 0  "
    ' HAVING drops serials whose sums are both 0 or less. For example, a serial received on a 1101
    ' bill gets +1 in each sum, and a 1215 bill replacing it adds -1 to each. The old serial then
    ' sums to 0 and leaves the view, while the incoming serial appears with 1.
    PRunTransCmd(sSql)

    ' Seven grid columns for bill 1215, at positions 1 to 30 in steps of 5, with the outgoing and
    ' incoming serials next to each other.
    sSql = "insert into tbodycol values(1215,1,'JGoodsCode','货品编码','货品编码',30,1,1,1) " & _
       "insert into tbodycol values(1215,5,'JGoodsName','货品名称','货品名称',40,1,1,1) " & _
       "insert into tbodycol values(1215,10,'JModel','规格','规格',20,1,1,1) " & _
       "insert into tbodycol values(1215,15,'JUnit','单位','单位',20,1,1,1) " & _
       "insert into tbodycol values(1215,20,'JProductCode','转出序列号','转出序列号',30,1,1,1) " & _
       "insert into tbodycol values(1215,25,'JInProductCode','转入序列号','转入序列号',30,1,1,1) " & _
       "insert into tbodycol values(1215,30,'JMemo','备注','备注',60,1,1,1) "
    PRunTransCmd(sSql)

    If PSelectDSWithTrans("sysobjects", " where name = 'VProductCodeReplaceBillBrow'").Tables(0).Rows.Count > 0 Then
      sSql = " Drop View VProductCodeReplaceBillBrow"
      PRunTransCmd(sSql)
    End If
    ' Each name column shows an empty string when its id is 0, instead of the NULL the outer join
    ' would give. JUseState takes the approved label when JChkrID>0. When JChkrID=0, it takes the
    ' void label if JUseID=-1 and an empty string otherwise. In every other case, such as a NULL
    ' JChkrID, the CASE gives NULL. TUser is joined twice, once under the alias TUserChkrID, so
    ' the entering user and the checking user each get their own name.
    sSql = "Create View VProductCodeReplaceBillBrow     " & _
    "  as select         " & _
    "  TProductCodeReplaceBill.JID,TProductCodeReplaceBill.JBillType,TProductCodeReplaceBill.JBillDate,    " & _
    "  TProductCodeReplaceBill.JBillCode," & _
    "  TProductCodeReplaceBill.JDeptID,JDeptName =case TProductCodeReplaceBill.JDeptID when 0 then '' else " & _
    "TDepartment.JClassName end, " & _
    "  TProductCodeReplaceBill.JSupClientID,         " & _
    "  JSupClientName = case TProductCodeReplaceBill.JSupClientID when 0 then '' else TSupClient.JSupClientName end,         " & _
    "  TProductCodeReplaceBill.JHandleID,         " & _
    "  JEmpName =case TProductCodeReplaceBill.JHandleID when 0 then '' " & _
    "else TEmployee.JEmpName end,       " & _
    "  TProductCodeReplaceBill.JStockID,JStockName =case TProductCodeReplaceBill.JStockID when 0 then '' " & _
    "else TStock.JClassName end,           " & _
    "  TProductCodeReplaceBill.JUseID,        " & _
    "  TProductCodeReplaceBill.JUseBillType,  " & _
    " JUseState=case when TProductCodeReplaceBill.JChkrID>0 then '已审' when TProductCodeReplaceBill.JChkrID=0 then " & _
    "case when TProductCodeReplaceBill.JUseID=-1 then '作废' else '' end end, " & _
    "  TProductCodeReplaceBill.JInputrID,JInputrName=TUser.JUserName,         " & _
    "  TProductCodeReplaceBill.JChkrID, JChkrName = case TProductCodeReplaceBill.JChkrID When 0 then '' else TUserChkrID.JUserName end,       " & _
    "  TProductCodeReplaceBill.JMemo   " & _
    "From TProductCodeReplaceBill" & _
    " LEFT OUTER JOIN TEmployee on TProductCodeReplaceBill.JHandleID = TEmployee.JID         " & _
    "  LEFT OUTER JOIN TDepartment on TProductCodeReplaceBill.JDeptID = TDepartment.JID        " & _
    "   LEFT OUTER JOIN TStock on TProductCodeReplaceBill.JStockID = TStock.JID          " & _
    "  LEFT OUTER JOIN TUser on TProductCodeReplaceBill.JInputrID = TUser.JID         " & _
    "  LEFT OUTER JOIN TUser as TUserChkrID on TProductCodeReplaceBill.JChkrID = TUserChkrID.JID         " & _
    "  LEFT OUTER JOIN TSupClient on TProductCodeReplaceBill.JSupClientID = TSupClient.JID     "
    PRunTransCmd(sSql)

  End Sub


End Class
