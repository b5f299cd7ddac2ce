' Applies one schema upgrade step to a SQL Server database. It adds the decimal discount columns
' JDefaultFillDisc and JFillDisc and backfills their NULLs with 0. It then seeds five column rows
' in tbodycol under function 61903, and drops and recreates four views and two stored procedures
' that read those columns. Every statement goes through PRunTransCmd, and every existence probe
' goes through PSelectDSWithTrans against sysobjects. Order matters: JFillDisc must exist on both
' collection tables before the views union them, and VMembercardFillAmt must be rebuilt before
' VMemberconsume and VMerberCardBrows, which join it.
Partial Public Class AccountSet


    ''' <summary>
    ''' No statement here sits inside a Try block, so an exception from PRunTransCmd or
    ''' PSelectDSWithTrans leaves the method at that step, and the views and procedures after it are
    ''' not rebuilt.
    ''' </summary>
    Private Sub PAfterCreate2010_1_20100112()
        Dim Sql As String = ""

        ' The column is nullable and the ALTER has no WITH VALUES, so SQL Server applies the
        ' default 0 only to rows inserted later and leaves existing rows NULL. The syscolumns
        ' lookup is scoped to this table through object_id, so a column of the same name on
        ' another table does not block the add.
        Sql = "if not exists (select * from syscolumns where name = 'JDefaultFillDisc' and id=object_id('TMemberCardClass'))  " _
       & " alter table TMemberCardClass add JDefaultFillDisc decimal(18,6) default 0 "
        PRunTransCmd(Sql)
        ' This runs every time the step runs, not only when the column was just added. It
        ' sets JDefaultFillDisc to 0 only where it is still NULL.
        Sql = "  update TMemberCardClass set JDefaultFillDisc=0 where JDefaultFillDisc is null "
        PRunTransCmd(Sql)

        ' Unlike JDefaultFillDisc, this column gets no default, so after the one-time update any
        ' new row that omits JFillDisc is stored as NULL. CPosBillListCount only counts rows where
        ' JFillDisc <> 0, and NULL fails that test, so such rows add no collection discount.
        Sql = "if not exists (select * from syscolumns where name = 'JFillDisc' and id=object_id('TPosCollectGrid')) " _
        & " alter table TPosCollectGrid add JFillDisc decimal(18,6) "
        PRunTransCmd(Sql)
        Sql = "  update TPosCollectGrid set JFillDisc =0 where JFillDisc is null "
        PRunTransCmd(Sql)
        ' The history table needs the same column in the same position. VMemberCardEndAmt and
        ' VMembercardFillAmt combine TPosCollectGrid and TPosCollectGridHist with SELECT * UNION
        ' ALL, which fails unless both sides have the same number of columns.
        Sql = "if not exists (select * from syscolumns where name = 'JFillDisc' and id=object_id('TPosCollectGridHist')) " _
      & " alter table TPosCollectGridHist add JFillDisc decimal(18,6) "
        PRunTransCmd(Sql)
        Sql = "  update TPosCollectGridHist set JFillDisc =0 where JFillDisc is null "
        PRunTransCmd(Sql)


        ' The insert names no columns, so its ten values bind to tbodycol by position and depend
        ' on that table's column count and order. The guard keys only on the pair jfunctionid and
        ' jnamenumber, so a rerun adds nothing, and a row already holding the pair keeps its
        ' existing content. The five rows use jnamenumber 80 through 120 in steps of 10.
        Sql = "if not exists(select * from tbodycol where jfunctionid=61903 and jnamenumber=80) insert into tbodycol values(61903,80,'JDiscAmt','折扣金额','',25,0,0,0,80) "
        PRunTransCmd(Sql)
        Sql = "if not exists(select * from tbodycol where jfunctionid=61903 and jnamenumber=90) insert into tbodycol values(61903,90,'JPointSaleAmt','应收金额','',25,0,0,0,80) "
        PRunTransCmd(Sql)
        ' JCollectDiscAmt, JCollectDiscGPAmt and JCollectDiscGPPercent match the columns that
        ' CPosBillListCount adds in its department branch further down.
        Sql = "if not exists(select * from tbodycol where jfunctionid=61903 and jnamenumber=100) insert into tbodycol values(61903,100,'JCollectDiscAmt','充值优惠','',25,0,0,0,80) "
        PRunTransCmd(Sql)
        Sql = "if not exists(select * from tbodycol where jfunctionid=61903 and jnamenumber=110) insert into tbodycol values(61903,110,'JCollectDiscGPAmt','充值优惠后毛利','',25,0,0,0,80) "
        PRunTransCmd(Sql)
        Sql = "if not exists(select * from tbodycol where jfunctionid=61903 and jnamenumber=120) insert into tbodycol values(61903,120,'JCollectDiscGPPercent','充值优惠后毛利率','',25,0,0,0,80) "
        PRunTransCmd(Sql)

        Dim bExists As Boolean
        ' CREATE VIEW fails when the name is already taken, so the view is dropped first whenever
        ' sysobjects holds a row with that name. The same probe, drop and create sequence repeats
        ' for each view and procedure below.
        bExists = PSelectDSWithTrans("sysobjects", " where name = 'VMemberCardEndAmt'").Tables(0).Rows.Count > 0
        If bExists = True Then
            Sql = " Drop View VMemberCardEndAmt"
            PRunTransCmd(Sql)
        End If

        ' JEndFillAmt is the opening balance plus recharges minus spending. Recharges are the sum
        ' of JBillAmt over TSaveBill rows with JCardType 2, and spending is the sum of JCollectAmt
        ' over current and history collection rows whose JSettlementID is the settlement with
        ' JMarkID 5. A card opened with 100, recharged 50 and charged 30 gives 100 + 50 - 30 =
        ' 120. The isnull calls turn a missing recharge or spending part into 0, but a NULL
        ' JOpenFillAmt still makes the result NULL. The settlement subquery must return at most
        ' one row, or reading the view raises an error.
        Sql = "create view VMemberCardEndAmt       as       select " & vbTab & "TMemberCard.JID,TMemberCard.JDeptID,TMemberCard.JEmpCode,TMemberCard.JEmpName,        " _
            & vbTab & "TMemberCard.JPassword,JDefaultFillDisc,       " _
            & vbTab & "JEndFillAmt=JOpenFillAmt+isnull(JSumInAmt,0.0)-isnull(JSumAmt,0.0),       " _
            & vbTab & "TMemberCard.JStateID,TMemberCard.JFillID,TMemberCard.JCardType,JEndDate     " _
            & "from " & vbTab & "TMemberCard       " _
            & "left outer join" & vbTab & "TMemberCardClass  on TMemberCard.JCardClassID = TMemberCardClass.JID left outer join           " _
            & vbTab & "(select JSaveCardID,JSumAmt=sum(JCollectAmt)        " _
            & vbTab & "from " & vbTab & "(select * from TPosCollectGrid union all select * from TPosCollectGridHist) as Tmp1       " _
            & vbTab & "where " & vbTab & "JSettlementID = (select JID from TPosSettlement where JMarkID=5)       " _
            & vbTab & "group by JSaveCardID )as TPCGrid       " _
            & vbTab & "on TPCGrid.JSaveCardID=TMemberCard.JID         " _
            & "left outer join        " _
            & vbTab & "(select JSaveCardID,JSumInAmt=sum(JBillAmt)       " _
            & vbTab & "from " & vbTab & "TSaveBill        " _
            & vbTab & "where JCardType=2        " _
            & vbTab & "group by JSaveCardID) as TInAmt on TInAmt.JSaveCardID=TMemberCard.JID    "
        PRunTransCmd(Sql)


        ' UNION ALL pairs columns by position, so the TMemberConsumeBill branch of the outflow set
        ' has to match the column count and order of SELECT * from TPosCollectGrid once JFillDisc
        ' is added. Its trailing JFillDisc=0 fills that slot, and any column later added to the
        ' collection tables must be mirrored in that list.
        bExists = PSelectDSWithTrans("sysobjects", " where name = 'VMembercardFillAmt'").Tables(0).Rows.Count > 0
        If bExists = True Then
            Sql = " Drop View VMembercardFillAmt"
            PRunTransCmd(Sql)
        End If

        ' Builds per-card totals by stacking three zero-padded row sets and summing them by JID.
        ' The sets are the opening amount from TMemberCard, recharges from TSaveBill with
        ' JCardType 2, and outflows from collection rows tied to the JMarkID 5 settlement plus
        ' TMemberConsumeBill rows with JCardType 0, where JPayType 1 counts as 0. A card opened at
        ' 200 with 80 recharged and 50 spent yields JOpenFillAmt 200, JInFillAmt 80, JOutFillAmt
        ' 50 and JEndFillAmt 230. Every TMemberCard row appears through the first set even with no
        ' activity.
        Sql = "create view VMembercardFillAmt   as    " _
             & "SELECT JID, SUM(JOpenFillAmt) AS JOpenFillAmt, SUM(JInFillAmt) AS JInFillAmt,    " _
             & "SUM(JOutFillAmt) AS JOutFillAmt, SUM(JOpenFillAmt) + SUM(JInFillAmt)    " _
             & "- SUM(JOutFillAmt) AS JEndFillAmt   " _
             & "FROM (   " _
             & "SELECT TMemberCard.JID, JOpenFillAmt, JInFillAmt = 0.0, JOutFillAmt = 0.0,      " _
             & "JEndFillAmt = 0.0     FROM TMemberCard    " _
             & "UNION ALL      " _
             & "SELECT TSaveBill.JSaveCardID AS JID, JOpenFillAmt = 0.0,       " _
             & "JInFillAmt = SUM(JBillAmt), JOutFillAmt = 0.0, JEndFillAmt = 0.0      " _
             & "FROM TSaveBill LEFT OUTER JOIN      " _
             & "TMemberCard ON TSaveBill.JSaveCardID = TMemberCard.JID      " _
             & "WHERE TSaveBill.JCardType = 2      " _
             & "GROUP BY TSaveBill.JSaveCardID    " _
             & "UNION ALL      " _
             & "SELECT JSaveCardID AS JID, JOpenFillAmt = 0.0, JInFillAmt = 0.0,       " _
             & "JOutFillAmt = SUM(JCollectAmt), JEndFillAmt = 0.0      " _
             & "FROM (SELECT *            " _
             & "FROM TPosCollectGrid            " _
             & "WHERE JSettlementID = (SELECT JID FROM TPosSettlement WHERE JMarkID = 5)            " _
             & "UNION ALL   " _
             & vbTab & " SELECT *   " _
             & vbTab & " FROM TPosCollectGridHist   " _
             & vbTab & " WHERE JSettlementID = (SELECT JID FROM TPosSettlement WHERE JMarkID = 5)            " _
             & "UNION ALL            " _
             & "SELECT JID = 0, JBillID = 0, JSettlementID = 0,    " _
             & vbTab & "       case JPayType when 1 then  0 else JConsumeAmt end AS JCollectAmt,    " _
             & vbTab & "       JCreditCardNO = 0, JCustomID AS JSaveCardID,JFillDisc=0   " _
             & vbTab & " FROM TMemberConsumeBill where JCardType = 0   " _
             & ") AS Tmp1            " _
             & "GROUP BY JSaveCardID) TMemCardAmt    " _
             & "GROUP BY JID  "
        PRunTransCmd(Sql)


        bExists = PSelectDSWithTrans("sysobjects", " where name = 'VMemberconsume'").Tables(0).Rows.Count > 0
        If bExists = True Then
            Sql = " Drop View VMemberconsume"
            PRunTransCmd(Sql)
        End If

        ' JCustomAmt adds m.JCustomAmt and m.JYearConsumeAmt, so a NULL in either makes it NULL.
        ' The sex label uses the first literal only for 0; any other value, NULL included, takes
        ' the second. Every TMemberCard row has a row in VMemberCardFillAmt, so the join to it
        ' finds balances for each card.
        Sql = " create view VMemberconsume   as    " _
                 & "SELECT m.JID, m.JDeptID, m.JEmpCode, m.JEmpName, m.JContractAddress, m.JEmail,     " _
                 & "m.JBirthday, m.JTele, m.JMobileNumber, m.JLove, m.JMemo, m.JEndQty,     " _
                 & "m.JConsumeCount, m.JCurrentInQty, m.JFillID,m.JPassword,     " _
                 & "CASE m.JCustomSex WHEN 0 THEN '男' ELSE '女' END AS JSexName,     " _
                 & "m.JCustomAmt + m.JYearConsumeAmt AS JCustomAmt, m.JStateID, c.JClassName,     " _
                 & "c.JDiscRate,c.JintegralID, v.JOutFillAmt, v.JEndFillAmt    " _
                 & "FROM TMemberCard m LEFT OUTER JOIN    " _
                 & "TMemberCardClass c ON m.JCardClassID = c.JID LEFT OUTER JOIN    " _
                 & "VMemberCardFillAmt v ON v.JID = m.JID "
        PRunTransCmd(Sql)


        bExists = PSelectDSWithTrans("sysobjects", " where name = 'VMerberCardBrows'").Tables(0).Rows.Count > 0
        If bExists = True Then
            Sql = " Drop VIEW VMerberCardBrows"
            PRunTransCmd(Sql)
        End If
        ' Each lookup name uses a CASE on its id so that 0 yields an empty string without
        ' consulting the joined table, while a nonzero id with no matching row yields NULL.
        ' JCustomAddress prefixes the province, city and county names found by code in
        ' TCountryCity, each wrapped in isnull. The card's own JCustomAddress is not wrapped, so a
        ' NULL there makes the whole address NULL. JUseState maps JStateID -3 through 3 and has no
        ' ELSE, so other states give NULL. JDiscIDText falls back to an empty string for values
        ' other than 0, 1 and 2.
        Sql = " create  View VMerberCardBrows                           as select                               " _
                  & "TMemberCard.JID,                              " _
                  & "TMemberCard.JEmpCode,                            " _
                  & "TMemberCard.JEmpName,                      " _
                  & "TMemberCard.JBuildDeptID,                     " _
                  & "JBuildDeptName = case TMemberCard.JBuildDeptID when 0 then '' else TBuildDept.JClassName end,                         " _
                  & "TMemberCard.JDeptID,                                " _
                  & "JDeptName = case TMemberCard.JDeptID when 0 then '' else TDepartment.JClassName end,                             " _
                  & "TMemberCard.JCardClassID,                              " _
                  & "JSortName= case TMemberCard.JCardClassID when 0 then '' else TMemberCardClass.JClassName end,                            " _
                  & "TMemberCard.JTele,                                 " _
                  & "JCustomSex =case TMemberCard.JCustomSex when 0 then '男' else '女' end,                          " _
                  & "TMemberCard.JCardType,                      " _
                  & "JCustomAddress=isnull(TCountryCity2.JClassName,'')+isnull(TCountryCity3.JClassName,'')+                  " _
                  & "isnull(TCountryCity4.JClassName,'')+TMemberCard.JCustomAddress,                  " _
                  & "TMemberCard.JIdentityCode,                            " _
                  & "TMemberCard.JBirthday,                               " _
                  & "TMemberCard.JSendOutDaten,                         " _
                  & "TMemberCard.JNoUse,                        " _
                  & "TMemberCard.JPassword,                  " _
                  & "TMemberCard.JEmail,                        " _
                  & "TMemberCard.JMobileNumber,                              " _
                  & "TMemberCardClass.JDiscID,                            " _
                  & "TMemberCardClass.JDiscRate,                             " _
                  & "JDiscIDText = case TMemberCardClass.JDiscID                         " _
                  & "When 0 then '会员折扣' when 1 then '会员价' when 2 then '按消费金额折扣' else '' end,                             " _
                  & "TMemberCardClass.JIntegralID,                                " _
                  & "TMemberCard.JFillID,                      " _
                  & "TMemberCard.JBuildDate,                      " _
                  & "TMemberCard.JBuildBatchCode,                      " _
                  & "TMemberCard.JInputrID,                      " _
                  & "JInputrName=case TMemberCard.JInputrID when 0 then '' else TUser.JUserName end,                    " _
                  & "TMemberCard.JChkrID,                      " _
                  & "JChkrName=case TMemberCard.JChkrID when 0 then '' else TChkUser.JUserName end,                    " _
                  & "TMemberCard.JChkDate,                      " _
                  & "TMemberCard.JBeginDate,                      " _
                  & "TMemberCard.JEndDate,                      " _
                  & "TMemberCard.JSendOutDate,                      " _
                  & "TMemberCard.JBuildUserID,                      " _
                  & "JBuildUserName =case TMemberCard.JBuildUserID when 0 then '' else TBuildUser.JUserName end,                     " _
                  & "TMemberCard.JHandleID,                     " _
                  & "JHandleName =case TMemberCard.JHandleID when 0 then '' else TEmployee.JEmpName end,                     " _
                  & "VMemberCardFillAmt.JOpenFillAmt,                    " _
                  & "VMemberCardFillAmt.JInFillAmt,                    " _
                  & "VMemberCardFillAmt.JOutFillAmt,                    " _
                  & "VMemberCardFillAmt.JEndFillAmt,                    " _
                  & "TMemberCard.JStateID,                     " _
                  & "JUseState=case TMemberCard.JStateID When -3 then '作废' when -2 then '挂失' when -1 then '停用'                               " _
                  & "when 0 then '未使用' when 1 then '领用中' when 2 then '已发放' when 3 then '已使用' end, " _
                  & vbTab & vbTab & vbTab & vbTab & "TMemberCard.JCustomField1, " _
                  & vbTab & vbTab & vbTab & vbTab & "TMemberCard.JCustomField2, " _
                  & vbTab & vbTab & vbTab & vbTab & "TMemberCard.JCustomField3, " _
                  & vbTab & vbTab & vbTab & vbTab & "TMemberCard.JCustomField4, " _
                  & vbTab & vbTab & vbTab & vbTab & "TMemberCard.JCustomField5, " _
                  & vbTab & vbTab & vbTab & vbTab & "TMemberCard.JCustomField6, " _
                  & vbTab & vbTab & vbTab & vbTab & "TMemberCard.JCustomField7, " _
                  & vbTab & vbTab & vbTab & vbTab & "TMemberCard.JCustomField8, " _
                  & vbTab & vbTab & vbTab & vbTab & "TMemberCard.JCustomField9                 " _
                  & "from TMemberCard                         " _
                  & "LEFT OUTER JOIN TDepartment on TMemberCard.JDeptID = TDepartment.JID                               " _
                  & "LEFT OUTER JOIN TDepartment as TBuildDept on TMemberCard.JBuildDeptID = TBuildDept.JID                          " _
                  & "LEFT OUTER JOIN TMemberCardClass on TMemberCard.JCardClassID = TMemberCardClass.JID                             " _
                  & "LEFT OUTER JOIN TUser on TMemberCard.JInputrID = TUser.JID                               " _
                  & "LEFT OUTER JOIN TUser as TChkUser on TMemberCard.JChkrID= TChkUser.JID                               " _
                  & "LEFT OUTER JOIN TUser as TBuildUser on TMemberCard.JBuildUserID= TBuildUser.JID                       " _
                  & "LEFT OUTER JOIN TEmployee on TMemberCard.JHandleID= TEmployee.JID                       " _
                  & "LEFT OUTER JOIN VMemberCardFillAmt on TMemberCard.JID= VMemberCardFillAmt.JID                     " _
                  & "left outer join  TCountryCity as TCountryCity2 on TMemberCard.JProvinceCode=TCountryCity2.JClassCode                  " _
                  & "left outer join  TCountryCity as TCountryCity3 on TMemberCard.JCityCode=TCountryCity3.JClassCode                  " _
                  & "left outer join  TCountryCity as TCountryCity4 on TMemberCard.JCountyCode=TCountryCity4.JClassCode  "

        PRunTransCmd(Sql)

        ' The procedure below returns one row per department, with a separate JBillAmt total for
        ' each JSettlementID found in VPosCollectList plus an overall total.
        bExists = PSelectDSWithTrans("sysobjects", " where name = 'CPosCollectGroupDept'").Tables(0).Rows.Count > 0
        If bExists = True Then
            Sql = " Drop proc CPosCollectGroupDept"
            PRunTransCmd(Sql)
        End If

        ' @sCon is raw SQL spliced directly in front of group by in both dynamic statements, so it
        ' must be empty or a complete WHERE clause ending in a space. The cursor is declared
        ' inside exec, and the outer Open reaches it only through the database's default global
        ' cursor scope. For settlements 3 and 7 the loop builds ,JCollectAmt_3=sum(case
        ' JSettlementID when 3 then JBillAmt else 0 end) and a matching JCollectAmt_7 term, which
        ' the final select places after JDeptName.
        Sql = "create proc CPosCollectGroupDept(@sCon varchar(8000)='')" _
            & " as" _
            & " Set Nocount On    " _
            & "declare @sSettlementID varchar(500)" _
            & " declare @sFields varchar(8000)" _
            & " set @sFields=''" _
            & " set @sSettlementID=''" _
            & " exec('Declare Collect_Cursor Cursor for      " _
            & "Select JSettlementID From VPosCollectList '+ @sCon +'" _
            & "group by JSettlementID order by JSettlementID')" _
            & " Open Collect_Cursor    " _
            & "Fetch Next From Collect_Cursor" _
            & " into @sSettlementID   " _
            & "While @@Fetch_STATUS=0    " _
            & "begin " _
            & " set @sFields=@sFields+',JCollectAmt_'+@sSettlementID + '=sum(case JSettlementID when '+ @sSettlementID+' then JBillAmt else 0 end) '" _
            & " Fetch Next From Collect_Cursor   " _
            & "into @sSettlementID " _
            & " end " _
            & " Close Collect_Cursor    " _
            & "Deallocate Collect_Cursor    " _
            & "exec('Select JDeptCode,JDeptName'+@sFields+',JBillAmt=isnull(sum(JBillAmt),0) From VPosCollectList '+ @sCon +'group by JDeptCode,JDeptName order by JDeptCode') "
        PRunTransCmd(Sql)

        ' CPosBillListCount stages a sales report through ordinary tables named from
        ' @sMachineCode. tmp<code>CorePosBill holds current and history bill lines,
        ' tmp<code>PosBillCount holds the enriched detail, and tmp<code>DepartPosBill holds the
        ' optional department totals; with the default 'a1' the first is tmpa1CorePosBill. Each
        ' run drops these names first, so two callers with the same machine code overwrite each
        ' other's tables. When @iNeedCost is nonzero, the detail also left joins
        ' tmp<code>CostPrice on department, year, month and goods, after CCostPriceForAvg is
        ' called with the same machine code, departments, goods and period.
        bExists = PSelectDSWithTrans("sysobjects", " where name = 'CPosBillListCount'").Tables(0).Rows.Count > 0
        If bExists = True Then
            Sql = " Drop proc CPosBillListCount"
            PRunTransCmd(Sql)
        End If

        ' @DateCon is appended after the join in both halves of the core union, so it must be a
        ' WHERE clause valid for current and history tables alike; the history half exposes
        ' b.JBillID as JID so both halves share one bill key. In the detail, a zero-quantity line
        ' has its amount forced to 0, JNoTaxAmt is round(amount/(1+JTaxRate),2) and JTaxAmt is the
        ' remainder, so 113 at 0.13 gives 100.00 and 13.00. With cost on, JGPAmt subtracts
        ' round(JCostPrice*JGridQty2,2) from that net figure: cost 8 on 10 units gives 100.00 -
        ' 80.00 = 20.00.
        Sql = " create proc CPosBillListCount (@sMachineCode varchar(100)='a1',@Fields varchar(8000)=' * ',                                " _
            & "@GroupFields varchar(5000)='',                                " _
            & "@Con varchar(8000)='',@OrderByCon varchar(500)='',@DateCon varchar(5000)='',                                " _
            & "@iNeedCost int=0,@sDeptID varchar(800)='',                                 " _
            & "@sGoodsID varchar(8000)='',@iDispColor int =0,@sBeginYM int,                                   " _
            & "@sEndYM int)      " _
            & "as       " _
            & "set nocount on       " _
            & "declare @sql varchar(8000)      " _
            & "declare @sIntoTable varchar(100)      " _
            & "declare @sCorePosTable varchar(100)      " _
            & "declare @sExtandFields varchar(1000)      " _
            & "declare @sColorFields varchar(1000)      " _
            & "declare @sLeftOuterStr varchar(1000)      " _
            & "declare @sCostTableName varchar(200)      " _
            & "declare @AddSql varchar(5000)      " _
            & "set @AddSql=''      " _
            & "set @sIntoTable ='tmp'+@sMachineCode+'PosBillCount'      " _
            & "exec('if exists(select * from sysobjects where name =''' + @sIntoTable +''')                 " _
            & "drop table ' + @sIntoTable)      " _
            & "set @sCorePosTable ='tmp'+@sMachineCode+'CorePosBill'      " _
            & "exec('if exists(select * from sysobjects where name =''' + @sCorePosTable +''')                 " _
            & "drop table ' + @sCorePosTable)      " _
            & "if @iNeedCost=0       " _
            & "begin        " _
            & "set @sExtandFields=''        " _
            & "set @sLeftOuterStr=''       " _
            & "end      " _
            & "else       " _
            & "begin            " _
            & "set @sCostTableName ='tmp' + @sMachineCode+ 'CostPrice'           " _
            & "set @sExtandFields='JCostPrice=isnull(' + @sCostTableName+ '.JCostPrice,0),                           " _
            & vbTab & "JCostAmt=isnull(round(' + @sCostTableName+ '.JCostPrice*a.JGridQty2,2),0),                           " _
            & vbTab & "JGPAmt=round(case a.JGridQty when 0 then 0.0                     " _
            & "else a.JGridAmt end/(1+a.JTaxRate),2)-                              " _
            & "isnull(round(' + @sCostTableName+ '.JCostPrice*a.JGridQty2,2),0),JSingleGPPercent=0.0,'                    " _
            & "set @sLeftOuterStr=' left outer join ' + @sCostTableName+ ' on TStock.JDeptID ='+@sCostTableName+'.JDeptID                               " _
            & "and year(a.jbilldate) =' + @sCostTableName+ '.Jyear and month(a.jbilldate) =' + @sCostTableName+ '.JMonth and                                " _
            & "a.JGoodsID =' + @sCostTableName+ '.JGoodsID '           " _
            & "exec CCostPriceForAvg @sMachineCode=@sMachineCode,@sDeptID=@sDeptID,@sGoodsID=@sGoodsID,@sBeginYM=@sBeginYM,@sEndYM=@sEndYM       " _
            & "end       " _
            & "exec('select * into ' +@sCorePosTable +' from       " _
            & vbTab & "(SELECT b.JID,JMachineID,JStockID,JInputrID,JSequenceID,JBillDate,JCustomID,JBillAmt,g.JHandleID,      " _
            & vbTab & "       JMemo,JGridType,JTeamCode,JCommissionRate,b.JSupClientID,JWithdrawID,JClientName,JClientAddress,JTakeMethod,      " _
            & vbTab & "       JAccBillID,JSaleType,JWeather,JHighestTemp,JLowestTemp,JGoodsID,JGridQty,      " _
            & vbTab & "       JGridQty2 = case g.JMultiUnitID when 0 then g.JGridQty             " _
            & vbTab & "                   else g.JGridQty*g.JTransRate end,       " _
            & vbTab & "       JGridAmt,JPointSalePrice, JPointSaleAmt=round(JGridQty*JPointSalePrice,2),      " _
            & vbTab & "       JAuxAttID1,JAuxAttID2,JMultiUnitID,      " _
            & vbTab & "       JTaxRate,JCRCID,JProductCode,JSettlementID,JSaveCardID,JCreditCardNO,      " _
            & vbTab & "       JPriceAttID,JTransRate,g.JSupClientID as JGridSupClientID       " _
            & vbTab & "from TPosBill b       " _
            & vbTab & "left outer join TPosGrid g on b.JID=g.JBillID '+@DateCon +'       " _
            & vbTab & "union all      " _
            & vbTab & "SELECT b.JBillID as JID,JMachineID,JStockID,JInputrID,JSequenceID,JBillDate,JCustomID,JBillAmt,g.JHandleID,      " _
            & vbTab & "       JMemo,JGridType,JTeamCode,JCommissionRate,b.JSupClientID,JWithdrawID,JClientName,JClientAddress,JTakeMethod,      " _
            & vbTab & "       JAccBillID,JSaleType,JWeather,JHighestTemp,JLowestTemp,JGoodsID,JGridQty,      " _
            & vbTab & "       JGridQty2 = case g.JMultiUnitID when 0 then g.JGridQty             " _
            & vbTab & "                   else g.JGridQty*g.JTransRate end,       " _
            & vbTab & "       JGridAmt,JPointSalePrice, JPointSaleAmt=round(JGridQty*JPointSalePrice,2),      " _
            & vbTab & "       JAuxAttID1,JAuxAttID2,JMultiUnitID,      " _
            & vbTab & "       JTaxRate,JCRCID,JProductCode,JSettlementID,JSaveCardID,JCreditCardNO,      " _
            & vbTab & "       JPriceAttID,JTransRate,g.JSupClientID as JGridSupClientID        " _
            & vbTab & "from TPosBillHist b       " _
            & vbTab & "left outer join TPosGridHist g on b.JBillID=g.JBillID' +@DateCon+') as a' )      " _
            & "set @sql=      " _
            & "'select a.JID,JBillDate,JBillCode = JSequenceID,TStock.JDeptID,JDeptCode=TDepartment.JClassCode,      " _
            & "JDeptName=TDepartment.JClassName,JStockID,JStockCode=TStock.JClassCode,JStockName=TStock.JClassName,       " _
            & "JMachineID, g.JClassID,              " _
            & "JClassCode = isnull(TBasicSort.JClassCode, ''''),              " _
            & "JClassName = isnull(TBasicSort.JClassName, ''''),       " _
            & "a.JGoodsID,g.JGoodsCode, g.JGoodsName, g.JModel,      " _
            & "g.JUnit,       " _
            & "g.JSeasonID,      " _
            & "g.JBrandID,      " _
            & "g.JSex,      " _
            & "g.JPlace,      " _
            & "JAuxAttID1 = isnull(JAuxAttID1, 0),           " _
            & "JAuxAttCode1=case JAuxAttID1 when 0 then '''' else TGoodsAuxAtt1.JClassCode end,           " _
            & "jAuxAttName1=case JAuxAttID1 when 0 then '''' else TGoodsAuxAtt1.JClassName end,            " _
            & "JAuxAttID2=isnull(a.JAuxAttID2,0),                 " _
            & "JAuxAttCode2=case JAuxAttID2 when 0 then '''' else TGoodsAuxAtt2.JClassCode end,           " _
            & "jAuxAttName2=case JAuxAttID2 when 0 then '''' else TGoodsAuxAtt2.JClassName end,           " _
            & "JPointSalePrice=case a.JTransRate when 0 then a.JPointSalePrice                                            " _
            & "else a.JPointSalePrice/a.JTransRate end,          " _
            & "JGridQty=case a.JTransRate when 0 then a.JGridQty                      " _
            & "else a.JGridQty*a.JTransRate end,       " _
            & "JGridPrice = case case a.JTransRate when 0 then a.JGridQty                        " _
            & "else a.JGridQty*a.JTransRate end                                       " _
            & "when 0 then 0.0 else round(a.JGridAmt/case                        " _
            & "a.JTransRate when 0 then a.JGridQty                                       " _
            & "else a.JGridQty*a.JTransRate end,2) end,       " _
            & "a.JTaxRate,          " _
            & "JNoTaxAmt=round(case a.JGridQty when 0 then 0.0                       " _
            & "else a.JGridAmt end/(1+a.JTaxRate),2),                         " _
            & "JTaxAmt=case a.JGridQty when 0 then 0.0 else a.JGridAmt end-                                 " _
            & "round(case a.JGridQty when 0 then 0.0                      " _
            & "else a.JGridAmt end/(1+a.JTaxRate),2),                        " _
            & "JGridAmt=case a.JGridQty when 0 then 0.0 else a.JGridAmt end,        " _
            & "JPointSaleAmt,                  " _
            & "JPosDescAmt=0.0,      " _
            & "'+@sExtandFields+'                    " _
            & "a.JInputrID, JUserCode, JUserName, a.JCustomID,              " _
            & "JCustomCode= ISNULL(TMemberCard.JEmpCode, ''''),       " _
            & "JCustomName= ISNULL(TMemberCard.JEmpName, ''''),          " _
            & "a.JHandleID,              " _
            & "JHandleCode=ISNULL(TEmployee.JEmpCode, ''''),       " _
            & "JHandleName=ISNULL(TEmployee.JEmpName, ''''),       " _
            & "JTeamCode,a.JMemo,JSaleType,           " _
            & "a.JGridSupClientID as JSupClientID,      " _
            & "JSupClientCode = isnull(TSupClient2.JSupClientCode,''''),       " _
            & "JSupClientName = isnull(TSupClient2.JSupClientName,''''),       " _
            & "g.JSupplyType,       " _
            & "JSupplierID=g.JSupClientID,         " _
            & "JSupplierCode=case g.JSupplyType when 0 then                    " _
            & "isnull(TSupClient.JSupClientCode,'''') else isnull(TmpSupplier.JClassCode,'''') end,                           " _
            & "JSupplierName=case g.JSupplyType when 0 then                    " _
            & "isnull(TSupClient.JSupClientName,'''') else isnull(TmpSupplier.JClassName,'''') end,       " _
            & "JWithdrawID,              " _
            & "a.JPriceAttID           " _
            & "into ' + @sIntoTable + '        " _
            & "from          " _
            & "'+@sCorePosTable +'        as a       " _
            & "left outer join TStock on a.JStockID =TStock.JID      " _
            & "left outer join TDepartment on TDepartment.JID =TStock.JDeptID      " _
            & "left outer join TGoods g on g.JID=a.JGoodsID      " _
            & "left outer join TBasicSort on TBasicSort.JID=g.JClassID      " _
            & "left outer join TUser on TUser.JID=a.JInputrID      " _
            & "left outer join TMemberCard on TMemberCard.JID=a.JCustomID      " _
            & "left outer join TEmployee on TEmployee.JID=a.JHandleID      " _
            & "LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1 ON TGoodsAuxAtt1.JID = a.JAuxAttID1       " _
            & "LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = a.JAuxAttID2        " _
            & "left outer join TSupClient on TSupClient.JID=g.JSupClientID                        " _
            & "left outer join TSupClient as TSupClient2 on TSupClient2.JID=a.JGridSupClientID                          " _
            & "left outer join TDepartment as TmpSupplier on TmpSupplier.JID=g.JSupClientID  ' +      " _
            & "@sLeftOuterStr      " _
            & "exec(@sql)      " _
            & "if @iDispColor=1       " _
            & "begin         " _
            & "declare  @cc nvarchar(4000)           " _
            & "set @cc='declare @sTable varchar(50)      " _
            & vbTab & "set @sTable='''+@sCorePosTable+'''      " _
            & vbTab & "select @mySql=''''      " _
            & vbTab & "select @mySql=@mySql+''              " _
            & ",[JGridQty''+convert(varchar(10),Jauxattid2)+'']=isnull(sum(case when JAuxAttID2 = ''+convert(varchar(10),JAuxAttID2)+'' then JGridQty end),0)''      " _
            & vbTab & "from                   " _
            & "(select JAuxAttID2,jattorderid,sum(JGridQty) as JGridQty from '+@sCorePosTable+'                   " _
            & "left outer join TGoodsAuxAtt on TGoodsAuxAtt.JID = '+ @sCorePosTable +'.JAuxAttID2                   " _
            & "Where JAuxAttid2<>0                  " _
            & "group by JAuxAttID2,jattorderid)                   " _
            & "as a      " _
            & vbTab & "group by JAuxattID2,jattorderid order by JAttOrderID '           " _
            & "exec sp_executesql @cc,N'@mySql varchar(4000) output',@AddSql output        " _
            & "end     " _
            & "if CHARINDEX('jdeptcode',@GroupFields)>0   " _
            & "begin      " _
            & "declare @sDepartPosTable varchar(200)      " _
            & "set @sDepartPosTable ='tmp'+@sMachineCode+'DepartPosBill'          " _
            & "set @sql=' if exists(select * from sysobjects where name =''' + @sDepartPosTable +''') drop table ' + @sDepartPosTable       " _
            & "exec (@sql)      " _
            & "exec('Select ' + @Fields+',JDeptID,JCollectDiscAmt=convert(decimal(18,4),0),JCollectDiscGPAmt=convert(decimal(18,4),0),JCollectDiscGPPercent=convert(decimal(18,4),0) ' +@AddSql  " _
            & "+' into '+ @sDepartPosTable +' from ' +@sIntoTable + ' '+ @Con +' '+ @GroupFields +',JDeptID '+@OrderByCon)          " _
            & "set @sql='update ' +@sDepartPosTable +' set JCollectDiscAmt=isnull(b.JCollectDiscAmt,0),JCollectDiscGPAmt=JGPAmt-isnull(b.JCollectDiscAmt,0)                   " _
            & "from ' +@sDepartPosTable +'                    " _
            & "left outer join (select JDeptID,sum(JCollectDiscAmt) as JCollectDiscAmt from    " _
            & vbTab & vbTab & "(select b.JID,JStockID,JCollectAmt,JCollectDiscAmt=convert(decimal(18,4),JCollectAmt*JFillDisc)    " _
            & vbTab & vbTab & " from TPosCollectGrid g   " _
            & vbTab & vbTab & " left outer join TPosBill b on b.JID=g.JBillID   " _
            & vbTab & vbTab & " where JFillDisc <>0 and b.JID in (select JID from '+@sIntoTable +')   " _
            & vbTab & vbTab & " union all    " _
            & vbTab & vbTab & " select b.JBillID as JID,JStockID,JCollectAmt,JCollectDiscAmt=convert(decimal(18,4),JCollectAmt*JFillDisc)    " _
            & vbTab & vbTab & " from TPosCollectGridHist g   " _
            & vbTab & vbTab & " left outer join TPosBillHist b on b.JBillID=g.JBillID   " _
            & vbTab & vbTab & " where JFillDisc <>0 and b.JBillID in (select JID from '+@sIntoTable +')   " _
            & vbTab & vbTab & ") as a    " _
            & vbTab & vbTab & "left outer join TStock on a.JStockID =TStock.JID   " _
            & vbTab & vbTab & "group by JDeptID) as b                 " _
            & "on '+@sDepartPosTable+'.JDeptID = b.JDeptID'     " _
            & "exec (@sql)     " _
            & "set @sql='select * from '+ @sDepartPosTable   " _
            & "end   " _
            & "else   " _
            & "set @sql='Select ' + @Fields +@AddSql  +' from ' +@sIntoTable + ' '+ @Con +' '+ @GroupFields +' '+@OrderByCon       " _
            & "set @sql=@sql+' if exists(select * from sysobjects where name =''' + @sCorePosTable +''')     drop table ' + @sCorePosTable     " _
            & "set @sql=@sql+' if exists(select * from sysobjects where name =''' + @sIntoTable +''')     drop table ' + @sIntoTable     " _
            & "exec(@sql)   "

        ' With @iDispColor 1, sp_executesql fills @AddSql with one aggregate column per nonzero
        ' JAuxAttID2 in JAttOrderID order, such as ,[JGridQty4]=isnull(sum(case when JAuxAttID2 =
        ' 4 then JGridQty end),0). If @GroupFields contains jdeptcode, JDeptID is appended to both
        ' the field list and the grouping. Each department's JCollectDiscAmt then becomes the sum
        ' of JCollectAmt*JFillDisc over the report's bills, so 200 at 0.05 gives 10.0000. That
        ' update reads JGPAmt, which exists only when @iNeedCost is nonzero. The closing exec
        ' returns the result, then drops the core and detail tables.
        PRunTransCmd(Sql)

    End Sub


End Class
