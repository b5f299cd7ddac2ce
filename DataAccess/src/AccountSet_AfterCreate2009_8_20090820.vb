' Upgrades a SQL Server database in place through one private routine that sends a fixed series of
' SQL texts, one after another, to PRunTransCmd. It first sets a system parameter, adds two
' columns and backfills them, and seeds POS template text, function rights, grid column
' definitions and page setups. It then creates the procedure CDeptPAL. After that it rebuilds four
' reporting views and the cost-price procedure CCurCostPrice; each of these is preceded by a name
' lookup in sysobjects through PSelectDSWithTrans and a drop when a match is found. The locals
' strSql, findDataSet and hasCreate are reused by every step, and the order matters because later
' statements rely on columns, rows and drops produced earlier.
Partial Public Class AccountSet

    ''' <summary>
    ''' Takes no arguments and returns nothing; all of its effect is in the database. Each statement
    ''' is a separate call, so a failure surfaces from the PRunTransCmd call that sent it, and
    ''' whether earlier statements stay applied then depends on how PRunTransCmd and
    ''' PSelectDSWithTrans share their transaction.
    ''' </summary>
    Private Sub PAfterCreate2009_8_20090820()

        ' Holds one SQL text at a time; each assignment replaces the previous text completely
        ' before it is sent.
        Dim strSql As String = ""
        ' Receives the result of each sysobjects lookup; only the row count of its first table is
        ' ever read.
        Dim findDataSet As DataSet
        ' True when the most recent lookup found an object of the searched name; every lookup
        ' overwrites it rather than adding to it.
        Dim hasCreate As Boolean = False

        ' Sets JPara to 1 on the tsystempara row whose JID is 41045; if no such row exists, the
        ' UPDATE affects zero rows and raises no error.
        strSql = "Update TSystempara set JPara=1 where JID=41045"
        PRunTransCmd(strSql)

        ' Adds JMobile to tstockiobill with a default of 0. In SQL Server, a nullable column added
        ' with a DEFAULT but without WITH VALUES stays NULL in rows that already exist; the
        ' default applies only to rows inserted afterwards.
        strSql = " alter table tstockiobill add JMobile int default 0 "
        PRunTransCmd(strSql)

        ' Backfills the rows that existed before the column was added, so every row holds 0
        ' instead of NULL. Without this step, a filter such as JMobile=0 would skip those old
        ' rows, because comparing NULL with 0 is never true.
        strSql = "update tstockiobill set JMobile=0 where JMobile is null "
        PRunTransCmd(strSql)

        ' Adds JPDAChangePrice to TUser. As with JMobile, existing users get NULL here and only
        ' new rows pick up the default 0.
        strSql = "alter table TUser add JPDAChangePrice bit default 0 "
        PRunTransCmd(strSql)
        ' Rewrites every user, not only those holding NULL. JUserGroupID 1 gives 1 and any other
        ' group gives 0; a NULL JUserGroupID also falls to the ELSE branch and gives 0. For
        ' example, a user in group 1 gets 1 and a user in group 4 gets 0, whatever value either
        ' held before.
        strSql = "update TUser set JPDAChangePrice=case JUserGroupID when 1 then 1 else 0 end   "
        PRunTransCmd(strSql)

        ' Adds one row per distinct JMachineID already present in tpospara, because the SELECT
        ' groups by JMachineID; with an empty tpospara nothing is inserted. Each new row gets
        ' JPara 76, JParaOrderID 51 and the same multi-line text, whose lines are joined by
        ' char(10) followed by char(13). Tokens in square brackets and curly braces are plain
        ' characters to SQL and are stored exactly as written.
        strSql = "insert tpospara(JMachineID,JPara,JParaText,JParaOrderID) select JMachineID,JPara=76, JParaText='           欢迎光临   ' + char(10) + char(13)  +  '        ====================== '+  char(10) + char(13)  +  '    ' +   char(10) + char(13)  +  ' 日期:[日期] ' +   char(10) + char(13)  +  ' 单据号:[单据号]  ' +  char(10) + char(13)  +  ' 台号:[台号]   客户:[客户]  ' +  char(10) + char(13)  +  ' ------------------------------------   ' +  char(10) + char(13)  +  ' 品名        数量     单价    金额   ' +  char(10) + char(13)  +  ' ------------------------------------ ' +   char(10) + char(13)  +  ' {名称}      {数量}   {现价}   {金额}  ' +   char(10) + char(13)  +  '  ------------------------------------ ' +   char(10) + char(13)  +  '  经办人:[经办人]  ' +  char(10) + char(13)  +  '  金额合计:[金额合计]  ' +  char(10) + char(13)  +  '  数量合计:[数量合计]  ' +  char(10) + char(13)  +  '   ' +  char(10) + char(13)  +  '       多谢惠顾,欢迎下次再光临  ' +  char(10) + char(13)  +  '      为保障您的权益,请保留此单', JParaOrderID=51 from tpospara group by JMachineID "
        PRunTransCmd(strSql)

        ' Two INSERT statements travel in one text. Both use positional VALUES lists, so the three
        ' values must line up with the column order of tuserfunc and tusergroupfunc. The same
        ' triple goes into both tables.
        strSql = "insert tuserfunc values(1,1231,35010) insert tusergroupfunc values(1,1231,35010) "
        PRunTransCmd(strSql)

        ' Registers one more tbodycol row for function 1101. Its nine positional values must match
        ' tbodycol's column order, as must those of every tbodycol insert that follows.
        strSql = "insert into tbodycol values(1101,165,'JSharedFeeAmt','变动成本','变动成本',25,0,0,7)"
        PRunTransCmd(strSql)

        ' Grants the same three entries, 35050, 35060 and 35051, under 61406 in both tuserfunc and
        ' tusergroupfunc: six rows in total.
        strSql = "insert tuserfunc values(1,61406,35050) insert tuserfunc values(1,61406,35060) insert tuserfunc values(1,61406,35051) insert tusergroupfunc values(1,61406,35050) insert tusergroupfunc values(1,61406,35060) insert tusergroupfunc values(1,61406,35051) "
        PRunTransCmd(strSql)

        ' Adds 19 tbodycol rows for function 61406. Their second value runs from 10 to 190 in
        ' steps of 10, and each row names one field and caption and shares the trailing values
        ' 30,1,1,0.
        strSql = "insert tbodycol values(61406,10,'JGoodsClass','货品分类','',30,1,1,0) insert tbodycol values(61406,20,'JGoodsCode','货品编码','',30,1,1,0) insert tbodycol values(61406,30,'JGoodsName','货品名称','',30,1,1,0) insert tbodycol values(61406,40,'JPreStockQty','上日库存','',30,1,1,0) insert tbodycol values(61406,50,'JInCostQty','进货成本(数量)','',30,1,1,0) insert tbodycol values(61406,60,'JInCostAmt','进货成本(金额)','',30,1,1,0) insert tbodycol values(61406,70,'JChangeAmt','变动成本(运费)','',30,1,1,0) insert tbodycol values(61406,80,'JChangePrice','变动成本(均价)','',30,1,1,0) insert tbodycol values(61406,90,'JPDASaleQty','门市展销(数量)','',30,1,1,0) insert tbodycol values(61406,100,'JPDASalePrice','门市展销(售价)','',30,1,1,0) insert tbodycol values(61406,110,'JPDASaleAmt','门市展销(金额)','',30,1,1,0) insert tbodycol values(61406,120,'JDayQty','报损(数量)','',30,1,1,0) insert tbodycol values(61406,130,'JMonthQty','报损(本月累计数量)','',30,1,1,0) insert tbodycol values(61406,140,'JPandLQty','盈亏(数量)','',30,1,1,0) insert tbodycol values(61406,150,'JPandLTotalQty','盈亏(累计数量)','',30,1,1,0) insert tbodycol values(61406,160,'JCurStockQty','当天结存库存','',30,1,1,0) insert tbodycol values(61406,170,'JPandLAmt','损益','',30,1,1,0) insert tbodycol values(61406,180,'JPrePandLAmt','前日累计损益','',30,1,1,0) insert tbodycol values(61406,190,'JMonthPandLAmt','本月损益','',30,1,1,0) "
        PRunTransCmd(strSql)
        ' Adds the page setup for 61406; the same six trailing values are used again for 62001
        ' further down.
        strSql = "insert tpagesetup values(61406,'A4',1,150,150,200,200) "
        PRunTransCmd(strSql)

        ' Creates CDeptPAL without a prior existence check. On each call it rebuilds a table named
        ' tmpPALTStock holding the stock IDs to include: every tstock row of @iDeptID when
        ' @iStockID is 0, otherwise only the row whose JID equals @iStockID. @iBillDate is
        ' compared with Year*10000+Month*100+Day of each JBillDate, so it must be one integer in
        ' year-month-day digit order. SQL Server's deferred name resolution lets the procedure be
        ' created while tmpPALTStock does not yet exist.
        strSql = "create proc CDeptPAL(@iBillDate int,@iDeptID int,@iStockID int) as set nocount on if exists(select * from sysobjects where name='tmpPALTStock')     begin      drop table tmpPALTStock     end if (@iStockID=0)   begin      select JID into tmpPALTStock from tstock where JDeptID=@iDeptID   end else   begin    select JID into tmpPALTStock from tstock where JID=@iStockID   end select sum(JPALAmt) as JPALAmt from ( select JPALAmt=isnull(sum(JBillAmt),0) from tstockiobill  where  JUseID=0 and JBillType in (1201)   and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)<=@iBillDate and JDeptID=@iDeptID   and JStockID in (select JID from tmpPALTStock) union all select JPALAmt=-isnull(sum(JGridAmt),0)+isnull(sum(JSharedFeeAmt),0) from tstockiogrid  where JBillID in (select JID from tstockiobill where JUseID=0 and JBillType in (1101,1299)                 and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)<=@iBillDate  and JDeptID=@iDeptID                 and JStockID in (select JID from tmpPALTStock))   ) as a  "
        ' The single JPALAmt returned is the JBillAmt total of type 1201 bills, minus the JGridAmt
        ' total, plus the JSharedFeeAmt total of grid rows on type 1101 and 1299 bills. All of
        ' these are limited to JUseID 0, the department, the selected stocks and the date bound.
        ' For example, 500 from type 1201, grid amounts of 300 and shared fees of 20 give
        ' 500-300+20=220. Each inner aggregate always yields one row, and isnull turns an empty
        ' match into 0.
        PRunTransCmd(strSql)

        ' One text carries the rights, three grid columns and a page setup for function 62001.
        ' Here the tbodycol second values are 1, 2 and 3 rather than multiples of 10.
        strSql = "insert into tuserfunc values(1,62001,35050) insert into tuserfunc values(1,62001,35060) insert into tuserfunc values(1,62001,35051) insert into tusergroupfunc values(1,62001,35050) insert into tusergroupfunc values(1,62001,35060) insert into tusergroupfunc values(1,62001,35051) insert into tbodycol values(62001,1,'JAccItem','会计科目','',50,1,1,0) insert into tbodycol values(62001,2,'JMonthAmt','本月数','',35,1,1,0) insert into tbodycol values(62001,3,'JYearAmt','本年累计数','',35,1,1,0) insert into tpagesetup values(62001,'A4',1,150,150,200,200) "
        PRunTransCmd(strSql)

        ' Looks for any sysobjects row named VBankIOList. The match is by name only, so an object
        ' of another type with that name also counts as found.
        findDataSet = PSelectDSWithTrans("sysobjects", " where name = 'VBankIOList'")
        ' Any returned row means the name is taken; zero rows leaves hasCreate False and the drop
        ' is skipped.
        hasCreate = findDataSet.Tables(0).Rows.Count > 0
        ' Dropping first lets the CREATE below succeed whether or not an earlier definition
        ' exists; CREATE VIEW fails on a name already in use.
        If hasCreate Then
            strSql = " Drop view VBankIOList"
            ' Sent as its own command, so the CREATE VIEW that follows is the first statement of
            ' its text, as SQL Server requires of a batch that creates a view.
            PRunTransCmd(strSql)
        End If
        ' Builds a bank ledger view by bringing every source into one column shape with UNION ALL
        ' and then joining lookup names. Each source puts its amount into JDebAmt or JCreAmt.
        ' TBankIOBill operation types 1 and 3 are debits, and 2 and 4 are credits. For
        ' TPayCollectBill and its account grid, type 1501 books a negative amount as a debit of
        ' its absolute value and a positive amount as a credit, and 1502 does the reverse. Type
        ' 1507 is always a credit and 1508 always a debit; for example, 1501 with -50 gives debit
        ' 50 and credit 0.
        strSql = " create View VBankIOList " & _
                "	        	as select TBankIOList.JID,TBankIOList.JBillType,JBillDate, " & _
                "	        	JMemo=TBankIOList.JMemo, " & _
                "	        	JSummary='['+TBillInfo.JName+']'+case TBankIOList.JHandleID when 0 then '' " & _
                "	        	else '['+TEmployee.JEmpName+']' end+TBankIOList.JMemo,TBankIOList.JSettlementID, " & _
                "	        	JSettlementCode=case TBankIOList.JSettlementID when 0 then '' else TSettlement.JClassCode end, " & _
                "	        	JSettlementName=case TBankIOList.JSettlementID when 0 then '' else TSettlement.JClassName end, " & _
                "	        	JSettlementDaten= isnull(TBankIOList.JSettlementDaten,''),JSheetNumber= isnull(TBankIOList.JSheetNumber,''), " & _
                "	        	TBankIOList.JDebAmt,TBankIOList.JCreAmt,JBalanceAmt=0.0,TBankIOList.JDeptID, " & _
                "	        	JDeptCode =case TBankIOList.JDeptID when 0 then '' else TDepartment.JClassCode end, " & _
                "	        	JDeptName =case TBankIOList.JDeptID when 0 then '' else TDepartment.JClassName end, " & _
                "	        	TBankIOList.JSecondDeptID,JSecondDeptCode =case TBankIOList.JSecondDeptID when 0 then '' " & _
                "	        	else TSecondDeptID.JClassCode end, " & _
                "	        	JSecondDeptName =case TBankIOList.JSecondDeptID when 0 then '' else TSecondDeptID.JClassName end, " & _
                "	        	TBankIOList.JBankID, " & _
                "	        	JBankCode =case TBankIOList.JBankID when 0 then '' else TBank.JBankCode end, " & _
                "	        	JBankName =case TBankIOList.JBankID when 0 then '' else TBank.JBankName end, " & _
                "	        	TBankIOList.JOperationType  " & _
                "	        	from	 " & _
                "	        	       (select JID,JBillType,JBillDate,JHandleID=0,JMemo,JSettlementID, " & _
                "	        	        isnull(JSettlementDaten,'') as JSettlementDaten,isnull(JSheetNumber,'') as JSheetNumber, " & _
                "	        	        JDebAmt=case when JOperationType in (2,4) then 0 when JOperationType in (1,3) then JBillAmt end, " & _
                "	        	        JCreAmt=case when JOperationType in (1,3) then 0 when JOperationType in (2,4) then JBillAmt end, " & _
                "	        	        0.0 as JBalanceAmt,JDeptID,JSecondDeptID,JBankID,JOperationType " & _
                "	        	        from TBankIOBill  where JUseID > = 0 and JOperationType in (1,3,2,4) " & _
                "	        	      union all " & _
                "	        	        select JID,JBillType,JBillDate,JHandleID=0,JMemo,JSettlementID=0, " & _
                "	        	        '' as JSettlementDaten,isnull(JSheetNumber,'') as JSheetNumber,JDebAmt=JBillAmt,JCreAmt=0.0, " & _
                "	        	        JBalanceAmt=0.0,JDeptID,JSecondDeptID=0,JBankID=JCollectBankID,JOperationType=0 " & _
                "	        	        from TBankTransBill  where JUseID > = 0  " & _
                "	        	      union all " & _
                "	        	        select JID,JBillType,JBillDate,JHandleID=0,JMemo,JSettlementID=0, " & _
                "	        	        '' as JSettlementDaten,isnull(JSheetNumber,'') as JSheetNumber,JDebAmt=0.0,JCreAmt=JBillAmt, " & _
                "	        	        JBalanceAmt=0.0,JDeptID,JSecondDeptID=0,JBankID=JPayBankID,JOperationType=0 " & _
                "	        	        from TBankTransBill  where JUseID > = 0  " & _
                "	        	      union all " & _
                "	        	        select TPayCollectBill.JID,TPayCollectBill.JBillType,JBillDate, " & _
                "	        	        TPayCollectBill.JHandleID, " & _
                "	        	        JMemo=case when TPayCollectBill.JBillType in (1501,1502) then '['+isnull(TSupClient.JSupClientName,'')+']' " & _
                "	        	        when TPayCollectBill.JBillType in (1507,1508) then '['+isnull(TDeptAsSupClient.JClassName,'')+']' else '' end " & _
                "	        	        +TPayCollectBill.JMemo,TPayCollectBill.JSettlementID,'' as JSettlementDaten,'' as JSheetNumber, " & _
                "	        	        JDebAmt=case when TPayCollectBill.JBillType in (1501) then  " & _
                "	        	                   case when TPayCollectBill.JClrAmt <0 then -TPayCollectBill.JClrAmt else 0 end " & _
                "	        	               when TPayCollectBill.JBillType in (1507) then 0 " & _
                "	        	              when TPayCollectBill.JBillType in (1502) then  " & _
                "	        	                   case when TPayCollectBill.JClrAmt <0 then 0 else TPayCollectBill.JClrAmt end " & _
                "	        	                      when TPayCollectBill.JBillType in (1508) then TPayCollectBill.JClrAmt end, " & _
                "	        	              JCreAmt=case when TPayCollectBill.JBillType in (1508) then 0 " & _
                "	        	              when TPayCollectBill.JBillType in (1502) then  " & _
                "	        	                   case when TPayCollectBill.JClrAmt <0 then -TPayCollectBill.JClrAmt else 0 end " & _
                "	        	               when TPayCollectBill.JBillType in (1507) then TPayCollectBill.JClrAmt " & _
                "	        	              when TPayCollectBill.JBillType in (1501) then  " & _
                "	        	                   case when TPayCollectBill.JClrAmt >0 then TPayCollectBill.JClrAmt else 0 end " & _
                "	        	         end, " & _
                "	        	               0.0 as JBalanceAmt,TBank.JDeptID,0 as JSecondDeptID,TPayCollectBill.JBankID,0 as JOperationType " & _
                "	        	               from TPayCollectBill " & _
                "	        	               left outer join TBank on TPayCollectBill.JBankID = TBank.JID " & _
                "	        	               left outer join TSupClient on TSupClient.JID=TPayCollectBill.JSupClientID " & _
                "	        	               left outer join TDepartment as TDeptAsSupClient on TDeptAsSupClient.JID=TPayCollectBill.JSupClientID " & _
                "	        	               where TPayCollectBill.JUseID > = 0 and TPayCollectBill.JBillType in (1501,1507,1502,1508)  " & _
                "	        	               and TPayCollectBill.JBankID > 0 " & _
                "	        	             union all " & _
                "	        	               select TPayCollectBill.JID,TPayCollectBill.JBillType,JBillDate, " & _
                "	        	               TPayCollectBill.JHandleID, " & _
                "	        	               JMemo=case when TPayCollectBill.JBillType in (1501,1502) then '['+isnull(TSupClient.JSupClientName,'')+']' " & _
                "	        	               when TPayCollectBill.JBillType in (1507,1508) then '['+isnull(TDeptAsSupClient.JClassName,'')+']' else '' end " & _
                "	        	              +TPayCollectAccGrid.JMemo,TPayCollectAccGrid.JSettlementID,'' as JSettlementDaten,'' as JSheetNumber, " & _
                "	        	               JDebAmt=case when TPayCollectBill.JBillType in (1501) then  " & _
                "	        	                          case when TPayCollectAccGrid.JGridAmt <0 then -TPayCollectAccGrid.JGridAmt else 0 end " & _
                "	        	                      when TPayCollectBill.JBillType in (1507) then 0 " & _
                "	        	                     when TPayCollectBill.JBillType in (1502) then  " & _
                "	        	                          case when TPayCollectAccGrid.JGridAmt <0 then 0 else TPayCollectAccGrid.JGridAmt end " & _
                "	        	                             when TPayCollectBill.JBillType in (1508) then TPayCollectAccGrid.JGridAmt end, " & _
                "	        	              JCreAmt=case when TPayCollectBill.JBillType in (1508) then 0 " & _
                "	        	                      when TPayCollectBill.JBillType in (1502) then  " & _
                "	        	                          case when TPayCollectAccGrid.JGridAmt <0 then -TPayCollectAccGrid.JGridAmt else 0 end " & _
                "	        	                      when TPayCollectBill.JBillType in (1507) then TPayCollectAccGrid.JGridAmt " & _
                "	        	                     when TPayCollectBill.JBillType in (1501) then  " & _
                "	        	                          case when TPayCollectAccGrid.JGridAmt >0 then TPayCollectAccGrid.JGridAmt else 0 end " & _
                "	        	                end, " & _
                "	        	               0.0 as JBalanceAmt,TBank.JDeptID,0 as JSecondDeptID,TPayCollectAccGrid.JBankID,0 as JOperationType " & _
                "	        	               from TPayCollectAccGrid  " & _
                "	        	               left outer join TPayCollectBill on TPayCollectBill.JID=TPayCollectAccGrid.JBillID" & _
                "	        	               left outer join TBank on TPayCollectAccGrid.JBankID = TBank.JID " & _
                "	        	               left outer join TSupClient on TSupClient.JID=TPayCollectBill.JSupClientID " & _
                "	        	               left outer join TDepartment as TDeptAsSupClient on TDeptAsSupClient.JID=TPayCollectBill.JSupClientID " & _
                "	        	               where TPayCollectBill.JUseID > = 0 and TPayCollectBill.JBillType in (1501,1507,1502,1508) " & _
                "	        	             union all " & _
                "	        	         select TIncomeExpensesBill.JID,TIncomeExpensesBill.JBillType, " & _
                "	        		JBillDate,TIncomeExpensesBill.JHandleID, " & _
                "	        		JMemo=(select top 1 JMemo +jclassname from TIncomeExpensesGrid " & _
                "	        	left outer join TIncomeExpenses on TIncomeExpenses.JID =TIncomeExpensesGrid.JClassID where JBillID=TIncomeExpensesBill.JID), " & _
                "	        		TIncomeExpensesBill.JSettlementID,'' as JSettlementDaten,TIncomeExpensesBill.JSheetNumber, " & _
                "	        		JDebAmt=case TIncomeExpensesBill.JBillType when 1503 then 0 when 1504 then TIncomeExpensesBill.JBillAmt end, " & _
                "	        		JCreAmt=case TIncomeExpensesBill.JBillType when 1504 then 0 when 1503 then TIncomeExpensesBill.JBillAmt end, " & _
                "	        		0.0 as JBalanceAmt,TBank.JDeptID,0 as JSecondDeptID,TIncomeExpensesBill.JBankID,0 as JOperationType " & _
                "	        		from TIncomeExpensesBill " & _
                "	        		left outer join TBank on TIncomeExpensesBill.JBankID = TBank.JID " & _
                "	        		where TIncomeExpensesBill.JUseID > = 0 and TIncomeExpensesBill.JBillType in (1503 ,1504) " & _
                "	        		and TIncomeExpensesBill.JBankID > 0     " & _
                "	        	        union all " & _
                "	        		select TInOneAccBill.JID,TInOneAccBill.JBillType,JBillDate, " & _
                "	        		TInOneAccBill.JHandleID,TInOneAccBill.JMemo,0 as JSettlementID,'' as JSettlementDaten,'' as JSheetNumber, " & _
                "	        		JDebAmt=case when JOperType in (0,3) then 0 when JOperType=2 then TInOneAccBill.JBillAmt end, " & _
                "	        		JCreAmt=case when JOperType=2 then 0 when JOperType in (0,3) then TInOneAccBill.JBillAmt end, " & _
                "	        		0.0 as JBalanceAmt,TBank.JDeptID,0 as JSecondDeptID,TInOneAccBill.JBankID,0 as JOperationType " & _
                "	        		from TInOneAccBill " & _
                "	        		left outer join TBank on TInOneAccBill.JBankID = TBank.JID " & _
                "	        		where TInOneAccBill.JUseID > = 0 and TInOneAccBill.JBillType = 1601  " & _
                "	        		and JOperType in (2,0,3) and TInOneAccBill.JBankID > 0 " & _
                "	        	        union all " & _
                "	        		select TShiftClrBill.JID,TShiftClrBill.JBillType,JBillDate, " & _
                "	        		JHandleID=0, " & _
                "	        		JMemo=TShiftClrBill.JMemo,TShiftRecordGrid.JSettlementID,'' as JSettlementDaten,'' as JSheetNumber, " & _
                "	        		JDebAmt=TShiftRecordGrid.JClrAmt, " & _
                "	        		JCreAmt=0.0,0.0 as JBalanceAmt,TBank.JDeptID,0 as JSecondDeptID,TShiftClrBill.JBankID,0 as JOperationType " & _
                "	        		from TShiftRecordGrid " & _
                "	        		left outer join TShiftClrBill on TShiftClrBill.JID=TShiftRecordGrid.JShiftClrBillID " & _
                "	        		left outer join TBank on TShiftClrBill.JBankID = TBank.JID " & _
                "	        		where TShiftClrBill.JUseID > = 0 and TShiftClrBill.JBankID > 0 and TShiftRecordGrid.JSettlementID=1  " & _
                "	            union all " & _
                "	            select TOrderBill.JID,TOrderBill.JBillType,JBillDate, " & _
                "	        	    TOrderBill.JHandleID, " & _
                "	        	    JMemo= '['+isnull(TSupClient.JSupClientName,'')+']',TPreCollect.JSettlementID,'' as JSettlementDaten,'' as JSheetNumber, " & _
                "	        	    JDebAmt=TPreCollect.JPreCollectAmt, " & _
                "	        	    JCreAmt=0.0, " & _
                "	        	    0.0 as JBalanceAmt,TBank.JDeptID,0 as JSecondDeptID,TPreCollect.JBankID,0 as JOperationType " & _
                "	        	    from TPreCollect " & _
                "	        	    left outer join TOrderBill on TOrderBill.JID=TPreCollect.JBillID and TOrderBill.JBillType=TPreCollect.JBilltype" & _
                "	        	    left outer join TBank on TPreCollect.JBankID = TBank.JID " & _
                "	        	    left outer join TSupClient on TSupClient.JID=TOrderBill.JSupClientID " & _
                "	        	    left outer join TDepartment as TDeptAsSupClient on TDeptAsSupClient.JID=TOrderBill.JSupClientID " & _
                "	        	    where TOrderBill.JUseID > = 0 and TPreCollect.JBankID>0 	" & _
                "	          union all  " & _
                "	        	select TStockIOBill.JID,TStockIOBill.JBillType,JBillDate, " & _
                "	        	    TStockIOBill.JHandleID, " & _
                "	        	    JMemo= '['+isnull(TSupClient.JSupClientName,'')+']',TPreCollect.JSettlementID,'' as JSettlementDaten,'' as JSheetNumber, " & _
                "	        	    JDebAmt=TPreCollect.JPreCollectAmt, " & _
                "	        	    JCreAmt=0.0, " & _
                "	        	    0.0 as JBalanceAmt,TBank.JDeptID,0 as JSecondDeptID,TPreCollect.JBankID,0 as JOperationType " & _
                "	        	    from TPreCollect " & _
                "	        	    left outer join TStockIOBill on TStockIOBill.JID=TPreCollect.JBillID and TStockIOBill.JBillType=TPreCollect.JBillType " & _
                "	    	    left outer join TBank on TPreCollect.JBankID = TBank.JID " & _
                "	        	    left outer join TSupClient on TSupClient.JID=TStockIOBill.JSupClientID " & _
                "	        	    left outer join TDepartment as TDeptAsSupClient on TDeptAsSupClient.JID=TStockIOBill.JSupClientID " & _
                "	        	    where TStockIOBill.JUseID > = 0 and TPreCollect.JBankID>0 " & _
                "	        	    ) as TBankIOList " & _
                "	        	left outer join TBillInfo on TBankIOList.JBillType=TBillInfo.JID " & _
                "	        	left outer join TDepartment on TBankIOList.JDeptID = TDepartment.JID " & _
                "	        	left outer join TDepartment as TSecondDeptID on TBankIOList.JSecondDeptID = TSecondDeptID.JID " & _
                "	        	left outer join TBank on TBankIOList.JBankID = TBank.JID " & _
                "	        	left outer join TSettlement on TBankIOList.JSettlementID = TSettlement.JID  " & _
                "	        	left outer join TEmployee on TEmployee.JID=TBankIOList.JHandleID    "
        ' In the view's other branches, each TBankTransBill appears twice: as a debit on
        ' JCollectBankID and as a credit on JPayBankID. Income/expense type 1504 is a debit and
        ' 1503 a credit. TInOneAccBill operation type 2 is a debit, while 0 and 3 are credits.
        ' Shift-clear grids count only rows with JSettlementID 1, and pre-collections on order and
        ' stock bills are debits. JBalanceAmt is 0.0 in every row, and lookup columns read ''
        ' whenever their ID is 0.
        PRunTransCmd(strSql)

        ' Multiplies the jnamenumber of every existing 61705 row by 10, opening gaps: 1, 2 and 3
        ' become 10, 20 and 30, so 15 now falls between the first two.
        strSql = "update tbodycol set jnamenumber=jnamenumber*10 where jfunctionid=61705 "
        PRunTransCmd(strSql)
        ' Adds the JBankName row for 61705 with 15 as its second value; after the rescaling, that
        ' sits between the old first and second entries.
        strSql = "insert into tbodycol values(61705,15,'JBankName','账户','',25,1,1,0) "
        PRunTransCmd(strSql)
        ' Applies the same tenfold rescaling to function 61507.
        strSql = "update tbodycol set jnamenumber=jnamenumber*10 where jfunctionid=61507 "
        PRunTransCmd(strSql)
        ' The value 5 is below the rescaled first entry (old 1 becomes 10), so the new JClassName
        ' row numbers ahead of every existing one.
        strSql = "insert into tbodycol values(61507,5,'JClassName','所属分类','',25,1,1,0) "
        PRunTransCmd(strSql)
        ' Applies the same tenfold rescaling to function 61517 before its three inserts.
        strSql = "update tbodycol set jnamenumber=jnamenumber*10 where jfunctionid=61517 "
        PRunTransCmd(strSql)
        ' The value 5 again places JClassName ahead of all the old entries.
        strSql = "insert into tbodycol values(61517,5,'JClassName','所属分类','',25,1,1,0) "
        PRunTransCmd(strSql)
        ' The value 25 lies between the old second and third entries, now 20 and 30. This row ends
        ' in 25,0,0,0 rather than the 25,1,1,0 used for the JClassName rows.
        strSql = "insert into tbodycol values(61517,25,'JPeriodOpenAmt','前期欠款','',25,0,0,0) "
        PRunTransCmd(strSql)
        ' The value 70 follows every old entry up to the sixth, now 60.
        strSql = "insert into tbodycol values(61517,70,'JPeriodEndAmt','本期欠款','',25,0,0,0) "
        PRunTransCmd(strSql)

        ' Runs the same drop-if-present lookup, this time for VPurchaseAccCompare.
        findDataSet = PSelectDSWithTrans("sysobjects", " where name = 'VPurchaseAccCompare'")
        hasCreate = findDataSet.Tables(0).Rows.Count > 0
        If hasCreate Then
            strSql = " Drop View VPurchaseAccCompare"
            PRunTransCmd(strSql)
        End If
        ' Lists purchase-side movements in one shape. There is one row per grid line of bills 1101
        ' and 1299, with JGoodsPrice = JGridPrice*JDiscRate, so 10 at 0.9 gives 9. A freight row
        ' is added for each such bill with JTransportID above 0; it puts JTransportID in the
        ' JSupClientID column and JExpensesAmt in JGoodsAmt. TAdjBill 1404 amounts land in
        ' JGoodsAmt and TPayCollectBill 1501 amounts in JPayAmt. Goods columns read '' when
        ' JGoodsID is 0. A bill with no grid rows gives a NULL JGoodsID, which misses WHEN 0 and
        ' leaves the goods columns NULL.
        strSql = " create View VPurchaseAccCompare  " & _
                "	 as select TPurchaseAccCompare.JID,TPurchaseAccCompare.JBillType,TPurchaseAccCompare.JDeptID, " & _
                "	   TPurchaseAccCompare.JSupClientID,TPurchaseAccCompare.JBillDate,TPurchaseAccCompare.JBillCode, " & _
                "	  TPurchaseAccCompare.JMemo,  " & _
                "	  JSummary='['+TBillInfo.JName+']'+case TPurchaseAccCompare.JHandleID when 0 then '' " & _
                "	   else '['+TEmployee.JEmpName+']' end+TPurchaseAccCompare.JMemo,  " & _
                "	  TPurchaseAccCompare.JGoodsID,JGoodsCode=case TPurchaseAccCompare.JGoodsID when 0 then '' else TGoods.JGoodsCode end,  " & _
                "	  JGoodsName=case TPurchaseAccCompare.JGoodsID when 0 then '' else TGoods.JGoodsName end,  " & _
                "	  JModel=case TPurchaseAccCompare.JGoodsID when 0 then '' else TGoods.JModel end,  " & _
                "	  JUnit=case TPurchaseAccCompare.JGoodsID when 0 then '' else TGoods.JUnit end,  " & _
                "	  TPurchaseAccCompare.JGoodsQty,TPurchaseAccCompare.JGoodsPrice,  " & _
                "	  TPurchaseAccCompare.JGoodsAmt,TPurchaseAccCompare.JPayAmt,JBalanceAmt=0.0  " & _
                "	  from   " & _
                "	    (select TStockIOBill.JID,TStockIOBill.JDeptID,TStockIOBill.JSupClientID,TStockIOBill.JHandleID,  " & _
                "	    TStockIOBill.JMemo,TStockIOGrid.JGoodsID,TStockIOBill.JBillDate,TStockIOBill.JBillCode,  " & _
                "	    TStockIOBill.JBillType,JGoodsQty=TStockIOGrid.JGridQty,JGoodsPrice=TStockIOGrid.JGridPrice  " & _
                "	    *TStockIOGrid.JDiscRate,JGoodsAmt=TStockIOGrid.JGridAmt,JPayAmt=0.0  " & _
                "	    from TStockIOBill  " & _
                "	    left outer join TStockIOGrid on TStockIOBill.JID=TStockIOGrid.JBillID  " & _
                "	    where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1101,1299) " & _
                "	  union all " & _
                "	  select TStockIOBill.JID,TStockIOBill.JDeptID,TStockIOBill.JTransportID,TStockIOBill.JHandleID,  " & _
                "	   TStockIOBill.JMemo,JGoodsID=0,TStockIOBill.JBillDate,TStockIOBill.JBillCode,  " & _
                "	   TStockIOBill.JBillType,JGoodsQty=0.0,JGoodsPrice=0.0,JGoodsAmt=JExpensesAmt,JPayAmt=0.0  " & _
                "	    from TStockIOBill  " & _
                "	   where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1101,1299)and JTransportID >0" & _
                "	 union all  " & _
                "	   select JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,  " & _
                "	  JBillType,JGoodsQty=0.0,JGoodsPrice=0.0,JGoodsAmt=JBillAmt,JPayAmt=0.0  " & _
                "	   from TAdjBill where JUseID>=0 and JBillType=1404  " & _
                "	   union all  " & _
                "	   select JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,JBillType,JGoodsQty=0.0,  " & _
                "	 JGoodsPrice=0.0,JGoodsAmt=0.0,JPayAmt=JBillAmt  " & _
                "	 from TPayCollectBill where JUseID>=0 and JBillType=1501)  " & _
                "	 as TPurchaseAccCompare  " & _
                "	   left outer join TGoods on TPurchaseAccCompare.JGoodsID=TGoods.JID " & _
                "	  left outer join TBillInfo on TPurchaseAccCompare.JBillType=TBillInfo.JID  " & _
                "	   left outer join TEmployee on TEmployee.JID=TPurchaseAccCompare.JHandleID "
        ' JBalanceAmt is 0.0 in every row. JSummary joins the bill name, the employee name when
        ' JHandleID is not 0, and the memo, in the same way as the bank view.
        PRunTransCmd(strSql)

        ' Runs the same drop-if-present lookup for VAccPayRecList.
        findDataSet = PSelectDSWithTrans("sysobjects", " where name = 'VAccPayRecList'")
        hasCreate = findDataSet.Tables(0).Rows.Count > 0
        If hasCreate Then
            strSql = " Drop view VAccPayRecList"
            PRunTransCmd(strSql)
        End If
        ' Builds a ledger of JCurrentInAmt and JCurrentOutAmt. For stock bills of types 1106 and
        ' 1206, JSupClientID becomes 0 and JSecondDeptID is kept; other types keep JSupClientID
        ' and set JSecondDeptID to 0. Type 1106 negates both amounts. Pre-collections are summed
        ' per JBillID and JBillType before the join, so each bill still yields one row. For
        ' example, a 1201 bill with JBillAmt 100, JEscrowAmt 30 and pre-collections of 10 and 20
        ' gives in 100 and out 60. A second stock branch swaps JTransportID into JSupClientID for
        ' freight.
        strSql = "create  View VAccPayRecList   " & _
               "  as select  " & _
               "                TAccRecList.JID,  " & _
               "                TAccRecList.JBillType, " & _
               "                TAccRecList.JSecondDeptID,TAccRecList.JBillDate,TAccRecList.JBillCode,     " & _
               "       TAccRecList.JDeptID,     " & _
               "         JDeptCode=TDepartMent.JClassCode,              " & _
               "      JDeptName=TDepartMent.JClassName,     " & _
               "       TAccRecList.JSupClientID,       " & _
               "      JSupClientCode=isnull(TSupClient2.JSupClientCode,''),     " & _
               "    JSupClientName=isnull(TSupClient2.JSupClientName,''),  " & _
               "               JMemo=TAccRecList.JMemo,  " & _
               "                JSummary='['+isnull(TBillInfo.JName,'零售单据')+']'+isnull('['+TSupClient.JSupClientName+']','')  " & _
               "                +isnull('['+TEmployee.JEmpName+']','')+TAccRecList.JMemo,  " & _
               "                TAccRecList.JCurrentInAmt,TAccRecList.JCurrentOutAmt,JBalanceAmt=0.0     " & _
               "       from  " & _
               "            (select JID,JDeptID,JSupClientID=case when TStockIOBill.JBillType in (1106,1206) then 0 else JSupClientID end,JSecondDeptID=case when TStockIOBill.JBillType in (1106,1206) then JSecondDeptID else 0 end,JBillDate,JBillCode,TStockIOBill.JBillType,   " & _
               "                     JHandleID,JClientID=JTransportID,JMemo,  " & _
               "                    JCurrentInAmt=case TStockIOBill.JBillType when 1106 then -JBillAmt else JBillAmt end,   " & _
               "                    JCurrentOutAmt=case TStockIOBill.JBillType when 1106 then -JEscrowAmt   " & _
               "                                                          when 1201 then isnull(TPreCollect.JPreCollectAmt,0)+ JEscrowAmt  " & _
               "                                                  else JEscrowAmt end      " & _
               "  from TStockIOBill  " & _
               "  left outer join   " & _
               "            (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect group by JBillID,JBillType)   " & _
               "            as TPreCollect       " & _
               "   on TStockIOBill.JID =TPreCollect.JBillID and TStockIOBill.JBillType =TPreCollect.JBillType   " & _
               "               where JUseID>=0 and TStockIOBill.JBillType in (1101,1299,1106,1109,1201,1199,1206,1209) " & _
               "            union all  " & _
               "               select JID,JDeptID,JSupClientID=JTransportID,JSecondDeptID,JBillDate,JBillCode,  " & _
               "                    JBillType,JHandleID,JClientID=JSupClientID,JMemo,  " & _
               "                    JCurrentInAmt=case  when JBillType in (1101,1299) then JExpensesAmt  " & _
               "                          when JBillType in (1201,1199,1206) then JEscrowAmt  " & _
               "                          when JBillType in (1106) then -JEscrowAmt end,  " & _
               "               JCurrentOutAmt=0.0   " & _
               "               from TStockIOBill   " & _
               "              where JUseID>=0 and JBillType in (1101,1299,1106,1201,1199,1206) and JTransportID>0 " & _
               "             union all  " & _
               "               select JID,JDeptID,JSupClientID,JSecondDeptID=0,JBillDate,JBillCode,JBillType,JHandleID,  " & _
               "                    JClientID=0,JMemo,JCurrentInAmt=JBillAmt,JCurrentOutAmt=0.0   " & _
               "               from TAdjBill   " & _
               "                where JUseID>=0 and JBillType in (1404,1402) " & _
               "           union all  " & _
               "               select JID=0,TStock.JDeptID,TPosBill.JSupClientID,JSecondDeptID=0,TPosBill.JBillDate,  " & _
               "                    JBillCode=cast(TPosBill.JSequenceID as varchar(20)),JBillType=1207,TPosBill.JHandleID,  " & _
               "                    JClientID=0,TPosBill.JMemo,JCurrentInAmt=TPosBill.JBillAmt,JCurrentOutAmt=0.0   " & _
               "               from TPosBill  " & _
               "               left outer join TStock on TStock.JID=TPosBill.JStockID  " & _
               "              where TPosBill.JSupClientID>0  " & _
               "          union all  " & _
               "               select JID=0,TStock.JDeptID,TPosBillHist.JSupClientID,JSecondDeptID=0,TPosBillHist.JBillDate,  " & _
               "                    JBillCode=cast(TPosBillHist.JSequenceID as varchar(20)),JBillType=1207,TPosBillHist.JHandleID,  " & _
               "                    JClientID=0,TPosBillHist.JMemo,JCurrentInAmt=TPosBillHist.JBillAmt,JCurrentOutAmt=0.0  " & _
               "               from TPosBillHist  " & _
               "                left outer join TStock on TStock.JID=TPosBillHist.JStockID  " & _
               "                where TPosBillHist.JSupClientID>0 " & _
               "            union all  " & _
               "                select JID,JDeptID,JSupClientID=case when JBillType in (1507,1508) then 0 else JSupClientID end,  " & _
               "                    JSecondDeptID=case when JBillType in (1507,1508) then JSupClientID else 0 end,        " & _
               "JBillDate,JBillCode,JBillType,JHandleID,JClientID=0,JMemo,  " & _
               "                     JCurrentInAmt=case  when JBillType =1502 and JBillAmt <0 then -JBillAmt else 0.0 end,  " & _
               "                    JCurrentOutAmt=case when JBillType =1507 then -JBillAmt  " & _
               "                           when JBillType =1502 then   " & _
               "                              case  when JBillAmt >0 then JBillAmt else 0.0 end  " & _
               "                            else JBillAmt end  " & _
               "                    from TPayCollectBill   " & _
               "              where JUseID>=0 and JBillType in (1501,1502,1507,1508) " & _
               "             union all  " & _
               "                    select torderbill.JID,JDeptID,JSupClientID,JSecondDeptID =0,JBillDate,JBillCode,torderbill.JBillType,  " & _
               "                    JHandleID,JClientID=0,JMemo,  " & _
               "                    JCurrentInAmt=0.0,  " & _
               "                    JCurrentOutAmt=JPreCollectAmt   " & _
               "	from (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect where JBillType =1302  " & _
               "                    group by JBillID,JBillType) as TPreCollect   " & _
               "	left outer join torderbill    " & _
               "	 on TOrderBill.JID =TPreCollect.JBillID and TOrderBill.JBillType =TPreCollect.JBillType  " & _
               "                  where JUseID <>-1  " & _
               "        ) as TAccRecList  " & _
               "               left outer join TBillInfo on TAccRecList.JBillType=TBillInfo.JID  " & _
               "               left outer join TEmployee on TEmployee.JID=TAccRecList.JHandleID  " & _
               "               left outer join TSupClient on TSupClient.JID=TAccRecList.JClientID " & _
               "   left outer join TSupClient as TSupClient2 on TSupClient2.JID=TAccRecList.JSupClientID   " & _
               "      left outer join TDepartMent on TDepartMent.JID=TAccRecList.JDeptID " & _
               "   "
        ' POS bills and their history rows with JSupClientID above 0 enter with JID 0, JBillType
        ' 1207 and JSequenceID as the code. For TPayCollectBill, 1502 books a negative amount as
        ' income of its absolute value and a positive one as outgo; 1507 is negated outgo, and
        ' other types are plain outgo. Types 1507 and 1508 move JSupClientID into JSecondDeptID.
        ' In JSummary, isnull('['+name+']','') drops the brackets entirely when the name is NULL,
        ' because concatenating NULL yields NULL under default settings.
        PRunTransCmd(strSql)

        ' Runs the drop-if-present lookup for the procedure CCurCostPrice; CREATE PROC fails on a
        ' name already in use.
        findDataSet = PSelectDSWithTrans("sysobjects", " where name = 'CCurCostPrice'")
        hasCreate = findDataSet.Tables(0).Rows.Count > 0
        If hasCreate Then
            strSql = " Drop proc CCurCostPrice"
            PRunTransCmd(strSql)
        End If
        ' Assembles one dynamic SQL text and runs it with exec. @sDeptID and @sGoodsID are
        ' comma-separated ID lists placed inside IN (...); a value of '' or '0' applies no filter.
        ' @sSeleCon begins with ' and ', and @sSeleCon2 drops its first four characters and
        ' prefixes ' Where '. For example, '3,5' gives ' and JDeptID in (3,5)' and then ' Where
        ' JDeptID in (3,5)'. A non-empty @sMachineCode sends the result into table
        ' tmp+code+CostPrice through SELECT INTO, after dropping any table of that name. A
        ' caller-supplied @sFields replaces the default column list.
        strSql = "create proc CCurCostPrice " & _
                    "(@sMachineCode varchar(100)='',@sDeptID varchar(200)='', " & _
                    "                           @sGoodsID varchar(1000)='',@sFields varchar(500)='' )     " & _
                    " as  " & _
                    "  SET NOCOUNT ON  " & _
                    "  " & _
                    "  declare @sSeleCon varchar(8000)  " & _
                    "  declare @sSeleCon2 varchar(8000) " & _
                    "  declare @sSql varchar(8000)  " & _
                    "  declare @sBuildTable varchar(100)  " & _
                    "  declare @sBuildTableStr varchar(100)  " & _
                    "  set @sSeleCon=''  " & _
                    "  set @sSeleCon2=''  " & _
                    "  set @sBuildTableStr=''  " & _
                    "  if @sDeptID<>'' and @sDeptID<>'0' set @sSeleCon=' and JDeptID in (' +@sDeptID +')'  " & _
                    "  if @sGoodsID<>'' and @sGoodsID<>'0'  set @sSeleCon=@sSeleCon+' and JGoodsID in (' +@sGoodsID +')'  " & _
                    "  if @sSeleCon<>''  set @sSeleCon2 =' Where ' + right(@sSeleCon,len(@sSeleCon)-4)  " & _
                    "  if @sMachineCode<>''   " & _
                    "  begin " & _
                    "    set @sBuildTable='tmp' + @sMachineCode+ 'CostPrice'      " & _
                    "    set @sBuildTableStr=' into ' +@sBuildTable  " & _
                    "    exec('if exists(select * from sysobjects where name =''' + @sBuildTable +''') " & _
                    "           drop table ' + @sBuildTable) " & _
                    "  end " & _
                    "  if @sFields='' set @sFields='JYear=isnull(TmpIndieDeptCost.JYear,@iYear), " & _
                    "           JMonth=isnull(TmpIndieDeptCost.JMonth,@iMonth), " & _
                    "           TmpDeptGoods.JIndieDeptID,TmpDeptGoods.JDeptID,TmpDeptGoods.JGoodsID, " & _
                    "           JCostPrice=case when TmpIndieDeptCost.JCostPrice is null  " & _
                    "            then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice) " & _
                    "           when TmpIndieDeptCost.JCostPrice=0 then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice)  " & _
                    "           else TmpIndieDeptCost.JCostPrice end'  " & _
                    "  set @sSql='  " & _
                    "  declare @iYear int declare @iMonth int   " & _
                    "  select @iyear=jpara from tsystempara where jid=41006 select @imonth=jpara from tsystempara where jid=41007     " & _
                    "   select         " & _
                     "'+@sFields+'           " & _
                    " '+@sBuildTableStr +'  " & _
                    "	from     " & _
                    "	  (select VDeptRelation.JIndieDeptID,VDeptRelation.JDeptID,   " & _
                    "	  JGoodsID=TGoods.JID,TGoods.JRefCostPrice    " & _
                    "	  from TGoods,VDeptRelation '+replace(@sSeleCon2,'JGoodsID','JID')+ ' )    " & _
                    "	  as TmpDeptGoods " & _
                    "            left outer join " & _
                    "                 (select VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID, " & _
                    "                 JCostPrice=case sum(VSeleRecord.JCostQty) when 0 then 0.0 " & _
                    "                 else sum(VSeleRecord.JCostAmt)/sum(VSeleRecord.JCostQty) end        " & _
                    "	from         " & _
                    "	   (select JYear,JMonth,JDeptID,JGoodsID,JOpenQty as JCostQty,JOpenAmt as JCostAmt         " & _
                    "		from TStockAcc where JYear*100+JMonth =@iyear *100+@imonth '+@sSeleCon  +'  " & _
                    "			 " & _
                    "                     union all        " & _
                    "		select JYear=year(b.JBillDate),JMonth=month(b.JBillDate),         " & _
                    "		JDeptID =case b.JBillType when 1216 then JSecondDeptID else b.JDeptID end,      " & _
                    "                    g.JGoodsID, JCostQty=case b.JBillType        " & _
                    "                 when 1401 then 0 else JGridQty*JTransRate end,         " & _
                    "		JCostAmt=round(g.JGridAmt/(1+g.JTaxRate),2)+g.JSharedFeeAmt         " & _
                    "		from TStockIOBill b   " & _
                    "		left outer join TStockIOGrid g on g.JBillID=b.JID           " & _
                    "		where b.JUseID>=0 and (b.JBillType in (1102,1104,1106,1401,1108,1216)" & _
                    "or (b.JBillType in (1101,1299)         " & _
                    "		and b.JDeptID in  (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))   " & _
                    "		and year(b.JBillDate)*100+month(b.JBillDate)=(@iyear *100+@imonth)   " & _
                    "		and b.JPurchSaleMethod not in (4002,5002) '+@sSeleCon + '                   " & _
                    "	    union all         " & _
                    "		select JYear=year(b.JBillDate),           " & _
                    "		JMonth=month(b.JBillDate), b.JDeptID,b.JGoodsID,         " & _
                    "		JCostQty=b.JStrucQty,JCostAmt=b.JBillAmt         " & _
                    "		from TConstructionBill b    " & _
                    "                     where b.JUseID>=0 and b.JBillType in (1110)     " & _
                    "		and year(b.JBillDate)*100+month(b.JBillDate)         " & _
                    "		=@iyear *100+@imonth '+@sSeleCon  +'  " & _
                    "	    union all         " & _
                    "		select JYear=year(b.JBillDate),JMonth=month(b.JBillDate),         " & _
                    "		TStock.JDeptID,g.JGoodsID, JCostQty=g.JGridQty,           " & _
                    "		JCostAmt=g.JGridAmt         " & _
                    "		from TConstructionGrid g           " & _
                    "		left outer join TConstructionBill b on b.JID=g.JBillID          " & _
                    "		left outer join TStock on TStock.JID=g.JStockID where b.JUseID>=0         " & _
                    "		and b.JBillType in (1210)          " & _
                    "		and year(b.JBillDate)*100+month(b.JBillDate)         " & _
                    "		=@iyear *100+@imonth  '+replace(replace(@sSeleCon,'JDeptID','TStock.JDeptID'),'JGoodsID','g.JGoodsID')  +'  " & _
                    "	    union all         " & _
                    "		select JYear=year(b.JBillDate),JMonth=month(b.JBillDate),         " & _
                    "		b.JDeptID,g.JGoodsID,JCostQty=0.0,JCostAmt=g.JGridAmt         " & _
                    "		from TAdjBill b           " & _
                    "		left outer join TAdjGrid g on g.JBillID=b.JID                   " & _
                    "		     where b.JUseID>=0         " & _
                    "		and b.JBillType = 1404 and b.JInventType=1 and year(b.JBillDate)*100+month(b.JBillDate)         " & _
                    "		=@iyear *100+@imonth '+ @sSeleCon  +'        " & _
                    "              )         " & _
                    "	as VSeleRecord         " & _
                    "	left outer join VDeptRelation on VDeptRelation.JDeptID=VSeleRecord.JDeptID         " & _
                    "	group by VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID)         " & _
                    "	as TmpIndieDeptCost         " & _
                    "	on TmpIndieDeptCost.JIndieDeptID=TmpDeptGoods.JIndieDeptID         " & _
                    "	and TmpIndieDeptCost.JGoodsID=TmpDeptGoods.JGoodsID         " & _
                    "	left outer join         " & _
                    "	(select JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID,        " & _
                    "	JStockPrice=round(avg(JStockPrice),4)  from TStockAcc         " & _
                    "	left outer join VDeptRelation on VDeptRelation.JDeptID=TStockAcc.JDeptID         " & _
                    "	group by JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID)         " & _
                    "	as TStockAcc          " & _
                    "	on TStockAcc.JYear=TmpIndieDeptCost.JYear and TStockAcc.JMonth=TmpIndieDeptCost.JMonth         " & _
                    "	and TStockAcc.JIndieDeptID=TmpDeptGoods.JIndieDeptID and TStockAcc.JGoodsID=TmpDeptGoods.JGoodsID" & _
                    " '" & _
                    "  exec(@sSql)  "
        ' @iYear and @iMonth come from tsystempara rows 41006 and 41007. The cost for each
        ' JIndieDeptID and goods is sum(JCostAmt)/sum(JCostQty), or 0 when the quantity sum is 0.
        ' It is computed over that month's opening balances, the listed stock bills, construction
        ' rows and 1404 adjustments. Stock-bill amounts exclude tax and add the shared fee: 113 at
        ' JTaxRate 0.13 gives 100. Opening stock of 10 units for 100 plus 10 units bought for 100
        ' gives 10. A NULL or zero cost falls back to the average JStockPrice, then to
        ' JRefCostPrice. With no computed row, the year is NULL and the fallback goes straight to
        ' JRefCostPrice.
        PRunTransCmd(strSql)

        ' Replaces NULL jparatext with '' only on rows whose jparaorderid is 50. Rows that already
        ' hold text, including the order-51 template rows added earlier, are not touched.
        strSql = "update tpospara set jparatext='' where jparaorderid=50 and jparatext is null"
        PRunTransCmd(strSql)

        ' Runs the same drop-if-present lookup for VPosCollectList.
        findDataSet = PSelectDSWithTrans("sysobjects", " where name = 'VPosCollectList'")
        hasCreate = findDataSet.Tables(0).Rows.Count > 0
        If hasCreate Then
            strSql = " Drop View VPosCollectList"
            PRunTransCmd(strSql)
        End If
        ' Splits every POS bill into collection lines. Settlement 1 gets JBillAmt, minus the
        ' commission round(JBillAmt*JCommissionRate,2), minus the bill's summed TPosCollectGrid
        ' amounts. Settlement 0 gets the commission, and each grid row keeps its own settlement. A
        ' bill of 100 at rate 0.05 with 30 collected in grid rows gives 65, 5 and 30, which total
        ' 100. Parts that come to 0 are filtered out of the first two kinds of line. History bills
        ' repeat this, keyed by JBillID.
        strSql = "create view VPosCollectList " & _
                "                as     " & _
                " SELECT TPosCollectList.JID, TPosCollectList.JBillDate, TPosCollectList.JDeptID, " & _
                "           TDepartment.JClassCode AS JDeptCode,  " & _
                "           TDepartment.JClassName AS JDeptName, TPosCollectList.JMachineID,  " & _
                "           TPosCollectList.JInputrID, TUser.JUserCode, TUser.JUserName,  " & _
                "           TPosCollectList.JSettlementID, ISNULL(TPosSettlement.JClassCode, '')  " & _
                "           AS JSettlementCode, ISNULL(TPosSettlement.JClassName, '团购回扣')  " & _
                "           AS JSettlementName, TPosCollectList.JCreditCardNO, TPosCollectList.JBillAmt,  " & _
                "           case  JSaleType when 0 then'售货'when 1 then '售卡'when 2 then '充值' else '' end as JSaleTypeName   " & _
                "           FROM (           " & _
                "           SELECT TPosBill.JID, TPosBill.JBillDate, TStock.JDeptID, TPosBill.JMachineID,  " & _
                "                   TPosBill.JInputrID, JSettlementID = 1, JCreditCardNO = '',  " & _
                "                   JBillAmt = TPosBill.JBillAmt - round(TPosBill.JBillAmt * TPosBill.JCommissionRate,   " & _
                "                     2) - isnull(TmpPosCollectGrid.JCollectAmt, 0.0),JSaleType =0     " & _
                "              FROM TPosBill LEFT OUTER JOIN  " & _
                "                        (SELECT JBillID, JCollectAmt = SUM(JCollectAmt)  " & _
                "                       FROM TPosCollectGrid   " & _
                "                       GROUP BY JBillID) AS TmpPosCollectGrid ON  " & _
                "                   TmpPosCollectGrid.JBillID = TPosBill.JID     " & _
                "              LEFT OUTER JOIN     " & _
                "              TStock ON TStock.JID = TPosBill.JStockID  " & _
                "           WHERE TPosBill.JBillAmt - round(TPosBill.JBillAmt * TPosBill.JCommissionRate, 2)   " & _
                "                   - isnull(TmpPosCollectGrid.JCollectAmt, 0.0) <> 0     " & _
                "              UNION ALL     " & _
                "              SELECT TPosBill.JID, TPosBill.JBillDate, TStock.JDeptID, TPosBill.JMachineID,  " & _
                "                   TPosBill.JInputrID, JSettlementID = 0, JCreditCardNO = '',  " & _
                "                   JBillAmt = round(TPosBill.JBillAmt * TPosBill.JCommissionRate, 2),JSaleType =0     " & _
                "              FROM TPosBill     " & _
                "             LEFT OUTER JOIN     " & _
                "              TStock ON TStock.JID = TPosBill.JStockID   " & _
                "           WHERE round(TPosBill.JBillAmt * TPosBill.JCommissionRate, 2) <> 0     " & _
                "              UNION ALL     " & _
                "              SELECT JID = TPosBillHist.JBillID, TPosBillHist.JBillDate, TStock.JDeptID,  " & _
                "                   TPosBillHist.JMachineID, TPosBillHist.JInputrID, JSettlementID = 1,  " & _
                "                   JCreditCardNO = '',  " & _
                "                   JBillAmt = TPosBillHist.JBillAmt - round(TPosBillHist.JBillAmt * TPosBillHist.JCommissionRate,   " & _
                "                     2) - isnull(TmpPosCollectGridHist.JCollectAmt, 0.0),JSaleType =0     " & _
                "              FROM TPosBillHist LEFT OUTER JOIN  " & _
                "                        (SELECT JBillID, JCollectAmt = SUM(JCollectAmt)  " & _
                "                       FROM TPosCollectGridHist   " & _
                "                       GROUP BY JBillID) AS TmpPosCollectGridHist ON  " & _
                "                   TmpPosCollectGridHist.JBillID = TPosBillHist.JBillID   " & _
                "           LEFT OUTER JOIN     " & _
                "              TStock ON TStock.JID = TPosBillHist.JStockID  " & _
                "           WHERE TPosBillHist.JBillAmt - round(TPosBillHist.JBillAmt * TPosBillHist.JCommissionRate,   " & _
                "                     2) - isnull(TmpPosCollectGridHist.JCollectAmt, 0.0) <> 0     " & _
                "              UNION ALL     " & _
                "              SELECT JID = TPosBillHist.JBillID, TPosBillHist.JBillDate, TStock.JDeptID,  " & _
                "                   TPosBillHist.JMachineID, TPosBillHist.JInputrID, JSettlementID = 0,  " & _
                "                   JCreditCardNO = '',  " & _
                "                   JBillAmt = round(TPosBillHist.JBillAmt * TPosBillHist.JCommissionRate, 2),JSaleType =0     " & _
                "              FROM TPosBillHist    " & _
                "           LEFT OUTER JOIN     " & _
                "              TStock ON TStock.JID = TPosBillHist.JStockID  " & _
                "           WHERE round(TPosBillHist.JBillAmt * TPosBillHist.JCommissionRate, 2)  " & _
                "                   <> 0     " & _
                "              UNION ALL     " & _
                "              SELECT TPosBill.JID, TPosBill.JBillDate,TStock.JDeptID, TPosBill.JMachineID,  " & _
                "                   TPosBill.JInputrID, TPosCollectGrid.JSettlementID,  " & _
                "                   TPosCollectGrid.JCreditCardNO, JBillAmt = TPosCollectGrid.JCollectAmt,JSaleType =0     " & _
                "              FROM TPosCollectGrid LEFT OUTER JOIN    " & _
                "                    TPosBill ON TPosBill.JID = TPosCollectGrid.JBillID  " & _
                "           LEFT OUTER JOIN     " & _
                "              TStock ON TStock.JID = TPosBill.JStockID    " & _
                "           UNION ALL     " & _
                "              SELECT JID = TPosBillHist.JBillID, TPosBillHist.JBillDate, TStock.JDeptID,  " & _
                "                   TPosBillHist.JMachineID, TPosBillHist.JInputrID,  " & _
                "                   TPosCollectGridHist.JSettlementID, TPosCollectGridHist.JCreditCardNO,  " & _
                "                   JBillAmt = TPosCollectGridHist.JCollectAmt,JSaleType =0     " & _
                "              FROM TPosCollectGridHist LEFT OUTER JOIN  " & _
                "                    TPosBillHist ON TPosBillHist.JBillID = TPosCollectGridHist.JBillID   " & _
                "           LEFT OUTER JOIN     " & _
                "              TStock ON TStock.JID = TPosBillHist.JStockID    " & _
                "          UNION all   " & _
                "            select TSaveCardSaleBill.JID,JBillDate, JDeptID ,JMachineID = 0,JInputrID,  " & _
                "                TSaveCardSaleCollGrid.JSettlementID, JCreditCardNO='',TSaveCardSaleCollGrid.JCollectAmt as JBillAmt,  " & _
                "                JSaleType =1 from TSaveCardSaleBill    " & _
                "                     left outer join TSaveCardSaleCollGrid on   " & _
                "                   TSaveCardSaleCollGrid.JBillID = TSaveCardSaleBill.JID  " & _
                "           UNION All " & _
                "           select TSaveBill.JID,JBillDate, JDeptID,JMachineID=0,JInputrID, " & _
                "           TSaveCollectGrid.JSettlementID,JCreditCardNO='',TSaveCollectGrid.JCollectAmt as JBillAmt,JSaleType=2 " & _
                "           from TSaveBill " & _
                "           Left Outer Join " & _
                "           TSaveCollectGrid ON TSaveCollectGrid.JBillID=TSaveBill.JID " & _
                "           )  " & _
                "           TPosCollectList  LEFT OUTER JOIN  " & _
                "           TDepartment ON TDepartment.JID = TPosCollectList.JDeptID LEFT OUTER JOIN  " & _
                "           TUser ON TUser.JID = TPosCollectList.JInputrID LEFT OUTER JOIN  " & _
                "           TPosSettlement ON TPosSettlement.JID = TPosCollectList.JSettlementID   " & _
                "  "
        ' Card sales (JSaleType 1) and top-ups (JSaleType 2) add their collection grid rows with
        ' JMachineID 0. Grid amounts are summed per bill before the join, so a bill with several
        ' grid rows still produces one remainder line. JSettlementName falls back to a fixed
        ' caption when no TPosSettlement row matches. JSaleTypeName maps JSaleType 0, 1 and 2 to
        ' captions and any other value to ''.
        PRunTransCmd(strSql)

    End Sub

End Class
