' Schema and setup steps for the AccountSet class, each step a private Sub that builds SQL text
' and runs it through PRunTransCmd. The steps create tables, drop and re-create views, and insert
' layout rows into topbottom, tbodycol, tbodylocation and TPageSetup. Permission rows go through
' PInsUserFuncValue and PInsUserGroupFuncValue, which read the shared fields iArr1, iArr2 and
' iArr3; each step reassigns all three just before each call. Only the first step checks
' sysobjects before creating its tables, so the row inserts and the last step's CREATE TABLE
' statements add rows again or fail if they run a second time.
Imports System.Data.SqlClient
Imports SystemUser
Partial Public Class AccountSet

#Region "AfterCreate7_1_20070628"
    Private Sub PAfterCreate7_1_20070628()
        Dim sSql As String
        '市场调查记录
        If PSelectDSWithTrans("sysobjects", " where name = 'TMarketResearchBill'").Tables(0).Rows.Count = 0 Then
            ' This runs only when sysobjects has no object by this name, which shows as an empty
            ' first table from PSelectDSWithTrans. JUseID defaults to 0, and
            ' VMarketResearchBillBrow below shows -1 in this column as '作废'.
            sSql = "CREATE TABLE TMarketResearchBill( " & _
                    "      JID int IDENTITY(1,1), " & _
                    "      JBillDate smalldatetime,  " & _
                    "      JBillType  int DEFAULT 0, " & _
                    " JTitle varchar(100) DEFAULT ''," & _
                    " JHandleName  varchar(100) DEFAULT ''," & _
                    " JArea  varchar(100) DEFAULT ''," & _
                    " JDescribe1  varchar(1000) DEFAULT ''," & _
                    " JDescribe2  varchar(1000) DEFAULT ''," & _
                    " JDescribe3  varchar(1000) DEFAULT ''," & _
                    " JInputrID int DEFAULT 0, " & _
                    "     JChkrID int DEFAULT 0, " & _
                    "     JUseID int DEFAULT 0, " & _
                    "   JMemo varchar(300) DEFAULT '',   " & _
                    "PRIMARY KEY(JID))   "
            ' The CREATE TABLE runs only inside the existence check, so a database that already
            ' has the table keeps its data.
            PRunTransCmd(sSql)
        End If
        '市场调查记录
        If PSelectDSWithTrans("sysobjects", " where name = 'TMarketResearchGrid'").Tables(0).Rows.Count = 0 Then
            ' JBillID holds a TMarketResearchBill.JID by value only, with no foreign key, so
            ' deleting a bill does not remove its grid rows.
            sSql = "CREATE TABLE TMarketResearchGrid( " & _
                    "      JID int IDENTITY(1,1), " & _
                    "      JBillID int DEFAULT 0,  " & _
                   "      JBrand varchar(100) DEFAULT '',  " & _
                   "   JAgency  varchar(100) DEFAULT ''," & _
                   " JDescribe  varchar(1000) DEFAULT ''," & _
                   " JUseID int DEFAULT 0,  " & _
                   "PRIMARY KEY(JID))   "
            PRunTransCmd(sSql)
        End If
        ' Several INSERT statements are joined with spaces into one batch for a single
        ' PRunTransCmd call. They rely on the positional column order of topbottom, and each row
        ' is keyed by 1950, the same id used in the permission arrays below.
        sSql = "insert into topbottom values(1950,0,'市场调查记录','市场调查记录',90,10,0,1,'') " & _
                         "insert into topbottom values(1950,2,'执行人','执行人:',20,25,0,1,'JHandleName') " & _
                         "insert into topbottom values(1950,5,'执行时间','执行时间:',85,25,0,1,'JBillDate') " & _
                         "insert into topbottom values(1950,7,'区域市场','区域市场:',135,25,0,1,'JArea') " & _
                         "insert into topbottom values(1950,10,'主题','主题:',20,31,0,1,'JTitle') " & _
                         "insert into topbottom values(1950,15,'备注','备注:',85,31,0,1,'JMemo') "
        PRunTransCmd(sSql)
        ' These are column rows for the same 1950 key. The second value (10, 20, 30) increases
        ' from one row to the next, in step with the field order JBrand, JAgency, JDescribe.
        sSql = "insert into tbodycol values(1950,10,'JBrand','品牌','品牌',25,1,1,1) " & _
                     "insert into tbodycol values(1950,20,'JAgency','代理','代理',25,1,1,1) " & _
                     "insert into tbodycol values(1950,30,'JDescribe','综合陈述','综合陈述',60,1,1,1) "
        PRunTransCmd(sSql)
        ' A single tbodylocation row for key 1950, with values given by position.
        sSql = "insert into tbodylocation values(1950,15,36,8,8,1,1,0,1,'本页小计','合    计',0)"
        PRunTransCmd(sSql)
        ' The three arrays are read in parallel, so element i of each forms one row and all three
        ' must have the same length. For example, index 0 gives (1, 1950, 35010).
        iArr1 = {1, 1, 1, 1, 1, 1, 1}
        iArr2 = {1950, 1950, 1950, 1950, 1950, 1950, 1950}
        iArr3 = {35010, 35020, 35030, 35040, 35050, 35051, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)
        ' Here there are 14 entries: the seven function values are listed once with a first value
        ' of 1 and once with 2, so iArr3 repeats its seven values in the same order.
        iArr1 = {1, 1, 1, 1, 1, 1, 1, 2, 2, 2, 2, 2, 2, 2}
        iArr2 = {1950, 1950, 1950, 1950, 1950, 1950, 1950, 1950, 1950, 1950, 1950, 1950, 1950, 1950}
        iArr3 = {35010, 35020, 35030, 35040, 35050, 35051, 35060, 35010, 35020, 35030, 35040, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        '量化辅助属性根据已安排数量出库情况视图
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxRepairByAllotCarryOutStatus'").Tables(0).Rows.Count > 0 Then
            ' The view is dropped first because CREATE VIEW fails when the name already exists.
            ' Dropping it lets each run replace the definition.
            sSql = " Drop View VAuxRepairByAllotCarryOutStatus"
            PRunTransCmd(sSql)
        End If
        ' VOrderBill totals JAuxChkrQty for each bill of type 1303 that has a non-negative JUseID,
        ' per goods and auxiliary-attribute pair. Only lines where either auxiliary id is above 0
        ' are counted. VMoveOutBill totals JAuxQty on type 1304 bills whose JUseBillType is 1303
        ' and whose JUseID points back to the order. isnull turns null auxiliary ids into 0 on
        ' both sides so the join can match. For an order quantity of 10 with 4 moved, JBalanceQty
        ' is 6 and JCarryOutStatus is 0. With 12 moved, the balance is 0 and the status is 1. With
        ' no moves, isnull gives 0, so the balance is 10.
        sSql = "CREATE VIEW VAuxRepairByAllotCarryOutStatus " & _
                " as select JBillID=VOrderBill.JID,VOrderBill.JGoodsID,VOrderBill.JAuxAttID1, JClassCode1=isnull(TGoodsAuxAtt1.JClassCode,'')," & _
                "JClassName1=isnull(TGoodsAuxAtt1.JClassName,''), " & _
                " VOrderBill.JAuxAttID2,JClassCode2=isnull(TGoodsAuxAtt2.JClassCode,''),JClassName2=isnull(TGoodsAuxAtt2.JClassName,''), " & _
                " JAuxQty=VOrderBill.JChkrQty,JCarryOutQty=isnull(VMoveOutBill.JGridQty,0),  " & _
                 " JBalanceQty=case when VOrderBill.JChkrQty>isnull(VMoveOutBill.JGridQty,0) " & _
                 " then VOrderBill.JChkrQty-isnull(VMoveOutBill.JGridQty,0) else 0 end, " & _
                 " JCarryOutStatus=case when VOrderBill.JChkrQty>isnull(VMoveOutBill.JGridQty,0) then 0 else 1 end  " & _
                 "from (select TOrderBill.JID,TOrderBill.JBillType,TOrderGridAux.JGoodsID, " & _
                 "	JAuxAttID1=isnull(TOrderGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TOrderGridAux.JAuxAttID2,0), " & _
                 "	JChkrQty=sum(TOrderGridAux.JAuxChkrQty)   " & _
                 "	from TOrderBill left outer join TOrderGridAux on TOrderGridAux.JBillID=TOrderBill.JID   " & _
                 "	where TOrderBill.JBillType=1303 and TOrderBill.JUseID>=0   " & _
                 "	and (isnull(TOrderGridAux.JAuxAttID1,0)>0 or isnull(TOrderGridAux.JAuxAttID2,0)>0)  " & _
                 "	group by TOrderBill.JID,TOrderBill.JBillType,TOrderGridAux.JGoodsID,   " & _
                 "	TOrderGridAux.JAuxAttID1,TOrderGridAux.JAuxAttID2)   " & _
                 "as VOrderBill  left outer join    " & _
                "	(select TOrderBill.JBillType,TOrderBill.JUseID,TOrderBill.JUseBillType,TOrderGridAux.JGoodsID,  " & _
               "	JAuxAttID1=isnull(TOrderGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TOrderGridAux.JAuxAttID2,0),  " & _
               "	JGridQty=sum(TOrderGridAux.JAuxQty)   " & _
               "	from TOrderBill left outer join TOrderGridAux on TOrderGridAux.JBillID=TOrderBill.JID    " & _
               "	where TOrderBill.JBillType=1304 and TOrderBill.JUseBillType=1303 and TOrderBill.JUseID>0   " & _
               "	and (isnull(TOrderGridAux.JAuxAttID1,0)>0 or isnull(TOrderGridAux.JAuxAttID2,0)>0)   " & _
               "	group by TOrderBill.JBillType,TOrderBill.JUseID,TOrderBill.JUseBillType,TOrderGridAux.JGoodsID,  " & _
               "	TOrderGridAux.JAuxAttID1,TOrderGridAux.JAuxAttID2)   " & _
               "as VMoveOutBill  on VMoveOutBill.JUseID=VOrderBill.JID and VMoveOutBill.JGoodsID=VOrderBill.JGoodsID  " & _
                "and VMoveOutBill.JAuxAttID1=VOrderBill.JAuxAttID1 and VMoveOutBill.JAuxAttID2=VOrderBill.JAuxAttID2   " & _
                "left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=VOrderBill.JAuxAttID1   " & _
                 "left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=VOrderBill.JAuxAttID2"
        PRunTransCmd(sSql)

        '市场调查记录
        If PSelectDSWithTrans("sysobjects", " where name = 'VMarketResearchBillBrow'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VMarketResearchBillBrow"
            PRunTransCmd(sSql)
        End If
        ' JUseState shows '作废' only when JUseID is -1. JInputrName is '' when JInputrID is 0;
        ' otherwise it comes from the left-joined TUser row and is null if no user matches.
        sSql = "create view VMarketResearchBillBrow " & _
              "as select  TMarketResearchBill.JID,    TMarketResearchBill.JBillDate,   TMarketResearchBill.JBillType, " & _
              " TMarketResearchBill.JTitle,  TMarketResearchBill.JHandleName, TMarketResearchBill.JArea, " & _
                "TMarketResearchBill.JDescribe1, TMarketResearchBill.JDescribe2, TMarketResearchBill.JDescribe3, " & _
              "TMarketResearchBill.JInputrID, TMarketResearchBill.JChkrID, TMarketResearchBill.JUseID, " & _
              "TMarketResearchBill.JMemo, JUseState=case TMarketResearchBill.JUseID when -1 then '作废' else '' end, " & _
              "JInputrName =case TMarketResearchBill.JInputrID when 0 then '' else TUser.JUserName end " & _
              "from TMarketResearchBill left outer join TUser on TMarketResearchBill.JInputrID =TUser.JID "
        PRunTransCmd(sSql)
        '市场调查记录
        If PSelectDSWithTrans("sysobjects", " where name = 'VMarketResearchGrid'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VMarketResearchGrid"
            PRunTransCmd(sSql)
        End If
        ' This is a plain projection of the grid table with no joins or computed columns.
        sSql = "create view VMarketResearchGrid " & _
              " as select  TMarketResearchGrid.JID,    TMarketResearchGrid.JBillID,   TMarketResearchGrid.JBrand, " & _
              " TMarketResearchGrid.JAgency,  TMarketResearchGrid.JDescribe, TMarketResearchGrid.JUseID " & _
              "from TMarketResearchGrid "
        PRunTransCmd(sSql)
    End Sub
#End Region


#Region "AfterCreate7_1_20070703"
    ''' <summary>
    ''' This step is empty, so calling it changes nothing.
    ''' </summary>
    Private Sub PAfterCreate7_1_20070703()
    End Sub
#End Region


#Region "AfterCreate7_1_20070710"
    Private Sub PAfterCreate7_1_20070710()
        Dim sSql As String
        ' These grant three function values (35050, 35051, 35060) to each of the two ids 61227 and
        ' 61228, giving six rows.
        iArr1 = {1, 1, 1, 1, 1, 1}
        iArr2 = {61227, 61227, 61227, 61228, 61228, 61228}
        iArr3 = {35050, 35051, 35060, 35050, 35051, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)
        ' The group version lists the same six id and function pairs twice, first with 1 and then
        ' with 2.
        iArr1 = {1, 1, 1, 1, 1, 1, 2, 2, 2, 2, 2, 2}
        iArr2 = {61227, 61227, 61227, 61228, 61228, 61228, 61227, 61227, 61227, 61228, 61228, 61228}
        iArr3 = {35050, 35051, 35060, 35050, 35051, 35060, 35050, 35051, 35060, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)
        ' These are column rows for 61227. The fourth value is '' and the last is 0 here, unlike
        ' the 1950 rows above, which fill the fourth value and end in 1.
        sSql = "insert into tbodycol values(61227,1,'JCode','编号','',25,1,1,0) " & _
                    "insert into tbodycol values(61227,10,'JName','名称','',50,1,1,0) " & _
                    "insert into tbodycol values(61227,15,'JModel','规格','',25,1,1,0) " & _
                    "insert into tbodycol values(61227,20,'JUnit','单位','',15,1,1,0) " & _
                    "insert into tbodycol values(61227,25,'JSaleQty','销售数量','',20,1,1,0) " & _
                    "insert into tbodycol values(61227,30,'JSaleAmt','不含税金额','',25,1,1,0) " & _
                    "insert into tbodycol values(61227,35,'JTaxAmt','税额','',25,1,1,0) " & _
                    "insert into tbodycol values(61227,40,'JGridAmt','价税合计','',25,1,1,0) " & _
                    "insert into tbodycol values(61227,45,'JCostAmt','成本','',25,1,1,0) " & _
                    "insert into tbodycol values(61227,50,'JGPAmt','毛利','',25,1,1,0) " & _
                    "insert into tbodycol values(61227,55,'JSingleGPPercent','毛利率','',20,1,1,0) "
        PRunTransCmd(sSql)
        ' There is one TPageSetup row per id, with values given by position, starting with 'A4' as
        ' the paper name.
        sSql = "insert into TPageSetup values(61227,'A4',0,150,150,200,200)  "
        PRunTransCmd(sSql)

        ' The column rows for 61228 follow the same pattern as 61227, with purchase fields in
        ' place of sales and margin fields.
        sSql = "insert into tbodycol values(61228,1,'JCode','编号','',25,1,1,0) " & _
        "insert into tbodycol values(61228,10,'JName','名称','',50,1,1,0) " & _
        "insert into tbodycol values(61228,15,'JModel','规格','',25,1,1,0) " & _
        "insert into tbodycol values(61228,20,'JUnit','单位','',15,1,1,0) " & _
        "insert into tbodycol values(61228,25,'JPurchaseQty','采购数量','',20,1,1,0) " & _
        "insert into tbodycol values(61228,30,'JPurchasePrice','采购单价','',20,1,1,0) " & _
        "insert into tbodycol values(61228,35,'JPurchaseAmt','不含税金额','',25,1,1,0) " & _
        "insert into tbodycol values(61228,40,'JTaxAmt','税额','',25,1,1,0) " & _
        "insert into tbodycol values(61228,45,'JGridAmt','价税合计','',25,1,1,0) "
        PRunTransCmd(sSql)
        sSql = "insert into TPageSetup values(61228,'A4',0,150,150,200,200)  "
        PRunTransCmd(sSql)


        ' This adds JNoTaxAmt at 97 and JTaxAmt at 99 for 1101, 1201, 1106 and 1206. 1199 and 1299
        ' also get JTaxRate at 98 in the same insert, and 1199 also gets JMemo at 110.
        sSql = "insert into tbodycol values(1101,97,'JNoTaxAmt','不含税金额','不含税金额',25,0,0,7) " & _
       "insert into tbodycol values(1101,99,'JTaxAmt','税额','税额',25,0,0,7) " & _
       "insert into tbodycol values(1201,97,'JNoTaxAmt','不含税金额','不含税金额',25,0,0,7) " & _
       "insert into tbodycol values(1201,99,'JTaxAmt','税额','税额',25,0,0,7) " & _
       "insert into tbodycol values(1199,97,'JNoTaxAmt','不含税金额','不含税金额',25,0,0,7) " & _
        "insert into tbodycol values(1199,98,'JTaxRate','税率','税率',25,0,0,7) " & _
       "insert into tbodycol values(1199,99,'JTaxAmt','税额','税额',25,0,0,7) " & _
       "insert into tbodycol values(1199,110,'JMemo','备注','备注',25,0,0,7) " & _
        "insert into tbodycol values(1299,97,'JNoTaxAmt','不含税金额','不含税金额',25,0,0,7) " & _
        "insert into tbodycol values(1299,98,'JTaxRate','税率','税率',25,0,0,7) " & _
       "insert into tbodycol values(1299,99,'JTaxAmt','税额','税额',25,0,0,7) " & _
        "insert into tbodycol values(1106,97,'JNoTaxAmt','不含税金额','不含税金额',25,0,0,7) " & _
                "insert into tbodycol values(1106,99,'JTaxAmt','税额','税额',25,0,0,7) " & _
                "insert into tbodycol values(1206,97,'JNoTaxAmt','不含税金额','不含税金额',25,0,0,7) " & _
                "insert into tbodycol values(1206,99,'JTaxAmt','税额','税额',25,0,0,7)"
        PRunTransCmd(sSql)
        ' For the four ids that got no JTaxRate insert above, any JTaxRate row has jnamenumber set
        ' to 98. This is the same slot that 1199 and 1299 give JTaxRate in their inserts.
        sSql = "update tbodycol set jnamenumber =98 where jfunctionid=1101 and jfieldname='JTaxRate' " & _
          "update tbodycol set jnamenumber =98 where jfunctionid=1201 and jfieldname='JTaxRate' " & _
          "update tbodycol set jnamenumber =98 where jfunctionid=1106 and jfieldname='JTaxRate' " & _
          "update tbodycol set jnamenumber =98 where jfunctionid=1206 and jfieldname='JTaxRate'"
        PRunTransCmd(sSql)
    End Sub
#End Region

#Region "AfterCreate7_1_20070716"
    Private Sub PAfterCreate7_1_20070716()
        Dim sSql As String
        '所有权限集合
        iArr1 = {1, 1, 1, 1, 1, 1}
        ' Six function values go to id 31206. The group call below repeats them for 1 and 2.
        iArr2 = {31206, 31206, 31206, 31206, 31206, 31206}
        iArr3 = {35010, 35020, 35030, 35050, 35051, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)
        iArr1 = {1, 1, 1, 1, 1, 1, 2, 2, 2, 2, 2, 2}
        iArr2 = {31206, 31206, 31206, 31206, 31206, 31206, 31206, 31206, 31206, 31206, 31206, 31206}
        iArr3 = {35010, 35020, 35030, 35050, 35051, 35060, 35010, 35020, 35030, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        ' No sysobjects check guards this CREATE TABLE, so it raises an error if TClientPromoSale
        ' already exists. The unique constraint allows only one row per JDeptID and JGoodsID pair,
        ' so a second row for the same pair is rejected.
        sSql = "Create table TClientPromoSale( " & _
                "JID int identity(1,1) primary key, " & _
                "JDeptID int default 0, " & _
                "JGoodsID int default 0, " & _
                "JPromoSaleID int default 0, " & _
                "JIsPeriod bit default 0, " & _
                "JPromoSalePrice decimal(18,6) default 0, " & _
                "JPromoSaleRate decimal(18,6) default 0, " & _
                "JPromoSaleCost decimal(18,6) default 0, " & _
                "JPeriodDay varchar(200) default '', " & _
                "JBeginTime datetime, " & _
                "JEndTime datetime , " & _
                "JUserID int default 0, " & _
                "JMemo varchar(100) default '', " & _
                "JMultiUnitID int default 0, " & _
                "JUseID int default 0 " & _
                "Constraint IX_TClientPromoSale  unique (JDeptID,JGoodsID) " & _
                " ) "
        PRunTransCmd(sSql)
        ' The unique constraint on JPromoSaleID and JSupClientID lets each client appear at most
        ' once in a given promotion. As with the table above, no existence check comes first.
        sSql = "create table TPromoSaleMember( " & _
              "JID int identity(1,1) primary key, " & _
              "JPromoSaleID int default 0, " & _
              "JSupClientID int default 0 " & _
              "Constraint IX_TPromoSaleMember unique (JPromoSaleID,JSupClientID) " & _
              " ) "
        PRunTransCmd(sSql)

    End Sub
#End Region

End Class
