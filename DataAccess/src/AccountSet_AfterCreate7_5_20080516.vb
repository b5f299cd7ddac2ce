Imports System.Data.SqlClient
Imports system.data.oledb
Imports system.Text.RegularExpressions
Partial Public Class AccountSet
    '新增服务产品消耗关系表
    '修改会员卡关联表，添加出生地等信息
    '新增区域表


    Private Sub PAfterCreate7_5_20080516()


        '---------------------------------以下为建表--------------------------------------------
        '-----------------------------------15-2进销存--------------------

        Dim strSql As String
        '------------------日结自定义表2008-4-1-------------------
        '日结表--------------按厂区------------------------
        iArr1 = {1, 1, 1}
        iArr2 = {61316, 61316, 61316}
        iArr3 = {35050, 35051, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        iArr1 = {1, 1, 1, 2, 2, 2}
        iArr2 = {61316, 61316, 61316, 61316, 61316, 61316}
        iArr3 = {35050, 35051, 35060, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        strSql = "if not exists(select * from TBodyCol where JFunctionID=61316) " & _
                "begin " & _
                " insert into TBodyCol values(61316,1,'JBillDate','日期','',30,1,1,0)" & _
                " insert into TBodyCol values(61316,2,'JGridQty','数量','',30,1,1,0)" & _
                " insert into TBodyCol values(61316,3,'JPerQty','人次','',25,	1,1,0)" & _
                " insert into TBodyCol values(61316,4,'JGridAmt','应收金额	','',15,1,1,0)" & _
                " insert into TBodyCol values(61316,5,'JActualAmt','实收金额','',20,1,1,0)" & _
                " insert into TBodyCol values(61316,6,'JPosSettleName','收款方式','',25,1,0,0)" & _
                " insert into TBodyCol values(61316,7,'JPosSettleAmt','收款金额','',25,1,0,0)" & _
                " end "

        PRunTransCmd(strSql)

        strSql = "if not exists(select * from tpagesetup where JReportID=61316)" & _
                " insert into tpagesetup values(61316,'A4',0,150,150,200,200) "
        PRunTransCmd(strSql)


        '--------------具体商品------------------------
        iArr1 = {1, 1, 1}
        iArr2 = {61317, 61317, 61317}
        iArr3 = {35050, 35051, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        iArr1 = {1, 1, 1, 2, 2, 2}
        iArr2 = {61317, 61317, 61317, 61317, 61317, 61317}
        iArr3 = {35050, 35051, 35060, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        strSql = "if not exists(select * from TBodyCol where JFunctionID=61317) " & _
               "begin " & _
               " insert into TBodyCol values(61317,1,'JBillDate','日期','',30,1,1,0)" & _
               " insert into TBodyCol values(61317,2,'JCode','编码','',30,1,1,0)" & _
               " insert into TBodyCol values(61317,3,'JName','名称','',30,1,1,0)" & _
               "  insert into TBodyCol values(61317,4,'JGridPrice','单价','',30,1,1,0)" & _
               " insert into TBodyCol values(61317,5,'JDiscedPrice','折让单价','',30,1,1,0)" & _
               " insert into TBodyCol values(61317,6,'JGridQty','数量','',30,1,1,0)" & _
               " insert into TBodyCol values(61317,7,'JGridAmt','应收金额	','',15,1,1,0)" & _
               " insert into TBodyCol values(61317,8,'JActualAmt','实收金额','',20,1,1,0)" & _
                " insert into TBodyCol values(61317,9,'JPosSettleName','收款方式','',25,1,0,0)" & _
               " end "
        PRunTransCmd(strSql)

        strSql = "if not exists(select * from tpagesetup where JReportID=61317)" & _
                " insert into tpagesetup values(61317,'A4',0,150,150,200,200) "
        PRunTransCmd(strSql)


        '--------------会员卡消费情况-----------------------
        iArr1 = {1, 1, 1}
        iArr2 = {61318, 61318, 61318}
        iArr3 = {35050, 35051, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        iArr1 = {1, 1, 1, 2, 2, 2}
        iArr2 = {61318, 61318, 61318, 61318, 61318, 61318}
        iArr3 = {35050, 35051, 35060, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        strSql = "if not exists(select * from TBodyCol where JFunctionID=61318) " & _
              "begin " & _
              " insert into TBodyCol values(61318,2,'JCode','编码','',30,1,1,0)" & _
              " insert into TBodyCol values(61318,3,'JName','名称','',30,1,1,0)" & _
              " insert into TBodyCol values(61318,4,'JGridQty','数量','',30,1,1,0)" & _
              " insert into TBodyCol values(61318,5,'JGridAmt','销卡额','',15,1,1,0)" & _
              " insert into TBodyCol values(61318,6,'JActualAmt','实际销卡额','',20,1,1,0)" & _
              " insert into TBodyCol values(61318,8,'JSaleQuantityPercent','百份比','',25,1,0,0)" & _
              " end "
        PRunTransCmd(strSql)

        strSql = "if not exists(select * from tpagesetup where JReportID=61318)" & _
               " insert into tpagesetup values(61318,'A4',0,150,150,200,200) "
        PRunTransCmd(strSql)


        '--------------服务项目类别----------------------
        iArr1 = {1, 1, 1}
        iArr2 = {61319, 61319, 61319}
        iArr3 = {35050, 35051, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        iArr1 = {1, 1, 1, 2, 2, 2}
        iArr2 = {61319, 61319, 61319, 61319, 61319, 61319}
        iArr3 = {35050, 35051, 35060, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        strSql = "if not exists(select * from TBodyCol where JFunctionID=61319) " & _
              "begin " & _
              " insert into TBodyCol values(61319,2,'JCode','编码','',30,1,1,0)" & _
              " insert into TBodyCol values(61319,3,'JName','名称','',30,1,1,0)" & _
              " insert into TBodyCol values(61319,4,'JGridQty','数量','',30,1,1,0)" & _
              " insert into TBodyCol values(61319,5,'JGridAmt','应收金额	','',15,1,1,0)" & _
              " insert into TBodyCol values(61319,6,'JActualAmt','实收金额','',20,1,1,0)" & _
              " insert into TBodyCol values(61319,7,'JCostPrice','成本单价','',20,1,1,0)" & _
              " insert into TBodyCol values(61319,8,'JSaleAmountPercent','百份比','',25,1,0,0)" & _
              " end "
        PRunTransCmd(strSql)

        strSql = "if not exists(select * from tpagesetup where JReportID=61319)" & _
             " insert into tpagesetup values(61319,'A4',0,150,150,200,200) "
        PRunTransCmd(strSql)

        '-----------------------------------服务项目-----------------------------------
        iArr1 = {1, 1, 1}
        iArr2 = {61320, 61320, 61320}
        iArr3 = {35050, 35051, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        iArr1 = {1, 1, 1, 2, 2, 2}
        iArr2 = {61320, 61320, 61320, 61320, 61320, 61320}
        iArr3 = {35050, 35051, 35060, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        strSql = "if not exists(select * from TBodyCol where JFunctionID=61320) " & _
             "begin " & _
             " insert into TBodyCol values(61320,1,'JCode','编码','',30,1,1,0)" & _
             " insert into TBodyCol values(61320,2,'JName','名称','',30,1,1,0)" & _
             " insert into TBodyCol values(61320,3,'JPerQty','人次','',30,1,1,0)" & _
             " insert into TBodyCol values(61320,4,'JGridQty','数量','',30,1,1,0)" & _
             " insert into TBodyCol values(61320,5,'JGridAmt','应收金额	','',15,1,1,0)" & _
             " insert into TBodyCol values(61320,6,'JActualAmt','实收金额','',20,1,1,0)" & _
             " insert into TBodyCol values(61320,7,'JCostPrice','成本单价','',20,1,1,0)" & _
             " insert into TBodyCol values(61320,8,'JSaleQuantityPercent','百份比','',25,1,0,0)" & _
             " end "
        PRunTransCmd(strSql)


        strSql = "if not exists(select * from tpagesetup where JReportID=61320)" & _
           " insert into tpagesetup values(61320,'A4',0,150,150,200,200) "
        PRunTransCmd(strSql)

        '-----------------------------------商品库存状况-----------------------------------
        iArr1 = {1, 1, 1}
        iArr2 = {61321, 61321, 61321}
        iArr3 = {35050, 35051, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        iArr1 = {1, 1, 1, 2, 2, 2}
        iArr2 = {61321, 61321, 61321, 61321, 61321, 61321}
        iArr3 = {35050, 35051, 35060, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        strSql = "if not exists(select * from TBodyCol where JFunctionID=61321) " & _
           "begin " & _
           " insert into TBodyCol values(61321,1,'JCode','编码','',30,1,1,0)" & _
           " insert into TBodyCol values(61321,2,'JName','名称','',30,1,1,0)" & _
           " insert into TBodyCol values(61321,3,'JCostPrice','成本单价','',20,1,1,0)" & _
           " insert into TBodyCol values(61321,4,'JStockQty','数量','',30,1,1,0)" & _
           " end "
        PRunTransCmd(strSql)

        strSql = "if not exists(select * from tpagesetup where JReportID=61321)" & _
                         " insert into tpagesetup values(61321,'A4',0,150,150,200,200) "
        PRunTransCmd(strSql)

        '-----------------------------------销售单据查询-----------------------------------
        iArr1 = {1, 1, 1}
        iArr2 = {61322, 61322, 61322}
        iArr3 = {35050, 35051, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        iArr1 = {1, 1, 1, 2, 2, 2}
        iArr2 = {61322, 61322, 61322, 61322, 61322, 61322}
        iArr3 = {35050, 35051, 35060, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        strSql = "if not exists(select * from TBodyCol where JFunctionID=61322) " & _
          "begin " & _
           " insert into TBodyCol values(61322,1,'JBillDate','日期','',30,1,1,0)" & _
          " insert into TBodyCol values(61322,2,'JBillCode','单据编号','',30,1,1,0)" & _
          " insert into TBodyCol values(61322,4,'JDeptName','机构','',30,1,1,0)" & _
          " insert into TBodyCol values(61322,6,'JGridQty','数量','',20,1,1,0)" & _
          " insert into TBodyCol values(61322,7,'JGridAmt','应收金额','',20,1,1,0)" & _
          " insert into TBodyCol values(61322,8,'JActualAmt','实收金额','',20,1,1,0)" & _
          " end "

        PRunTransCmd(strSql)

        strSql = "if not exists(select * from tpagesetup where JReportID=61322)" & _
                 " insert into tpagesetup values(61322,'A4',0,150,150,200,200) "
        PRunTransCmd(strSql)
        '-------------------------------------------------
        '-----------------------报表set 2008.5.26--------------------------------
        strSql = " if Exists (select * from sysobjects where name='IX_TClientPromoSale' and parent_obj =(select id from sysobjects where name='TClientPromoSale')) " & _
                 "alter table TClientPromoSale drop constraint IX_TClientPromoSale"
        PRunTransCmd(strSql)


        '售卡数据表增加会员卡ID 2008.5.26
        strSql = " if exists (Select * From sysobjects where name ='TSaveCard') " & _
                    " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JOldCardID' and id = (Select id From sysobjects " & _
                                    " where name ='TSaveCard')) ALTER TABLE TSaveCard ADD JOldCardID int DEFAULT 0"
        PRunTransCmd(strSql)
        strSql = "update TSaveCard set JOldCardID=0 "
        PRunTransCmd(strSql)


        '商品资料增加其他分类字段 2008.5.26
        strSql = "if exists (Select * From sysobjects where name ='TGoods') " & _
                   "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JClassID2' and id = (Select id From sysobjects  " & _
                    " where name ='TGoods')) ALTER TABLE TGoods ADD JClassID2 int DEFAULT 0 "
        PRunTransCmd(strSql)
        strSql = "if exists (Select * From sysobjects where name ='TGoods') " & _
                   "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JClassID3' and id = (Select id From sysobjects  " & _
                    " where name ='TGoods')) ALTER TABLE TGoods ADD JClassID3 int DEFAULT 0 "
        PRunTransCmd(strSql)
        strSql = "if exists (Select * From sysobjects where name ='TGoods') " & _
                   "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JTotalUseQty' and id = (Select id From sysobjects  " & _
                    " where name ='TGoods')) ALTER TABLE TGoods ADD JTotalUseQty decimal(18,6) DEFAULT 0 "
        PRunTransCmd(strSql)
        strSql = "update TGoods set JClassID2 =0,JClassID3=0,JTotalUseQty=0 "
        PRunTransCmd(strSql)
        '-----------------------报表set 2008.5.27--------------------------------
        '员工资料增加英文名称等信息
        strSql = " if Exists (select * from sysobjects where name='DF__TEmployee__JNoUs__398D8EEE' and parent_obj =(select id from sysobjects where name='temployee')) " & _
                 "alter table temployee drop constraint DF__TEmployee__JNoUs__398D8EEE"
        PRunTransCmd(strSql)

        strSql = "if exists (Select * From sysobjects where name ='temployee') " & _
                  "  If Exists (SELECT * FROM syscolumns WHERE name = 'JNoUse' and id = (Select id From sysobjects  " & _
                    " where name ='temployee')) ALTER TABLE temployee alter column JNoUse int"
        PRunTransCmd(strSql)

        strSql = "if exists (Select * From sysobjects where name ='TEmployee') " & _
                 "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JForeignName' and id = (Select id From sysobjects  " & _
                  " where name ='TEmployee')) ALTER TABLE TEmployee ADD JForeignName varchar(60) default '' "
        PRunTransCmd(strSql)
        strSql = "if exists (Select * From sysobjects where name ='TEmployee') " & _
                "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JOutDaten' and id = (Select id From sysobjects  " & _
                 " where name ='TEmployee')) ALTER TABLE TEmployee ADD JOutDaten varchar(60) default '' "
        PRunTransCmd(strSql)
        strSql = "if exists (Select * From sysobjects where name ='TEmployee') " & _
                  "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JCountryCode' and id = (Select id From sysobjects  " & _
                   " where name ='TEmployee')) ALTER TABLE TEmployee ADD JCountryCode varchar(60) default '' "
        PRunTransCmd(strSql)
        strSql = "if exists (Select * From sysobjects where name ='TEmployee') " & _
                 "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JProvinceCode' and id = (Select id From sysobjects  " & _
                  " where name ='TEmployee')) ALTER TABLE TEmployee ADD JProvinceCode varchar(60) default '' "
        PRunTransCmd(strSql)
        strSql = "if exists (Select * From sysobjects where name ='TEmployee') " & _
                "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JCityCode' and id = (Select id From sysobjects  " & _
                 " where name ='TEmployee')) ALTER TABLE TEmployee ADD JCityCode varchar(60) default '' "
        PRunTransCmd(strSql)
        strSql = "if exists (Select * From sysobjects where name ='TEmployee') " & _
                 "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JCountyCode' and id = (Select id From sysobjects  " & _
                  " where name ='TEmployee')) ALTER TABLE TEmployee ADD JCountyCode varchar(60) default '' "
        PRunTransCmd(strSql)
        strSql = "if exists (Select * From sysobjects where name ='TEmployee') " & _
                 "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JMetierCode' and id = (Select id From sysobjects  " & _
                  " where name ='TEmployee')) ALTER TABLE TEmployee ADD JMetierCode varchar(60) default '' "
        PRunTransCmd(strSql)

        strSql = "update temployee set JForeignName='',JOutDaten='',JCountryCode='',JProvinceCode='',JCityCode='',JCountyCode='',JMetierCode='' "
        PRunTransCmd(strSql)

        '增加会员卡字段
        strSql = "if exists (Select * From sysobjects where name ='TMemberCard') " & _
                  "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JCountryCode' and id = (Select id From sysobjects  " & _
                   " where name ='TMemberCard')) " & _
                   " begin alter table TMemberCard add JCountryCode varchar(60) default ''" & _
                   "alter table TMemberCard add JProvinceCode varchar(60) default ''" & _
                   "alter table TMemberCard add JCityCode varchar(60) default ''" & _
                   "alter table TMemberCard add JCountyCode varchar(60) default ''" & _
                    "alter table TMemberCard add JMetierCode varchar(60) default ''" & _
                   "alter table TMemberCard add JWorkCompany varchar(60) default ''" & _
                   "alter table TMemberCard add JContractAddress varchar(60) default ''" & _
                  "alter table TMemberCard add JPostalCode varchar(60) default ''" & _
                  "alter table TMemberCard add JBirthDayID int default 0" & _
                  "alter table TMemberCard add JQQNumber varchar(60) default ''" & _
                  "alter table TMemberCard add JMSNNumber varchar(60) default ''" & _
                  "alter table TMemberCard add JStature decimal(18,6) default 0" & _
                  "alter table TMemberCard add JAvoirdupois decimal(18,6) default 0" & _
                  "alter table TMemberCard add JBloodType int default 0" & _
                  "alter table TMemberCard add JConstellation int default 0" & _
                  "alter table TMemberCard add JMarriageState int default 0" & _
                  "alter table TMemberCard add JLove varchar(60) default ''" & _
                  "alter table TMemberCard add JTabu varchar(60) default ''" & _
                  "alter table TMemberCard add JYearInComeID int default 0 " & _
                  "alter table TMemberCard add JSkinCharID int default 0" & _
                  "alter table TMemberCard add JSkinMatterID int default 0" & _
                  "alter table TMemberCard add JExplain varchar(300) default '' end "
        PRunTransCmd(strSql)

        strSql = "update TMemberCard set JCountryCode='',JProvinceCode='',JCityCode='',JCountyCode='',JMetierCode='', " & _
                       " JWorkCompany='',JContractAddress='',JPostalCode='',JBirthDayID=0,JQQNumber='', " & _
                       " JMSNNumber='',JStature=160,JAvoirdupois=50,JBloodType=0,JConstellation=0,JMarriageState=0, " & _
                       " JLove='',JTabu='',JYearInComeID=0,JSkinCharID=0,JSkinMatterID=0,JExplain='' "
        PRunTransCmd(strSql)

        '地区资料表 (不可维护)
        Dim bHav As Boolean
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'TCountryCity'").Tables(0).Rows.Count <= 0
        If bHav Then
            strSql = "CREATE TABLE TCountryCity(  " & _
         " JID int IDENTITY(1,1), " & _
         "   JClassCode varchar(30) DEFAULT '' not null, " & _
         "   JClassName varchar(60) DEFAULT '' not null, " & _
         "   JSection  varchar(30) DEFAULT '', " & _
         "JParentCode varchar(30) DEFAULT 0, " & _
         "   JFunctionID int DEFAULT 0, " & _
         "   PRIMARY KEY(JID)) "
            PRunTransCmd(strSql)
        End If


        strSql = "insert into TCountryCity values('CN','中国','',0,1) "
        PRunTransCmd(strSql)
        Dim dsCity As DataSet
        dsCity = New DataSet
        dsCity.ReadXml(System.Windows.Forms.Application.StartupPath + "\City.xml")
        dsCity.Tables(0).TableName = "TCountryCity"
        PUpDateTableByTrans(dsCity, "TCountryCity", " * ", "")


        '职位资料表
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'TMetier'").Tables(0).Rows.Count <= 0
        If bHav Then
            strSql = "CREATE TABLE TMetier(  " & _
         " JID int IDENTITY(1,1), " & _
         "   JClassCode varchar(30) DEFAULT '' not null, " & _
         "   JClassName varchar(60) DEFAULT '' not null, " & _
         "   JParentCode varchar(30) DEFAULT 0, " & _
         "   JFunctionID int DEFAULT 0, " & _
         "   PRIMARY KEY(JID)) "
            PRunTransCmd(strSql)
        End If

        dsCity = New DataSet
        dsCity.ReadXml(System.Windows.Forms.Application.StartupPath + "\TMetier.xml")
        dsCity.Tables(0).TableName = "TMetier"
        PUpDateTableByTrans(dsCity, "TMetier", " * ", "")


        '服务项目与产品消耗关系表
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'TServiceProductRelation'").Tables(0).Rows.Count <= 0
        If bHav Then
            strSql = "CREATE TABLE TServiceProductRelation(  " & _
         " JID int IDENTITY(1,1), " & _
         "JServiceItemID int DEFAULT 0, " & _
         "JGoodsID int DEFAULT 0, " & _
         "   JUseTimes  decimal(18,6) DEFAULT 0, JUseQty  decimal(18,6) DEFAULT 0, JUseCost decimal(18,6) DEFAULT 0, " & _
         "   JUsePrice decimal(18,6) DEFAULT 0,  " & _
         " PRIMARY KEY(JID)) "
            PRunTransCmd(strSql)
        End If


        '售卡数据表增加会员卡ID 2008.5.30
        strSql = "if exists (Select * From sysobjects where name ='TSaveCard') " & _
                    "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JMemCardID' and id = (Select id From sysobjects  " & _
                     " where name ='TSaveCard')) " & _
                     " begin alter table TSaveCard ADD JMemCardID int default 0" & _
                     " alter table TSaveCard add JSaleCardDisc decimal(18,6) default 0" & _
                     " alter table TSaveCard add JCardClassID int default 0" & _
                     " alter table TSaveCard add JPeriodLimitID int default 0 " & _
                     " end "
        PRunTransCmd(strSql)
        strSql = "update TSaveCard set JMemCardID=0,JSaleCardDisc=1,JCardClassID=0,JPeriodLimitID=1"
        PRunTransCmd(strSql)

        '售卡数据表类别
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'TSaveCardClass'").Tables(0).Rows.Count <= 0
        If bHav Then
            strSql = "CREATE TABLE TSaveCardClass(  " & _
         " JID int IDENTITY(1,1),  " & _
         "  JClassCode varchar(30) DEFAULT '' not null, " & _
         "   JClassName varchar(60) DEFAULT '' not null, " & _
         " PRIMARY KEY(JID)) "
            PRunTransCmd(strSql)
        End If
        '售卡数据表服务项目类别优惠率
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'TSaveCardClassItemDisc'").Tables(0).Rows.Count <= 0
        If bHav Then
            strSql = "CREATE TABLE TSaveCardClassItemDisc(  " & _
         " JID int IDENTITY(1,1), " & _
         "JSaveCardClassID int REFERENCES TSaveCardClass(JID) ON DELETE CASCADE DEFAULT 0, " & _
         "JServiceItemID int DEFAULT 0, " & _
         "   JDiscRate  decimal(18,6) DEFAULT 0, JIntegralAmt  decimal(18,6) DEFAULT 0, JUnitIntegral  decimal(18,6) DEFAULT 0, " & _
         " PRIMARY KEY(JID)) "
            PRunTransCmd(strSql)
        End If

        '售卡数据表类别优惠率
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'TSaveCardGoodsClassDisc'").Tables(0).Rows.Count <= 0
        If bHav Then
            strSql = "CREATE TABLE TSaveCardGoodsClassDisc(  " & _
         " JID int IDENTITY(1,1), " & _
         "JSaveCardClassID int REFERENCES TSaveCardClass(JID) ON DELETE CASCADE  DEFAULT 0, " & _
         "JGoodsClassID int DEFAULT 0, " & _
         "   JDiscRate  decimal(18,6) DEFAULT 0, JIntegralAmt  decimal(18,6) DEFAULT 0, JUnitIntegral  decimal(18,6) DEFAULT 0, " & _
         " PRIMARY KEY(JID)) "
            PRunTransCmd(strSql)
        End If

        '售卡数据表商品优惠率
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'TSaveCardGoodsDisc'").Tables(0).Rows.Count <= 0
        If bHav Then
            strSql = "CREATE TABLE TSaveCardGoodsDisc(  " & _
         " JID int IDENTITY(1,1), " & _
         "JSaveCardClassID int REFERENCES TSaveCardClass(JID) ON DELETE CASCADE  DEFAULT 0, " & _
         "JGoodsID int DEFAULT 0, " & _
         "   JDiscRate  decimal(18,6) DEFAULT 0," & _
         " PRIMARY KEY(JID)) "
            PRunTransCmd(strSql)
        End If

        '售卡销售单头
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'TSaveCardSaleBill'").Tables(0).Rows.Count <= 0
        If bHav Then
            strSql = "CREATE TABLE TSaveCardSaleBill(  " & _
         " JID int IDENTITY(1,1), " & _
         "   JBillDate smalldatetime , " & _
         "   JBillType int DEFAULT 0, " & _
         "JDeptID int DEFAULT 0, " & _
         "JBillCode varchar(20) DEFAULT '', " & _
         "   JCardType int DEFAULT 0, " & _
         "JCardID int DEFAULT 0, " & _
         "JBillAmt  decimal(18,6) DEFAULT 0, JDiscRate  decimal(18,6) DEFAULT 0," & _
         "JDiscedAmt  decimal(18,6) DEFAULT 0, JHandleID int DEFAULT 0," & _
         "JInputrID int DEFAULT 0, " & _
         "JMemo varchar(300) DEFAULT '', " & _
         " PRIMARY KEY(JID)) "
            PRunTransCmd(strSql)
        End If

        '售卡销售收款方式表
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'TSaveCardSaleCollGrid'").Tables(0).Rows.Count <= 0
        If bHav Then
            strSql = "CREATE TABLE TSaveCardSaleCollGrid(  " & _
         " JID int IDENTITY(1,1),  " & _
         "JBillID int DEFAULT 0,JSettlementID int DEFAULT 0, JCollectAmt decimal(18,6) DEFAULT 0,   " & _
         " PRIMARY KEY(JID)) "
            PRunTransCmd(strSql)
        End If


        '改变收卡单属性  2008.6.2 2.84
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'VSaveCardSaleBill'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = "drop View VSaveCardSaleBill "
            PRunTransCmd(strSql)
        End If

        strSql = "if exists (Select * From sysobjects where name ='TSaveBill') " & _
                "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JCashAmt' and id = (Select id From sysobjects  " & _
                 " where name ='TSaveBill')) ALTER TABLE TSaveBill ADD JCashAmt decimal(18,4) default 0 "

        PRunTransCmd(strSql)
        strSql = "if exists (Select * From sysobjects where name ='TSaveBill') " & _
          "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JDiscRate' and id = (Select id From sysobjects  " & _
           " where name ='TSaveBill')) ALTER TABLE TSaveBill ADD JDiscRate decimal(18,4) default 0 "
        PRunTransCmd(strSql)

        strSql = "update TSaveBill set JCashAmt=JBillAmt where JCashAmt is null "
        PRunTransCmd(strSql)

        strSql = "update TSaveBill set JDiscRate=1 where JDiscRate is null "
        PRunTransCmd(strSql)

        '充值收款方式表
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'TSaveCollectGrid'").Tables(0).Rows.Count <= 0
        If bHav Then
            strSql = "CREATE TABLE TSaveCollectGrid(  " & _
         " JID int IDENTITY(1,1),  " & _
         "JBillID int DEFAULT 0,JSettlementID int DEFAULT 0, JCollectAmt decimal(18,6) DEFAULT 0,   " & _
         " PRIMARY KEY(JID)) "
            PRunTransCmd(strSql)
        End If
        strSql = "insert into TSaveCollectGrid select JID,1,JBillAmt from TSaveBill "
        PRunTransCmd(strSql)


        '增加销售单据类型 2008.6.6 2.84
        strSql = "if exists (Select * From sysobjects where name ='TPosBill') " & _
                        "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JSaleType' and id = (Select id From sysobjects  " & _
                         " where name ='TPosBill')) ALTER TABLE TPosBill ADD JSaleType int default 0 "
        PRunTransCmd(strSql)
        strSql = "if exists (Select * From sysobjects where name ='TPosBillHist') " & _
                     "  If Not Exists (SELECT * FROM syscolumns WHERE name = 'JSaleType' and id = (Select id From sysobjects  " & _
                      " where name ='TPosBillHist')) ALTER TABLE TPosBillHist ADD JSaleType int default 0 "
        PRunTransCmd(strSql)
        strSql = "update TPosBill set JSaleType=0 "
        PRunTransCmd(strSql)
        strSql = "update TPosBillHist set JSaleType=0 "
        PRunTransCmd(strSql)

        '对服务商品卡创建更多字段

        strSql = "if exists (Select * From sysobjects where name ='TPosGrid') " & _
                " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JHandleID' and id = (Select id From sysobjects  " & _
                 " where name ='TPosGrid')) begin alter table TPosGrid " & _
                " Add JHandleID int default 0 alter table TPosGrid " & _
                " Add JSettlementID int default 0 " & _
                "   alter table TPosGrid Add JSaveCardID int default 0 " & _
                " alter table TPosGrid Add JCreditCardNO varchar(60) default ''  " & _
                " end "
        PRunTransCmd(strSql)

        strSql = "if exists (Select * From sysobjects where name ='TPosGridHist') " & _
                " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JHandleID' and id = (Select id From sysobjects  " & _
                 " where name ='TPosGridHist')) begin alter table TPosGridHist " & _
                " Add JHandleID int default 0 alter table TPosGridHist " & _
                " Add JSettlementID int default 0 " & _
                "   alter table TPosGridHist Add JSaveCardID int default 0 " & _
                " alter table TPosGridHist Add JCreditCardNO varchar(60) default ''  " & _
                " end "
        PRunTransCmd(strSql)

        '增加销售单天气信息
        strSql = "if exists (Select * From sysobjects where name ='TPosBill') " & _
               " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JWeather' and id = (Select id From sysobjects  " & _
                " where name ='TPosBill')) begin alter table TPosBill " & _
               " Add JWeather varchar(60) default '' alter table TPosBill " & _
               " Add JHighestTemp varchar(30) default '' " & _
               "   alter table TPosBill Add JLowestTemp varchar(30) default '' " & _
               " end "
        PRunTransCmd(strSql)

        strSql = "if exists (Select * From sysobjects where name ='TPosBillHist') " & _
                        " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JWeather' and id = (Select id From sysobjects  " & _
                         " where name ='TPosBillHist')) " & _
                         " begin " & _
                        " alter table TPosBillHist " & _
                        " Add JWeather varchar(60) default '' alter table TPosBillHist " & _
                        " Add JHighestTemp varchar(30) default '' " & _
                        "   alter table TPosBillHist Add JLowestTemp varchar(30) default '' " & _
                         " end "
        PRunTransCmd(strSql)



        '服务项目
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'VServiceItem'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = "drop view VServiceItem"
            PRunTransCmd(strSql)
        End If

        strSql = "CREATE view VServiceItem as select " & _
                 " TGoods.*,   " & _
                 " JClassCode2=case TGoods.JClassID2 when 0 then '' else TBasicSort2.JClassCode end," & _
                 "JClassName2=case TGoods.JClassID2 when 0 then '' else TBasicSort2.JClassName end," & _
                 "JClassCode3=case TGoods.JClassID3 when 0 then '' else TBasicSort3.JClassCode end," & _
                 "JClassName3=case TGoods.JClassID3 when 0 then '' else TBasicSort3.JClassName end," & _
                 "JUseState=case TGoods.JNoUse when 1 then '停用' else '' end" & _
                 " from TGoods " & _
                 " left outer join TBasicSort as TBasicSort2 on TGoods.JClassID2=TBasicSort2.JID " & _
                 " left outer join TBasicSort as TBasicSort3 on TGoods.JClassID3=TBasicSort3.JID " & _
                 " "
        PRunTransCmd(strSql)

        '服务产品关系
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'VServiceProductRelation'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = "drop view VServiceProductRelation"
            PRunTransCmd(strSql)
        End If

        strSql = "CREATE view VServiceProductRelation  as select" & _
                 " TServiceProductRelation.JID, " & _
                   " TServiceProductRelation.JServiceItemID ,  " & _
                 " JServiceCode=case TServiceProductRelation.JServiceItemID when 0 then '' else TServiceGoods.JGoodsCode end, " & _
                 " JServiceName=case TServiceProductRelation.JServiceItemID when 0 then '' else TServiceGoods.JGoodsName end,  " & _
                 " JClassCode2=case TServiceProductRelation.JServiceItemID when 0 then '' else TBasicSort2.JClassCode end,  " & _
                 " JClassName2=case TServiceProductRelation.JServiceItemID when 0 then '' else TBasicSort2.JClassName end,  " & _
                 " JClassCode3=case TServiceProductRelation.JServiceItemID when 0 then '' else TBasicSort3.JClassCode end,  " & _
                 " JClassName3=case TServiceProductRelation.JServiceItemID when 0 then '' else TBasicSort3.JClassName end,  " & _
                 " JClassCode=case TServiceProductRelation.JServiceItemID when 0 then '' else TBasicSort.JClassCode end,  " & _
                 " JClassName=case TServiceProductRelation.JServiceItemID when 0 then '' else TBasicSort.JClassName end,  " & _
                 " TServiceProductRelation.JGoodsID, " & _
                   " TGoods.JGoodsCode, TGoods.JGoodsName, TGoods.JRefCostPrice, TGoods.JTotalUseQty,TGoods.JPointSalePrice,  " & _
                 " TGoods.JModel, " & _
                 " TServiceProductRelation.JUseTimes, TServiceProductRelation.JUseQty, TServiceProductRelation.JUseCost, " & _
                 "  TServiceProductRelation.JUsePrice  " & _
                 " from TServiceProductRelation" & _
                 " left outer join TGoods as TServiceGoods on TServiceGoods.JID =TServiceProductRelation.JServiceItemID" & _
                 " left outer join TBasicsort as TBasicsort2 on TBasicsort2.JID =TServiceGoods.JClassID2" & _
                 " left outer join TBasicsort as TBasicsort3 on TBasicsort3.JID =TServiceGoods.JClassID3" & _
                 " left outer join TGoods on TGoods.JID =TServiceProductRelation.JGoodsID" & _
                 " left outer join TBasicsort on TBasicsort.JID =TGoods.JClassID"
        PRunTransCmd(strSql)



        '售卡数据表类别商品优惠率
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'VSaveCardClassItemDisc'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = "drop View VSaveCardClassItemDisc "
            PRunTransCmd(strSql)
        End If
        strSql = "CREATE View VSaveCardClassItemDisc as select " & _
            "      TSaveCardClassItemDisc.JID," & _
            "  TSaveCardClassItemDisc.JSaveCardClassID,   " & _
            "  TSaveCardClassItemDisc.JServiceItemID,  " & _
            "  JServiceCode=case TSaveCardClassItemDisc.JServiceItemID when 0 then '' else TGoods.JGoodsCode end, " & _
               " JServiceName=case TSaveCardClassItemDisc.JServiceItemID when 0 then '' else TGoods.JGoodsName end, " & _
               " JClassCode2=case TSaveCardClassItemDisc.JServiceItemID when 0 then '' else TBasicSort2.JClassCode end, " & _
               " JClassName2=case TSaveCardClassItemDisc.JServiceItemID when 0 then '' else TBasicSort2.JClassName end, " & _
               " JClassCode3=case TSaveCardClassItemDisc.JServiceItemID when 0 then '' else TBasicSort3.JClassCode end, " & _
               " JClassName3=case TSaveCardClassItemDisc.JServiceItemID when 0 then '' else TBasicSort3.JClassName end, " & _
               " TGoods.JPointSalePrice," & _
               " TSaveCardClassItemDisc.JDiscRate, TSaveCardClassItemDisc.JIntegralAmt, TSaveCardClassItemDisc.JUnitIntegral" & _
               " from TSaveCardClassItemDisc" & _
               " left outer join TGoods on TGoods.JID =TSaveCardClassItemDisc.JServiceItemID" & _
                " left outer join TBasicsort as TBasicsort2 on TBasicsort2.JID =TGoods.JClassID2" & _
                " left outer join TBasicsort as TBasicsort3 on TBasicsort3.JID =TGoods.JClassID3" & _
               ""
        PRunTransCmd(strSql)

        '售卡数据表类别商品分类优惠率
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'VSaveCardGoodsClassDisc'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = "drop View VSaveCardGoodsClassDisc "
            PRunTransCmd(strSql)
        End If
        strSql = "CREATE View VSaveCardGoodsClassDisc as select " & _
            "      TSaveCardGoodsClassDisc.JID," & _
            "  TSaveCardGoodsClassDisc.JSaveCardClassID,   " & _
            "  TSaveCardGoodsClassDisc.JGoodsClassID,  " & _
            " JParentClassCode=TParentBasicSort.JClassCode," & _
               " JParentClassName=TParentBasicSort.JClassName," & _
               " TBasicSort.JClassCode,TBasicSort.JClassName," & _
               "" & _
               " TSaveCardGoodsClassDisc.JDiscRate, TSaveCardGoodsClassDisc.JIntegralAmt, TSaveCardGoodsClassDisc.JUnitIntegral" & _
               " from TSaveCardGoodsClassDisc" & _
               " left outer join TBasicsort on TBasicsort.JID =TSaveCardGoodsClassDisc.JGoodsClassID" & _
                " left outer join TBasicsort as TParentBasicSort on TParentBasicSort.JID =TBasicsort.JParentID" & _
               ""
        PRunTransCmd(strSql)

        '售卡数据表商品优惠率
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'VSaveCardGoodsDisc'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = "drop View VSaveCardGoodsDisc "
            PRunTransCmd(strSql)
        End If
        strSql = "CREATE View VSaveCardGoodsDisc as select " & _
            "      TSaveCardGoodsDisc.JID," & _
            "  TSaveCardGoodsDisc.JSaveCardClassID,   " & _
            "  TSaveCardGoodsDisc.JGoodsID,  " & _
            "  TGoods.JGoodsCode," & _
               " TGoods.JGoodsName," & _
               " TGoods.JModel," & _
               " TGoods.JPointSalePrice," & _
               "   TSaveCardGoodsDisc.JDiscRate,JDiscedPrice=TGoods.JPointSalePrice*TSaveCardGoodsDisc.JDiscRate" & _
               " from TSaveCardGoodsDisc" & _
               " left outer join TGoods on TGoods.JID =TSaveCardGoodsDisc.JGoodsID" & _
                ""
        PRunTransCmd(strSql)

        '售卡
        strSql = "create view VSaveCardSaleBill as " & _
                 " select TSaveCardSaleBill.JID, TSaveCardSaleBill.JBillType, TSaveCardSaleBill.JBillDate, TSaveCardSaleBill.JBillCode, TSaveCardSaleBill.JDeptID, JDeptName=case TSaveCardSaleBill.JDeptID when 0 then '' else TDepartment.JClassName end, " & _
                 " JBillAmt=case when TSaveCardSaleCollGrid.JSettlementID=(select top 1 JSettlementID " & _
                 " from TSaveCardSaleCollGrid as VCollectGrid " & _
                 " where VCollectGrid.JBillID=TSaveCardSaleBill.JID ) then " & _
                 " TSaveCardSaleBill.JBillAmt else null end , JDiscRate=case when TSaveCardSaleCollGrid.JSettlementID=(select top 1 JSettlementID " & _
                 " from TSaveCardSaleCollGrid as VCollectGrid " & _
                 " where VCollectGrid.JBillID=tSaveCardSaleBill.JID ) then " & _
                 " TSaveCardSaleBill.JDiscRate else null end , JDiscedAmt=case when TSaveCardSaleCollGrid.JSettlementID=(select top 1 JSettlementID " & _
                 " from TSaveCardSaleCollGrid as VCollectGrid " & _
                 " where VCollectGrid.JBillID=TSaveCardSaleBill.JID ) then " & _
                 " TSaveCardSaleBill.JDiscedAmt else null end, TSaveCardSaleBill.JCardType, JCardTypeName=case TSaveCardSaleBill.JCardType when 1 then '会员卡' when 2 then '美容卡' else '' end, TSaveCardSaleBill.JCardID, JCardCode=case TSaveCardSaleBill.JCardType when 1 then TMemberCard.JEmpCode when 2 then TSaveCard.JSaveCardCode   else '' end, " & _
                 " JMemCardName=case TSaveCardSaleBill.JCardType when 2 then isnull('['+TMemberCard2.JEmpCode+']'+TMemberCard2.JEmpName,'') else '' end, " & _
                 " TSaveCardSaleBill.JInputrID, JInputrName=Tuser.JUserName, TSaveCardSaleCollGrid.JSettlementID, JPosSettlementName=case TSaveCardSaleCollGrid.JSettlementID when 0 then '' else TPosSettlement.JClassName end, " & _
                 " TSaveCardSaleCollGrid.JCollectAmt, TSaveCardSaleBill.JHandleID, JHandleName=case tSaveCardSaleBill.JHandleID when 0 then '' else TEmployee.JEmpName end, TSaveCardSaleBill.JMemo  " & _
                 " from TSaveCardSaleBill " & _
                 " left outer join TDepartment on TSaveCardSaleBill.JDeptID=TDepartment.JID " & _
                 " left outer join TMemberCard on TSaveCardSaleBill.JCardID=TMemberCard.JID and TSaveCardSaleBill.JCardType =1 " & _
                 " left outer join TSaveCard  on TSaveCardSaleBill.JCardID=TSaveCard.JID and TSaveCardSaleBill.JCardType =2 " & _
                 " left outer join TMemberCard as TMemberCard2 on  TMemberCard2.JID=TSaveCard.JMemCardID" & _
                 " left outer join TEmployee on TSaveCardSaleBill.JHandleID=TEmployee.JID " & _
                 " left outer join Tuser on TSaveCardSaleBill.JInputrID=Tuser.JID" & _
                 " left outer join TSaveCardSaleCollGrid on TSaveCardSaleBill.JID =TSaveCardSaleCollGrid.JBillID" & _
                 " left outer join TPosSettlement on TPosSettlement.JID =TSaveCardSaleCollGrid.JSettlementID " & _
                 ""
        PRunTransCmd(strSql)


        '售卡
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'VSaveCard'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = "drop View VSaveCard "
            PRunTransCmd(strSql)
        End If
        strSql = "create view VSaveCard as " & _
        "select TSaveCard.JID,TSaveCard.JSaveCardCode,TSaveCard.JSaveCardName,TSaveCard.JDeptID, " & _
        "   JDeptName=case TSaveCard.JDeptID when 0 then '' else TDepartment.JClassName end,     " & _
        "  TSaveCard.JCardType,  TSaveCard.JCardClassID, JCardClassName=isnull(TSaveCardClass.JClassName,''), TSaveCard.JPassword,TSaveCard.JCustomSex,     " & _
        "   CustomSexName =case TSaveCard.JCustomSex when 0 then '男' else '女' end,    " & _
        "    TSaveCard.JTele,TSaveCard.JBirthday,TSaveCard.JAddress,     " & _
        "   TSaveCard.JIdentityCode,TSaveCard.JOpenAmt,TSaveCard.JInQty,TSaveCard.JInAmt, " & _
        " JOutQty=TSaveCard.JOutQty+case (select JPara from TSystempara where JID =41018) when 10 then isnull(TmpServiceSaveCardOut.JOutQty,0) else isnull(TmpSaveCardOut.JOutQty,0) end,    " & _
        "    JOutAmt=TSaveCard.JOutAmt+case (select JPara from TSystempara where JID =41018) when 10 then isnull(TmpServiceSaveCardOut.JOutAmt,0) else isnull(TmpSaveCardOut.JOutAmt,0) end, JEndAmt=TSaveCard.JOpenAmt+TSaveCard.JInAmt-(TSaveCard.JOutAmt+case (select JPara from TSystempara where JID =41018) when 10 then isnull(TmpServiceSaveCardOut.JOutAmt,0) else isnull(TmpSaveCardOut.JOutAmt,0) end), TSaveCard.JEmail,    " & _
        "TSaveCard.JHandleID, " & _
        "   JHandleName= case TSaveCard.JHandleID when 0 then '' else TEmployee.JEmpName end,   " & _
        "   TSaveCard.JInputrID,    " & _
        "  JUserCode = case TSaveCard.JInputrID when 0 then '' else TUser.JUserCode end,    " & _
        "   JUserName= case TSaveCard.JInputrID when 0 then '' else TUser.JUserName end,   " & _
        "  TSaveCard.JInputDate, TSaveCard.JPeriodLimitID,    TSaveCard.JBeginDate,    " & _
        "    TSaveCard.JEndDate, TSaveCard.JMemo, TSaveCard.JMemCardID, JMemCardCode =case TSaveCard.JMemCardID when 0 then '' else TMemberCard.JEmpCode end,  " & _
        "  TSaveCard.JStateID,    " & _
        "    JStateName=case TSaveCard.JStateID when 0 then '初始状态'  " & _
        "    when 1 then case when convert(char(10),TSaveCard.JEndDate, 102)>=convert(char(10),getdate(), 102) then '生效'else '失效' end" & _
        "  when -1 then '停用' when -2 then '挂失' when -3 then '作废' else '' end    " & _
        "    from TSaveCard    " & _
        "    left outer join     " & _
        "    (  select JSaveCardID,JOutQty=count(*),JOutAmt=sum(JGridAmt)       " & _
        "    from TPosGrid where JSaveCardID >0 and JSettlementID =(Select JID from TPosSettlement where JMarkID =1) group by JSaveCardID )   " & _
        "    as TmpServiceSaveCardOut on TmpServiceSaveCardOut.JSaveCardID=TSaveCard.JID  " & _
        "    left outer join  " & _
        "    (   select JSaveCardID,JOutQty=count(*),JOutAmt=sum(JCollectAmt)       " & _
        "    from TPosCollectGrid where JSaveCardID>0 and JSettlementID =(Select JID from TPosSettlement where JMarkID =1) group by JSaveCardID  ) " & _
        "    as TmpSaveCardOut on TmpSaveCardOut.JSaveCardID=TSaveCard.JID   " & _
        "    left outer join TUser on TUser.JID=TSaveCard.JInputrID  " & _
        "    left outer join TDepartment on TDepartment.JID=TSaveCard.JDeptID" & _
        " left outer join TEmployee on TEmployee.JID=TSaveCard.JHandleID " & _
         " left outer join TSaveCardClass on TSaveCard.JCardClassID=TSaveCardClass.JID " & _
         " left outer join TMemberCard on TSaveCard.JMemCardID=TMemberCard.JID " & _
        " "
        PRunTransCmd(strSql)


        '新增服务卡充值情况
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'VServiceCardFillAmt'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = "drop View VServiceCardFillAmt "
            PRunTransCmd(strSql)
        End If
        strSql = "create  view VServiceCardFillAmt  " & _
                 "   as   " & _
                 " select TSaveCard.JSavecardCode,TSaveCard.JSavecardName,TMemCardAmt1.* from " & _
                " (select JID,sum(JOpenAmt) as JOpenAmt,sum(JInFillAmt) as JInFillAmt,  " & _
                  " sum(JOutFillAmt) as JOutFillAmt,JEndFillAmt=sum(JOpenAmt)+sum(JInFillAmt)-sum(JOutFillAmt)  " & _
                  " from    " & _
              " (  " & _
              " select 	TSaveCard.JID,   " & _
                           " JOpenAmt,JInFillAmt=0.0, JOutFillAmt=0.0,JEndFillAmt=0.0     " & _
                             " from 	TSaveCard     " & _
                         " union all    " & _
                     " select 	TSaveBill.JSaveCardID as JID,    " & _
                       " JOpenAmt=0.0,JInFillAmt=sum(JBillAmt), JOutFillAmt=0.0,JEndFillAmt=0.0    " & _
                      " from 	TSaveBill    " & _
                     "  left outer join TSaveCard on TSaveBill.JSaveCardID=TSaveCard.JID    " & _
                      " where TSaveBill.JCardType =1   " & _
                  "       group by     " & _
                      "  TSaveBill.JSaveCardID    " & _
                     " union all    " & _
                     " select JSaveCardID as JID,JOpenAmt=0.0,JInFillAmt=0.0,JOutFillAmt=sum(JGridAmt),JEndFillAmt=0.0      " & _
                      " from   tposgrid   " & _
                  "  where JSaveCardID >0 and JSettlementID =(Select JID from TPosSettlement where JMarkID =1) group by JSaveCardID    " & _
                  " ) as TMemCardAmt group by JID " & _
                  " ) as TMemCardAmt1 left outer join  TSaveCard on TMemCardAmt1.JID=TSaveCard.JID  "
        PRunTransCmd(strSql)

        '新增充值收款
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'VSaveCollectGrid'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = "drop View VSaveCollectGrid "
            PRunTransCmd(strSql)
        End If
        strSql = "create view VSaveCollectGrid as " & _
                  "select TSaveCollectGrid.JBillID,       JPosSettlementName=TPosSettlement.JClassName, TSaveCollectGrid.JCollectAmt   " & _
                  "from TSaveCollectGrid    " & _
                  "left outer join TPosSettlement on TSaveCollectGrid.JSettlementID=TPosSettlement.JID  "
        PRunTransCmd(strSql)


        '全部功能分类
        iArr1 = {1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1}
        iArr2 = {30192, 30194, 30910, 30910, 30910, 30910, 30910, 30910, 30198, 85100, 30622}
        iArr3 = {35010, 35010, 35010, 35020, 35030, 35040, 35050, 35060, 35010, 35010, 35010}
        PInsUserFuncValue(iArr1, iArr2, iArr3)


        iArr1 = {1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1}
        iArr2 = {30192, 30194, 30910, 30910, 30910, 30910, 30910, 30910, 30198, 85100, 30622}
        iArr3 = {35010, 35010, 35010, 35020, 35030, 35040, 35050, 35060, 35010, 35010, 35010}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        iArr1 = {2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2}
        iArr2 = {30192, 30194, 30910, 30910, 30910, 30910, 30910, 30910, 30198, 85100, 30622}
        iArr3 = {35010, 35010, 35010, 35020, 35030, 35040, 35050, 35060, 35010, 35010, 35010}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)


        '服务项目查询
        strSql = "if not exists(select * from tbodycol where JFunctionID=30910 and JFieldName='JGoodsCode') " & _
                 "begin  insert into tbodycol values(30910,10,'JGoodsCode','项目编码','项目编码',75,1,1,1)" & _
                  " insert into tbodycol values(30910,20,'JGoodsName','项目名称','项目名称',75,1,1,1)" & _
                  " insert into tbodycol values(30910,30,'JClassName2','功能分类','功能分类',100,1,1,1)" & _
                   " insert into tbodycol values(30910,40,'JClassName3','身体部位分类','身体部位分类',120,1,1,1)" & _
                    " insert into tbodycol values(30910,50,'JPointSalePrice','单价(次)','单价(次)',80,1,1,1)" & _
                   " insert into tbodycol values(30910,60,'JUseState','状态','状态',80,1,1,1) End"
        PRunTransCmd(strSql)

        '员工资料
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'VEmpBrows'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = "drop View VEmpBrows "
            PRunTransCmd(strSql)
        End If

        strSql = "create view VEmpBrows as " & _
        "select  " & _
        " TEmployee.JID, TEmployee.JEmpCode, TEmployee.JEmpName, TEmployee.JTele, TEmployee.JDeptID, " & _
        " JDeptName=isnull(TDepartment.JClassName,''), TEmployee.JSex, JSexName=case JSex when 0 then '男' " & _
        " when 1 then '女' end, TEmployee.JBirthDay, TEmployee.JEducation, TEmployee.JBirthDayPlace, " & _
        " TEmployee.JPosition, TEmployee.JEnterDaten, TEmployee.JIdentityCode, TEmployee.JEmail, " & _
        " JAddress=isnull(TCountryCity2.JClassName,'') + isnull(TCountryCity3.JClassName,'') + TEmployee.JAddress ," & _
        "  TEmployee.JBasicWages, TEmployee.JMobileNumber, TEmployee.JForeignName, TEmployee.JOutDaten, JNoUse, JUseState=case JNoUse when 0 then '到职' when 1 then '离职' when 2 then '未到职' end from " & _
        " TEmployee " & _
        " left outer join TDepartment on TEmployee.JDeptID=TDepartment.JID " & _
        " left outer join TCountryCity on TEmployee.JCountryCode=TCountryCity.JClassCode" & _
        " left outer join TCountryCity as TCountryCity2 on TEmployee.JProvinceCode=TCountryCity2.JClassCode " & _
        " left outer join TCountryCity as TCountryCity3 on TEmployee.JCityCode=TCountryCity3.JClassCode " & _
        " "
        PRunTransCmd(strSql)

        '员工资料查询
        strSql = "if not exists(select * from tbodycol where JFunctionID=31200 and JFieldName='JEmpCode') " & _
                 "begin " & _
                 " insert into tbodycol values(31200,10,'JEmpCode','编码','编码',16,1,1,1)" & _
                 " insert into tbodycol values(31200,20,'JEmpName','姓名','姓名',16,1,1,1)" & _
                 " insert into tbodycol values(31200,30,'JForeignName','英文名称','英文名称',16,1,1,1)" & _
                  " insert into tbodycol values(31200,40,'JSexName','性别','性别',16,1,1,1)" & _
                 " insert into tbodycol values(31200,50,'JBirthday','生日','生日',16,1,1,1)" & _
                  " insert into tbodycol values(31200,60,'JIdentityCode','身份证号','身份证号',50,1,1,1)" & _
                 " insert into tbodycol values(31200,70,'JEducation','学历','学历',16,1,1,1)" & _
                  " insert into tbodycol values(31200,80,'JTele','联系电话','联系电话',16,1,1,1)" & _
                 " insert into tbodycol values(31200,90,'JGoodsName','所属机构','所属机构',16,1,1,1)" & _
                  " insert into tbodycol values(31200,100,'JEnterDaten','入职时间','入职时间',30,1,1,1)" & _
                 " insert into tbodycol values(31200,110,'JPosition','职位','职位',16,1,1,1)" & _
                  " insert into tbodycol values(31200,120,'JBasicWages','基本工资','基本工资',16,1,1,1)" & _
                   " insert into tbodycol values(31200,130,'JEmail','电子邮箱','电子邮箱',50,1,1,1)" & _
                  " insert into tbodycol values(31200,140,'JBirthDayPlace','出生地','出生地',100,1,1,1)" & _
                  " insert into tbodycol values(31200,150,'JAddress','住址','住址',100,1,1,1)" & _
                  " insert into tbodycol values(31200,160,'JMobileNumber','手机号码','手机号码',16,1,1,1)" & _
                  " insert into tbodycol values(31200,170,'JUseState','当前状态','当前状态',16,1,1,1)" & _
                  " insert into tbodycol values(31200,180,'JOutDaten','离职日期','离职日期',30,1,1,1)" & _
                 " end"
        PRunTransCmd(strSql)

        '会员卡皮肤，表
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'TSkin'").Tables(0).Rows.Count <= 0
        If bHav Then
            strSql = "CREATE TABLE TSkin(  " & _
         " JID int IDENTITY(1,1),  " & _
         "   JClassCode varchar(30) DEFAULT '' not null, " & _
         "   JClassName varchar(60) DEFAULT '' not null, " & _
         "JFunctionID int default 0, JParentID int default 0 " & _
         " PRIMARY KEY(JID)) "
            PRunTransCmd(strSql)
        End If

        '年收入表，不可维护
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'TYearInCome'").Tables(0).Rows.Count <= 0
        If bHav Then
            strSql = "CREATE TABLE TYearInCome(  " & _
         " JID int IDENTITY(1,1),  " & _
         "  JInterval varchar(60) DEFAULT '' PRIMARY KEY(JID)) "
            PRunTransCmd(strSql)
        End If

        '会员卡卡表增加皮肤，年收入 ，黑名单

        iArr1 = {1, 1, 1, 1}
        iArr2 = {30624, 30626, 30628, 85055}
        iArr3 = {35010, 35010, 35010, 35010}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        iArr1 = {1, 1, 1, 1}
        iArr2 = {30624, 30626, 30628, 85055}
        iArr3 = {35010, 35010, 35010, 35010}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        iArr1 = {2, 2, 2, 2}
        iArr2 = {30624, 30626, 30628, 85055}
        iArr3 = {35010, 35010, 35010, 35010}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)


        '服务项目积分计算
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'VIntegralByGoodsForService'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = "drop View VIntegralByGoodsForService "
            PRunTransCmd(strSql)
        End If
        strSql = "Create View VIntegralByGoodsForService as " & _
                 "select TPosGrid.JID,JSaveCardID,JMemCardID,JGoodsID,TGoods.JClassID as JGoodsClassID, TPosgrid.JGridamt, JInQty= " & _
                 " case TSaveCardGoodsClassDisc.JIntegralAmt when 0 then 0 else round(TPosGrid.JGridAmt/TSaveCardGoodsClassDisc.JIntegralAmt-0.5,0)*TSaveCardGoodsClassDisc.JUnitIntegral end  " & _
                  "from TPosGrid  " & _
                 "left outer join TPosBill on TPosBill.JID =TPosGrid.JBillID " & _
                 " left outer join TGoods on TGoods.JID =TPosGrid.JGoodsID" & _
                 " left outer join TSaveCard on TSaveCard.JID =TPosGrid.JSaveCardID" & _
                 " left outer join TSaveCardGoodsClassDisc on TSaveCardGoodsClassDisc.JSaveCardClassID =TSaveCard.JCardClassID and TSaveCardGoodsClassDisc.JGoodsClassID=TGoods.JClassID" & _
                 " where TPosGrid.JSettlementID =(Select JID from TPosSettlement where JMarkID =1) and JSaveCardID>0 and TPosBill.JSaleType =0 "
        PRunTransCmd(strSql)

        '服务项目积分计算
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'VIntegralByItemForService'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = "drop View VIntegralByItemForService "
            PRunTransCmd(strSql)
        End If
        strSql = "Create View VIntegralByItemForService as " & _
                "select TPosGrid.JID,JSaveCardID,JMemCardID,JGoodsID as JServiceItemID, TPosgrid.JGridamt, JInQty= " & _
                " isnull(case TSaveCardClassItemDisc.JIntegralAmt when 0 then 0 else round(TPosGrid.JGridAmt/TSaveCardClassItemDisc.JIntegralAmt-0.5,0)*TSaveCardClassItemDisc.JUnitIntegral end,0.0) from TPosGrid " & _
                " left outer join TPosBill on TPosBill.JID =TPosGrid.JBillID" & _
                  " left outer join TSaveCard on TSaveCard.JID =TPosGrid.JSaveCardID" & _
                 " left outer join TSaveCardClassItemDisc on TSaveCardClassItemDisc.JServiceItemID =TPosGrid.JGoodsID and  TSaveCardClassItemDisc.JSaveCardClassID =TSaveCard.JCardClassID " & _
                 " where TPosGrid.JSettlementID =(Select JID from TPosSettlement where JMarkID =1) and JSaveCardID>0 and TPosBill.JSaleType =1 "
        PRunTransCmd(strSql)

        '会员卡积分
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'VMemCardInteForService'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = "drop View VMemCardInteForService "
            PRunTransCmd(strSql)
        End If
        strSql = "Create  View VMemCardInteForService     " & _
                     " as  " & _
                     "select     " & _
                     " JDeptID,JEmpCode,JEmpName,JCustomID as JID,    " & _
                     " JMemParentID,JCardClassID,JCustomAmt=sum(JCustomAmt),      " & _
                     " JOpenQty=sum(JOpenQty),JCurrentInQty=sum(JCurrentInQty),JCurrentOutQty=sum(JCurrentOutQty),     " & _
                     " JEndQty=sum(JOpenQty)+sum(JCurrentInQty)-sum(JCurrentOutQty),JStateID      " & _
                     " from	" & _
                     " (select TMemberCard.JDeptID,JCustomID=TMemberCard.JID,TMemberCard.JMemParentID,     " & _
                      "	TMemberCard.JCardClassID,JEmpCode,JEmpName,JCustomAmt,JOpenQty,JCurrentInQty,     " & _
                      "	JCurrentOutQty,JEndQty,JStateID      " & _
                      "	from TMemberCard      " & _
                      "	left outer join TMemberCardClass on TMemberCardClass.JID=TMemberCard.JCardClassID    " & _
                     "     union all    " & _
                       "	select TMemberCard.JDeptID,b.JMemCardID as JCustomID,TMemberCard.JMemParentID,     " & _
                       "	TMemberCard.JCardClassID, TMemberCard.JEmpCode,TMemberCard.JEmpName,     " & _
                       "	JCustomAmt=b.JGridAmt,     " & _
                       "     JOpenQty=0,    " & _
                       "     JCurrentInQty=b.JInQty,     " & _
                       "      JCurrentOutQty=0,    " & _
                       "     JEndQty=b.JInQty,     " & _
                       "      TMemberCard.JStateID     " & _
                         "	from       " & _
                     "     (select JSaveCardID,JMemCardID,JGridAmt,sum(JInQty) as JInQty                  " & _
                     "	    from   (select  JSaveCardID,JMemCardID,JGridAmt,JInQty from VIntegralByGoodsForService              union all " & _
                     "            select  JSaveCardID,JMemCardID,JGridAmt,JInQty from VIntegralByItemForService) as TmpIntegral   group by JSaveCardID,JMemCardID,JGridAmt" & _
                     "                        " & _
                 "         )   " & _
                        "as b              " & _
                        "  left outer join TMemberCard on TMemberCard.JID=b.JMemCardID     " & _
                        "  	left outer join TMemberCardClass on TMemberCardClass.JID=TMemberCard.JCardClassID    " & _
                      " )    " & _
                   " as TMemberCardIntegral    " & _
                      "group by JCustomID,JMemParentID,JCardClassID,JEmpCode,JEmpName,JDeptID,JStateID  "
        PRunTransCmd(strSql)

        '结算参数
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'VPosSaleCollectGrid'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = "drop View VPosSaleCollectGrid "
            PRunTransCmd(strSql)
        End If
        strSql = "create view VPosSaleCollectGrid as " & _
                 "	select JBillID,JGridID=TPosGrid.JID,JSettlementID, " & _
                   "	JSettlementName=TPosSettlement.JClassName, " & _
                   "	JCollectAmt=JGridAmt,TPosBill.JSaleType " & _
                  " 	from TPosGrid " & _
                  " 	left outer join TPosSettlement on TPosGrid.JSettlementID=TPosSettlement.JID " & _
                 " 	left outer join TPosBill on TPosBill.JID=TPosGrid.JBillID " & _
                 "	where  TPosGrid.JSettlementID>0  union all " & _
                   "	select TPosGridHist.JBillID,JGridID=TPosGridHist.JID,JSettlementID, " & _
                   "	JSettlementName=TPosSettlement.JClassName, " & _
                   "	JCollectAmt=JGridAmt,TPosBillHist.JSaleType	 " & _
                 "	from TPosGridHist " & _
                "	left outer join TPosSettlement on TPosGridHist.JSettlementID=TPosSettlement.JID " & _
                 "	left outer join TPosBillHist on TPosBillHist.JBillID=TPosGridHist.JBillID " & _
                 "	where TPosGridHist.JSettlementID>0 union all	 " & _
                "	select JBillID,JGridID=JBillID,JSettlementID, " & _
                "	JSettlementName=TPosSettlement.JClassName, " & _
                "	JCollectAmt,JSaleType=2 " & _
                 "	from TSaveCollectGrid " & _
                "	left outer join  TPosSettlement on TSaveCollectGrid.JSettlementID=TPosSettlement.JID " & _
                "	left outer join TSaveBill on TSaveBill.JID=TSaveCollectGrid.JBillID union all " & _
                "	select JBillID,JGridID=JBillID,JSettlementID, " & _
                "	JSettlementName=TPosSettlement.JClassName, " & _
                "	JCollectAmt,JSaleType=3 " & _
                 "	from TSaveCardSaleCollGrid " & _
                "	left outer join TPosSettlement on TSaveCardSaleCollGrid.JSettlementID=TPosSettlement.JID " & _
                 "	left outer join TSaveCardSaleBill on TSaveCardSaleBill.JID=TSaveCardSaleCollGrid.JBillID "
        PRunTransCmd(strSql)
        '-----stock 
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'VGoodsStockStatus'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = "drop View VGoodsStockStatus "
            PRunTransCmd(strSql)
        End If
        '因为BillDate没有限定年月，导致无法控制月底关帐，结果库存状况中有未结帐的内容外围显示。把BillDate的过滤取消，不然期初库存也显示不出来
        strSql = "Create View VGoodsStockStatus  " & _
                  "  as select VCurrentStockAcc.JDeptID,VCurrentStockAcc.JStockID, JStockCode=TStock.JClassCode," & _
                  "JStockName=TStock.JClassName,TGoods.JClassID, " & _
                  " JClassCode=isnull(TBasicSort.JClassCode,''), JClassName=isnull(TBasicSort.JClassName,''), JMaxClassID=case when TBasicSort.JParentID<>0 then " & _
                  " TBasicSort.JParentID else TBasicSort.JID end,  " & _
                  " JMaxClassCode=isnull(TBasicSort2.JClassCode,isnull(TBasicSort.JClassCode,'')), JMaxClassName=isnull(TBasicSort2.JClassName,isnull(TBasicSort.JClassName,'')), " & _
                   "VCurrentStockAcc.JGoodsID,TGoods.JGoodsCode,TGoods.JBarCode,TGoods.JGoodsName,TGoods.JModel,   " & _
                  "     TGoods.JUnit,JSupplierID=TGoods.JSupClientID,TGoods.JSupplyType,TGoods.JSeasonID,   " & _
                   "    TGoods.JBrandID,TGoods.JSex,TGoods.JPlace,TGoods.JAuxClassID1,TGoods.JAuxClassID2,TGoods.JUseAuxID,   " & _
                  "     JStockQty=sum(VCurrentStockAcc.JStockQty),JStockPrice=isnull(VCurCostPrice.JCostPrice,0),   " & _
                  "     JStockAmt=round(sum(VCurrentStockAcc.JStockQty*isnull(VCurCostPrice.JCostPrice,0)),2),   " & _
                  "     TGoods.JPointSalePrice,JPointSaleAmt=round(sum(VCurrentStockAcc.JStockQty*TGoods.JPointSalePrice),2)   " & _
                 "    from 	  " & _
                 "        (select JBillType=0,JDeptID,JStockID,JGoodsID,JStockQty=JOpenQty,JStockAmt=0.0    " & _
                 "		from TStockAcc      " & _
                 "       union all     " & _
                "		select JBillType,JDeptID,JStockID,JGoodsID,   " & _
                "		JStockQty=JCurrentInQty-JCurrentOutQty,JStockAmt=0.0   " & _
                "		from VGoodsIOSList   " & _
                "		where (year(JBillDate)=(select JPara from TSystemPara where JID=41006)   " & _
                "		and month(JBillDate)=(select JPara from TSystemPara where JID=41007)) " & _
                "                 or (year(JBillDate)*12+month(JBillDate)=(select JPara from TSystemPara where JID=41006)*12   " & _
                "		+(select JPara from TSystemPara where JID=41007)+1)        " & _
                "union all" & _
               " 		select JBillType,JDeptID,JStockID,JGoodsID,JStockQty,JStockAmt" & _
               " 		from " & _
               " 			(select JBillDate,JBillType=1207,TStock.JDeptID,TPosBill.JStockID," & _
               " 			JGoodsID=isnull(TServiceProductRelation.JGoodsID,0)," & _
               " 			JStockQty=case when isnull(TGoods.JTotalUseQty,0)=0 then 0.0 " & _
               " 			else  -JGridQty*(TServiceProductRelation.JUseQty/isnull(TGoods.JTotalUseQty,0.0)) end ," & _
               " 			JStockAmt=0.0 " & _
               " 			from TPosBill" & _
               " 			left outer join TPosGrid on TPosGrid.JBillID=TPosBill.JID" & _
               " 			left outer join TStock on TStock.JID=TPosBill.JStockID" & _
               " 			left outer join TServiceProductRelation " & _
               " 			on TServiceProductRelation.JServiceItemID=TPosGrid.JGoodsID" & _
               " 			left outer join TGoods on TGoods.JID=TServiceProductRelation.JGoodsID" & _
               " 			where TPosBill.JSaleType=1" & _
               " 			union all" & _
               " 			select JBillDate,JBillType=1207,TStock.JDeptID,TPosBillHist.JStockID," & _
               " 			JGoodsID=isnull(TServiceProductRelation.JGoodsID,0)," & _
               " 			JStockQty=case when isnull(TGoods.JTotalUseQty,0)=0 then 0.0 " & _
               " 			else  -JGridQty*(TServiceProductRelation.JUseQty/isnull(TGoods.JTotalUseQty,0.0)) end ," & _
               " 			JStockAmt=0.0 " & _
               " 			from TPosBillHist" & _
               " 			left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID" & _
               " 			left outer join TStock on TStock.JID=TPosBillHist.JStockID" & _
               " 			left outer join TServiceProductRelation " & _
               " 			on TServiceProductRelation.JServiceItemID=TPosGridHist.JGoodsID" & _
               " 			left outer join TGoods on TGoods.JID=TServiceProductRelation.JGoodsID" & _
               " 			where TPosBillHist.JSaleType=1)" & _
               " 			as TServiceSaleGrid" & _
               " 		where((year(JBillDate)=(select JPara from TSystemPara where JID=41006)   " & _
               " 		and month(JBillDate)=(select JPara from TSystemPara where JID=41007))  " & _
               " 		or (year(JBillDate)*12+month(JBillDate)=(select JPara from TSystemPara where JID=41006)*12   " & _
               " 		+(select JPara from TSystemPara where JID=41007)+1))                " & _
               " and TServiceSaleGrid.JGoodsID<>0          )   " & _
                  "	as VCurrentStockAcc " & _
                  "        left outer join TGoods on TGoods.JID=VCurrentStockAcc.JGoodsID   " & _
                 "   left outer join TStock on TStock.JID=VCurrentStockAcc.JStockID   " & _
                 "    left outer join VCurCostPrice on VCurCostPrice.JDeptID=VCurrentStockAcc.JDeptID  " & _
                 " and VCurCostPrice.JGoodsID=VCurrentStockAcc.JGoodsID   " & _
                 "   left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID    " & _
                 "  and TBasicSort.JFunctionID=30600" & _
                 " left outer join TBasicSort as TBasicSort2 on TBasicSort2.JID=TBasicSort.JParentID    " & _
                 " and TBasicSort2.JFunctionID=30600" & _
                " where VCurrentStockAcc.JStockID <> 0  " & _
                " group by VCurrentStockAcc.JDeptID,VCurrentStockAcc.JStockID,TStock.JClassCode,TStock.JClassName,    " & _
                 "   VCurrentStockAcc.JGoodsID,TGoods.JGoodsCode,TGoods.JBarCode,TGoods.JGoodsName,   " & _
                 "    TGoods.JModel,TGoods.JUnit,TGoods.JSupClientID,TGoods.JSupplyType,TGoods.JSeasonID,   " & _
                 "    TGoods.JBrandID,TGoods.JSex,TGoods.JPlace,TGoods.JAuxClassID1,TGoods.JAuxClassID2,TGoods.JUseAuxID,   " & _
                 "    TGoods.JClassID,isnull(VCurCostPrice.JCostPrice,0),TGoods.JPointSalePrice, TStock.JClassCode,TStock.JClassName,TGoods.JClassID,isnull(TBasicSort.JClassCode,''), " & _
                  " isnull(TBasicSort.JClassName,''),case when TBasicSort.JParentID<>0 then  TBasicSort.JParentID else TBasicSort.JID end, isnull(TBasicSort2.JClassCode,isnull(TBasicSort.JClassCode,'')), " & _
                  " isnull(TBasicSort2.JClassName,isnull(TBasicSort.JClassName,'')) "
        PRunTransCmd(strSql)

        '----服务项目销售日汇总
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'CPosSaleCollectt'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = " Drop proc CPosSaleCollectt"
            PRunTransCmd(strSql)
        End If
        strSql = "CREATE PROCEDURE CPosSaleCollectt  " & _
                  " (        " & _
                  " @sMachineCode varchar(100)='2008',        " & _
                  " @iSaleTypeID int =0,        " & _
                  " @sCon   varchar(1000)=' where JBillDate >''1998-01-01'''  " & _
                  " )  " & _
                  " AS	" & _
                  " declare @sTmpTable1 varchar(100)" & _
                  " declare @sTmpTable2 varchar(100)" & _
                  " declare @sTmpTable3 varchar(100)" & _
                  " SET @sTmpTable1='Tmp1' +  @sMachineCode" & _
                  " SET @sTmpTable2='Tmp2' +  @sMachineCode" & _
                  " SET @sTmpTable3='Tmp3' +  @sMachineCode" & _
                  " SET NOCOUNT ON" & _
                  " if exists(select * from sysobjects where name=@sTmpTable1) exec('Drop Table ' + @sTmpTable1)" & _
                  " exec('select *  into '+ @sTmpTable1 +' from  VPosSaleGridCollect ' +@sCon )" & _
                  " if exists(select * from sysobjects where name=@sTmpTable2) exec('Drop Table ' + @sTmpTable2)" & _
                   " exec( 'select JID,JBillDate=cast(left(JBillDate,10) as datetime), JBillCode,JSaleType,JSaleTypeName,JDeptID,JPerQty=1.0,sum(JGridQty) as JGridQty, " & _
                  "sum(JActualAmt) as JActualAmt,sum(JGridAmt) as JGridAmt" & _
                   " into '+ @sTmpTable2 +'  from '+ @sTmpTable1 +" & _
                  " ' group by JID,cast(left(JBillDate,10) as datetime), JBillCode,JSaleType,JSaleTypeName,JDeptID')" & _
                  " if exists(select * from sysobjects where name=@sTmpTable3) exec('Drop Table ' + @sTmpTable3)" & _
                   " exec('create table '+ @sTmpTable3 +' (JBillDate datetime, JC_GridQty decimal(18,6), JC_PerQty decimal(18,6), JC_GridAmt decimal(18,6), JC_ActualAmt decimal(18,6), JC_PosSettleID int, JC_PosSettleName varchar(100), JC_PosSettleAmt decimal(18,6), JF_GridQty decimal(18,6), JF_PerQty decimal(18,6), JF_GridAmt decimal(18,6), JF_ActualAmt decimal(18,6), JF_PosSettleID int, JF_PosSettleName varchar(100), JF_PosSettleAmt decimal(18,6), JG_GridQty decimal(18,6), " & _
                  "JG_PerQty decimal(18,6), JG_GridAmt decimal(18,6), JG_ActualAmt decimal(18,6), JG_PosSettleID int, JG_PosSettleName  varchar(100), JG_PosSettleAmt decimal(18,6), JS_GridQty decimal(18,6), JS_PerQty decimal(18,6), JS_GridAmt decimal(18,6), JS_ActualAmt decimal(18,6), JS_PosSettleID int, JS_PosSettleName varchar(100), JS_PosSettleAmt decimal(18,6) )')" & _
                  " exec('insert into '+ @sTmpTable3 +' " & _
                  " select JBillDate, JC_GridQty=sum(case when JSaleType=3 then JGridQty else 0.0 end), JC_PerQty=sum(case when JSaleType=3 then JPerQty else 0.0 end), JC_GridAmt=sum(case when JSaleType=3 then JGridAmt else 0.0 end), JC_ActualAmt=sum(case when JSaleType=3 then JActualAmt else 0.0 end), JC_PosSettleID=1,JC_PosSettleName=''现金'',JC_PosSettleAmt=0.0," & _
                  " JF_GridQty=sum(case when JSaleType=2 then JGridQty else 0.0 end), JF_PerQty=sum(case when JSaleType=2 then JPerQty else 0.0 end), JF_GridAmt=sum(case when JSaleType=2 then JGridAmt else 0.0 end), JF_ActualAmt=sum(case when JSaleType=2 then JActualAmt else 0.0 end), JF_PosSettleID=1,JF_PosSettleName=''现金'',JF_PosSettleAmt=0.0," & _
                  " JG_GridQty=sum(case when JSaleType=0 then JGridQty else 0.0 end), JG_PerQty=sum(case when JSaleType=0 then JPerQty else 0.0 end), JG_GridAmt=sum(case when JSaleType=0 then JGridAmt else 0.0 end), JG_ActualAmt=sum(case when JSaleType=0 then JActualAmt else 0.0 end), JG_PosSettleID=1,JG_PosSettleName=''现金'',JG_PosSettleAmt=0.0," & _
                  " JS_GridQty=sum(case when JSaleType=1 then JGridQty else 0.0 end), JS_PerQty=sum(case when JSaleType=1 then JPerQty else 0.0 end), JS_GridAmt=sum(case when JSaleType=1 then JGridAmt else 0.0 end), JS_ActualAmt=sum(case when JSaleType=1 then JActualAmt else 0.0 end), JS_PosSettleID=1,JS_PosSettleName=''现金'',JS_PosSettleAmt=0.0 " & _
                  "   from '+ @sTmpTable2 +' group by JBillDate')" & _
                  " exec('declare @Billdate datetime " & _
                  " declare @SettlementID int" & _
                  " declare @SettlementName varchar(60)" & _
                  " declare @CollectAmt decimal(16,8)" & _
                  " declare @SaleType int  " & _
                  " Declare TPosSettle_Cursor Cursor for    " & _
                  " select JBillDate,JSettlementID,JSettlementName,JCollectAmt, VPosSaleCollectGrid.JSaleType from VPosSaleCollectGrid,'+ @sTmpTable2 +' " & _
                  " where VPosSaleCollectGrid.JBillID='+ @sTmpTable2 +'.JID  and VPosSaleCollectGrid.JSaleType='+ @sTmpTable2 +'.JSaleType" & _
                  " Open TPosSettle_Cursor  " & _
                  " Fetch Next From TPosSettle_Cursor into @Billdate,@SettlementID,@SettlementName,@CollectAmt,@SaleType " & _
                  " While @@Fetch_STATUS=0 " & _
                  " begin" & _
                  " if @SaleType=0 	" & _
                  " If  exists(Select * From '+ @sTmpTable3 +' Where JBillDate=@Billdate and JG_PosSettleID=@SettlementID)           " & _
                  " begin   	    Update '+ @sTmpTable3 +'" & _
                  " set JF_PosSettleName=@SettlementName,JC_PosSettleName=@SettlementName," & _
                  " JG_PosSettleName=@SettlementName,JS_PosSettleName=@SettlementName," & _
                  " JG_PosSettleAmt=JG_PosSettleAmt+@CollectAmt  	           where JBillDate=@Billdate and JG_PosSettleID=@SettlementID     	  end    " & _
                  " else  " & _
                  "  begin   " & _
                  " Insert into '+ @sTmpTable3 +'(JBillDate, " & _
                  "                                        JC_PosSettleID,JC_PosSettleName,JC_PosSettleAmt, " & _
                  "                                          JF_PosSettleID,JF_PosSettleName,JF_PosSettleAmt, " & _
                  "	                                 JG_PosSettleID,JG_PosSettleName,JG_PosSettleAmt, " & _
                  "	                                 JS_PosSettleID,JS_PosSettleName,JS_PosSettleAmt)  " & _
                  " values(@Billdate,@SettlementID,@SettlementName,0.0," & _
                  "	                             @SettlementID,@SettlementName,0.0," & _
                  "	                             @SettlementID,@SettlementName,@CollectAmt," & _
                  "	                             @SettlementID,@SettlementName,0.0)  " & _
                  "	    end      " & _
                  "       	else if @SaleType=1 " & _
                  " If  exists(Select * From '+ @sTmpTable3 +' Where JBillDate=@Billdate and JG_PosSettleID=@SettlementID)           " & _
                  " begin   	    Update '+ @sTmpTable3 +'" & _
                  " set JF_PosSettleName=@SettlementName,JC_PosSettleName=@SettlementName," & _
                  " JG_PosSettleName=@SettlementName,JS_PosSettleName=@SettlementName," & _
                  " JS_PosSettleAmt=JS_PosSettleAmt+@CollectAmt  	           where JBillDate=@Billdate and JG_PosSettleID=@SettlementID     	  end    " & _
                  " else  " & _
                  "  begin   " & _
                  " Insert into '+ @sTmpTable3 +'(JBillDate, " & _
                  "                                        JC_PosSettleID,JC_PosSettleName,JC_PosSettleAmt, " & _
                  "                                          JF_PosSettleID,JF_PosSettleName,JF_PosSettleAmt, " & _
                  "	                                 JG_PosSettleID,JG_PosSettleName,JG_PosSettleAmt, " & _
                  "	                                 JS_PosSettleID,JS_PosSettleName,JS_PosSettleAmt)  " & _
                  " values(@Billdate,@SettlementID,@SettlementName,0.0," & _
                  "	                             @SettlementID,@SettlementName,0.0," & _
                  "	                             @SettlementID,@SettlementName,0.0," & _
                  "	                             @SettlementID,@SettlementName,@CollectAmt)  " & _
                  "	    end             " & _
                  " 	else if @SaleType=2 " & _
                  " If  exists(Select * From '+ @sTmpTable3 +' Where JBillDate=@Billdate and JG_PosSettleID=@SettlementID)           " & _
                  " begin   	    Update '+ @sTmpTable3 +'" & _
                  " set JF_PosSettleName=@SettlementName,JC_PosSettleName=@SettlementName," & _
                  " JG_PosSettleName=@SettlementName,JS_PosSettleName=@SettlementName," & _
                  " JF_PosSettleAmt=JF_PosSettleAmt+@CollectAmt  	           where JBillDate=@Billdate and JG_PosSettleID=@SettlementID     	  end    " & _
                  " else  " & _
                  "  begin   " & _
                  " Insert into '+ @sTmpTable3 +'(JBillDate, " & _
                  "                                        JC_PosSettleID,JC_PosSettleName,JC_PosSettleAmt, " & _
                  "                                          JF_PosSettleID,JF_PosSettleName,JF_PosSettleAmt, " & _
                  "	                                 JG_PosSettleID,JG_PosSettleName,JG_PosSettleAmt, " & _
                  "	                                 JS_PosSettleID,JS_PosSettleName,JS_PosSettleAmt)  " & _
                  " values(@Billdate,@SettlementID,@SettlementName,0.0," & _
                  "	                             @SettlementID,@SettlementName,@CollectAmt," & _
                  "	                             @SettlementID,@SettlementName,0.0," & _
                  "	                             @SettlementID,@SettlementName,0.0)  " & _
                  "	    end                 " & _
                  " 	else if @SaleType=3 " & _
                  " If  exists(Select * From '+ @sTmpTable3 +' Where JBillDate=@Billdate and JG_PosSettleID=@SettlementID)           " & _
                  " begin   	    Update '+ @sTmpTable3 +'" & _
                  " set JF_PosSettleName=@SettlementName,JC_PosSettleName=@SettlementName," & _
                  " JG_PosSettleName=@SettlementName,JS_PosSettleName=@SettlementName," & _
                  " JC_PosSettleAmt=JC_PosSettleAmt+@CollectAmt  	           where JBillDate=@Billdate and JG_PosSettleID=@SettlementID     	  end    " & _
                  " else  " & _
                  "  begin   " & _
                  " Insert into '+ @sTmpTable3 +'(JBillDate, " & _
                  "                                        JC_PosSettleID,JC_PosSettleName,JC_PosSettleAmt, " & _
                  "                                          JF_PosSettleID,JF_PosSettleName,JF_PosSettleAmt, " & _
                  "	                                 JG_PosSettleID,JG_PosSettleName,JG_PosSettleAmt, " & _
                  "	                                 JS_PosSettleID,JS_PosSettleName,JS_PosSettleAmt)  " & _
                  " values(@Billdate,@SettlementID,@SettlementName,@CollectAmt," & _
                  "	                             @SettlementID,@SettlementName,0.0," & _
                  "	                             @SettlementID,@SettlementName,0.0," & _
                  "	                             @SettlementID,@SettlementName,0.0)  " & _
                  "	    end                    " & _
                  " Fetch Next From TPosSettle_Cursor into @Billdate,@SettlementID,@SettlementName,@CollectAmt,@SaleType           " & _
                  "  end " & _
                  " Close TPosSettle_Cursor  " & _
                  " Deallocate TPosSettle_Cursor')" & _
                  " if @iSaleTypeID=0" & _
                  " begin " & _
                   " exec('select JBillDate,JG_GridQty,JG_PerQty,JG_GridAmt,JG_ActualAmt, JG_PosSettleID,JG_PosSettleName,JG_PosSettleAmt from  ' + @sTmpTable3 + " & _
                    "' order by JBillDate,JG_PosSettleID  " & _
                    " drop table ' + @sTmpTable1 + ' drop table ' + @sTmpTable2 + ' drop table ' + @sTmpTable3  )" & _
                  " end" & _
                  " else if @iSaleTypeID=1" & _
                  " begin " & _
                  " exec('select JBillDate,JS_GridQty,JS_PerQty,JS_GridAmt,JS_ActualAmt, JS_PosSettleID,JS_PosSettleName,JS_PosSettleAmt from  ' + @sTmpTable3 + " & _
                    "' order by JBillDate,JS_PosSettleID  " & _
                   " drop table ' + @sTmpTable1 + ' drop table ' + @sTmpTable2 + ' drop table ' + @sTmpTable3  )" & _
                  " end" & _
                  " else if @iSaleTypeID=2	 " & _
                  " begin" & _
                  " exec('select JBillDate,JF_GridQty,JF_PerQty,JF_GridAmt,JF_ActualAmt, JF_PosSettleID,JF_PosSettleName,JF_PosSettleAmt from  ' + @sTmpTable3 + " & _
                    "' order by JBillDate,JF_PosSettleID  " & _
                   " drop table ' + @sTmpTable1 + ' drop table ' + @sTmpTable2 + ' drop table ' + @sTmpTable3  )" & _
                  " end" & _
                  "	else if @iSaleTypeID=3" & _
                  "	begin" & _
                  "	exec('select JBillDate,JC_GridQty,JC_PerQty,JC_GridAmt,JC_ActualAmt, JC_PosSettleID,JC_PosSettleName,JC_PosSettleAmt from  ' + @sTmpTable3 + " & _
                    "' order by JBillDate,JC_PosSettleID  " & _
                  "  drop table ' + @sTmpTable1 + ' drop table ' + @sTmpTable2 + ' drop table ' + @sTmpTable3  )" & _
                  " end" & _
                  " else if @iSaleTypeID=4	" & _
                  " begin" & _
                  " exec('select * from ' + @sTmpTable3 + ' order by JBillDate,JF_PosSettleID  " & _
                  " drop table ' + @sTmpTable1 + ' drop table ' + @sTmpTable2 + ' drop table ' + @sTmpTable3  )" & _
                  " end "
        PRunTransCmd(strSql)

        '----服务项目消耗明细表
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'CPosSaleDetail'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = " Drop proc CPosSaleDetail"
            PRunTransCmd(strSql)
        End If
        strSql = "CREATE PROCEDURE CPosSaleDetail  " & _
                  " (        " & _
                  " @sMachineCode varchar(100)='2008',        " & _
                  " @sGroupID varchar(200)='JCustomID,JCustomCode,JCustomName',  " & _
                 " @iSaleTypeID int=0,           " & _
                 "   @sCon   varchar(1000)=' where JBillDate >''1998-01-01'''  " & _
                 " )  " & _
                 " AS	" & _
                 " declare @sTmpTable1 varchar(100)" & _
                 " declare @sTmpTable2 varchar(100)" & _
                 " declare @sTmpTable3 varchar(100)" & _
                 " declare @Sql varchar(8000)" & _
                 " declare @CSql varchar(1000)" & _
                " declare @FSql varchar(1000)" & _
                " declare @GSql varchar(1000)" & _
                " declare @SSql varchar(1000)" & _
                " SET @Sql=''" & _
                " SET @CSql=''" & _
                " SET @FSql=''" & _
                " SET @GSql=''" & _
                " SET @SSql=''" & _
                " SET @sTmpTable1='Tmp1' +  @sMachineCode" & _
                " SET @sTmpTable2='Tmp2' +  @sMachineCode" & _
                " SET @sTmpTable3='Tmp3' +  @sMachineCode" & _
                " SET NOCOUNT ON" & _
                 " if exists(select * from sysobjects where name=@sTmpTable1) exec('Drop Table ' + @sTmpTable1)" & _
                 " exec('select * into ' +  @sTmpTable1  + ' from  VPosSaleGridCollect  ' + @sCon)" & _
                " if exists(select * from sysobjects where name=@sTmpTable2) exec('Drop Table ' + @sTmpTable2)" & _
                " exec('select '+ @sTmpTable1 +'.*,JSettlementID,JSettlementName,JCollectAmt" & _
                " into '+ @sTmpTable2 +'  from  '+ @sTmpTable1 +',VPosSaleCollectGrid" & _
                " where '+ @sTmpTable1 +'.JID=VPosSaleCollectGrid.JBillID  and '+ @sTmpTable1 +'.JSaleType=VPosSaleCollectGrid.JSaleType and '+ @sTmpTable1 +'.JGridID=VPosSaleCollectGrid.JGridID')" & _
                " declare @SettlementID varchar(50)" & _
                " declare @SettlementName varchar(60)" & _
                " Declare PosSaleDetail_Cursor Cursor for    " & _
                "    select JSettlementID,JSettlementName from VPosSaleCollectGrid group by JSettlementID,JSettlementName order by JSettlementID" & _
                "    Open PosSaleDetail_Cursor  " & _
                "  Fetch Next From PosSaleDetail_Cursor into @SettlementID,@SettlementName" & _
                " While @@Fetch_STATUS=0  " & _
                " begin " & _
                " SET @Sql=@Sql + ',JPosSettle_' + @SettlementID +  '=sum(case when JSettlementID='+ @SettlementID + ' then JCollectAmt else 0.0 end)'" & _
                " SET @CSql=@CSql + ',JC_PosSettle_' + @SettlementID +  '=sum(case when JSaleType=3 then JPosSettle_'+ @SettlementID +' else 0.0 end)' " & _
                " SET @FSql=@FSql + ',JF_PosSettle_' + @SettlementID +  '=sum(case when JSaleType=2 then JPosSettle_'+ @SettlementID +' else 0.0 end)' " & _
                " SET @GSql=@GSql + ',JG_PosSettle_' + @SettlementID +  '=sum(case when JSaleType=0 then JPosSettle_'+ @SettlementID +' else 0.0 end)' " & _
                " SET @SSql=@SSql + ',JS_PosSettle_' + @SettlementID +  '=sum(case when JSaleType=1 then JPosSettle_'+ @SettlementID +' else 0.0 end)' " & _
                " Fetch Next From PosSaleDetail_Cursor into @SettlementID,@SettlementName" & _
                "   end" & _
                " Close PosSaleDetail_Cursor  " & _
                 " Deallocate PosSaleDetail_Cursor" & _
                "  if exists(select * from sysobjects where name=@sTmpTable3) exec('Drop Table ' + @sTmpTable3)" & _
                "  exec( 'select JID,JGridID,JBillDate=cast(left(JBillDate,10) as datetime), " & _
                " JBillCode, JCustomID, JCustomCode, JCustomName,JSaleType, JSaleTypeName, " & _
               " JDeptID,JGoodsID,JGoodsCode,JGoodsName,sum(distinct(JGridQty)) as JGridQty, " & _
               " JGridPrice,JDiscedPrice,sum(distinct(JActualAmt)) as JActualAmt, sum(distinct(JGridAmt)) as JGridAmt, " & _
               " JHandleID, JHandleCode, JHandleName' + @Sql + ' into ' +  @sTmpTable3  + '  from ' +  @sTmpTable2  + ' " & _
               " group by JID,JGridID,cast(left(JBillDate,10) as datetime),  JBillCode, JCustomID, JCustomCode, JCustomName,JSaleType,JSaleTypeName, " & _
               " JDeptID,JGoodsID,JGoodsCode,JGoodsName,JHandleID, JHandleCode, JHandleName,JGridPrice,JDiscedPrice')" & _
                " if @iSaleTypeID=0" & _
               " begin " & _
               " SET @Sql= 'select '+ @sGroupID +' ,JG_GridQty=sum(case when JSaleType=0 then JGridQty else 0.0 end), " & _
               "JG_GridAmt=sum(case when JSaleType=0 then JGridAmt else 0.0 end), JG_ActualAmt=sum(case when JSaleType=0 then JActualAmt else 0.0 end) '+ @GSql +' from ' +  @sTmpTable3  + '" & _
               " where JSaleType=0 group by '+ @sGroupID + ' drop table ' + @sTmpTable1 + ' drop table ' + @sTmpTable2 +' drop table ' + @sTmpTable3" & _
               " end " & _
               " else if @iSaleTypeID=1" & _
               " begin " & _
               " SET @Sql= 'select '+ @sGroupID +' ,JS_GridQty=sum(case when JSaleType=1 then JGridQty else 0.0 end), " & _
                "JS_GridAmt=sum(case when JSaleType=1 then JGridAmt else 0.0 end), JS_ActualAmt=sum(case when JSaleType=1 then JActualAmt else 0.0 end) '+ @SSql +' from ' +  @sTmpTable3  + '" & _
               " where JSaleType=1 group by '+ @sGroupID  + ' drop table ' + @sTmpTable1 + ' drop table ' + @sTmpTable2 +' drop table ' + @sTmpTable3" & _
               " end " & _
               " else if @iSaleTypeID=2" & _
               " begin " & _
               " SET @Sql= 'select '+ @sGroupID +' ,JF_GridQty=sum(case when JSaleType=2 then JGridQty else 0.0 end), " & _
                "JF_GridAmt=sum(case when JSaleType=2 then JGridAmt else 0.0 end), JF_ActualAmt=sum(case when JSaleType=2 then JActualAmt else 0.0 end) '+ @FSql +' from ' +  @sTmpTable3  + '" & _
               " where JSaleType=2 group by '+ @sGroupID + ' drop table ' + @sTmpTable1 + ' drop table ' + @sTmpTable2 +' drop table ' + @sTmpTable3" & _
               " end	" & _
               " else if @iSaleTypeID=3" & _
               " begin " & _
               " SET @Sql= 'select '+ @sGroupID +' ,JC_GridQty=sum(case when JSaleType=3 then JGridQty else 0.0 end), " & _
                "JC_GridAmt=sum(case when JSaleType=3 then JGridAmt else 0.0 end), JC_ActualAmt=sum(case when JSaleType=3 then JActualAmt else 0.0 end) '+ @CSql +' from ' +  @sTmpTable3  + '" & _
               " where JSaleType=3 group by '+ @sGroupID + ' drop table ' + @sTmpTable1 + ' drop table ' + @sTmpTable2 +' drop table ' + @sTmpTable3" & _
               " end " & _
               " else if @iSaleTypeID=4" & _
               " begin " & _
               " SET @Sql= 'select '+ @sGroupID +' ,JC_GridQty=sum(case when JSaleType=3 then JGridQty else 0.0 end), " & _
                "JC_GridAmt=sum(case when JSaleType=3 then JGridAmt else 0.0 end), JC_ActualAmt=sum(case when JSaleType=3 then JActualAmt else 0.0 end) '+ @CSql +" & _
                "' ,JF_GridQty=sum(case when JSaleType=2 then JGridQty else 0.0 end), " & _
                "JF_GridAmt=sum(case when JSaleType=2 then JGridAmt else 0.0 end), JF_ActualAmt=sum(case when JSaleType=2 then JActualAmt else 0.0 end) '+ @FSql +" & _
                "' ,JG_GridQty=sum(case when JSaleType=0 then JGridQty else 0.0 end), " & _
                "JG_GridAmt=sum(case when JSaleType=0 then JGridAmt else 0.0 end), JG_ActualAmt=sum(case when JSaleType=0 then JActualAmt else 0.0 end) '+ @GSql +" & _
                "' ,JS_GridQty=sum(case when JSaleType=1 then JGridQty else 0.0 end), " & _
                "JS_GridAmt=sum(case when JSaleType=1 then JGridAmt else 0.0 end), JS_ActualAmt=sum(case when JSaleType=1 then JActualAmt else 0.0 end) '+ @SSql +" & _
                "' from ' +  @sTmpTable3  + '" & _
               " group by '+ @sGroupID + ' drop table ' + @sTmpTable1 + ' drop table ' + @sTmpTable2 +' drop table ' + @sTmpTable3" & _
               " end " & _
                "     " & _
               " exec(@Sql) "
        PRunTransCmd(strSql)

        '----商品销售状况
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'CPosSaleStatus'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = " Drop proc CPosSaleStatus"
            PRunTransCmd(strSql)
        End If
        strSql = "CREATE PROCEDURE CPosSaleStatus  " & _
                 " (        " & _
                 " @sMachineCode varchar(100)='2008',        " & _
                 " @sBiginDate varchar(20)='2008-01-01',        " & _
                 " @sEndDate varchar(20)='2008-03-31',        " & _
                 " @sGroupID varchar(200)='JGoodsID,JGoodsCode,JGoodsName',  " & _
                 " @iSaleTypeID int=0,    " & _
                 "    @sTableName varchar(100),   " & _
                 "   @sCon   varchar(1000)=' where JBillDate >''1998-01-01'''  " & _
                 " )  " & _
                 " AS	" & _
                 " declare @sTmpTable1 varchar(100)" & _
                 " declare @sTmpTable2 varchar(100)" & _
                 " declare @sTmpTable3 varchar(100)" & _
                 " declare @Sql varchar(1000)" & _
                 " SET @sTmpTable1='Tmp1' +  @sMachineCode" & _
                 " SET @sTmpTable2='Tmp2' +  @sMachineCode" & _
                 " SET @sTmpTable3='Tmp3' +  @sMachineCode" & _
                 " SET NOCOUNT ON" & _
                 " if @iSaleTypeID=0" & _
                 " begin " & _
                 " if exists(select * from sysobjects where name=@sTmpTable1) exec('Drop Table ' + @sTmpTable1)" & _
                 " exec('select * into ' + @sTmpTable1 + ' from  ' + @sTableName  + @sCon)" & _
                 " select * into #VSaleCostPrice from VSaleCostPrice" & _
                 " if exists(select * from sysobjects where name=@sTmpTable2) exec('Drop Table ' + @sTmpTable2)" & _
                 " exec('select ' + @sTmpTable1+ '.*,#VSaleCostPrice.JCostPrice into ' +  @sTmpTable2 + ' from ' + @sTmpTable1 + ',#VSaleCostPrice " & _
                 " where #VSaleCostPrice.JYear=year(' + @sTmpTable1+ '.JBillDate) and #VSaleCostPrice.JMonth=month(' + @sTmpTable1+ '.JBillDate) and #VSaleCostPrice.JDeptID=' + @sTmpTable1+ '.JDeptID " & _
                " and #VSaleCostPrice.JGoodsID=' + @sTmpTable1+ '.JGoodsID') " & _
                 " SET @Sql='select ' + @sGroupID  + ',sum(JGridQty) as JGridQty,sum(JGridAmt) as JGridAmt, " & _
                 " sum(JActualAmt) as JActualAmt,sum(JCostPrice) as JCostPrice,JSaleAmountPercent=0.0 from  ' + @sTmpTable2 + " & _
                 " ' group by ' + @sGroupID + ' order by sum(JGridQty) desc " & _
                " drop table ' + @sTmpTable1 + ' drop table ' + @sTmpTable2" & _
                "	exec(@Sql)" & _
                " end " & _
                " else if @iSaleTypeID=1" & _
                " begin " & _
                   " select JYear=case when year(@sEndDate)>(select JPara from TSystemPara where JID=41006) then " & _
                   " (select JPara from TSystemPara where JID=41006) else year(@sEndDate) end,  " & _
                   " JMonth=case when month(@sEndDate)>(select JPara from TSystemPara where JID=41007) then " & _
                   " (select JPara from TSystemPara where JID=41007) else month(@sEndDate) end,  " & _
                "	TmpDeptGoods.JIndieDeptID,TmpDeptGoods.JDeptID,TmpDeptGoods.JGoodsID,  " & _
                " JCostPrice=isnull(TmpIndieDeptCost.JCostPrice,TmpDeptGoods.JRefCostPrice)  " & _
                " into #GoodsCostPrice from   " & _
                "	(select VDeptRelation.JIndieDeptID,VDeptRelation.JDeptID,JGoodsID=TGoods.JID,TGoods.JRefCostPrice  " & _
                "	from TGoods,VDeptRelation where TGoods.JMainProductsMark between 0 and 9  )  " & _
                " as TmpDeptGoods  " & _
                " left outer join   " & _
                "	(select JYear=year(@sEndDate),JMonth=month(@sEndDate),VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID,  " & _
                "	JCostPrice=case sum(VSeleRecord.JCostQty) when 0 then 0.0   " & _
                "	else sum(VSeleRecord.JCostAmt)/sum(VSeleRecord.JCostQty) end  " & _
                "	from  " & _
                "			(select * from " & _
                "			(select JYear,JMonth,JDeptID,JGoodsID,JOpenQty as JCostQty,JOpenAmt as JCostAmt  " & _
                "			from TStockAcc  " & _
                "			union all" & _
                "			select JYear,JMonth,JDeptID,JGoodsID,JOpenQty as JCostQty,JOpenAmt as JCostAmt  " & _
                "			from TStockAccHist ) " & _
                "			as tmpStockAcc " & _
                "			where tmpStockAcc.JYear=year(@sBiginDate) and tmpStockAcc.JMonth=month(@sBiginDate)" & _
                "		union all  " & _
                "			select JYear=year(TStockIOBill.JBillDate),JMonth=month(TStockIOBill.JBillDate),  " & _
                "			TStockIOBill.JDeptID,TStockIOGrid.JGoodsID,  " & _
                "			JCostQty=case TStockIOBill.JBillType when 1401 then 0 else TStockIOGrid.JGridQty end,  " & _
                "			JCostAmt=round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+TStockIOGrid.JSharedFeeAmt  " & _
                "			from TStockIOBill  " & _
                "			left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
                "			where TStockIOBill.JUseID>=0 and (TStockIOBill.JBillType in (1102,1104,1106,1401,1108)   " & _
                "			or (TStockIOBill.JBillType in (1101,1299) and TStockIOBill.JDeptID in   " & _
                "			(select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))  " & _
                "			and TStockIOBill.JBillDate>=@sBiginDate and TStockIOBill.JBillDate<@sEndDate " & _
                " and TStockIOBill.JPurchSaleMethod not in (4002,5002)  " & _
                "	union all  " & _
                "			select JYear=year(TConstructionBill.JBillDate),JMonth=month(TConstructionBill.JBillDate),  " & _
                "			TConstructionBill.JDeptID,TConstructionBill.JGoodsID,  " & _
                "			JCostQty=TConstructionBill.JStrucQty,JCostAmt=TConstructionBill.JBillAmt  " & _
                "			from TConstructionBill  " & _
                "			where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110)   " & _
                "			and TConstructionBill.JBillDate>=@sBiginDate and TConstructionBill.JBillDate<@sEndDate" & _
                "	union all  " & _
                "			select JYear=year(TConstructionBill.JBillDate),JMonth=month(TConstructionBill.JBillDate),  " & _
                "			TStock.JDeptID,TConstructionGrid.JGoodsID,  " & _
                "			JCostQty=TConstructionGrid.JGridQty,JCostAmt=TConstructionGrid.JGridAmt  " & _
                "			from TConstructionGrid  " & _
                "			left outer join TConstructionBill on TConstructionBill.JID=TConstructionGrid.JBillID  " & _
                "			left outer join TStock on TStock.JID=TConstructionGrid.JStockID  " & _
                "			where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1210)   " & _
                "			and TConstructionBill.JBillDate>=@sBiginDate and TConstructionBill.JBillDate<@sEndDate " & _
                "	union all  " & _
                "			select JYear=year(TAdjBill.JBillDate),JMonth=month(TAdjBill.JBillDate),  " & _
                "			TAdjBill.JDeptID,TAdjGrid.JGoodsID,JCostQty=0.0,JCostAmt=TAdjGrid.JGridAmt  " & _
                "			from TAdjBill  " & _
                "			left outer join TAdjGrid on TAdjGrid.JBillID=TAdjBill.JID  " & _
                "			where TAdjBill.JUseID>=0 and TAdjBill.JBillType = 1404 and TAdjBill.JInventType=1  " & _
                "			and TAdjBill.JBillDate>=@sBiginDate and TAdjBill.JBillDate<@sEndDate)  " & _
                "		as VSeleRecord  " & _
                "		left outer join VDeptRelation on VDeptRelation.JDeptID=VSeleRecord.JDeptID  " & _
                "		group by VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID)  " & _
                "	as TmpIndieDeptCost  " & _
                "	on TmpIndieDeptCost.JIndieDeptID=TmpDeptGoods.JIndieDeptID and TmpIndieDeptCost.JGoodsID=TmpDeptGoods.JGoodsID  " & _
                "	select JIndieDeptID,JDeptID,JServiceItemID,JCostPrice=isnull(sum(JCostPrice),0.0) into #ServiceCostPrice from " & _
                 " (select a.JIndieDeptID,a.JDeptID,a.JServiceItemID,a.JGoodsID, " & _
                 " JCostPrice=case when TGoods.JTotalUseQty=0 then 0.0 else  #GoodsCostPrice.JCostPrice*(a.JUseQty/TGoods.JTotalUseQty) end  from " & _
                 " (select JIndieDeptID,JDeptID,JServiceItemID,JGoodsID,JUseQty  from TServiceProductRelation,VDeptRelation) as a " & _
                 " left outer join TGoods on TGoods.JID=a.JGoodsID " & _
                 " left outer join #GoodsCostPrice " & _
                 " on #GoodsCostPrice.JDeptID=a.JDeptID and #GoodsCostPrice.JGoodsID=a.JGoodsID) as b " & _
                 " group by JIndieDeptID,JDeptID,JServiceItemID" & _
                " if exists(select * from sysobjects where name=@sTmpTable1) exec('Drop Table ' + @sTmpTable1) " & _
                " exec('select * into ' + @sTmpTable1 + ' from  ' + @sTableName  + @sCon)  " & _
                " if exists(select * from sysobjects where name=@sTmpTable2) exec('Drop Table ' + @sTmpTable2) " & _
                " exec( 'select '+ @sTmpTable1 +'.*,#ServiceCostPrice.JCostPrice into '+ @sTmpTable2 +' from '+ @sTmpTable1 +' left outer join #ServiceCostPrice on  '+ @sTmpTable1 +'.JDeptID=#ServiceCostPrice.JDeptID " & _
                " and '+ @sTmpTable1 +'.JGoodsID=#ServiceCostPrice.JServiceItemID ') " & _
                " SET @Sql='select ' + @sGroupID  + ',sum(JPerQty) as JPerQty,sum(JGridQty) as JGridQty,sum(JGridAmt) as JGridAmt, " & _
                " sum(JActualAmt) as JActualAmt,sum(JCostPrice) as JCostPrice,JSaleQuantityPercent=0.0 from  ' + @sTmpTable2 + " & _
                " ' group by ' + @sGroupID + ' drop table ' + @sTmpTable1 + ' drop table ' +@sTmpTable2 " & _
                " exec( @Sql)" & _
                " end " & _
                " else if @iSaleTypeID=3 " & _
                " begin " & _
                  " if exists(select * from sysobjects where name=@sTmpTable1) exec('Drop Table ' + @sTmpTable1)" & _
                  " exec('select * into ' + @sTmpTable1 + ' from  ' + @sTableName  + @sCon)  " & _
                  " SET @Sql='select ' + @sGroupID  + ',JGridQty=1.0,sum(JGridAmt) as JGridAmt, " & _
                  " sum(JActualAmt) as JActualAmt,JSaleQuantityPercent=0.0 from  ' + @sTmpTable1 + " & _
                  " ' group by ' + @sGroupID +  '  drop table ' + @sTmpTable1 " & _
                 "	exec(@Sql)" & _
                  " end   "
        PRunTransCmd(strSql)


        '----商品库存状况汇总表
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'CGoodsStockStatus'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = " Drop proc CGoodsStockStatus"
            PRunTransCmd(strSql)
        End If
        strSql = "CREATE PROCEDURE CGoodsStockStatus  " & _
                  " (        " & _
                  " @sMachineCode varchar(100)='2008',        " & _
                  " @sGroupID varchar(200)='JGoodsID,JGoodsCode,JGoodsName',  " & _
                  "  @sCon   varchar(1000)=' where JStockID=1' " & _
                  " )  " & _
                  " AS	" & _
                  " declare @sTmpTable1 varchar(100)" & _
                  " declare @sTmpTable2 varchar(100)" & _
                  " declare @sTmpTable3 varchar(100)" & _
                  " declare @Sql varchar(1000)" & _
                  " SET @sTmpTable1='Tmp1' +  @sMachineCode" & _
                  " SET @sTmpTable2='Tmp2' +  @sMachineCode" & _
                  " SET @sTmpTable3='Tmp3' +  @sMachineCode" & _
                  " SET NOCOUNT ON" & _
                  " if exists(select * from sysobjects where name=@sTmpTable1) exec('Drop Table ' + @sTmpTable1)" & _
                  " exec('select * into '+ @sTmpTable1 + ' from  VGoodsStockStatus ' + @sCon )" & _
                  " if exists(select * from sysobjects where name=@sTmpTable2) exec('Drop Table ' + @sTmpTable2)" & _
                  " SET @Sql='select '+ @sGroupID +',sum(JStockQty) as JStockQty, JCostPrice=sum(JStockPrice) from '+ @sTmpTable1 +' " & _
                  " group by ' + @sGroupID + ' drop table ' + @sTmpTable1" & _
                 " exec(@Sql) "
        PRunTransCmd(strSql)

        '----销售单据浏览表
        bHav = PSelectDSWithTrans("sysobjects", " where name = 'CPosSaleBillBrow'").Tables(0).Rows.Count > 0
        If bHav Then
            strSql = " Drop proc CPosSaleBillBrow"
            PRunTransCmd(strSql)
        End If
        strSql = "CREATE PROCEDURE CPosSaleBillBrow  " & _
                  " (        " & _
                  " @sMachineCode varchar(100)='2008',        " & _
                  " @sGroupFields varchar(1000)='JID',  " & _
                  " @iSaleTypeID int=0,   " & _
                  "   @sTableName varchar(100),     " & _
                  "   @sCon   varchar(1000)=' where JBillDate >''1998-01-01'''  " & _
                  " )  " & _
                  " AS	" & _
                  " declare @sTmpTable1 varchar(100)" & _
                  " declare @sTmpTable2 varchar(100)" & _
                  " declare @sTmpTable3 varchar(100)" & _
                  " declare @Sql varchar(8000)" & _
                  " declare @SettleField varchar(1000)" & _
                  " SET @SettleField=''" & _
                  " SET @sTmpTable1='Tmp1' +  @sMachineCode" & _
                  " SET @sTmpTable2='Tmp2' +  @sMachineCode" & _
                  " SET @sTmpTable3='Tmp3' +  @sMachineCode" & _
                  " SET NOCOUNT ON" & _
                  " if exists(select * from sysobjects where name=@sTmpTable1) exec('Drop Table ' + @sTmpTable1)" & _
                  " exec('select * into ' +  @sTmpTable1  + ' from '+ @sTableName + @sCon)" & _
                  " if @iSaleTypeID=0  or @iSaleTypeID=1 " & _
                  " begin " & _
                  " select * into #PosSettleGrid from " & _
                  " ( " & _
                    "	select JBillID,JGridID=TPosGrid.JID,JSettlementID, " & _
                    "	JSettlementName=TPosSettlement.JClassName, " & _
                    "	JCollectAmt=JGridAmt,TPosBill.JSaleType " & _
                    " 	 " & _
                    "	from TPosGrid " & _
                    " 	left outer join TPosSettlement on TPosGrid.JSettlementID=TPosSettlement.JID " & _
                    " 	left outer join TPosBill on TPosBill.JID=TPosGrid.JBillID " & _
                    "	where  TPosGrid.JSettlementID>0  union all " & _
                    "	select TPosGridHist.JBillID,JGridID=TPosGridHist.JID,JSettlementID, " & _
                    "	JSettlementName=TPosSettlement.JClassName, " & _
                    "	JCollectAmt=JGridAmt,TPosBillHist.JSaleType " & _
                    " 	 " & _
                    "	from TPosGridHist " & _
                    "	left outer join TPosSettlement on TPosGridHist.JSettlementID=TPosSettlement.JID " & _
                    "	left outer join TPosBillHist on TPosBillHist.JBillID=TPosGridHist.JBillID " & _
                    "	where TPosGridHist.JSettlementID>0 " & _
                    " ) as a  " & _
                    " SET @sTmpTable3='#PosSettleGrid'" & _
                    " end " & _
                    " else if @iSaleTypeID=2 " & _
                    " begin " & _
                    " select * into #SaveSettleGrid from " & _
                    " ( " & _
                    "	select JBillID,JGridID=JBillID,JSettlementID, " & _
                    "	JSettlementName=TPosSettlement.JClassName, " & _
                    "	JCollectAmt,JSaleType=2  " & _
                    "	from TSaveCollectGrid,TPosSettlement " & _
                    "	where TSaveCollectGrid.JSettlementID=TPosSettlement.JID " & _
                    " ) as a  " & _
                    " SET @sTmpTable3='#SaveSettleGrid'" & _
                    " end " & _
                    " else if @iSaleTypeID=3 " & _
                    " begin " & _
                    " select * into #SaleCardSettleGrid from " & _
                    " ( " & _
                    "	select JBillID,JGridID=JBillID,JSettlementID, " & _
                    "	JSettlementName=TPosSettlement.JClassName, " & _
                    "	JCollectAmt,JSaleType=3  " & _
                    "	from TSaveCardSaleCollGrid,TPosSettlement " & _
                    "	where TSaveCardSaleCollGrid.JSettlementID=TPosSettlement.JID " & _
                    " ) as a  " & _
                    " SET @sTmpTable3='#SaleCardSettleGrid'" & _
                    " end " & _
                    " if exists(select * from sysobjects where name=@sTmpTable2) exec('Drop Table ' + @sTmpTable2)" & _
                    " exec('select '+@sTmpTable1 +'.*,JSettlementID,JSettlementName,JCollectAmt " & _
                    " into '+@sTmpTable2 +' from '+@sTmpTable1 +','+@sTmpTable3 + '" & _
                    " where '+@sTmpTable1 +'.JID='+@sTmpTable3 +'.JBillID " & _
                    " and   '+@sTmpTable1 +'.JGridID='+@sTmpTable3 +'.JGridID ')" & _
                    " Declare @SettlementID varchar(50)" & _
                    " Declare @SettlementName varchar(60)" & _
                    " SET @SettleField=''" & _
                    " exec('Declare AddSettle_Cursor Cursor for  " & _
                    " select JSettlementID,JSettlementName from '+@sTmpTable3 +' group by JSettlementID,JSettlementName') " & _
                    " Open AddSettle_Cursor  " & _
                      " Fetch Next From AddSettle_Cursor into @SettlementID,@SettlementName" & _
                      " While @@Fetch_STATUS=0  " & _
                      " begin " & _
                        "  SET @SettleField=@SettleField + ',JCollectAmt_' + @SettlementID + " & _
                        " ' =sum(case when JSettlementID='+ @SettlementID +' then JCollectAmt else 0.0 end)' " & _
                        " Fetch Next From AddSettle_Cursor into @SettlementID,@SettlementName " & _
                        " end " & _
                      " Close AddSettle_Cursor  " & _
                      " Deallocate AddSettle_Cursor " & _
                    " exec( 'select ' +  @sGroupFields + @SettleField + ' from  ' + @sTmpTable2 " & _
                      " + ' group by ' + @sGroupFields + '" & _
                    " Drop table ' + @sTmpTable1 + ' drop table ' + @sTmpTable2) "
        PRunTransCmd(strSql)
    End Sub

End Class
