' Applies a series of database upgrade steps that each change tables, views, stored procedures and
' configuration rows. Every step builds T-SQL text as a string and passes it to PRunTransCmd.
' Where a view must be replaced, the step first asks PSelectDSWithTrans whether it exists in
' sysobjects. Within each method the calls must stay in order, because later statements use the
' columns, tables and keys that earlier statements create. Most statements have no existence
' guard, so running a step a second time makes SQL Server reject the repeated ADD or CREATE, or
' adds the same configuration rows again.
Imports System.Data.SqlClient
Imports System.DateTime
Imports System.Math
Partial Public Class AccountSet

    ''' <summary>
    ''' Widens four stored-value quantity and amount columns to decimal(18,6). It then replaces the
    ''' JDCName entry in TBodyCol with JOpenDCName/JEndDCName entries for a fixed list of function
    ''' IDs.
    ''' </summary>
    Private Sub PAfterCreate2009_2_20090316()
        Dim sSQL As String = ""
        ' The four ALTERs run as one batch because T-SQL lets statements follow each other without
        ' separators. decimal(18,6) leaves 12 digits before the point, so any stored value larger
        ' than that makes the ALTER fail.
        sSQL = " alter table TSaveCard alter Column JCurrentInQty decimal(18,6)  " & _
               "alter table TSaveCard alter Column JCustomAmt decimal(18,6)  " & _
               "alter table TSaveCard alter Column JEndQty decimal(18,6)  " & _
               "alter table TMemberConsumeBill alter Column JConsumeQty decimal(18,6) "
        PRunTransCmd(sSQL)

        ' For each function ID, the delete clears only the JDCName row and is then followed by its
        ' replacements. 61752 and 61753 get only a JEndDCName row at 90; the others get a pair at
        ' 120 and 130. The inserts list values by position, so they rely on TBodyCol having
        ' exactly these nine columns in this order. Because the delete does not match the inserted
        ' names, running the step again leaves duplicate rows.
        sSQL = "delete from TBodyCol where JFunctionID = 61751 and JFieldName='JDCName' " & _
               "insert into TBodyCol values(61751,120,'JOpenDCName','方向','',10,1,1,0) " & _
               "insert into TBodyCol values(61751,130,'JEndDCName','方向','',10,1,1,0) " & _
               "delete from TBodyCol where JFunctionID = 61752 and JFieldName='JDCName' " & _
               "insert into TBodyCol values(61752,90,'JEndDCName','方向','',10,1,1,0) " & _
               "delete from TBodyCol where JFunctionID = 61753 and JFieldName='JDCName' " & _
               "insert into TBodyCol values(61753,90,'JEndDCName','方向','',10,1,1,0) " & _
               "delete from TBodyCol where JFunctionID = 61755 and JFieldName='JDCName' " & _
               "insert into TBodyCol values(61755,120,'JOpenDCName','方向','',10,1,1,0) " & _
               "insert into TBodyCol values(61755,130,'JEndDCName','方向','',10,1,1,0) " & _
               "delete from TBodyCol where JFunctionID = 61757 and JFieldName='JDCName' " & _
               "insert into TBodyCol values(61757,120,'JOpenDCName','方向','',10,1,1,0) " & _
               "insert into TBodyCol values(61757,130,'JEndDCName','方向','',10,1,1,0) " & _
               "delete from TBodyCol where JFunctionID = 61759 and JFieldName='JDCName' " & _
               "insert into TBodyCol values(61759,120,'JOpenDCName','方向','',10,1,1,0) " & _
               "insert into TBodyCol values(61759,130,'JEndDCName','方向','',10,1,1,0) " & _
               "delete from TBodyCol where JFunctionID = 61760 and JFieldName='JDCName' " & _
               "insert into TBodyCol values(61760,120,'JOpenDCName','方向','',10,1,1,0) " & _
               "insert into TBodyCol values(61760,130,'JEndDCName','方向','',10,1,1,0) " & _
               "delete from TBodyCol where JFunctionID = 61765 and JFieldName='JDCName' " & _
               "insert into TBodyCol values(61765,120,'JOpenDCName','方向','',10,1,1,0) " & _
               "insert into TBodyCol values(61765,130,'JEndDCName','方向','',10,1,1,0) " & _
               "delete from TBodyCol where JFunctionID = 61766 and JFieldName='JDCName' " & _
               "insert into TBodyCol values(61766,120,'JOpenDCName','方向','',10,1,1,0) " & _
               "insert into TBodyCol values(61766,130,'JEndDCName','方向','',10,1,1,0) " & _
               "delete from TBodyCol where JFunctionID = 61767 and JFieldName='JDCName' " & _
               "insert into TBodyCol values(61767,120,'JOpenDCName','方向','',10,1,1,0) " & _
               "insert into TBodyCol values(61767,130,'JEndDCName','方向','',10,1,1,0) " & _
               "delete from TBodyCol where JFunctionID = 61768 and JFieldName='JDCName' " & _
               "insert into TBodyCol values(61768,120,'JOpenDCName','方向','',10,1,1,0) " & _
               "insert into TBodyCol values(61768,130,'JEndDCName','方向','',10,1,1,0) "
        PRunTransCmd(sSQL)
    End Sub
    ''' <summary>
    ''' Adds JMultiunitID, JMultiunitText and JTransRate to TContractGrid and fills existing rows.
    ''' It then rebuilds VContractGrid so the view exposes them, and registers JMultiunitText as a
    ''' TBodyCol column for three functions.
    ''' </summary>
    Private Sub PAfterCreate2009_2_20090325()
        Dim sSQL As String = ""
        sSQL = "alter table TContractGrid add JMultiunitID int default 0 alter table TContractGrid add JMultiunitText varchar(100) default 0 alter table " & _
               "TContractGrid add JTransRate decimal(18,6) default 0 "
        PRunTransCmd(sSQL)

        ' This update runs as its own command for two reasons. SQL Server compiles a whole batch
        ' before running it, so a batch that also held the ADD would fail on the unknown column
        ' names. Also, a default on a nullable added column does not fill rows that already exist,
        ' so without this update those rows would stay NULL.
        sSQL = "update TContractGrid set JMultiunitID=0,JMultiunitText='',JTransRate=0 "
        PRunTransCmd(sSQL)

        ' sysobjects is filtered by name only. The drop happens only when a row comes back,
        ' because DROP VIEW on a missing view raises an error. CREATE VIEW must be alone in its
        ' batch, so the drop and the create go through separate PRunTransCmd calls.
        If PSelectDSWithTrans("sysobjects", " where name = 'VContractGrid'").Tables(0).Rows.Count > 0 Then
            sSQL = " Drop View VContractGrid"
            PRunTransCmd(sSQL)
        End If
        ' The left outer join keeps every contract line, even one whose JGoodsID has no TGoods
        ' row; the goods columns are then NULL. This view must be created after the ALTER above,
        ' because it selects the three new columns.
        sSQL = "create View VContractGrid  " & _
        "    as  " & _
        "     SELECT TContractGrid.JID, TContractGrid.JBillID,  " & _
        "TContractGrid.JOrderID, " & _
        "      TContractGrid.JGoodsID, TGoods.JGoodsCode, TGoods.JBarCode, " & _
        "      TGoods.JGoodsName,  TGoods.JModel, TGoods.JUnit, " & _
        "      TContractGrid.JCostPrice,  " & _
        "    TContractGrid.JGridQty,  TContractGrid.JMultiunitID, TContractGrid.JMultiunitText, TContractGrid.JTransRate, TContractGrid.JGridPrice, " & _
        "      TContractGrid.JGridAmt,  TContractGrid.JTaxRate, " & _
        "TContractGrid.JDrawingNumber, " & _
        "      TContractGrid.JUseID,   " & _
        "TContractGrid.JInPeriodReturn,   " & _
        "TContractGrid.JOutPeriodReturn,   " & _
        "TContractGrid.JMemo  " & _
        "    FROM TContractGrid LEFT OUTER JOIN  " & _
        "    TGoods ON TContractGrid.JGoodsID = TGoods.JID    "
        PRunTransCmd(sSQL)

        ' The same nine-value positional row is inserted for functions 1309, 1311 and 1312.
        ' Nothing is deleted first.
        sSQL = "insert into tbodycol values(1309,42,'JMultiunitText','辅助数量','辅助数量',25,0,0,1) " & _
        "insert into tbodycol values(1311,42,'JMultiunitText','辅助数量','辅助数量',25,0,0,1) " & _
        "insert into tbodycol values(1312,42,'JMultiunitText','辅助数量','辅助数量',25,0,0,1) "
        PRunTransCmd(sSQL)
    End Sub
    ''' <summary>
    ''' Creates the CUserBatchSetupPOSPed procedure and adds a JOutCountQty total to the
    ''' integral-realize grid and bill tables. It rebuilds the two browse views over those tables
    ''' and makes TAccBillNumber keyed per JYear. Last, it adds JSecondDeptID to TInformBasic.
    ''' </summary>
    Private Sub PAfterCreate2009_2_20090401()
        Dim sSQL As String = ""
        ' The procedure walks every TUser row whose JuserGroupID matches the argument. For each
        ' user it deletes that user's TUserFunc rows for the listed function IDs, then copies the
        ' group's TUserGroupFunc rows for the same IDs. Rows with operation 35050 or 35051 are
        ' excluded from both the delete and the copy, so a user keeps whatever they already had
        ' for those. The two ID lists must stay identical: an ID only in the delete list loses its
        ' rights without getting them back. CREATE PROC must start its batch, so this string holds
        ' nothing else.
        sSQL = "Create proc CUserBatchSetupPOSPed(@UserGroupID int)  " & _
                "                  as   " & _
                "                  set nocount off  " & _
                "                  declare @iUserID int  " & _
                "                  declare curUser cursor  " & _
                "                  for select JID from TUser where JuserGroupID =@UserGroupID  " & _
                "                  declare @iCount int  " & _
                "                  set @iCount=0  " & _
                "                  open curUser  " & _
                "                  fetch from curUser  " & _
                "                  into @iUserID  " & _
                "                  while @@fetch_status=0     " & _
                "                    begin  " & _
                "                          declare @iUserFuncID int  " & _
                "                          declare @iJoperationID int  " & _
                "                          delete from TUserFunc where JUserID=@iUserID and  " & _
                "JFunctionID in (1901,20002,20003, " & _
                "                         20006,20007,20008,20009,20010,20011,20012,20013,20014,61805,20024,20025,20026, " & _
                "                         30680,30690,30761,31203,30625,61904,61910,61901,61911,61909,20027,20028,1903, " & _
                "                         30333,30334,61902) and (JOperationID  not in (35050,35051))  " & _
                "                         insert into TUserFunc " & _
                "                         select @iUserID,JFunctionID,JOperationID from TUserGroupFunc where JUserGroupID=@UserGroupID and  " & _
                "                        JFunctionID in (1901,20002,20003,20006,20007,20008,20009,20010,20011,20012,20013,20014,61805,20024,20025,20026,30680,30690,30761,31203,30625,61904,61910,61901,61911,61909,20027,20028,1903,30333,30334,61902)  " & _
                "                        and (JOperationID  not in (35050,35051))" & _
                "                        fetch from curUser  " & _
                "                       into @iUserID  " & _
                "                     End  " & _
                "                   close   curUser  " & _
                "                   deallocate curUser  "
        PRunTransCmd(sSQL)

        ' One positional TBodyCol row for function 61203, with no duplicate check.
        sSQL = " insert into TBodycol values(61203,61,'JOutCountQty','兑奖数量','兑奖数量',20,1,1,1) "
        PRunTransCmd(sSQL)

        '积分兑现
        sSQL = " if not exists(select id from syscolumns where name = 'JOutCountQty' and id = (select id from sysobjects where name = 'TIntegralRealizeGrid'))  " & _
                "alter table TIntegralRealizeGrid add JOutCountQty decimal(18,6) default 0 "
        ' Unlike the earlier ALTERs, this one is guarded by a syscolumns lookup on the table's
        ' object id, so a rerun skips the add instead of failing.
        PRunTransCmd(sSQL)
        ' Existing grid lines count as 1 each. Only NULLs are touched, so the update is harmless
        ' on a rerun. It must run before the bill rollup below, or the sums would see NULLs.
        sSQL = "update TIntegralRealizeGrid set JOutCountQty = 1 where JOutCountQty is null"
        PRunTransCmd(sSQL)

        sSQL = " if not exists(select id from syscolumns where name = 'JOutCountQty' and id = (select id from sysobjects where name = 'TIntegralRealizeBill'))  " & _
                "alter table TIntegralRealizeBill add JOutCountQty decimal(18,6) default 0 "
        PRunTransCmd(sSQL)

        ' Sums JOutCountQty per JBillID and writes the total to each bill that still has NULL. The
        ' left join plus isnull gives 0 to bills without grid lines. For example, a bill with
        ' three grid lines, each set to 1 above, gets 3; a bill with no lines gets 0.
        sSQL = "update TIntegralRealizeBill set JOutCountQty = isnull(a.JOutCountQty,0)" & _
                " from TIntegralRealizeBill left outer join " & _
                " (select JBillID,sum(JOutCountQty) as JOutCountQty from " & _
                " TIntegralRealizeGrid  group by JBillID) as a on TIntegralRealizeBill.JID = a.JBillID " & _
                " where TIntegralRealizeBill.JOutCountQty is null"
        PRunTransCmd(sSQL)

        ' Same drop-if-present check as for VContractGrid. The flag is reused for the second view
        ' below.
        Dim bIsExistsView As Boolean = PSelectDSWithTrans("sysobjects", " where name = 'VIntegralRealizeBillBrowse'").Tables(0).Rows.Count > 0
        If bIsExistsView Then
            sSQL = " Drop View VIntegralRealizeBillBrowse"
            PRunTransCmd(sSQL)
        End If
        ' The CASE maps JCustomSex 0 to one caption and every other value, including NULL, to the
        ' other; the raw value also comes through as JSex. The class is reached through
        ' TMemberCard, so a bill with no matching card still appears, with NULL card and class
        ' columns.
        sSQL = " create view VIntegralRealizeBillBrowse " & _
                " as  " & _
                " SELECT TIntegralRealizeBill.JID, TIntegralRealizeBill.JBillDate,  " & _
                " TMemberCard.JEmpCode, TIntegralRealizeBill.JMemo,  " & _
                " TMemberCard.JEmpName,  " & _
                " CASE TMemberCard.JCustomSex WHEN 0 THEN '男' ELSE '女' END AS JCustomSex,  " & _
                " TMemberCard.JCustomSex AS JSex,  " & _
                " TDepartment.JClassName AS JDepName, TDepartment.JID AS JDeptID,  " & _
                " TMemberCardClass.JClassName, TMemberCardClass.JID AS JCardClassID,  " & _
                " TIntegralRealizeBill.JOutQty, TIntegralRealizeBill.JOutCountQty, " & _
                " TUser.JUserName AS JInputrName, TIntegralRealizeBill.JInputrID " & _
                " FROM TIntegralRealizeBill LEFT OUTER JOIN " & _
                " TMemberCard ON  " & _
                " TMemberCard.JID = TIntegralRealizeBill.JMemCardID LEFT OUTER JOIN " & _
                " TDepartment ON  " & _
                " TDepartment.JID = TIntegralRealizeBill.JDeptID LEFT OUTER JOIN " & _
                " TUser ON TUser.JID = TIntegralRealizeBill.JInputrID LEFT OUTER JOIN " & _
                " TMemberCardClass ON  " & _
                " TMemberCardClass.JID = TMemberCard.JCardClassID "
        PRunTransCmd(sSQL)

        bIsExistsView = PSelectDSWithTrans("sysobjects", " where name = 'VIntegralRealizeGridBrowse'").Tables(0).Rows.Count > 0
        If bIsExistsView Then
            sSQL = " Drop View VIntegralRealizeGridBrowse"
            PRunTransCmd(sSQL)
        End If
        ' TIntegralRealizeBill is joined only to reach JInputrID for the user name, so grid rows
        ' with no bill show a NULL JInputrName.
        sSQL = " create view VIntegralRealizeGridBrowse " & _
                " as  " & _
                " SELECT TIntegralRealizeGrid.JBillID, TGoods.JGoodsName,  " & _
                " TIntegralRealizeGrid.JOutQty, TIntegralRealizeGrid.JOutCountQty, " & _
                " TUser.JUserName AS JInputrName " & _
                " FROM TIntegralRealizeGrid LEFT OUTER JOIN " & _
                " TGoods ON  " & _
                " TGoods.JID = TIntegralRealizeGrid.JGoodsID LEFT OUTER JOIN " & _
                " TIntegralRealizeBill ON  " & _
                " TIntegralRealizeBill.JID = TIntegralRealizeGrid.JBillID LEFT OUTER JOIN " & _
                " TUser ON TUser.JID = TIntegralRealizeBill.JInputrID "
        PRunTransCmd(sSQL)

        'Tacc
        sSQL = "create table TAccBillNumberHist ( " & _
               "JDeptID integer, " & _
               "JBillInfoID integer, " & _
               "JBillLastNO integer, " & _
               "JYear integer, " & _
               "JMonthNO integer ) "
        ' No existence check, so CREATE TABLE fails if TAccBillNumberHist is already there.
        PRunTransCmd(sSQL)

        ' Because the column is NOT NULL with a default, SQL Server fills existing rows with 0
        ' during the ALTER. The next update then replaces that with the tfinancepara value whose
        ' jid is 41009. If that row is missing, the subquery yields NULL and the update fails
        ' against NOT NULL.
        sSQL = "alter table TAccBillNumber add JYear integer default 0 not null "
        PRunTransCmd(sSQL)
        sSQL = "update TAccBillNumber set JYear=(select jpara from tfinancepara where jid=41009) "
        PRunTransCmd(sSQL)
        ' The primary key's generated name is not fixed, so it is found by prefix and dropped
        ' through dynamic SQL. If several names match, SELECT assignment keeps the last one
        ' returned. If none match, @sPK keeps its initial value and no drop runs.
        sSQL = "declare @sPK varchar(100) " & _
               "set @sPK='' " & _
               "select @sPK= name from sysobjects  where name like 'PK__TAccBillNumber%' " & _
               "if @sPK<>'' exec('alter table TAccBillNumber drop constraint '+ @sPK) "
        PRunTransCmd(sSQL)
        ' A table may have only one primary key, so this must follow the drop. Adding JYear to the
        ' key lets the same JDeptID/JBillInfoID/JMonthNO combination exist once per JYear.
        sSQL = "alter table TAccBillNumber add constraint PK__TAccBillNumber20090314 primary key(JDeptID,JBillInfoID,JMonthNO,JYear) "
        PRunTransCmd(sSQL)
        ' Copies every existing counter row to the tfinancepara value plus one, with JBillLastNO
        ' reset to 0. For example, (3, 5, month 2, JYear Y, last 17) gains (3, 5, month 2, Y+1,
        ' 0). The insert lists no column names, so the select order must match TAccBillNumber's
        ' column order. Any row already at Y+1 would violate the new key and fail the whole
        ' insert.
        sSQL = "insert TAccBillNumber select JDeptID ,JBillInfoID,JBillLastNO=0,JMonthNO,JYear=(select jpara+1 from tfinancepara where jid=41009) from TAccBillNumber "
        PRunTransCmd(sSQL)

        ' Nullable add with a default, so the update below is needed to set 0 on existing rows.
        sSQL = "alter table TInformBasic add JSecondDeptID int default 0"
        PRunTransCmd(sSQL)
        sSQL = "update TInformBasic set JSecondDeptID= 0"
        PRunTransCmd(sSQL)
    End Sub

    ''' <summary>
    ''' Creates the rakeoff level and percent tables, adds JBankID and JEndAmt to TSaveBill, grants
    ''' function 61921 operations and registers its grid columns and page setup. It then builds
    ''' VRakeoffBill and CRakeoffGrid, which both read TRakeoffLevel and TSaveBill.JBankID.
    ''' </summary>
    Private Sub PAfterCreate2009_2_20090405()
        Dim sSQL As String = ""
        ' Both VRakeoffBill and CRakeoffGrid pick a level as max(JID) among rows with JMinAmt <=
        ' amount. The result is only the reached level if JID rises together with JMinAmt.
        sSQL = "create table TRakeoffLevel ( " & _
               "JID int  primary key, " & _
               "JMinAmt dec(18,6) default 0, " & _
               "JMaxAmt dec(18,6) default 0, " & _
               "JRakeoffPercent dec(18,6) default 0 ) "
        PRunTransCmd(sSQL)

        sSQL = "create table TRakeoffPercent ( " & _
               "JBillID int not null, " & _
               "JBillAmt dec(18,6) default 0, " & _
               "JRakeoffPercent dec(18,6) default 0 ) "
        PRunTransCmd(sSQL)

        ' VRakeoffBill and CRakeoffGrid split save bills on JBankID = 0 versus > 0, so the column
        ' must exist, and the update below must set it to 0, before they are created.
        sSQL = "alter table TSaveBill add JBankID int default 0  "
        PRunTransCmd(sSQL)

        sSQL = "update TSaveBill set JBankID = 0  "
        PRunTransCmd(sSQL)

        ' Each grant is written twice, once to TUserFunc and once to TUserGroupFunc, with the same
        ' three positional values.
        sSQL = "insert TUserFunc values(1,30150,35010) " & _
                 "insert TUserGroupFunc values(1,30150,35010) "
        PRunTransCmd(sSQL)

        sSQL = "insert TUserFunc values(1,61921,35010) " & _
               "insert TUserGroupFunc values(1,61921,35010) " & _
               "insert TUserFunc values(1,61921,35050) " & _
               "insert TUserGroupFunc values(1,61921,35050) " & _
               "insert TUserFunc values(1,61921,35051) " & _
               "insert TUserGroupFunc values(1,61921,35051) " & _
               "insert TUserFunc values(1,61921,35060) " & _
               "insert TUserGroupFunc values(1,61921,35060) "
        PRunTransCmd(sSQL)

        ' These eight field names match the output columns of VRakeoffBill, and the second value
        ' orders them 10 through 80.
        sSQL = "insert TBodyCol values(61921,10,'JClassName','所属机构','所属机构',30,1,1,1) " & _
               "insert TBodyCol values(61921,20,'JEmpCode','会员卡号','会员卡号',30,1,1,1) " & _
               "insert TBodyCol values(61921,30,'JEmpName','姓名','姓名',20,1,1,1) " & _
               "insert TBodyCol values(61921,40,'JFloorMemCount','下级会员数','下级会员数',20,1,1,1) " & _
               "insert TBodyCol values(61921,50,'JMemberLevel','会员级别','会员级别',20,1,1,1) " & _
               "insert TBodyCol values(61921,60,'JCashAmt','累计现金','累计现金',25,1,1,1) " & _
               "insert TBodyCol values(61921,70,'JUnExChangeAmt','未兑现金','未兑现金',25,1,1,1) " & _
               "insert TBodyCol values(61921,80,'JExChangeAmt','已兑现金','已兑现金',25,1,1,1) "
        PRunTransCmd(sSQL)

        ' Positional row, so it depends on tpagesetup's column order.
        sSQL = "insert tpagesetup values(61921,'A4',0,150,150,200,200) "
        PRunTransCmd(sSQL)

        ' Nullable add, so the following update gives existing rows 0 instead of NULL.
        sSQL = "alter table tsavebill add JEndAmt decimal(18,6) default 0 "
        PRunTransCmd(sSQL)

        sSQL = "update tsavebill set jendamt =0 "
        PRunTransCmd(sSQL)

        ' For each card: c counts direct children, meaning cards whose JMemParentID is this card's
        ' JID. a sums the children's JCashAmt on bills with JBankID = 0, and b does the same for
        ' JBankID > 0. Only bills with both JBillAmt and JCashAmt above 0 count. With levels 1
        ' (JMinAmt 0), 2 (1000) and 3 (5000), a = 800 and b = 400 give JCashAmt 1200 and
        ' JMemberLevel 2. A card with no qualifying children gets 0 everywhere, or level 1 if some
        ' level has JMinAmt 0.
        sSQL = "create view VRakeoffBill " & _
                 "as " & _
                 "select TMemberCard.JID,TDepartment.JClassName,TMemberCard.JEmpCode,TMemberCard.JEmpName, " & _
                 "JFloorMemCount=isnull(c.JFloorCount,0), " & _
                 "JMemberLevel=(select isnull(max(JID),0)  from TRakeoffLevel where JMinAmt<=(isnull(a.JUnExChangeAmt,0)+isnull(b.JExChangeAmt,0))), " & _
                 "JCashAmt=(isnull(a.JUnExChangeAmt,0)+isnull(b.JExChangeAmt,0)), " & _
                 "JUnExChangeAmt=isnull(a.JUnExChangeAmt,0),JExChangeAmt=isnull(b.JExChangeAmt,0), JDeptID " & _
                 " from TMemberCard " & _
                 " left outer join " & _
                 " (select JMemParentID, COUNT(JID)as JFloorCount from TMemberCard " & _
                 " where JMemParentID>0 group by JMemParentID) as c on c.JMemParentID=TMemberCard.JID " & _
                 "left outer join " & _
                 " ( select  " & _
                 " TMemberCard.JMemParentID, " & _
                 " sum(TSaveBill.JCashAmt) as JUnExChangeAmt" & _
                 " from TSaveBill join " & _
                 " TMemberCard on TMemberCard.JID=TSaveBill.JSaveCardID where JBillAmt>0 and JCashAmt >0  and TMemberCard.JMemParentID>0 and JBankID=0 group by TMemberCard.JMemParentID " & _
                 " ) as a on a. JMemParentID=TMemberCard.jid " & _
                 "left outer join " & _
                 " ( select  " & _
                 " TMemberCard.JMemParentID, " & _
                 " sum(TSaveBill.JCashAmt) as JExChangeAmt" & _
                 " from TSaveBill join " & _
                 " TMemberCard on TMemberCard.JID=TSaveBill.JSaveCardID where JBillAmt>0 and JCashAmt >0  and TMemberCard.JMemParentID>0 and JBankID>0 group by TMemberCard.JMemParentID " & _
                 " ) as b on b.JMemParentID=TMemberCard.jid " & _
                 "left outer join TDepartment on TDepartment.JID=TMemberCard.JDeptID "
        PRunTransCmd(sSQL)


        ' The body runs through exec, so @sCon is pasted straight after "select JID from
        ' TMemberCard" and decides which parents are included. Any quote added inside the exec
        ' text must be doubled. The first query fills #TmpRakeoffGrid with every qualifying child
        ' bill, ordered by parent and then date. Each row's initial JMemberLevel comes from the
        ' total across all of that parent's children. The cursor then walks the rows and resets
        ' the running sum @dSumAmt whenever the parent changes. Rows with level 0 are skipped and
        ' keep 0.
        sSQL = "create proc CRakeoffGrid (@sCon varchar(500)='' ) as " & _
               "exec(' " & _
               "select  TSaveBill.JID,TSaveBill.JSaveCardID,TMemberCard.JMemParentID,TMemberCard.JEmpCode,TMemberCard.JEmpName," & _
               "TSaveBill.JBillCode,TSaveBill.JBillDate, JBillAmt,TSaveBill.JCashAmt,  " & _
               "JMemberLevel=(select isnull(max(JID),0)  from TRakeoffLevel where JMinAmt<=isnull(a.JSumCashAmt,0)), TSaveBill.JBankID " & _
               " into #TmpRakeoffGrid" & _
               " from TSaveBill join " & _
               " TMemberCard on TMemberCard.JID=TSaveBill.JSaveCardID " & _
               "left outer join " & _
               " ( select JMemParentID,sum(JCashAmt) as JSumCashAmt from TSaveBill " & _
               "join TMemberCard on TMemberCard.JID=TSaveBill.JSaveCardID where JBillAmt>0 and JCashAmt >0  and TMemberCard.JMemParentID>0   " & _
               " group by JMemParentID ) as a on a.JMemParentID=TMemberCard.JMemParentID " & _
               "where JBillAmt>0 and JCashAmt >0  and TMemberCard.JMemParentID>0  and TMemberCard.JMemParentID in (select JID from TMemberCard  " & _
               " '+@sCon +') " & _
               "order by TMemberCard.JMemParentID,TSaveBill.JBillDate" & _
               " declare @dSumAmt dec(18,6) " & _
               "declare @iTmpJID int" & _
               " declare @iLevel int" & _
               " declare @iJID int " & _
               " declare @iJSaveCardID int " & _
               " declare @iJMemParentID int " & _
               " declare @sJEmpCode varchar(40)" & _
               " declare @sJEmpName varchar(40)" & _
               " declare @sJBillCode varchar(40)" & _
               " declare @sJBillDate varchar(30)" & _
               " declare @dJBillAmt dec(18,6)" & _
               " declare @dJCashAmt dec(18,6)" & _
               " declare @iJMemberLevel int" & _
               " declare @iJBankID int" & _
               " set @iTmpJID=0" & _
               " declare cur cursor " & _
               " for " & _
               " select JID,JSaveCardID,JMemParentID,JEmpCode,JEmpName," & _
               " JBillCode,JBillDate,JBillAmt,JCashAmt,JMemberLevel,JBankID " & _
               " from #TmpRakeoffGrid" & _
               " for update of JMemberLevel" & _
               " open cur" & _
               " fetch from cur" & _
               " into @iJID,@iJSaveCardID,@iJMemParentID,@sJEmpCode," & _
               " @sJEmpName,@sJBillCode,@sJBillDate,@dJBillAmt," & _
               " @dJCashAmt,@iJMemberLevel,@iJBankID" & _
               " while @@fetch_status=0" & _
               " begin    if @iJMemberLevel>0 begin        if @iTmpJID<>@iJMemParentID        " & _
               " begin" & _
               " " & vbTab & "set @iTmpJID=@iJMemParentID " & _
               vbTab & "set @dSumAmt=0" & _
               "        end" & _
               "        declare @iOldLevel int    " & _
               " declare @iNewLevel int    " & _
               " select  @iOldLevel=isnull(max(JID),0) from TRakeoffLevel where JMinAmt<=@dSumAmt    " & _
               " select  @iNewLevel=isnull(max(JID),0) from TRakeoffLevel where JMinAmt<=@dSumAmt+@dJCashAmt    " & _
               "if @iOldLevel=0        " & _
               " set @iOldLevel=1    if @iNewLevel=0       " & _
               " set @iNewLevel=1    if @iNewLevel>@iOldLevel   " & _
               "    begin         delete from #TmpRakeoffGrid where  current of cur          " & _
               " declare @iLevelJID int         declare @dJMinAmt dec(18,6)         declare @dJMaxAmt dec(18,6)        " & _
               " declare @iCount int         set @iCount=0        " & _
               " declare @dTmpAmt dec(18,6)           " & _
               " set @dTmpAmt=0        " & _
               " declare curLevel cursor            " & _
               " for         " & _
               " select JID,JMinAmt,JMaxAmt from TRakeoffLevel where JID > @iOldLevel and JID<= @iNewLevel                  " & _
               " open curLevel         fetch from curLevel         " & _
               "into @iLevelJID,@dJMinAmt,@dJMaxAmt         " & _
               "while @@fetch_status=0             " & _
               " begin                     " & _
               "       set @iCount=@iCount+1              declare @dLevelUpAmt dec(18,6)              " & _
               " set @dLevelUpAmt=@dJMinAmt-@dSumAmt              " & _
               " if @dTmpAmt=0                 " & _
               " set @dTmpAmt=@dJCashAmt-@dLevelUpAmt             " & _
               " else                 " & _
               " set @dTmpAmt=@dTmpAmt-@dLevelUpAmt             " & _
               " if @dLevelUpAmt>0                      " & _
               " insert #TmpRakeoffGrid values(@iJID,@iJSaveCardID,@iJMemParentID,@sJEmpCode,@sJEmpName,@sJBillCode,@sJBillDate, " & _
               "                                                    @dJBillAmt,@dLevelUpAmt,@iLevelJID-1,@iJBankID)               " & _
               " if (@iCount=@iNewLevel-@iOldLevel)                    " & _
               " begin                      " & _
               " insert #TmpRakeoffGrid values(@iJID,@iJSaveCardID,@iJMemParentID,@sJEmpCode,@sJEmpName,@sJBillCode,@sJBillDate, " & _
               "                                                   @dJBillAmt,@dTmpAmt,@iLevelJID,@iJBankID)                         " & _
               " set @dSumAmt=@dSumAmt+@dLevelUpAmt+@dTmpAmt                    " & _
               " end             " & _
               " else                   " & _
               " begin                      " & _
               " set @dSumAmt=@dSumAmt+@dLevelUpAmt                    " & _
               " end                                " & _
               " fetch from curLevel              into @iLevelJID,@dJMinAmt,@dJMaxAmt  " & _
               "          end            close curLevel            deallocate curLevel        " & _
               "end          if @iOldLevel=@iNewLevel            " & _
               " begin            " & _
               " update #TmpRakeoffGrid set JMemberLevel=@iNewLevel where current of cur            " & _
               " set @dSumAmt=@dSumAmt+@dJCashAmt            " & _
               " end   end " & _
               "fetch from cur into @iJID,@iJSaveCardID,@iJMemParentID,@sJEmpCode, " & _
               "@sJEmpName,@sJBillCode,@sJBillDate,@dJBillAmt, @dJCashAmt,@iJMemberLevel,@iJBankID " & _
               "end " & _
               "close cur " & _
               "deallocate cur " & _
               "select #TmpRakeoffGrid.JID,JSaveCardID,JMemParentID,JEmpCode,JEmpName, " & _
               "JBillCode,JBillDate,JBillAmt,JCashAmt,JMemberLevel,JRakeoffPercent=isnull(JRakeoffPercent,0),JChangeCashAmt=isnull(JRakeoffPercent,0)/100 * JCashAmt,JBankID " & _
               "from #TmpRakeoffGrid" & _
               " left outer join TRakeoffLevel" & _
               " on TRakeoffLevel.JID=#TmpRakeoffGrid.JMemberLevel " & _
               " where JBankID=0 " & _
               "order by  JMemParentID, JBillDate ') "

        ' Within the cursor, each row's level before and after adding its JCashAmt is compared,
        ' with 0 treated as 1. If the level is unchanged, the row gets that level. Otherwise the
        ' row is replaced by one piece per crossed level, split at each JMinAmt. Example: levels 1
        ' (min 0) and 2 (min 1000), a running sum of 800 and a bill of 500 give 200 at level 1 and
        ' 300 at level 2, and the sum becomes 1300. The final select returns only JBankID = 0
        ' rows, with JChangeCashAmt equal to the level's percent divided by 100, times JCashAmt.
        PRunTransCmd(sSQL)

    End Sub


End Class
