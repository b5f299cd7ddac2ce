' Builds, for one report id, the SQL column list and derived-table text for an account-balance
' drill-down, and stores them on oDTFledName as sRetFileName and sRetTableName. Each case reads an
' opening-balance source (sOpenTableName) at the first period iFirstYM and a movement source
' (sCurTableName) summed from iFirstYM through iLastYM. Some cases also read an ending-balance
' source (sEndTableName) at iLastYM, grouped by account and one auxiliary dimension. Filter
' fragments on the form, such as sAccID, sJDeptCon and the others, are spliced verbatim into the
' WHERE clauses, so they must already be valid SQL text. A report id that no case matches assigns
' nothing and leaves both strings as they were.
Imports System.Data.SqlClient
Imports ClientDataManage
Imports ClientShare

Partial Public Class TSReportOutputForm
  Inherits ClientShare.UIBrowseForm

#Region "自定义过程"
  ''' <summary>
  ''' 功能:设定联查的连接器。
  ''' </summary>
  Private Sub PGetSelectFileTable(ByVal iRepID As Integer, ByVal sOpenTableName As String, ByVal sCurTableName As String, ByVal sEndTableName As String)
    '界面列表的方式定义各表的连串字符。
    Select Case iRepID
      ' 61775 and 61777 produce the same text except for the auxiliary id, which is 8 here and 9
      ' below, so keep the two in step when editing either. Rows are grouped by account and JAux2,
      ' and JAux2 is then looked up in tdepartment to fill the columns named JSupClientCode and
      ' JSupClientName.
      Case 61775 '辅助信息制单明细表 
        ' The column list reads from the derived table TCruAcc. JOpenAmt is shown as an absolute
        ' value while JDCOpenAmt keeps the sign, so a summed opening of -50 appears as 50 and -50.
        ' End values are derived per row rather than read from an end-balance table: JDCEndAmt =
        ' JOpenAmt + JDebitAmt - JCreditAmt, and JEndDebitAmt adds debit movement to the opening
        ' debit side.
        oDTFledName.sRetFileName = " TCruAcc.JAccID,TCruAcc.JAccCode,TCruAcc.JAccName,TCruAcc.JID, JSupClientCode=tdepartment.JClassCode, JSupClientName=tdepartment.JClassName, TCruAcc.JDCName, JOpenQty=isnull(JOpenQty,0), isnull(abs(JOpenAmt),0) as JOpenAmt,isnull(JOpenAmt,0) as JDCOpenAmt, JOpenDebitAmt=isnull(JOpenDebitAmt,0),  " & _
                                      "	JOpenCreditAmt=isnull(JOpenCreditAmt,0),JDebitQty, JDebitAmt, JCreditQty, JCreditAmt, " & _
                                      "	JEndQty=JOpenQty+JDebitQty-JCreditQty,JEndAmt=abs(JOpenAmt+JDebitAmt-JCreditAmt),JDCEndAmt=JOpenAmt+JDebitAmt-JCreditAmt, JEndDebitAmt=JOpenDebitAmt+JDebitAmt, JEndCreditAmt =JOpenCreditAmt+JCreditAmt,TCruAcc.JDCID,TCruAcc.JDeptID"

        ' Opening rows and movement rows are stacked with union all, and each row carries zeros in
        ' the other half's columns. No outer grouping merges them, so one account and JAux2 pair
        ' can yield two rows. Because every row computes its own end value, totals still add up:
        ' an opening row of 100 gives end 100, a movement row with debit 30 and credit 10 gives
        ' end 20, and together they give 120 = 100 + 30 - 10.
        oDTFledName.sRetTableName = "( select JAccID,JID=JAux2,JAccCode,JAccName,JDCName,JDCID ,JDeptID,JOpenQty=sum(JOpenQty),JOpenAmt=sum(JOpenAmt), " & _
                                    "		JOpenDebitAmt=case JDCID when 1 then sum(JOpenAmt) when -1 then 0.0 end, " & _
                                    "		JOpenCreditAmt=case JDCID when 1 then 0.0 when -1 then sum(JOpenAmt) end,JDebitQty=0,JDebitAmt=0 ,JCreditQty=0,JCreditAmt=0	from  " & _
                                     sOpenTableName & " left outer join (select * from TAccountAuxiliaty where jauxiliatyid=8) as TAccountAuxiliaty on TAccountAuxiliaty.JAccountID=" & _
                                        sOpenTableName & ".JAccID	where	JAux2>0 and JYear * 100 + JMonth =" & _
                                        iFirstYM.ToString & "  " & _
                                        sAccID & "and jauxiliatyid=8 	group by JAccID,JAccCode,JAccName,JAux2,JDCID,JDCName,JDeptID	union all select JAccID,JID=JAux2,JAccCode,JAccName,JDCName,JDCID,JDeptID,JOpenQty=0,JOpenAmt=0,JOpenDebitAmt=0,JOpenCreditAmt=0,JDebitQty=sum(JDebitQty),JDebitAmt=sum(JDebitAmt),JCreditQty=sum(JCreditQty),JCreditAmt=sum(JCreditAmt) " & _
                                            "	 from " & sCurTableName & " left outer join (select * from TAccountAuxiliaty where jauxiliatyid=8) as TAccountAuxiliaty on TAccountAuxiliaty.JAccountID=VMarkAccountBalanceGather.JAccID	where	JAux2>0 and (JYear * 100 + JMonth between " & _
                                            iFirstYM.ToString & " and " & _
                                            iLastYM.ToString & ") " & _
                                           sAccID & "  and jauxiliatyid=8  	group by JAccID,JAux2,JAccCode,JAccName,JDCName,JDCID,JDeptID) as TCruAcc left outer join tdepartment on TCruAcc.JID=tdepartment.JID    " & _
                                       "order by TCruAcc.JID,TCruAcc.JAccID"

      ' Twin of 61775 that selects auxiliary id 9 in both the TAccountAuxiliaty subquery and the
      ' WHERE filter.
      Case 61777 '辅助信息制单明细表 
        ' Same column list as 61775. The isnull wrappers turn an opening debit or credit split
        ' that came out NULL into zero for display.
        oDTFledName.sRetFileName = " TCruAcc.JAccID,TCruAcc.JAccCode,TCruAcc.JAccName,TCruAcc.JID, JSupClientCode=tdepartment.JClassCode, JSupClientName=tdepartment.JClassName, TCruAcc.JDCName, JOpenQty=isnull(JOpenQty,0), isnull(abs(JOpenAmt),0) as JOpenAmt,isnull(JOpenAmt,0) as JDCOpenAmt, JOpenDebitAmt=isnull(JOpenDebitAmt,0),  " & _
                                      "	JOpenCreditAmt=isnull(JOpenCreditAmt,0),JDebitQty, JDebitAmt, JCreditQty, JCreditAmt, " & _
                                      "	JEndQty=JOpenQty+JDebitQty-JCreditQty,JEndAmt=abs(JOpenAmt+JDebitAmt-JCreditAmt),JDCEndAmt=JOpenAmt+JDebitAmt-JCreditAmt, JEndDebitAmt=JOpenDebitAmt+JDebitAmt, JEndCreditAmt =JOpenCreditAmt+JCreditAmt,TCruAcc.JDCID,TCruAcc.JDeptID"

        ' TAccountAuxiliaty is joined with a left outer join, but the WHERE clause then requires
        ' jauxiliatyid=9, which drops every account without such a link. The movement half names
        ' VMarkAccountBalanceGather.JAccID in its join, so the sCurTableName passed in must expose
        ' that name. JYear * 100 + JMonth turns a year and month into one integer in calendar
        ' order: month 12 of one year sorts just below month 1 of the next, so BETWEEN can cover a
        ' span across a year end.
        oDTFledName.sRetTableName = "( select JAccID,JID=JAux2,JAccCode,JAccName,JDCName,JDCID ,JDeptID,JOpenQty=sum(JOpenQty),JOpenAmt=sum(JOpenAmt), " & _
                                    "		JOpenDebitAmt=case JDCID when 1 then sum(JOpenAmt) when -1 then 0.0 end, " & _
                                    "		JOpenCreditAmt=case JDCID when 1 then 0.0 when -1 then sum(JOpenAmt) end,JDebitQty=0,JDebitAmt=0 ,JCreditQty=0,JCreditAmt=0	from  " & _
                                     sOpenTableName & " left outer join (select * from TAccountAuxiliaty where jauxiliatyid=9) as TAccountAuxiliaty on TAccountAuxiliaty.JAccountID=" & _
                                        sOpenTableName & ".JAccID	where	JAux2>0 and JYear * 100 + JMonth =" & _
                                        iFirstYM.ToString & "  " & _
                                        sAccID & "and jauxiliatyid=9 	group by JAccID,JAccCode,JAccName,JAux2,JDCID,JDCName,JDeptID	union all select JAccID,JID=JAux2,JAccCode,JAccName,JDCName,JDCID,JDeptID,JOpenQty=0,JOpenAmt=0,JOpenDebitAmt=0,JOpenCreditAmt=0,JDebitQty=sum(JDebitQty),JDebitAmt=sum(JDebitAmt),JCreditQty=sum(JCreditQty),JCreditAmt=sum(JCreditAmt) " & _
                                            "	 from " & sCurTableName & " left outer join (select * from TAccountAuxiliaty where jauxiliatyid=9) as TAccountAuxiliaty on TAccountAuxiliaty.JAccountID=VMarkAccountBalanceGather.JAccID	where	JAux2>0 and (JYear * 100 + JMonth between " & _
                                            iFirstYM.ToString & " and " & _
                                            iLastYM.ToString & ") " & _
                                           sAccID & "  and jauxiliatyid=9  	group by JAccID,JAux2,JAccCode,JAccName,JDCName,JDCID,JDeptID) as TCruAcc left outer join tdepartment on TCruAcc.JID=tdepartment.JID    " & _
                                       "order by TCruAcc.JID,TCruAcc.JAccID"

      ' Department-by-JAux2 variant. Rows are keyed by JDeptID, JAux2 and account, and JID here
      ' carries the account id rather than the auxiliary value. 61778 repeats this with auxiliary
      ' id 9.
      Case 61776 '辅助信息部门内部客户制单明细表
        ' JAux2 is resolved through TDepartment aliased as TInnerSupClient, while the row's own
        ' department is resolved through a second, unaliased TDepartment reference. The same table
        ' therefore supplies both the JDept columns and the JSupClient columns.
        oDTFledName.sRetFileName = " TCruAcc.JDeptID,JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName,    TCruAcc.JAux2, JSupClientCode=TInnerSupClient.JClassCode, JSupClientName=TInnerSupClient.JClassName,TCruAcc.JID,TCruAcc.JAccCode,TCruAcc.JAccName, " & _
                                 "	TCruAcc.JDCName,JOpenQty=isnull(JOpenQty,0), isnull(abs(JOpenAmt),0) as JOpenAmt,isnull(JOpenAmt,0) as JDCOpenAmt, JOpenDebitAmt=isnull(JOpenDebitAmt,0),  " & _
                                 "	 	 	JOpenCreditAmt=isnull(JOpenCreditAmt,0),JDebitQty, JDebitAmt, JCreditQty, JCreditAmt, " & _
                                 "	 	 JEndQty=JOpenQty+JDebitQty-JCreditQty,JEndAmt=abs(JOpenAmt+JDebitAmt-JCreditAmt) ,JDCEndAmt=JOpenAmt+JDebitAmt-JCreditAmt, JEndDebitAmt=JOpenDebitAmt+JDebitAmt, JEndCreditAmt=JOpenCreditAmt+ JCreditAmt ,TCruAcc.JDCID "

        ' Both lookups are inner joins, so a row whose JDeptID or JAux2 has no TDepartment match
        ' is dropped. sJInnerSupClientCon and sJDeptCon are appended to both halves of the union
        ' so opening and movement rows are filtered alike; filtering only one half would make the
        ' halves cover different sets. The result is ordered by department code, then JAux2.
        oDTFledName.sRetTableName = "(select JDeptID=JDeptID,JAux2,JID=JAccID,JAccCode,JAccName,JDCName,JDCID ,JOpenQty=sum(JOpenQty),JOpenAmt=sum(JOpenAmt), " & _
                                    "		JOpenDebitAmt=case JDCID when 1 then sum(JOpenAmt) when -1 then 0.0 end, " & _
                                    "		JOpenCreditAmt=case JDCID when 1 then 0.0 when -1 then sum(JOpenAmt) end,JDebitQty=0,JDebitAmt=0,JCreditQty=0, JCreditAmt=0 from  " & _
                                     sOpenTableName & " 	 left outer join (select * from TAccountAuxiliaty where jauxiliatyid=8) as TAccountAuxiliaty on TAccountAuxiliaty.JAccountID=" & _
                                        sOpenTableName & ".JAccID	where	JYear * 100 + JMonth = " & _
                                        iFirstYM.ToString & "   and JAux2>0  and jauxiliatyid=8  " & _
                                        sJInnerSupClientCon & _
                                        sJDeptCon & _
                                        " 	group by JDeptID,JAux2,JAccID,JAccName,JDCID,JDCName,JAccCode " & _
                                        "	union all select JDeptID=JDeptID,JAux2,JID=JAccID,JAccCode,JAccName,JDCName,JDCID,JOpenQty=0,JOpenAmt=0,JOpenDebitAmt=0,JOpenCreditAmt=0,JDebitQty=sum(JDebitQty),JDebitAmt=sum(JDebitAmt), JCreditQty=sum(JCreditQty),JCreditAmt=sum(JCreditAmt) from " & _
                                        sCurTableName & " left outer join (select * from TAccountAuxiliaty where jauxiliatyid=8) as TAccountAuxiliaty on TAccountAuxiliaty.JAccountID=" & _
                                        sCurTableName & ".JAccID	where	(JYear * 100 + JMonth between " & _
                                        iFirstYM.ToString & " and " & _
                                        iLastYM.ToString & ") and JAux2>0   and jauxiliatyid=8    " & _
                                        sJInnerSupClientCon & _
                                        sJDeptCon & _
                                        " group by JDeptID,JAux2,JAccID,  JAccCode,JAccName,JDCName,JDCID) as TCruAcc inner join  TDepartment as TInnerSupClient on TCruAcc.JAux2=TInnerSupClient.JID   " & _
                                        "inner join TDepartment on TCruAcc.JDeptID=TDepartment.JID order by  TDepartment.JClassCode,TCruAcc.JAux2 "

      ' Same query as 61776, but auxiliary id 9 is used in the TAccountAuxiliaty filter.
      Case 61778
        ' Column list identical to 61776. End values are again computed per row from opening plus
        ' movement.
        oDTFledName.sRetFileName = " TCruAcc.JDeptID,JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName,    TCruAcc.JAux2, JSupClientCode=TInnerSupClient.JClassCode, JSupClientName=TInnerSupClient.JClassName,TCruAcc.JID,TCruAcc.JAccCode,TCruAcc.JAccName, " & _
                                 "	TCruAcc.JDCName,JOpenQty=isnull(JOpenQty,0), isnull(abs(JOpenAmt),0) as JOpenAmt,isnull(JOpenAmt,0) as JDCOpenAmt, JOpenDebitAmt=isnull(JOpenDebitAmt,0),  " & _
                                 "	 	 	JOpenCreditAmt=isnull(JOpenCreditAmt,0),JDebitQty, JDebitAmt, JCreditQty, JCreditAmt, " & _
                                 "	 	 JEndQty=JOpenQty+JDebitQty-JCreditQty,JEndAmt=abs(JOpenAmt+JDebitAmt-JCreditAmt) ,JDCEndAmt=JOpenAmt+JDebitAmt-JCreditAmt, JEndDebitAmt=JOpenDebitAmt+JDebitAmt, JEndCreditAmt=JOpenCreditAmt+ JCreditAmt ,TCruAcc.JDCID "

        ' JOpenDebitAmt takes the whole summed opening when JDCID is 1, and JOpenCreditAmt takes
        ' it when JDCID is -1. Because JDCID is in the group by, each group has a single
        ' direction. Any other JDCID leaves both sides NULL. The opening half filters on the exact
        ' month iFirstYM, while the movement half spans iFirstYM through iLastYM inclusive.
        oDTFledName.sRetTableName = "(select JDeptID=JDeptID,JAux2,JID=JAccID,JAccCode,JAccName,JDCName,JDCID ,JOpenQty=sum(JOpenQty),JOpenAmt=sum(JOpenAmt), " & _
                                    "		JOpenDebitAmt=case JDCID when 1 then sum(JOpenAmt) when -1 then 0.0 end, " & _
                                    "		JOpenCreditAmt=case JDCID when 1 then 0.0 when -1 then sum(JOpenAmt) end,JDebitQty=0,JDebitAmt=0,JCreditQty=0, JCreditAmt=0 from  " & _
                                     sOpenTableName & " 	 left outer join (select * from TAccountAuxiliaty where jauxiliatyid=9) as TAccountAuxiliaty on TAccountAuxiliaty.JAccountID=" & _
                                        sOpenTableName & ".JAccID	where	JYear * 100 + JMonth = " & _
                                        iFirstYM.ToString & "   and JAux2>0  and jauxiliatyid=9  " & _
                                        sJInnerSupClientCon & _
                                        sJDeptCon & _
                                        " 	group by JDeptID,JAux2,JAccID,JAccName,JDCID,JDCName,JAccCode " & _
                                        "	union all select JDeptID=JDeptID,JAux2,JID=JAccID,JAccCode,JAccName,JDCName,JDCID,JOpenQty=0,JOpenAmt=0,JOpenDebitAmt=0,JOpenCreditAmt=0,JDebitQty=sum(JDebitQty),JDebitAmt=sum(JDebitAmt), JCreditQty=sum(JCreditQty),JCreditAmt=sum(JCreditAmt) from " & _
                                        sCurTableName & " left outer join (select * from TAccountAuxiliaty where jauxiliatyid=9) as TAccountAuxiliaty on TAccountAuxiliaty.JAccountID=" & _
                                        sCurTableName & ".JAccID	where	(JYear * 100 + JMonth between " & _
                                        iFirstYM.ToString & " and " & _
                                        iLastYM.ToString & ") and JAux2>0   and jauxiliatyid=9    " & _
                                        sJInnerSupClientCon & _
                                        sJDeptCon & _
                                        " group by JDeptID,JAux2,JAccID,  JAccCode,JAccName,JDCName,JDCID) as TCruAcc inner join  TDepartment as TInnerSupClient on TCruAcc.JAux2=TInnerSupClient.JID   " & _
                                        "inner join TDepartment on TCruAcc.JDeptID=TDepartment.JID order by  TDepartment.JClassCode,TCruAcc.JAux2 "

      ' Account-by-JAux3 report, with JAux3 looked up in TIncomeExpenses. Unlike the JAux2
      ' reports, it requires no TAccountAuxiliaty link; only JAux3 > 0 and sAccID restrict the
      ' rows.
      Case 61781
        ' TIncomeExpenses.JClassCode and JClassName are returned under their own names rather than
        ' aliased. The end columns follow the per-row formula of opening plus debit minus credit.
        oDTFledName.sRetFileName = " TCruAcc.JAccID,TCruAcc.JAccCode,TCruAcc.JAccName,TCruAcc.JID, TIncomeExpenses.JClassCode, TIncomeExpenses.JClassName, TCruAcc.JDCName, JOpenQty=isnull(JOpenQty,0), isnull(abs(JOpenAmt),0) as JOpenAmt,isnull(JOpenAmt,0) as JDCOpenAmt, JOpenDebitAmt=isnull(JOpenDebitAmt,0),  " & _
                                      "	JOpenCreditAmt=isnull(JOpenCreditAmt,0),JDebitQty, JDebitAmt, JCreditQty, JCreditAmt, JEndQty=JOpenQty+JDebitQty-JCreditQty,JEndAmt=abs(JOpenAmt+JDebitAmt-JCreditAmt) ,JDCEndAmt=JOpenAmt+JDebitAmt-JCreditAmt, JEndDebitAmt=JOpenDebitAmt+JDebitAmt, JEndCreditAmt=JOpenCreditAmt+ JCreditAmt ,TCruAcc.JDCID,TCruAcc.JDeptID"

        ' The lookup is a left outer join, so rows keep their balances even when JAux3 has no
        ' TIncomeExpenses entry; code and name then come back empty. Results are ordered by the
        ' JAux3 value carried in JID, then by account.
        oDTFledName.sRetTableName = "(select JAccID,JAccCode,JAccName,JID=JAux3,JDCName,JDCID ,JDeptID,JOpenQty=sum(JOpenQty),JOpenAmt=sum(JOpenAmt), " & _
                                    "		JOpenDebitAmt=case JDCID when 1 then sum(JOpenAmt) when -1 then 0.0 end, " & _
                                    "		JOpenCreditAmt=case JDCID when 1 then 0.0 when -1 then sum(JOpenAmt) end,JDebitQty=0,JDebitAmt=0,JCreditQty=0,JCreditAmt=0  from  " & _
                                    sOpenTableName & " where JAux3 > 0 And JYear * 100 + JMonth = " & iFirstYM.ToString & "  " & sAccID & _
                                        " group by JAccID,JAccCode,JAccName,JAux3,JDCID,JDCName,JDeptID  " & _
                                        "union all select JAccID,JAccCode,JAccName,JID=JAux3,JDCName,JDCID,JDeptID,JOpenQty=0,JOpenAmt=0,JOpenDebitAmt=0,JOpenCreditAmt=0,JDebitQty=sum(JDebitQty),JDebitAmt=sum(JDebitAmt), " & _
                                        "		JCreditQty=sum(JCreditQty),JCreditAmt=sum(JCreditAmt) " & _
                                        "	from " & sCurTableName & "	where	JAux3>0 and (JYear * 100 + JMonth between " & iFirstYM.ToString & " and " & iLastYM.ToString & ")  " & sAccID & _
                                        " group by JAccID,JAux3,JAccCode,JAccName,JDCName,JDCID,JDeptID) as TCruAcc  left outer join  	TIncomeExpenses on TCruAcc.JID=TIncomeExpenses.JID     " & _
                                        "order by TCruAcc.JID,TCruAcc.JAccID"

      ' Department-by-JAux3 report in the union pattern, filtered in both halves by sJIOitemCon
      ' and sJDeptCon.
      Case 61780
        ' Columns mirror 61776, with the TIncomeExpenses code and name in place of the JSupClient
        ' pair. TCruAcc.JID here holds the account id.
        oDTFledName.sRetFileName = " TCruAcc.JDeptID,JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName,    TCruAcc.JAux3,  TIncomeExpenses.JClassCode,TIncomeExpenses.JClassName,TCruAcc.JID,TCruAcc.JAccCode,TCruAcc.JAccName, " & _
                                 "	TCruAcc.JDCName,JOpenQty=isnull(JOpenQty,0), isnull(abs(JOpenAmt),0) as JOpenAmt,isnull(JOpenAmt,0) as JDCOpenAmt, JOpenDebitAmt=isnull(JOpenDebitAmt,0),  " & _
                                 "	 	 	JOpenCreditAmt=isnull(JOpenCreditAmt,0),JDebitQty, JDebitAmt, JCreditQty, JCreditAmt, " & _
                                 "	 	  JEndQty=JOpenQty+JDebitQty-JCreditQty,JEndAmt=abs(JOpenAmt+JDebitAmt-JCreditAmt) ,JDCEndAmt=JOpenAmt+JDebitAmt-JCreditAmt, JEndDebitAmt=JOpenDebitAmt+JDebitAmt, JEndCreditAmt=JOpenCreditAmt+ JCreditAmt ,TCruAcc.JDCID "

        ' The inner joins to TIncomeExpenses and TDepartment drop rows that lack either lookup,
        ' and JAux3 > 0 excludes rows whose JAux3 is zero or negative. Output is ordered by
        ' department code, then JAux3. sEndTableName is not read in this case.
        oDTFledName.sRetTableName = "  (select JDeptID=JDeptID,JAux3,JID=JAccID,JAccCode,JAccName,JDCName,JDCID,JOpenQty=sum(JOpenQty),JOpenAmt=sum(JOpenAmt), " & _
                                    "		JOpenDebitAmt=case JDCID when 1 then sum(JOpenAmt) when -1 then 0.0 end, " & _
                                    "		JOpenCreditAmt=case JDCID when 1 then 0.0 when -1 then sum(JOpenAmt) end,JDebitQty=0,JDebitAmt=0,JCreditQty=0 ,JCreditAmt=0   	from	" & _
                                    sOpenTableName & " 	 	where	JYear * 100 + JMonth = " & iFirstYM.ToString &
                                          "  and JAux3>0 " & sJIOitemCon & _
                                          sJDeptCon & _
                                          "	group by JDeptID,JAux3,JAccID,JAccName,JDCID,JDCName,JAccCode  " & _
                                          "	union all	 	 	 select JDeptID=JDeptID,JAux3,JID=JAccID,JAccCode,JAccName,JDCName,JDCID,JOpenQty=0,JOpenAmt=0,JOpenDebitAmt=0,JOpenCreditAmt=0,JDebitQty=sum(JDebitQty),JDebitAmt=sum(JDebitAmt), " & _
                                          "		 		 	 JCreditQty=sum(JCreditQty),JCreditAmt=sum(JCreditAmt) 	 	 	from 	" & _
                                          sCurTableName & "	 	 	where	(JYear * 100 + JMonth between " & iFirstYM.ToString & " and " & iLastYM.ToString & ") and JAux3>0  " & sJIOitemCon & _
                                          sJDeptCon & _
                                          "	group by JDeptID,JAux3,JAccID,JAccCode,JAccName,JDCName,JDCID) as TCruAcc    inner join  TIncomeExpenses on TCruAcc.JAux3=TIncomeExpenses.JID   " & _
                                          "inner join TDepartment on TCruAcc.JDeptID=TDepartment.JID order by  TDepartment.JClassCode,TCruAcc.JAux3 "

      ' Account-by-JAux1 report. Unlike the union reports above, it reads ending balances from
      ' sEndTableName instead of deriving them.
      Case 61771
        ' JEndQty, JEndAmt, JEndDebitAmt and JEndCreditAmt come straight from TEndAcc and are not
        ' wrapped in isnull, so they are NULL for any row without a matching end-balance group.
        ' Only the opening columns are defaulted to zero.
        oDTFledName.sRetFileName = " TCruAcc.JAccID,TCruAcc.JAccCode,TCruAcc.JAccName,TCruAcc.JID, JItemCode=TAccItem.JClassCode, JItemName=TAccItem.JClassName, TCruAcc.JDCName, JOpenQty=isnull(JOpenQty,0), isnull(abs(JOpenAmt),0) as JOpenAmt,isnull(JOpenAmt,0) as JDCOpenAmt, JOpenDebitAmt=isnull(JOpenDebitAmt,0),  " & _
                                      "	JOpenCreditAmt=isnull(JOpenCreditAmt,0),JDebitQty, JDebitAmt, JCreditQty, JCreditAmt, " & _
                                      "	JEndQty, abs(JEndAmt) as JEndAmt,JEndAmt as JDCEndAmt, JEndDebitAmt, JEndCreditAmt ,TCruAcc.JDCID,TCruAcc.JDeptID"

        ' Three grouped sources are joined on JID, JAccID and JDeptID. The movement group TCruAcc
        ' drives the rows through the right outer join, so a key with an opening balance but no
        ' movement in the range does not appear. A key with movement but no opening gets zeros
        ' from isnull. TEndAcc is read at iLastYM only, and TAccItem is joined on TEndAcc.JID, so
        ' the item code and name depend on the end-balance match.
        oDTFledName.sRetTableName = " (select JAccID,JAccCode,JAccName,JID=JAux1,JDCName,JOpenQty=sum(JOpenQty),JOpenAmt=sum(JOpenAmt), " & _
                                    "		JOpenDebitAmt=case JDCID when 1 then sum(JOpenAmt) when -1 then 0.0 end, " & _
                                    "		JOpenCreditAmt=case JDCID when 1 then 0.0 when -1 then sum(JOpenAmt) end,JDCID ,JDeptID 	from	 " & _
                                    sOpenTableName & " 	where	JAux1>0 and JYear * 100 + JMonth =" & iFirstYM.ToString & "  " & sAccID & " 	group by JAccID,JAccCode,JAccName,JAux1,JDCID,JDCName,JDeptID) as TOpen right outer join  " & _
                                    "	(select JAccID,JID=JAux1,JAccCode,JAccName,JDCName,JDCID,JDeptID,JDebitQty=sum(JDebitQty),JDebitAmt=sum(JDebitAmt), " & _
                                    "		JCreditQty=sum(JCreditQty),JCreditAmt=sum(JCreditAmt) 	from " & sCurTableName & "	where	JAux1>0 and " & _
                                    "(JYear * 100 + JMonth between " & iFirstYM.ToString & " and " & iLastYM.ToString & ") " & sAccID & " " & _
                                    "	group by JAccID,JAux1,JAccCode,JAccName,JDCName,JDCID,JDeptID) as TCruAcc on TOpen.JID=TCruAcc.JID and TOpen.JAccID=TCruAcc.JAccID and  TOpen.JDeptID=TCruAcc.JDeptID left outer join " & _
                                    "	(select JAccID,JID=JAux1,JDeptID, JEndQty=sum(JEndQty), JEndAmt=sum(JEndAmt),  " & _
                                    "		JEndDebitAmt=case JDCID when 1 then sum(JEndAmt) when -1 then 0.0 end,  " & _
                                    "		JEndCreditAmt=case JDCID when 1 then 0.0 when -1 then sum(JEndAmt) end " & _
                                    "	from " & sEndTableName & " 	where	JAux1>0 and JYear * 100 + JMonth = " & iLastYM.ToString & " " & sAccID & " 	group by JAccID,JAux1,JDCID,JDeptID) as TEndAcc on TCruAcc.JID=TEndAcc.JID and TCruAcc.JAccID=TEndAcc.JAccID  and TEndAcc.JDeptID=TCruAcc.JDeptID left outer join  	TAccItem on TEndAcc.JID=TAccItem.JID    order by TOpen.JID,TOpen.JAccID"


      ' Department-by-JAux1 report in the union pattern, filtered in both halves by sJItemCon and
      ' sJDeptCon, with inner joins to TAccItem and TDepartment.
      Case 61772
        ' End values here are derived per row from opening plus movement, unlike 61771, which
        ' reads them from sEndTableName.
        oDTFledName.sRetFileName = " TCruAcc.JDeptID,JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName,    TCruAcc.JAux1, JItemCode=TAccItem.JClassCode, JItemName=TAccItem.JClassName,TCruAcc.JID,TCruAcc.JAccCode,TCruAcc.JAccName, " & _
                              "	TCruAcc.JDCName,JOpenQty=isnull(JOpenQty,0), isnull(abs(JOpenAmt),0) as JOpenAmt,isnull(JOpenAmt,0) as JDCOpenAmt, JOpenDebitAmt=isnull(JOpenDebitAmt,0),  " & _
                              "	 	 	JOpenCreditAmt=isnull(JOpenCreditAmt,0),JDebitQty, JDebitAmt, JCreditQty, JCreditAmt, " & _
                              "	 	  JEndQty=JOpenQty+JDebitQty-JCreditQty,JEndAmt=abs(JOpenAmt+JDebitAmt-JCreditAmt) ,JDCEndAmt=JOpenAmt+JDebitAmt-JCreditAmt, JEndDebitAmt=JOpenDebitAmt+JDebitAmt, JEndCreditAmt=JOpenCreditAmt+ JCreditAmt ,TCruAcc.JDCID "

        ' sEndTableName is not used. Rows whose JAux1 or JDeptID has no lookup match are dropped
        ' by the inner joins. Output is ordered by department code, then JAux1.
        oDTFledName.sRetTableName = "  (select JDeptID=JDeptID,JAux1,JID=JAccID,JAccCode,JAccName,JDCName,JDCID,JOpenQty=sum(JOpenQty),JOpenAmt=sum(JOpenAmt), " & _
                                    "		JOpenDebitAmt=case JDCID when 1 then sum(JOpenAmt) when -1 then 0.0 end, " & _
                                    "		JOpenCreditAmt=case JDCID when 1 then 0.0 when -1 then sum(JOpenAmt) end,JDebitQty=0,JDebitAmt=0,JCreditQty=0,JCreditAmt=0   	from	" & sOpenTableName & " 	 	where	JYear * 100 + JMonth = " & iFirstYM.ToString & "  and JAux1>0 " & sJItemCon & sJDeptCon & "	group by JDeptID,JAux1,JAccID,JAccName,JDCID,JDCName,JAccCode  	 " & _
                                    "	union all 	select JDeptID=JDeptID,JAux1,JID=JAccID,JAccCode,JAccName,JDCName,JDCID,JOpenQty=0,JOpenAmt=0,JOpenDebitAmt=0,JOpenCreditAmt=0,JDebitQty=sum(JDebitQty),JDebitAmt=sum(JDebitAmt), " & _
                                    "		 		 		JCreditQty=sum(JCreditQty),JCreditAmt=sum(JCreditAmt) 	 	 	from 	" & sCurTableName & "	 	 	where	(JYear * 100 + JMonth between " & iFirstYM.ToString & " and " & iLastYM.ToString & ") and JAux1>0  " & sJItemCon & sJDeptCon & "	group by JDeptID,JAux1,JAccID,JAccCode,JAccName,JDCName,JDCID) as TCruAcc    inner join  TAccItem on TCruAcc.JAux1=TAccItem.JID    inner join TDepartment on TCruAcc.JDeptID=TDepartment.JID order by  TDepartment.JClassCode,TCruAcc.JAux1 "

      ' Account-by-person report keyed on JAuxPersonID. It uses the same three-source join pattern
      ' as 61771, with TEmployee as the lookup.
      Case 61755
        ' JEmpCode and JEmpName are unqualified, so each must resolve to exactly one of the joined
        ' sources. No JDeptID column is returned, even though the joins match on it.
        oDTFledName.sRetFileName = " TCruAcc.JAccID,TCruAcc.JAccCode,TCruAcc.JAccName,TCruAcc.JID, JEmpCode, JEmpName, TCruAcc.JDCName, JOpenQty=isnull(JOpenQty,0), isnull(abs(JOpenAmt),0) as JOpenAmt,isnull(JOpenAmt,0) as JDCOpenAmt, JOpenDebitAmt=isnull(JOpenDebitAmt,0),  " & _
                                      "	JOpenCreditAmt=isnull(JOpenCreditAmt,0),JDebitQty, JDebitAmt, JCreditQty, JCreditAmt, " & _
                                      "	JEndQty, abs(JEndAmt) as JEndAmt,JEndAmt as JDCEndAmt, JEndDebitAmt, JEndCreditAmt ,TCruAcc.JDCID"

        ' The opening, movement and end groups all include JDeptID, and the joins match on it, so
        ' one person and account in different departments stay on separate rows. A person with an
        ' opening balance but no movement in the range is excluded by the right outer join, and
        ' TEmployee data depends on the TEndAcc match.
        oDTFledName.sRetTableName = " (select JAccID,JAccCode,JAccName,JID=JAuxPersonID,JDCName,JOpenQty=sum(JOpenQty),JOpenAmt=sum(JOpenAmt), " & _
                                    "		JOpenDebitAmt=case JDCID when 1 then sum(JOpenAmt) when -1 then 0.0 end, " & _
                                    "		JOpenCreditAmt=case JDCID when 1 then 0.0 when -1 then sum(JOpenAmt) end,JDCID ,JDeptID 	from	 " & _
                                    sOpenTableName & " 	where	JAuxPersonID>0 and JYear * 100 + JMonth =" & iFirstYM.ToString & "  " & sAccID & " 	group by JAccID,JAccCode,JAccName,JAuxPersonID,JDCID,JDCName,JDeptID) as TOpen right outer join  " & _
                                    "	(select JAccID,JID=JAuxPersonID,JAccCode,JAccName,JDCName,JDCID,JDeptID,JDebitQty=sum(JDebitQty),JDebitAmt=sum(JDebitAmt), " & _
                                    "		JCreditQty=sum(JCreditQty),JCreditAmt=sum(JCreditAmt) 	from " & sCurTableName & "	where	JAuxPersonID>0 and (JYear * 100 + JMonth between " & iFirstYM.ToString & " and " & iLastYM.ToString & ") " & sAccID & " " & _
                                    "	group by JAccID,JAuxPersonID,JAccCode,JAccName,JDCName,JDCID,JDeptID) as TCruAcc on TOpen.JID=TCruAcc.JID and TOpen.JAccID=TCruAcc.JAccID and TOpen.JDeptID=TCruAcc.JDeptID left outer join " & _
                                    "	(select JAccID,JID=JAuxPersonID,JDeptID, JEndQty=sum(JEndQty), JEndAmt=sum(JEndAmt),  " & _
                                    "		JEndDebitAmt=case JDCID when 1 then sum(JEndAmt) when -1 then 0.0 end,  " & _
                                    "		JEndCreditAmt=case JDCID when 1 then 0.0 when -1 then sum(JEndAmt) end " & _
                                    "	from " & sEndTableName & " 	where	JAuxPersonID>0 and JYear * 100 + JMonth = " & iLastYM.ToString & " " & sAccID & " 	group by JAccID,JAuxPersonID,JDCID,JDeptID) as TEndAcc on TCruAcc.JID=TEndAcc.JID and TCruAcc.JAccID=TEndAcc.JAccID  and TEndAcc.JDeptID=TCruAcc.JDeptID left outer join  	TEmployee on TEndAcc.JID=TEmployee.JID    order by TOpen.JID,TOpen.JAccID"

      ' Per-account totals with no auxiliary lookup, restricted only by sPersonCon. JID carries
      ' the account id.
      Case 61757
        ' End values are derived per row from opening and movement, with opening columns defaulted
        ' by isnull.
        oDTFledName.sRetFileName = " TCruAcc.JID,TCruAcc.JAccCode,TCruAcc.JAccName,TCruAcc.JDCName,JOpenQty=isnull(JOpenQty,0), isnull(abs(JOpenAmt),0) as JOpenAmt,isnull(JOpenAmt,0) as JDCOpenAmt, JOpenDebitAmt=isnull(JOpenDebitAmt,0),  " & _
                                      "	 	JOpenCreditAmt=isnull(JOpenCreditAmt,0),JDebitQty, JDebitAmt, JCreditQty, JCreditAmt, " & _
                                      "	 	JEndQty=JOpenQty+JDebitQty-JCreditQty,JEndAmt=abs(JOpenAmt+JDebitAmt-JCreditAmt) ,JDCEndAmt=JOpenAmt+JDebitAmt-JCreditAmt, JEndDebitAmt=JOpenDebitAmt+JDebitAmt, JEndCreditAmt=JOpenCreditAmt+ JCreditAmt ,TCruAcc.JDCID "

        ' No auxiliary field is in the group by, so all rows for one account and direction fold
        ' into one opening row and one movement row. No order by is appended, so row order is not
        ' fixed by this text.
        oDTFledName.sRetTableName = "(select JID=JAccID,JAccCode,JAccName,JDCName,JDCID,JOpenQty=sum(JOpenQty),JOpenAmt=sum(JOpenAmt), " & _
                                    "		 		JOpenDebitAmt=case JDCID when 1 then sum(JOpenAmt) when -1 then 0.0 end, " & _
                                    "		 		JOpenCreditAmt=case JDCID when 1 then 0.0 when -1 then sum(JOpenAmt) end,JDebitQty=0,JDebitAmt=0,JCreditQty=0,JCreditAmt=0 	 	from	 " & sOpenTableName & _
                                                "	 	where	JYear * 100 + JMonth =" & iFirstYM.ToString & " " & sPersonCon & _
                                                " 	group by JAccID,JAccName,JDCID,JDCName,JAccCode  	union all  " & _
                                                "	select JID=JAccID,JAccCode,JAccName,JDCName,JDCID,JOpenQty=0,JOpenAmt=0,JOpenDebitAmt=0,JOpenCreditAmt=0,JDebitQty=sum(JDebitQty),JDebitAmt=sum(JDebitAmt),  	JCreditQty=sum(JCreditQty),JCreditAmt=sum(JCreditAmt) 	 	from 	" & sCurTableName & _
                                                "	 	where	(JYear * 100 + JMonth between " & iFirstYM.ToString & " and " & iLastYM.ToString & ") " & sPersonCon & "	 	group by JAccID,JAccCode,JAccName,JDCName,JDCID) as TCruAcc "

      ' Account-by-department report keyed on JAuxDeptID. It uses the three-source join pattern,
      ' with TDepartment as the lookup.
      Case 61759
        ' Unlike 61771 and 61755, no JDCName is selected, and the TOpen group here does not carry
        ' it either. JClassCode and JClassName are unqualified and unaliased.
        oDTFledName.sRetFileName = " TCruAcc.JAccID,TCruAcc.JAccCode,TCruAcc.JAccName,TCruAcc.JID, JClassCode, JClassName, JOpenQty=isnull(JOpenQty,0), isnull(abs(JOpenAmt),0) as JOpenAmt,isnull(JOpenAmt,0) as JDCOpenAmt, JOpenDebitAmt=isnull(JOpenDebitAmt,0),  " & _
                                      "	JOpenCreditAmt=isnull(JOpenCreditAmt,0),JDebitQty, JDebitAmt, JCreditQty, JCreditAmt, " & _
                                      "	JEndQty, abs(JEndAmt) as JEndAmt,JEndAmt as JDCEndAmt, JEndDebitAmt, JEndCreditAmt  ,TCruAcc.JDCID "

        ' The joins match on JID and JAccID only, without JDeptID, because the department is
        ' itself the grouped auxiliary value. TDepartment is left-joined on TEndAcc.JID, so a
        ' missing end row leaves the department code and name empty. No order by is appended.
        oDTFledName.sRetTableName = " (select JAccID,JAccCode,JAccName,JID=JAuxDeptID,JOpenQty=sum(JOpenQty),JOpenAmt=sum(JOpenAmt), " & _
                                    "		JOpenDebitAmt=case JDCID when 1 then sum(JOpenAmt) when -1 then 0.0 end, " & _
                                    "		JOpenCreditAmt=case JDCID when 1 then 0.0 when -1 then sum(JOpenAmt) end  ,JDCID  	from	" & sOpenTableName & _
                                    " 	where	JAuxDeptID>0 and JYear * 100 + JMonth =" & iFirstYM.ToString & "  " & sAccID & _
                                    " 	group by JAccID,JAccCode,JAccName,JAuxDeptID,JDCID) as TOpen right outer join  " & _
                                    "	(select JAccID,JID=JAuxDeptID,JAccCode,JAccName,JDCName,JDCID,JDebitQty=sum(JDebitQty),JDebitAmt=sum(JDebitAmt), " & _
                                    "		JCreditQty=sum(JCreditQty),JCreditAmt=sum(JCreditAmt) 	from	" & sCurTableName & " 	where	JAuxDeptID>0 and (JYear * 100 + JMonth between " & iFirstYM.ToString & " and " & iLastYM.ToString & ") " & sAccID & "  	group by JAccID,JAuxDeptID,JAccCode,JAccName,JDCName,JDCID) as TCruAcc on TOpen.JID=TCruAcc.JID and TOpen.JAccID=TCruAcc.JAccID left outer join " & _
                                    "	(select JAccID,JID=JAuxDeptID, JEndQty=sum(JEndQty), JEndAmt=sum(JEndAmt),  " & _
                                    "		JEndDebitAmt=case JDCID when 1 then sum(JEndAmt) when -1 then 0.0 end,  " & _
                                    "		JEndCreditAmt=case JDCID when 1 then 0.0 when -1 then sum(JEndAmt) end 	from	" & sEndTableName & " 	where	JAuxDeptID>0 and JYear * 100 + JMonth =" & iLastYM.ToString & " " & sAccID & " 	group by JAccID,JAuxDeptID,JDCID) as TEndAcc on TCruAcc.JID=TEndAcc.JID and TCruAcc.JAccID=TEndAcc.JAccID left outer join  	TDepartment on TEndAcc.JID=TDepartment.JID "

      ' Per auxiliary department and account, in the union pattern filtered by sDeptCon.
      Case 61760
        ' JAuxDeptID is re-exposed as JDeptID, and the department code and name are aliased to
        ' JDeptCode and JDeptName. End values are derived per row.
        oDTFledName.sRetFileName = " JDeptID=TCruAcc.JAuxDeptID,JDeptCode=JClassCode, JDeptName=JClassName,    TCruAcc.JID,TCruAcc.JAccCode,TCruAcc.JAccName,TCruAcc.JDCName,JOpenQty=isnull(JOpenQty,0), isnull(abs(JOpenAmt),0) as JOpenAmt,isnull(JOpenAmt,0) as JDCOpenAmt, JOpenDebitAmt=isnull(JOpenDebitAmt,0),  " & _
                                 "	 	 	JOpenCreditAmt=isnull(JOpenCreditAmt,0),JDebitQty, JDebitAmt, JCreditQty, JCreditAmt, " & _
                                 "	 	 	JEndQty=JOpenQty+JDebitQty-JCreditQty,JEndAmt=abs(JOpenAmt+JDebitAmt-JCreditAmt),JDCEndAmt=JOpenAmt+JDebitAmt-JCreditAmt,JEndDebitAmt=JOpenDebitAmt+JDebitAmt,JEndCreditAmt=JOpenCreditAmt+JCreditAmt,TCruAcc.JDCID "

        ' The TDepartment lookup is a left outer join, so rows survive without a department match.
        ' Neither half tests JAuxDeptID > 0, so rows with a zero or negative JAuxDeptID are
        ' included unless sDeptCon excludes them.
        oDTFledName.sRetTableName = "(select JAuxDeptID,JID=JAccID,JAccCode,JAccName,JDCName,JOpenQty=sum(JOpenQty),JOpenAmt=sum(JOpenAmt),  " & _
                                    "JOpenDebitAmt=case JDCID when 1 then sum(JOpenAmt) when -1 then 0.0 end, " & _
                                    "		 JOpenCreditAmt=case JDCID when 1 then 0.0 when -1 then sum(JOpenAmt) end , JDebitQty=0,JDebitAmt=0,JCreditQty=0,JCreditAmt=0,JDCID  	from	 " & _
                                    sOpenTableName & " 	 	where	JYear * 100 + JMonth =" & iFirstYM.ToString & "  " & sDeptCon & "  " & _
                                    " group by JAuxDeptID,JAccID,JAccName,JDCID,JDCName,JAccCode " & _
                                    "	 union all  select JAuxDeptID,JID=JAccID,JAccCode,JAccName,JDCName,JOpenQty=0,JOpenAmt=0,JOpenDebitAmt=0,JOpenCreditAmt=0, JDebitQty=sum(JDebitQty),JDebitAmt=sum(JDebitAmt), " & _
                                    "JCreditQty=sum(JCreditQty),JCreditAmt=sum(JCreditAmt) ,JDCID	 	 	 from 	" & sCurTableName & "	where	 (JYear * 100 + JMonth between " & iFirstYM.ToString & " and " & iLastYM.ToString & ")  " & sDeptCon & _
                                    "	 	  group by JAuxDeptID,JAccID,JAccCode,JAccName,JDCName,JDCID ) as TCruAcc left outer join TDepartment on TCruAcc.JAuxDeptID=TDepartment.JID"

      ' 61765 and 61767 share one query keyed on account and JAuxSupClientID. It uses the
      ' three-source join pattern with TSupClient as the lookup.
      Case 61765, 61767
        ' End columns come directly from TEndAcc, while opening columns are defaulted to zero with
        ' isnull. Signed and absolute forms are given for both opening and end amounts.
        oDTFledName.sRetFileName = "TCruAcc.JAccID,TCruAcc.JAccCode,TCruAcc.JAccName,TCruAcc.JID, JSupClientCode, JSupClientName, TCruAcc.JDCName, JOpenQty=isnull(JOpenQty,0), isnull(abs(JOpenAmt),0) as JOpenAmt,isnull(JOpenAmt,0) as JDCOpenAmt, JOpenDebitAmt=isnull(JOpenDebitAmt,0),  " & _
                                   "	 	JOpenCreditAmt=isnull(JOpenCreditAmt,0),JDebitQty, JDebitAmt, JCreditQty, JCreditAmt, " & _
                                   "	 	JEndQty, abs(JEndAmt) as JEndAmt,JEndAmt as JDCEndAmt, JEndDebitAmt, JEndCreditAmt  ,TCruAcc.JDCID  "

        ' TSupClient is inner-joined on TEndAcc.JID after TEndAcc was left-joined, so a row
        ' without a matching end-balance group is removed here as well. sJSupClientFunctionIDCon
        ' is appended right after that join condition, so its text becomes part of the join
        ' clause. The open, movement and end groups match on JID and JAccID only.
        oDTFledName.sRetTableName = " (select JAccID,JAccCode,JAccName,JID=JAuxSupClientID,JDCName,JOpenQty=sum(JOpenQty),JOpenAmt=sum(JOpenAmt), " & _
                                    "		 		JOpenDebitAmt=case JDCID when 1 then sum(JOpenAmt) when -1 then 0.0 end, " & _
                                    "		 		JOpenCreditAmt=case JDCID when 1 then 0.0 when -1 then sum(JOpenAmt) end   ,JDCID 	 	from	" & sOpenTableName & " 	 	where	JAuxSupClientID>0 and JYear * 100 + JMonth =" & iFirstYM.ToString & "  " & sAccID & _
                                    "  	group by JAccID,JAccCode,JAccName,JAuxSupClientID,JDCID,JDCName) as TOpen  	right outer join  	 " & _
                                    "	(select JAccID,JAccCode,JAccName,JDCName,JDCID,JID=JAuxSupClientID,JDebitQty=sum(JDebitQty),JDebitAmt=sum(JDebitAmt), " & _
                                    "		 		JCreditQty=sum(JCreditQty),JCreditAmt=sum(JCreditAmt) 	 	from 	" & sCurTableName & "	 	where	JAuxSupClientID>0 and (JYear * 100 + JMonth between " & iFirstYM.ToString & " and " & iLastYM.ToString & ") " & sAccID & _
                                    " 	group by JAccID,JAuxSupClientID,JAccCode,JAccName,JDCName,JDCID) as TCruAcc on TOpen.JID=TCruAcc.JID  and TOpen.JAccID=TCruAcc.JAccID 	left outer join 	 	(select JAccID,JID=JAuxSupClientID, JEndQty=sum(JEndQty), JEndAmt=sum(JEndAmt),  " & _
                                    "		 		JEndDebitAmt=case JDCID when 1 then sum(JEndAmt) when -1 then 0.0 end,  " & _
                                    "		 		JEndCreditAmt=case JDCID when 1 then 0.0 when -1 then sum(JEndAmt) end 	 	from 	" & sEndTableName & " 	 	where	JAuxSupClientID>0 and JYear * 100 + JMonth = " & iLastYM.ToString & "  " & sAccID & _
                                    "  	group by JAccID,JAuxSupClientID,JDCID) as TEndAcc on TCruAcc.JID=TEndAcc.JID  and TCruAcc.JAccID=TEndAcc.JAccID 	inner join  	TSupClient on TEndAcc.JID=TSupClient.JID " & sJSupClientFunctionIDCon

      ' 61766 and 61768 share one department-by-JAuxSupClientID query. It uses the union pattern,
      ' filtered in both halves by sSupClientCon and sJDeptCon.
      Case 61766, 61768
        ' JAuxSupClientID is returned under its own name next to the supplier-client code and
        ' name. End values are derived per row from opening plus movement.
        oDTFledName.sRetFileName = " TCruAcc.JDeptID,JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName,    TCruAcc.JAuxSupClientID,JSupClientCode,JSupClientName,TCruAcc.JID,TCruAcc.JAccCode,TCruAcc.JAccName, " & _
                                      "	TCruAcc.JDCName,JOpenQty=isnull(JOpenQty,0), isnull(abs(JOpenAmt),0) as JOpenAmt,isnull(JOpenAmt,0) as JDCOpenAmt, JOpenDebitAmt=isnull(JOpenDebitAmt,0),  " & _
                                      "	 	 	JOpenCreditAmt=isnull(JOpenCreditAmt,0),JDebitQty, JDebitAmt, JCreditQty, JCreditAmt, " & _
                                      "	 	 	JEndQty=JOpenQty+JDebitQty-JCreditQty,JEndAmt=abs(JOpenAmt+JDebitAmt-JCreditAmt),JDCEndAmt=JOpenAmt+JDebitAmt-JCreditAmt,JEndDebitAmt=JOpenDebitAmt+JDebitAmt,JEndCreditAmt=JOpenCreditAmt+JCreditAmt ,TCruAcc.JDCID "

        ' The department here comes from JAuxDeptID, renamed JDeptID, and not from a JDeptID
        ' column of the source. TSupClient is inner-joined with sJSupClientFunctionIDCon following
        ' its condition, then TDepartment is inner-joined, so rows missing either lookup are
        ' dropped. Output is ordered by department code, then JAuxSupClientID.
        oDTFledName.sRetTableName = "  (select JDeptID=JAuxDeptID,JAuxSupClientID,JID=JAccID,JAccCode,JAccName,JDCName,JDCID ,JOpenQty=sum(JOpenQty),JOpenAmt=sum(JOpenAmt), " & _
                                    "		JOpenDebitAmt=case JDCID when 1 then sum(JOpenAmt) when -1 then 0.0 end, " & _
                                    "		JOpenCreditAmt=case JDCID when 1 then 0.0 when -1 then sum(JOpenAmt) end,JDebitQty=0,JDebitAmt=0,JCreditQty=0,JCreditAmt=0  	from	" & sOpenTableName & " 	 	where	JYear * 100 + JMonth = " & iFirstYM.ToString & "  and JAuxSupClientID>0 " & sSupClientCon & sJDeptCon & _
                                    "	group by JAuxDeptID,JAuxSupClientID,JAccID,JAccName,JDCID,JDCName,JAccCode " & _
                                    "	union all 	select JDeptID=JAuxDeptID,JAuxSupClientID,JID=JAccID,JAccCode,JAccName,JDCName,JDCID,JOpenQty=0,JOpenAmt=0,JOpenDebitAmt=0,JOpenCreditAmt=0,JDebitQty=sum(JDebitQty),JDebitAmt=sum(JDebitAmt),  	JCreditQty=sum(JCreditQty),JCreditAmt=sum(JCreditAmt) 	 	 	from 	" & sCurTableName & "	 	 	where	(JYear * 100 + JMonth between " & iFirstYM.ToString & " and " & iLastYM.ToString & ") and JAuxSupClientID>0  " & sSupClientCon & sJDeptCon & _
                                    "	group by JAuxDeptID,JAuxSupClientID,JAccID,JAccCode,JAccName,JDCName,JDCID) as TCruAcc     inner join  TSupClient on TCruAcc.JAuxSupClientID=TSupClient.JID  " & sJSupClientFunctionIDCon & " inner join TDepartment on TCruAcc.JDeptID=TDepartment.JID order by TDepartment.JClassCode,TCruAcc.JAuxSupClientID "

    End Select
  End Sub

#End Region
End Class
