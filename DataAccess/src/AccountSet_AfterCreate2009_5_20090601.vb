' Upgrades the AccountSet database in one pass by sending a fixed series of SQL statements through
' the class's helper methods. For each report view it looks the name up in sysobjects, drops the
' object when found, and then issues a fresh CREATE VIEW. The period views limit current movements
' to the year and month stored in TSystemPara rows 41006 and 41007. Between the views it creates a
' table, inserts function, grid-column and page-setup rows, and adds columns that it then
' back-fills. It ends by rebuilding TSupClient.JPyCode through SystemShare.MnemonicCode and
' writing those rows back, so the order of the steps matters throughout.
Imports SystemShare
Partial Public Class AccountSet

    ''' <summary>
    ''' Each view follows the same three steps: look up the name in sysobjects, drop the object if
    ''' it is present, then create it as a separate command. SQL Server requires CREATE VIEW to be
    ''' the only statement in its batch, which is why the drop and the create are never joined into
    ''' one string.
    ''' </summary>
    Private Sub PAfterCreate2009_5_20090601()
        '替换视图VCurPayCollectAcc

        Dim flag As Boolean = PSelectDSWithTrans("sysobjects", " where name = 'VCurPayCollectAcc'").Tables(0).Rows.Count > 0
        ' The lookup matches any object in sysobjects named VCurPayCollectAcc, not only views.
        ' When Rows.Count is 0 the drop is skipped and the create below runs against a free name.
        If flag Then
            Dim SQL111 As String = " Drop View VCurPayCollectAcc"
            ' Dropping before the create lets the step run more than once: a second run finds the
            ' view, removes it and rebuilds it from the new text instead of failing on an existing
            ' name.
            PRunTransCmd(SQL111)
        End If
        ' Builds one row per year, month, department, supplier/client and JDeptAsSupClientID by
        ' summing a UNION ALL of opening rows and movement rows. Only the TPayCollectAcc branch
        ' carries JOpenAmt, and it has no date filter, so every stored period appears. Every
        ' movement branch is limited to the TSystemPara year (41006) and month (41007). JEndAmt is
        ' open + in - out per group: an opening of 100, inflow of 40 and outflow of 15 give 125.
        Dim SQL1 As String = " create  VIEW VCurPayCollectAcc " & _
                "                as select " & _
                "                JDeptID,JSupClientID,JYear,JMonth,JOpenAmt=sum(JOpenAmt)," & _
                "                JCurrentInAmt=sum(JCurrentInAmt), JCurrentOutAmt=sum(JCurrentOutAmt)," & _
                "                JEndAmt=sum(JOpenAmt)+sum(JCurrentInAmt)-sum(JCurrentOutAmt),JDeptAsSupClientID " & _
                "        from " & _
                "                    (select JDeptID,JSupClientID,JYear,JMonth,JOpenAmt," & _
                "                JCurrentInAmt=0.0,JCurrentOutAmt=0.0,JDeptAsSupClientID" & _
                "                      from TPayCollectAcc " & _
                "                  union all " & _
                "                     select JDeptID,JSupClientID=case when TStockIOBill.JBillType in (1106,1206) then 0 else JSupClientID end," & _
                "                     JYear=year(JBillDate),JMonth=month(JBillDate),JOpenAmt=0.0," & _
                "                    JCurrentInAmt=case TStockIOBill.JBillType when 1106 then -JBillAmt else JBillAmt end, " & _
                "                    JCurrentOutAmt=case TStockIOBill.JBillType when 1106 then -JEscrowAmt when 1201 then isnull(TPreCollect.JPreCollectAmt,0)+JEscrowAmt else JEscrowAmt end, " & _
                "                    JDeptAsSupClientID=case when TStockIOBill.JBillType in (1106,1206) then JSecondDeptID else 0 end " & _
                "                    from TStockIOBill " & _
                "                left outer join (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect group by JBillID,JBillType) as TPreCollect      " & _
                "		on TStockIOBill.JID =TPreCollect.JBillID and TStockIOBill.JBillType =TPreCollect.JBillType " & _
                "        where year(JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
                "                  and month(JBillDate)=(select JPara from TSystemPara where JID=41007) " & _
                "                    and JUseID>=0 and TStockIOBill.JBillType in (1101,1299,1106,1109,1201,1199,1206,1209) " & _
                "              union all " & _
                "                   select JDeptID,JSupClientID=JTransportID,JYear=year(JBillDate),JMonth=month(JBillDate), " & _
                "               JOpenAmt=0.0, " & _
                "                    JCurrentInAmt=case when JBillType in (1101,1299,1106,1109) then -JEscrowAmt else JEscrowAmt end, " & _
                "                    JCurrentOutAmt=0.0,JDeptAsSupClientID=0 " & _
                "                    from TStockIOBill " & _
                "                     where year(JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
                "                   and month(JBillDate)=(select JPara from TSystemPara where JID=41007) " & _
                "                    and JUseID>=0 and JBillType in (1101,1299,1106,1109,1201,1199,1206,1209) and JTransportID>0 " & _
                "                  union all " & _
                "                    select JDeptID,JSupClientID,JYear=year(JBillDate),JMonth=month(JBillDate),JOpenAmt=0.0, " & _
                "                    JCurrentInAmt=JBillAmt,JCurrentOutAmt=0.0,JDeptAsSupClientID=0 " & _
                "                     from TAdjBill " & _
                "                    where year(JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
                "                    and month(JBillDate)=(select JPara from TSystemPara where JID=41007) " & _
                "                    and JUseID>=0 and JBillType in (1404,1402) " & _
                "                  union all " & _
                "                    select JDeptID,JSupClientID=case when JBillType in (1507,1508) then 0 else JSupClientID end, " & _
                "                    JYear=year(JBillDate),JMonth=month(JBillDate),JOpenAmt=0.0,JCurrentInAmt=0.0, " & _
                "                    JCurrentOutAmt=case JBillType when 1507 then -JBillAmt else JBillAmt end, " & _
                "                    JDeptAsSupClientID=case when JBillType in (1507,1508) then JSupClientID else 0 end " & _
                "                    from TPayCollectBill " & _
                "                     where year(JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
                "                   and month(JBillDate)=(select JPara from TSystemPara where JID=41007) " & _
                "                    and JUseID>=0 and JBillType in (1501,1502,1507,1508) " & _
                "                  union all " & _
                "                    select TStock.JDeptID,TPosBill.JSupClientID,JYear=year(TPosBill.JBillDate), " & _
                "                    JMonth=month(TPosBill.JBillDate),JOpenAmt=0.0,JCurrentInAmt=TPosBill.JBillAmt, " & _
                "                    JCurrentOutAmt=0.0,JDeptAsSupClientID=0 " & _
                "                     from TPosBill " & _
                "                     left outer join TStock on TStock.JID=TPosBill.JStockID " & _
                "                 where year(TPosBill.JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
                "                    and month(TPosBill.JBillDate)=(select JPara from TSystemPara where JID=41007) " & _
                "                    and TPosBill.JSupClientID>0 " & _
                "                  union all " & _
                "                    select TStock.JDeptID,TPosBillHist.JSupClientID,JYear=year(TPosBillHist.JBillDate), " & _
                "                    JMonth=month(TPosBillHist.JBillDate),JOpenAmt=0.0,JCurrentInAmt=TPosBillHist.JBillAmt, " & _
                "                    JCurrentOutAmt=0.0,JDeptAsSupClientID=0 " & _
                "                     from TPosBillHist " & _
                "                     left outer join TStock on TStock.JID=TPosBillHist.JStockID " & _
                "                     where year(TPosBillHist.JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
                "                    and month(TPosBillHist.JBillDate)=(select JPara from TSystemPara where JID=41007) " & _
                "                    and TPosBillHist.JSupClientID>0 " & _
                "              union all " & _
                "              select JDeptID,JSupClientID, " & _
                "           	        JYear,JMonth,JOpenAmt=0.0,JCurrentInAmt=0.0, " & _
                "            	        JCurrentOutAmt, " & _
                "            	        JDeptAsSupClientID=0 " & _
                "       	        from  (select JDeptID,JSupClientID,JBillID, " & _
                "           	        JYear=year(JBillDate),JMonth=month(JBillDate),JOpenAmt=0.0,JCurrentInAmt=0.0, " & _
                "            	        JCurrentOutAmt=sum(JPreCollectAmt), " & _
                "            	        JDeptAsSupClientID=0 " & _
                "          	          from TPreCollect " & _
                "      	        left outer join TOrderBill on TOrderBill.JID =TPreCollect.JBillID and TOrderBill.JBillType =TPreCollect.JBillType " & _
                "       	        where year(JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
                "           	        and month(JBillDate)=(select JPara from TSystemPara where JID=41007) " & _
                "            	        and JUseID <>-1 and TOrderBill.JBillType in (1302) " & _
                "      	        group by JDeptID,JSupClientID,JBillID,JBillDate ) as a " & _
                "      ) as VCurrentPayCollectAcc " & _
                "        group by JYear,JMonth,JDeptID,JSupClientID,JDeptAsSupClientID     "
        ' In the TStockIOBill branch, type 1106 negates both amounts, and type 1201 adds the
        ' summed pre-collected amount to JEscrowAmt. Types 1106 and 1206 move the counterparty
        ' from JSupClientID to JDeptAsSupClientID via JSecondDeptID. TPreCollect is summed per
        ' JBillID and JBillType before the join, so a bill with several pre-collect rows still
        ' joins once. isnull turns a missing match into 0; otherwise null + JEscrowAmt would be
        ' null and drop out of the sum. POS rows take their department from TStock through
        ' JStockID.
        PRunTransCmd(SQL1)

        '替换视图VCurBankAcc
        flag = PSelectDSWithTrans("sysobjects", " where name = 'VCurBankAcc'").Tables(0).Rows.Count > 0
        ' Same existence check as above, now for VCurBankAcc. The flag variable is reused and
        ' overwritten before each test.
        If flag Then
            Dim SQL As String = " Drop VIEW VCurBankAcc"
            PRunTransCmd(SQL)
        End If

        ' Totals bank movements per bank, year and month for the TSystemPara period, on top of
        ' every TBankAcc opening row. Movement rows use JID=0, so sum(JID) equals the JID of the
        ' group's TBankAcc row when exactly one exists, and 0 when a bank has movements but no
        ' opening row. Each TBankTransBill appears twice: as inflow to JCollectBankID and as
        ' outflow to JPayBankID. A transfer of 500 therefore raises one bank's inflow and the
        ' other bank's outflow by 500 each.
        Dim SQL2 As String = "create VIEW VCurBankAcc " & _
            "    as select  JID=sum(JID),JBankID,JYear,JMonth,JOpenAmt=sum(JOpenAmt),JCurrentInAmt=sum(JCurrentInAmt), " & _
            "    JCurrentOutAmt=sum(JCurrentOutAmt),JEndAmt=sum(JOpenAmt)+sum(JCurrentInAmt)-sum(JCurrentOutAmt) " & _
            "    from " & _
            "            	(select JID,JBankID,JYear,JMonth,JOpenAmt,JCurrentInAmt=0.0,JCurrentOutAmt=0.0 " & _
            "            	from TBankAcc " & _
            "            	union all " & _
            "            	select JID=0,JBankID,JYear=year(JBillDate),JMonth=month(JBillDate),JOpenAmt=0.0, " & _
            "            	JCurrentInAmt=case when JOperationType in (2,4) then 0 when JOperationType  " & _
            "            	in (1,3) then JBillAmt end, " & _
            "            	JCurrentOutAmt=case when JOperationType in (1,3) then 0 when JOperationType  " & _
            "            	in (2,4) then JBillAmt end " & _
            "            	from TBankIOBill  " & _
            "            	where year(JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
            "            	and month(JBillDate)=(select JPara from TSystemPara where JID=41007) " & _
            "            	and JUseID > = 0 and JOperationType in (1,3,2,4)  " & _
            "             union all " & _
            "            	select JID=0,JBankID=JCollectBankID,JYear=year(JBillDate),JMonth=month(JBillDate),JOpenAmt=0.0, " & _
            "            	JCurrentInAmt=JBillAmt,JCurrentOutAmt=0.0 " & _
            "            	from TBankTransBill  " & _
            "            	where year(JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
            "            	and month(JBillDate)=(select JPara from TSystemPara where JID=41007) " & _
            "            	and JUseID > = 0 " & _
            "             union all " & _
            "            	select JID=0,JBankID=JPayBankID,JYear=year(JBillDate),JMonth=month(JBillDate),JOpenAmt=0.0, " & _
            "            	JCurrentInAmt=0.0,JCurrentOutAmt=JBillAmt " & _
            "            	from TBankTransBill  " & _
            "            	where year(JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
            "            	and month(JBillDate)=(select JPara from TSystemPara where JID=41007) " & _
            "            	and JUseID > = 0 " & _
            "             union all " & _
            "            	select JID=0,JBankID,JYear=year(JBillDate),JMonth=month(JBillDate),JOpenAmt=0.0, " & _
            "            	JCurrentInAmt=case when JBillType in (1501,1507) then 0 when JBillType  " & _
            "            	in (1502,1508) then JClrAmt end, " & _
            "            	JCurrentOutAmt=case when JBillType in (1502,1508) then 0 when JBillType  " & _
            "            	in (1501,1507) then JClrAmt end " & _
            "            	from TPayCollectBill " & _
            "            	where year(JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
            "            	and month(JBillDate)=(select JPara from TSystemPara where JID=41007) " & _
            "            	and JUseID > = 0 and JBillType in (1501,1507,1502,1508) and JBankID > 0 " & _
            "             union all " & _
            "            	select JID=0,TPayCollectAccGrid.JBankID,JYear=year(TPayCollectBill.JBillDate),JMonth=month(TPayCollectBill.JBillDate),JOpenAmt=0.0, " & _
            "            	JCurrentInAmt=case when TPayCollectBill.JBillType in (1501,1507) then 0 when TPayCollectBill.JBillType  " & _
            "            	in (1502,1508) then TPayCollectAccGrid.JGridAmt end, " & _
            "            	JCurrentOutAmt=case when TPayCollectBill.JBillType in (1502,1508) then 0 when TPayCollectBill.JBillType  " & _
            "            	in (1501,1507) then TPayCollectAccGrid.JGridAmt end " & _
            "            	from TPayCollectAccGrid " & _
            "            	left outer join TPayCollectBill on TPayCollectBill.JID=TPayCollectAccGrid.JBillID " & _
            "            	where year(TPayCollectBill.JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
            "            	and month(TPayCollectBill.JBillDate)=(select JPara from TSystemPara where JID=41007) " & _
            "            	and TPayCollectBill.JUseID > = 0 and TPayCollectBill.JBillType in (1501,1507,1502,1508) " & _
            "             union all " & _
            "            	select JID=0,JBankID,JYear=year(JBillDate),JMonth=month(JBillDate),JOpenAmt=0.0, " & _
            "            	JCurrentInAmt=case JBillType when 1503 then 0 when 1504 then JBillAmt end, " & _
            "            	JCurrentOutAmt=case JBillType when 1504 then 0 when 1503 then JBillAmt end " & _
            "            	from TIncomeExpensesBill " & _
            "            	where year(JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
            "            	and month(JBillDate)=(select JPara from TSystemPara where JID=41007) " & _
            "            	and JUseID > = 0 and JBillType in (1503 ,1504) and JBankID > 0 " & _
            "             union all " & _
            "            	select JID=0,JBankID,JYear=year(JBillDate),JMonth=month(JBillDate),JOpenAmt=0.0, " & _
            "            	JCurrentInAmt=case when JOperType in (0,3) then 0 when JOperType=2 then JBillAmt end, " & _
            "            	JCurrentOutAmt=case when JOperType=2 then 0 when JOperType in (0,3) then JBillAmt end " & _
            "            	from TInOneAccBill " & _
            "            	where year(JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
            "            	and month(JBillDate)=(select JPara from TSystemPara where JID=41007) " & _
            "            	and JUseID > = 0 and JBillType = 1601 and JOperType in (2,0,3) and JBankID > 0 " & _
            "           union all " & _
            "                  select JID=0,TShiftClrBill.JBankID,JYear=year(TShiftClrBill.JBillDate),JMonth=month(TShiftClrBill.JBillDate),JOpenAmt=0.0, " & _
            "            	JCurrentInAmt=TShiftRecordGrid.JClrAmt, " & _
            "            	JCurrentOutAmt=0.0" & _
            "            	from TShiftRecordGrid " & _
            "            	left outer join TShiftClrBill on TShiftClrBill.JID=TShiftRecordGrid.JShiftClrBillID " & _
            "            	where year(TShiftClrBill.JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
            "            	and month(TShiftClrBill.JBillDate)=(select JPara from TSystemPara where JID=41007) " & _
            "            	and TShiftClrBill.JUseID > = 0 and JBankID > 0 and JSettlementID =1 " & _
            "         union all " & _
            "         select JID=0,TPreCollect.JBankID,JYear=year(TOrderBill.JBillDate),JMonth=month(TOrderBill.JBillDate),JOpenAmt=0.0, " & _
            "            	JCurrentInAmt=TPreCollect.JPreCollectAmt, " & _
            "            	JCurrentOutAmt=0.0 " & _
            "            	from TPreCollect " & _
            "            	left outer join TOrderBill on TOrderBill.JID=TPreCollect.JBillID  and TOrderBill.JBillType=TPreCollect.JBilltype" & _
            "            	where year(TOrderBill.JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
            "            	and month(TOrderBill.JBillDate)=(select JPara from TSystemPara where JID=41007) " & _
            "            	and TOrderBill.JUseID <>-1 and TPreCollect.JBankID >0 " & _
            "        union all " & _
            "	     select JID=0,TPreCollect.JBankID,JYear=year(TStockIOBill.JBillDate),JMonth=month(TStockIOBill.JBillDate),JOpenAmt=0.0, " & _
            "            	JCurrentInAmt=TPreCollect.JPreCollectAmt, " & _
            "            	JCurrentOutAmt=0.0 " & _
            "            	from TPreCollect " & _
            "            	left outer join TStockIOBill on TStockIOBill.JID=TPreCollect.JBillID and TStockIOBill.JBillType=TPreCollect.JBillType" & _
            "           	where year(TStockIOBill.JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
            "            	and month(TStockIOBill.JBillDate)=(select JPara from TSystemPara where JID=41007) " & _
            "            	and TStockIOBill.JUseID > = 0 and TPreCollect.JBankID >0) " & _
            "    as VCurrentBankAcc " & _
            "    group by JYear,JMonth,JBankID  "
        ' The CASE expressions in the TBankIOBill, TPayCollectBill, TPayCollectAccGrid,
        ' TIncomeExpensesBill and TInOneAccBill branches have no ELSE. Each branch's WHERE keeps
        ' only the codes its CASE lists, so none of them yields null. Operation types 1 and 3
        ' count as inflow and 2 and 4 as outflow. Pre-collected amounts on order and stock bills
        ' count as inflow only when TPreCollect.JBankID is above 0.
        PRunTransCmd(SQL2)

        ''替换视图VAccRecList
        flag = PSelectDSWithTrans("sysobjects", " where name = 'VAccRecList'").Tables(0).Rows.Count > 0
        ' Checks for VAccRecList before recreating it. Unlike the two views above, this one has no
        ' period filter and lists every bill that passes its JUseID test.
        If flag Then
            Dim SQL6 As String = " Drop View VAccRecList"
            PRunTransCmd(SQL6)
        End If

        ' Produces one line per bill by unioning stock bills, their transporter rows, type 1402
        ' adjustment bills, current and history POS bills, pay/collect bills and order
        ' pre-collections. POS rows get JID=0, JBillType=1207 and a JBillCode cast from
        ' JSequenceID, because those tables provide no matching columns. In the transporter branch
        ' the roles swap: JSupClientID takes JTransportID and JClientID takes the original
        ' JSupClientID, so the summary names the other party. Order pre-collections use JUseID <>
        ' -1, while the other branches use JUseID >= 0.
        Dim SQL7 As String = "create  View VAccRecList " & _
                        "                        as select " & _
                        "                        TAccRecList.JID, " & _
                        "                       TAccRecList.JBillType,   " & _
                        "                        TAccRecList.JSecondDeptID,TAccRecList.JBillDate,TAccRecList.JBillCode," & _
                        "                  TAccRecList.JDeptID, " & _
                        "                  JDeptCode=TDepartMent.JClassCode,  " & _
                        "                   JDeptName=TDepartMent.JClassName, " & _
                        "                  TAccRecList.JSupClientID,  " & _
                        "                  JSupClientCode=TSupClient2.JSupClientCode," & _
                        "                  JSupClientName=TSupClient2.JSupClientName, " & _
                        "                       JMemo=TAccRecList.JMemo, " & _
                        "                        JSummary='['+isnull(TBillInfo.JName,'零售单据')+']'+isnull('['+TSupClient.JSupClientName+']','')" & _
                        "                         +isnull('['+TEmployee.JEmpName+']','')+TAccRecList.JMemo, " & _
                        "                        TAccRecList.JCurrentInAmt,TAccRecList.JCurrentOutAmt,JBalanceAmt=0.0 " & _
                        "                from " & _
                        "                           (select JID,JDeptID,JSupClientID,JSecondDeptID,JBillDate,JBillCode,TStockIOBill.JBillType, " & _
                        "                            JHandleID,JClientID=JTransportID,JMemo, " & _
                        "                           JCurrentInAmt=case TStockIOBill.JBillType when 1106 then -JBillAmt else JBillAmt end, " & _
                        "                            JCurrentOutAmt=case TStockIOBill.JBillType when 1106 then -JEscrowAmt " & _
                        "                                                                 when 1201 then isnull(TPreCollect.JPreCollectAmt,0)+ JEscrowAmt else JEscrowAmt end " & _
                        "                             from TStockIOBill " & _
                        "                              left outer join (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect group by JBillID,JBillType) as TPreCollect " & _
                        "             		on TStockIOBill.JID =TPreCollect.JBillID and TStockIOBill.JBillType =TPreCollect.JBillType " & _
                        "                      where JUseID>=0 and TStockIOBill.JBillType in (1106,1201,1199,1206,1209) " & _
                        "                      union all " & _
                        "                            select JID,JDeptID,JSupClientID=JTransportID,JSecondDeptID,JBillDate,JBillCode, " & _
                        "                            JBillType,JHandleID,JClientID=JSupClientID,JMemo, " & _
                        "                            JCurrentInAmt=case JBillType when 1106 then -JEscrowAmt else JEscrowAmt end,JCurrentOutAmt=0.0 " & _
                        "                            from TStockIOBill " & _
                        "                             where JUseID>=0 and JBillType in (1106,1201,1199,1206,1209) and JTransportID>0 " & _
                        "                      union all " & _
                        "                            select JID,JDeptID,JSupClientID,JSecondDeptID=0,JBillDate,JBillCode,JBillType,JHandleID, " & _
                        "                            JClientID=0,JMemo,JCurrentInAmt=JBillAmt,JCurrentOutAmt=0.0 " & _
                        "                             from TAdjBill " & _
                        "                             where JUseID>=0 and JBillType=1402 " & _
                        "                     union all " & _
                        "                            select JID=0,TStock.JDeptID,TPosBill.JSupClientID,JSecondDeptID=0,TPosBill.JBillDate, " & _
                        "                            JBillCode=cast(TPosBill.JSequenceID as varchar(20)),JBillType=1207,TPosBill.JHandleID, " & _
                        "                            JClientID=0,TPosBill.JMemo,JCurrentInAmt=TPosBill.JBillAmt,JCurrentOutAmt=0.0 " & _
                        "                             from TPosBill " & _
                        "                             left outer join TStock on TStock.JID=TPosBill.JStockID " & _
                        "                           where TPosBill.JSupClientID>0 " & _
                        "                          union all " & _
                        "                            select JID=0,TStock.JDeptID,TPosBillHist.JSupClientID,JSecondDeptID=0,TPosBillHist.JBillDate, " & _
                        "                            JBillCode=cast(TPosBillHist.JSequenceID as varchar(20)),JBillType=1207,TPosBillHist.JHandleID, " & _
                        "                            JClientID=0,TPosBillHist.JMemo,JCurrentInAmt=TPosBillHist.JBillAmt,JCurrentOutAmt=0.0 " & _
                        "                              from TPosBillHist " & _
                        "                             left outer join TStock on TStock.JID=TPosBillHist.JStockID " & _
                        "                             where TPosBillHist.JSupClientID>0 " & _
                        "                       union all " & _
                        "                            select JID,JDeptID,JSupClientID, " & _
                        "                            JSecondDeptID=case JBillType when 1502 then 0 else JSupClientID end, " & _
                        "                            JBillDate,JBillCode,JBillType,JHandleID,JClientID=0,JMemo,JCurrentInAmt=0.0, " & _
                        "                            JCurrentOutAmt=case JBillType when 1507 then -JBillAmt else JBillAmt end " & _
                        "                            from TPayCollectBill " & _
                        "                             where JUseID>=0 and JBillType in (1502,1507,1508)" & _
                        "                  union all " & _
                        "                            select torderbill.JID,JDeptID,JSupClientID,JSecondDeptID =0,JBillDate,JBillCode,torderbill.JBillType, " & _
                        "                            JHandleID,JClientID=0,JMemo, " & _
                        "                           JCurrentInAmt=0.0, " & _
                        "                            JCurrentOutAmt=JPreCollectAmt " & _
                        "             	from (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect where JBillType =1302 group by JBillID,JBillType) as TPreCollect " & _
                        "             	left outer join torderbill  " & _
                        "             	on TOrderBill.JID =TPreCollect.JBillID and TOrderBill.JBillType =TPreCollect.JBillType " & _
                        "                     where JUseID <>-1 " & _
                        "             ) as TAccRecList " & _
                        "                    left outer join TBillInfo on TAccRecList.JBillType=TBillInfo.JID " & _
                        "                    left outer join TEmployee on TEmployee.JID=TAccRecList.JHandleID " & _
                        "                    left outer join TSupClient on TSupClient.JID=TAccRecList.JClientID "
        ' TSupClient is joined a second time under the alias TSupClient2. The first join, on
        ' JClientID, feeds the bracketed name in JSummary; this one, on JSupClientID, supplies
        ' JSupClientCode and JSupClientName. SQL Server needs a distinct exposed name whenever the
        ' same table is joined twice.
        Dim SQL8 As String = "            left outer join TSupClient as TSupClient2 on TSupClient2.JID=TAccRecList.JSupClientID "
        ' Department code and name come from this left join on JDeptID. A bill whose department is
        ' not found still appears, with null JDeptCode and JDeptName.
        Dim SQL9 As String = "          left outer join TDepartMent on TDepartMent.JID=TAccRecList.JDeptID  "

        ' The three strings are concatenated into one statement, so SQL8 and SQL9 must keep their
        ' leading spaces to stay separate from the text before them. JSummary wraps each optional
        ' name in brackets inside isnull. Under the usual null-concatenation setting, a missing
        ' employee or client name therefore drops out completely instead of leaving empty
        ' brackets.
        PRunTransCmd(SQL7 & SQL8 & SQL9)


        'VSaleAccCompare
        flag = PSelectDSWithTrans("sysobjects", " where name = 'VSaleAccCompare'").Tables(0).Rows.Count > 0
        ' Same drop-if-present check, for VSaleAccCompare.
        If flag Then
            Dim SQL20 As String = " Drop View VSaleAccCompare"
            PRunTransCmd(SQL20)
        End If

        ' Lists goods amounts and collected amounts side by side per bill. Stock bills 1201 and
        ' 1199 add one row per grid line; adjustments, collections, pre-collections and
        ' transporter escrow come in as JGoodsID=0 rows. JGoodsPrice is the grid price times
        ' JDiscRate and JPreDescPrice is the undiscounted price, so a price of 10 at rate 0.9
        ' shows 9 and 10. For JGoodsID 0, the CASE columns blank out goods code, name, model and
        ' unit instead of showing nulls from the TGoods join.
        Dim SQL21 As String = " create  View VSaleAccCompare " & _
                      "                      	as select " & _
                      "                      	TSaleAccCompare.JID,TSaleAccCompare.JBillType,TSaleAccCompare.JDeptID, " & _
                      "                      	TSaleAccCompare.JSupClientID,TSaleAccCompare.JBillDate,TSaleAccCompare.JBillCode, " & _
                      "                      	JMemo=TSaleAccCompare.JMemo, " & _
                      "                      	JSummary='['+TBillInfo.JName+']'+case TSaleAccCompare.JHandleID when 0 then '' " & _
                      "                  	   else '['+TEmployee.JEmpName+']' end+TSaleAccCompare.JMemo, " & _
                      "                     	TSaleAccCompare.JGoodsID,JGoodsCode=case TSaleAccCompare.JGoodsID when 0 then '' else TGoods.JGoodsCode end, " & _
                      "                      	JGoodsName=case TSaleAccCompare.JGoodsID when 0 then '' else TGoods.JGoodsName end, " & _
                      "                      	JModel=case TSaleAccCompare.JGoodsID when 0 then '' else TGoods.JModel end, " & _
                      "                      	JUnit=case TSaleAccCompare.JGoodsID when 0 then '' else TGoods.JUnit end, " & _
                      "                     	TSaleAccCompare.JGoodsQty,TSaleAccCompare.JPreDescPrice,TSaleAccCompare.JGoodsPrice, " & _
                      "                     	TSaleAccCompare.JGoodsAmt,TSaleAccCompare.JCollectAmt,JBalanceAmt=0.0 " & _
                      "                              from " & _
                      "                               	( " & _
                      "                   select TStockIOBill.JID,TStockIOBill.JDeptID,TStockIOBill.JSupClientID, " & _
                      "                               	  TStockIOBill.JHandleID,TStockIOBill.JMemo,TStockIOGrid.JGoodsID,TStockIOBill.JBillDate, " & _
                      "                             	  TStockIOBill.JBillCode,TStockIOBill.JBillType,JGoodsQty=TStockIOGrid.JGridQty, " & _
                      "                              	  JGoodsPrice=TStockIOGrid.JGridPrice*TStockIOGrid.JDiscRate, " & _
                      "                          JPreDescPrice=TStockIOGrid.JGridPrice, " & _
                      "                          JGoodsAmt=TStockIOGrid.JGridAmt,JCollectAmt=0.0 " & _
                      "                             	  from TStockIOBill " & _
                      "                                	  left outer join  TStockIOGrid on TStockIOBill.JID=TStockIOGrid.JBillID " & _
                      "                               	  where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1201,1199) " & _
                      "                   	 union all " & _
                      "                                select JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,JBillType,JGoodsQty=0.0, " & _
                      "                              	  JGoodsPrice=0.0,JPreDescPrice=0.0,JGoodsAmt=JBillAmt,JCollectAmt=0.0 " & _
                      "                               	  from TAdjBill where TAdjBill.JUseID>=0 and TAdjBill.JBillType=1402 " & _
                      "                       union all " & _
                      "                  	 select JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,JBillType,JGoodsQty=0.0, " & _
                      "                                	 JGoodsPrice=0.0,JPreDescPrice=0.0,JGoodsAmt=0.0,JCollectAmt=JBillAmt " & _
                      "                                 	 from TPayCollectBill " & _
                      "                            	  where JUseID>=0 and JBillType=1502 " & _
                      "                                union all " & _
                      "                     	select TPosBill.JID,JDeptID=TStock.JDeptID, " & _
                      "                            	JSupClientID,JHandleID,JMemo,JGoodsID,JBillDate, " & _
                      "                            	JBillCode,JBillType,JGoodsQty, " & _
                      "                            	JGoodsPrice,JPreDescPrice=JGoodsPrice,JGoodsAmt,JCollectAmt=0.0 " & _
                      "                            	 from " & _
                      "                             	(select TPosBill.JID,JBillType=1207,JStockID,TPosBill.JSupClientID,TPosBill.JHandleID,JBillDate, " & _
                      "                            	JBillCode=CONVERT(varchar(20),JSequenceID), " & _
                      "                              	JMemo,TPosGrid.JGoodsID,JGoodsQty=TPosGrid.JGridQty,JGoodsPrice=TPosGrid.JPointSalePrice, " & _
                      "                            	JGoodsAmt=TPosGrid.JGridAmt " & _
                      "                               	 from TPosBill " & _
                      "                               	left outer join TPosGrid on TPosGrid.JBillID=TPosBill.JID " & _
                      "                            	where TPosBill.JSupClientID >0 " & _
                      "                            	union all " & _
                      "                               	select TPosBillHist.JBillID,JBillType=1207,JStockID,TPosBillHist.JSupClientID,TPosBillHist.JHandleID,JBillDate, " & _
                      "                            	JBillCode=CONVERT(varchar(20),JSequenceID), " & _
                      "                              	JMemo,TPosGridHist.JGoodsID,JGoodsQty=TPosGridHist.JGridQty,JGoodsPrice=TPosGridHist.JPointSalePrice, " & _
                      "                            	JGoodsAmt=TPosGridHist.JGridAmt " & _
                      "                               	 from TPosBillHist " & _
                      "                               	left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID " & _
                      "                            	where TPosBillHist.JSupClientID >0 " & _
                      "                            	) as TPosBill " & _
                      "                              	left outer join TStock on TStock.JID=TPosBill.JStockID " & _
                      "                    union all " & _
                      "                    select torderbill.JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,torderbill.JBillType, " & _
                      "                                  JGoodsQty=0.0,JPreDescPrice=0.0,JGoodsPrice=0.0,JGoodsAmt=0.0, " & _
                      "                               	JCollectAmt=JPreCollectAmt " & _
                      "                   	from (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect where JBillType =1302 group by " & _
                      "                                 JBillID,JBillType) as TPreCollect " & _
                      "                   	left outer join torderbill " & _
                      "                    	on TOrderBill.JID =TPreCollect.JBillID and TOrderBill.JBillType =TPreCollect.JBillType " & _
                      "                            Where JUseID <>-1 " & _
                      "          	 union all " & _
                      "                      select TStockIOBill.JID,JDeptID,TStockIOBill.JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,TStockIOBill.JBillType, " & _
                      "                                  JGoodsQty=0.0,JPreDescPrice=0.0,JGoodsPrice=0.0,JGoodsAmt=0.0, " & _
                      "                               	JCollectAmt=JPreCollectAmt " & _
                      "                   	from (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect where JBillType =1201 group by " & _
                      "                                 JBillID,JBillType) as TPreCollect " & _
                      "                   	left outer join TStockIOBill " & _
                      "                    	on TStockIOBill.JID =TPreCollect.JBillID and TStockIOBill.JBillType =TPreCollect.JBillType " & _
                      "                            Where JUseID >=0 " & _
                      "               	union all " & _
                      "                           select TStockIOBill.JID,JDeptID,TStockIOBill.JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,TStockIOBill.JBillType, " & _
                      "                                  JGoodsQty=0.0,JGoodsPrice=0.0,JPreDescPrice=0.0,JGoodsAmt=0.0, " & _
                      "                               	JCollectAmt=JEscrowAmt " & _
                      "                   	from TStockIOBill " & _
                      "                           Where JTransportID >0 and JUseID >=0 " & _
                      "            	 union all " & _
                      "                    select TStockIOBill.JID,JDeptID,TStockIOBill.JTransportID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,TStockIOBill.JBillType, " & _
                      "                                  JGoodsQty=0.0,JGoodsPrice=0.0,JPreDescPrice=0.0,JGoodsAmt=JEscrowAmt, " & _
                      "                               	JCollectAmt=0.0 " & _
                      "                  	from TStockIOBill " & _
                      "                           Where JTransportID >0 and JUseID >=0 " & _
                      "                     	) as TSaleAccCompare " & _
                      "                                left outer join TGoods on TSaleAccCompare.JGoodsID=TGoods.JID " & _
                      "                                          left outer join TBillInfo on TSaleAccCompare.JBillType=TBillInfo.JID " & _
                      "                                 left outer join TEmployee on TEmployee.JID=TSaleAccCompare.JHandleID        "
        ' UNION ALL matches columns by position, so the first branch's names win. The later
        ' branches that list JPreDescPrice before JGoodsPrice still line up because both values
        ' are 0.0 there. Every TStockIOBill with JTransportID above 0 yields two rows, whatever
        ' its bill type: a customer row with JCollectAmt=JEscrowAmt and a transporter row, keyed
        ' by JTransportID, with JGoodsAmt=JEscrowAmt.
        PRunTransCmd(SQL21)

        ''增加视图VLocalTranStockListBy1216FIFO—FIFO本地调拨
        Dim SQL31 As String = "CREATE VIEW VLocalTranStockListBy1216FIFO " & _
    "    as select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode,TStockIOBill.JBillType, " & _
    "    TStockIOBill.JDeptID,JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName, " & _
    " TStockIOBill.JStockID,TStockIOBill.JSecondDeptID, JSecondDeptCode=TSecondDepartment.JClassCode,JSecondDeptName=TSecondDepartment.JClassName, " & _
    "JMoveInStockID,TGoods.JClassID,    " & _
    " TStockIOGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit, " & _
    "    JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JMoveInPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end, TStockIOGrid.JGridAmt, " & _
    "    JOutGridAmt=TStockIOGrid.JGridAmt, TStockIOBill.JHandleID " & _
    "    from TStockIOBill " & _
    "    left outer join TStockIOGrid " & _
    "    on TStockIOGrid.JBillID=TStockIOBill.JID " & _
    "    left outer join TGoods  on TGoods.JID=TStockIOGrid.JGoodsID " & _
    "    inner join TDepartment on TStockIOBill.JDeptID =  TDepartment.JID  "
        ' The second department is joined under its own alias with a plain left join, so bills
        ' with no matching JSecondDeptID keep their row. The inner join on JDeptID above, by
        ' contrast, drops bills whose department is not found.
        Dim sql35 As String = " left  join TDepartment as TSecondDepartment on TStockIOBill.JSecondDeptID =  TSecondDepartment.JID   "
        ' Only bill type 1216 with JUseID of 0 or more is listed. When JMultiUnitID is above 0, 3
        ' units at JTransRate 12 become 36 and a JGridPrice of 24 becomes 2. The price division
        ' also requires JTransRate above 0, so a zero rate leaves the price unchanged instead of
        ' dividing by zero.
        Dim sql36 As String = " where TStockIOBill.JBillType in (1216) and TStockIOBill.JUseID >=0  "
        ' The three strings form a single CREATE VIEW statement; sql35 and sql36 begin with spaces
        ' so their keywords stay separated from the preceding text.
        PRunTransCmd(SQL31 & sql35 & sql36)
        '科目项目大类
        Dim sql37 As String = "create table TAccItem ( JID int primary key identity(1,1), JClassCode varchar(20), JClassName varchar(20), JParentID int, ) "
        ' Creates TAccItem with an identity key starting at 1 and stepping by 1, so inserts must
        ' leave JID out. JParentID is a plain int with no foreign key, so any parent link is kept
        ' only by the code that writes it.
        PRunTransCmd(sql37)

        ' Two inserts go in one batch, which is allowed because neither is a CREATE. The same
        ' value triple goes into tuserfunc and tusergroupfunc, and the VALUES lists are
        ' positional, so they follow each table's column order.
        Dim sql38 As String = "insert tuserfunc values(1,30210,35010) insert tusergroupfunc values(1,30210,35010) "
        PRunTransCmd(sql38)
        '明细表列
        Dim sql39 As String = "insert tuserfunc values(1,61771,35050) insert tuserfunc values(1,61771,35051) insert tuserfunc values(1,61771,35060) insert tusergroupfunc values(1,61771,35050) insert tusergroupfunc values(1,61771,35051) insert tusergroupfunc values(1,61771,35060) insert tuserfunc values(1,61772,35050) insert tuserfunc values(1,61772,35051) insert tuserfunc values(1,61772,35060) insert tusergroupfunc values(1,61772,35050) insert tusergroupfunc values(1,61772,35051) insert tusergroupfunc values(1,61772,35060) "
        ' Inserts the values 35050, 35051 and 35060 under both 61771 and 61772 into both tuserfunc
        ' and tusergroupfunc, twelve inserts in all. 61771 and 61772 are also the ids on which the
        ' TBodyCol and tpagesetup rows below are keyed.
        PRunTransCmd(sql39)
        Dim sql40 As String = "insert TBodyCol values(61771,10,'JItemCode','项目编码','',25,1,1,0) insert TBodyCol values(61771,20,'JItemName','项目名称','',40,1,1,0) insert TBodyCol values(61771,30,'JOpenAmt','期初金额','',25,1,1,0) insert TBodyCol values(61771,40,'JDebitAmt','本期借方金额','',25,1,1,0) insert TBodyCol values(61771,50,'JCreditAmt','本期贷方金额','',25,1,1,0) insert TBodyCol values(61771,60,'JEndAmt','期末余额','',25,1,1,0) insert TBodyCol values(61771,70,'JOpenDCName','方向','',10,1,1,0) insert TBodyCol values(61771,80,'JEndDCName','方向','',10,1,1,0) "
        ' Defines eight grid columns for 61771, ordered 10 to 80. The VALUES lists are positional
        ' and must match TBodyCol's column order.
        PRunTransCmd(sql40)
        Dim sql41 As String = "insert TBodyCol values(61772,10,'JAccCode','科目编码','',25,1,1,0) insert TBodyCol values(61772,20,'JAccName','科目名称','',40,1,1,0) insert TBodyCol values(61772,30,'JOpenAmt','期初金额','',25,1,1,0) insert TBodyCol values(61772,40,'JDebitAmt','本期借方金额','',25,1,1,0) insert TBodyCol values(61772,50,'JCreditAmt','本期贷方金额','',25,1,1,0) insert TBodyCol values(61772,60,'JEndAmt','期末余额','',25,1,1,0) insert TBodyCol values(61772,70,'JOpenDCName','方向','',10,1,1,0) insert TBodyCol values(61772,80,'JEndDCName','方向','',10,1,1,0) "
        ' 61772 gets the same eight columns, widths and flags, except that the first two fields
        ' are JAccCode and JAccName instead of JItemCode and JItemName.
        PRunTransCmd(sql41)
        '页面设置
        Dim sql42 As String = "insert tpagesetup values(61771,'A4',0,150,150,200,200) insert tpagesetup values(61772,'A4',0,150,150,200,200) "
        ' Adds one tpagesetup row for each of 61771 and 61772, with identical values, so both ids
        ' get the same settings.
        PRunTransCmd(sql42)
        '列名
        Dim sql43 As String = "update tbodycol set jsystemname='机构/个人/客户/供应商/项目', jcustomname='机构/个人/客户/供应商/项目',jcolumnwidth=65 where jfunctionid=30770 and jfieldname='JAuxiliaty' "
        ' Changes an existing TBodyCol row matched by jfunctionid 30770 and field name JAuxiliaty,
        ' setting both display names and a width of 65. If no row matches, nothing changes.
        PRunTransCmd(sql43)
        'VSaveCardFillAmt
        Dim SQL44 As String
        ' SQL44 is declared without a value and filled twice: first with the drop text when
        ' needed, then with the create text.
        flag = PSelectDSWithTrans("sysobjects", " where name = 'VSaveCardFillAmt'").Tables(0).Rows.Count > 0
        If flag Then
            SQL44 = " Drop View VSaveCardFillAmt"
            PRunTransCmd(SQL44)
        End If
        ' Computes one balance row per stored-value card. The opening comes from TSaveCard and
        ' inflow from TSaveBill rows with JCardType 1. Outflow comes from POS collection lines in
        ' the current and history tables paid through the settlement whose JMarkID is 1, plus card
        ' type 1 consumption bills. JEndFillAmt is open + in - out: an opening of 50, fills of 200
        ' and spending of 120 give 130. The TPosSettlement subqueries must return at most one row;
        ' with none, no POS line counts.
        SQL44 = "create view VSaveCardFillAmt " & _
                "                            as " & _
                "                            SELECT TSaveCard.JSaveCardCode, TSaveCard.JSaveCardName,  " & _
                "                            TMemCardAmt1.* " & _
                "                            FROM (SELECT JID, SUM(JOpenAmt) AS JOpenAmt, SUM(JInFillAmt) AS JInFillAmt,  " & _
                "                            SUM(JOutFillAmt) AS JOutFillAmt, JEndFillAmt = SUM(JOpenAmt)  " & _
                "                            + SUM(JInFillAmt) - SUM(JOutFillAmt) " & _
                "                            FROM (SELECT TSaveCard.JID, JOpenAmt, JInFillAmt = 0.0, JOutFillAmt =0.0, " & _
                "                             JEndFillAmt = 0.0 " & _
                "                            FROM TSaveCard " & _
                "                          UNION ALL " & _
                "                            SELECT TSaveBill.JSaveCardID AS JID, JOpenAmt = 0.0,  " & _
                "                                JInFillAmt = SUM(JBillAmt), JOutFillAmt = 0.0, JEndFillAmt = 0.0 " & _
                "                            FROM TSaveBill LEFT OUTER JOIN  " & _
                "                               TSaveCard ON TSaveBill.JSaveCardID = TSaveCard.JID " & _
                "                            WHERE TSaveBill.JCardType = 1 " & _
                "                            GROUP BY TSaveBill.JSaveCardID " & _
                "                          UNION ALL " & _
                "                 	select JSaveCardID as JID,JOpenAmt=0.0,JInFillAmt=0.0,JOutFillAmt=sum(JCollectAmt),JEndFillAmt=0.0 " & _
                "                     	from 	 " & _
                "                   	  ( " & _
                "                          select * from TPosCollectGrid " & _
                "                    	   Where JSettlementID =(select JID from TPosSettlement where JMarkID=1) " & _
                "                    	   union all " & _
                "                    	   select * from TPosCollectGridHist " & _
                "                    	   Where JSettlementID =(select JID from TPosSettlement where JMarkID=1 ) " & _
                "                        ) as Tmp1 " & _
                "                     	group by JSaveCardID" & _
                "                             UNION ALL " & _
                "                          SELECT JCustomID as JID , JOpenAmt =0 , JInFillAmt =0 ,  " & _
                "                               case JPayType when 1 then 0 else sum(JConsumeAmt) end AS JOutFillAmt,  " & _
                "                               EndFillAmt = 0.0  FROM TMemberConsumeBill where JCardType =1 " & _
                "                            GROUP BY JCustomID,JPayType)  AS TMemCardAmt " & _
                "                           GROUP BY JID) as TMemCardAmt1 LEFT OUTER JOIN  " & _
                "                          TSaveCard ON TMemCardAmt1.JID = TSaveCard.JID  "
        ' Consumption bills are grouped by JCustomID and JPayType so the CASE can zero out
        ' JPayType 1 while other pay types add their summed JConsumeAmt. The outer left join to
        ' TSaveCard supplies card code and name. The two POS grids are unioned with select *,
        ' which needs both tables to share the same column count and order.
        PRunTransCmd(SQL44)

        '增加表TPosGrid字段JTransRate(换算率)
        Dim SalSql1 As String = "if not exists(select id from syscolumns where name = 'JTransRate' and id = (select id from sysobjects where name = 'tPosGrid')) " & _
                        " alter table TPosGrid Add JTransRate decimal(18,6) default 0"
        ' The syscolumns test makes a rerun skip the ALTER. The column is added in its own command
        ' because SQL Server compiles a whole batch first and would reject an UPDATE naming a
        ' column that the same batch adds.
        PRunTransCmd(SalSql1)
        Dim SalSql2 As String = "Update TPosGrid Set JTransRate =1 where JMultiUnitID=0"
        ' Single-unit lines (JMultiUnitID=0) get a rate of 1.
        PRunTransCmd(SalSql2)
        Dim SalSql3 As String = "  update tPosGrid set JTransRate=isnull(TMultiUnit.JTransRate,1) from tposgrid left outer join TMultiUnit on tPosGrid.JMultiUnitID=TMultiUnit.JID where JMultiUnitID>0"
        ' Multi-unit lines copy their rate from TMultiUnit, falling back to 1 when no unit row
        ' matches. Lines whose JMultiUnitID is neither 0 nor above 0 are touched by neither
        ' update.
        PRunTransCmd(SalSql3)

        Dim SalSqlHist1 As String = "if not exists(select id from syscolumns where name = 'JTransRate' and id = (select id from sysobjects where name = 'TPosGridHist')) " & _
                       " alter table TPosGridHist  Add JTransRate decimal(18,6) default 0"
        ' Repeats the column add and back-fill for TPosGridHist: rate 1 where JMultiUnitID is 0,
        ' the TMultiUnit rate or 1 otherwise.
        PRunTransCmd(SalSqlHist1)
        Dim SalSqlHist2 As String = "Update TPosGridHist  Set JTransRate =1 where JMultiUnitID=0"
        ' Only these two history-table updates pass 300 as a second argument to PRunTransCmd.
        PRunTransCmd(SalSqlHist2, 300)
        Dim SalSqlHist3 As String = "  update TPosGridHist  set JTransRate=isnull(TMultiUnit.JTransRate,1) from TPosGridHist  left outer join TMultiUnit on TPosGridHist.JMultiUnitID=TMultiUnit.JID where JMultiUnitID>0"
        PRunTransCmd(SalSqlHist3, 300)
        '期初余额结转
        Dim sql45 As String = "alter table TAutoAccBillDefine add JAux1 int default 0 "
        ' Adds JAux1 with a default of 0. In SQL Server, rows that already exist get null in a new
        ' nullable column, because the default fills them only for NOT NULL columns or WITH
        ' VALUES. The update that follows sets them all to 0.
        PRunTransCmd(sql45)
        Dim sql46 As String = "update TAutoAccBillDefine set JAux1=0 "
        PRunTransCmd(sql46)
        '科目明细表
        Dim sql47 As String = "insert tbodycol values(61751,140,'JYearDebitQty','累计借方数量','',20,1,1,0) insert tbodycol values(61751,150,'JYearDebitAmt','累计借方金额','',25,1,1,0) insert tbodycol values(61751,160,'JYearCreditQty','累计贷方数量','',20,1,1,0) insert tbodycol values(61751,170,'JYearCreditAmt','累计贷方金额','',25,1,1,0) "
        ' Adds four year-to-date debit and credit columns, quantity and amount, under 61751,
        ' ordered 140 to 170.
        PRunTransCmd(sql47)
        '部分视图名称和内容有调整,修改视图VStockIOGridAux
        flag = PSelectDSWithTrans("sysobjects", " where name = 'VStockIOGridAux'").Tables(0).Rows.Count > 0
        ' Same drop-if-present check, before rebuilding VStockIOGridAux.
        If flag Then
            Dim SQL510 As String = " Drop View VStockIOGridAux"
            PRunTransCmd(SQL510)
        End If
        ' Lists each TStockIOGridAux row with the code and name of its two auxiliary attributes,
        ' joining TGoodsAuxAtt twice under separate aliases. An attribute id of 0 yields empty
        ' strings through the CASE, while a non-zero id with no match gives null. JAttOrderID
        ' comes only from the second attribute and is 0 when that join finds nothing.
        Dim sql48 As String = "create view VStockIOGridAux " & _
                        " as " & _
                        " select   TStockIOGridAux.JID, " & _
                        " TStockIOGridAux.JBillID,  " & _
                        " TStockIOGridAux.JGoodsID," & _
                        " TStockIOGridAux.JAuxAttID1," & _
                        " TStockIOGridAux.JAuxAttID2,  " & _
                        " TStockIOGridAux.JAuxQty,  " & _
                        " JClassCode1=case TStockIOGridAux.JAuxAttID1 when 0 then '' else TGoodsAuxAtt1.JClassCode end," & _
                        " JClassName1=case TStockIOGridAux.JAuxAttID1 when 0 then '' else TGoodsAuxAtt1.JClassName end," & _
                        " JClassCode2=case TStockIOGridAux.JAuxAttID2 when 0 then '' else TGoodsAuxAtt2.JClassCode end, " & _
                        " JClassName2=case TStockIOGridAux.JAuxAttID2 when 0 then '' else TGoodsAuxAtt2.JClassName end," & _
                        " JAttOrderID=ISNULL(TGoodsAuxAtt2.JAttOrderID,0)" & _
                        " From TStockIOGridAux " & _
                        " LEFT OUTER JOIN TGoodsAuxAtt as TGoodsAuxAtt1 on TStockIOGridAux.JAuxAttID1= TGoodsAuxAtt1.JID " & _
                        " LEFT OUTER JOIN TGoodsAuxAtt as TGoodsAuxAtt2 on TStockIOGridAux.JAuxAttID2= TGoodsAuxAtt2.JID "
        PRunTransCmd(sql48)


        '增加TSupClient表拼音码字段
        Dim sql49 As String = "if exists (Select * From sysobjects where name ='TSupClient') If Not Exists (SELECT * FROM syscolumns WHERE name = 'JPyCode' and id = (Select id From sysobjects where name ='TSupClient')) ALTER TABLE TSupClient ADD JPyCode varchar(60) DEFAULT ''"
        ' The outer IF skips the whole step when TSupClient does not exist. The inner IF adds
        ' JPyCode only when syscolumns has no such column for that table, so a rerun leaves the
        ' table unchanged.
        PRunTransCmd(sql49)


        Dim sql50 As String
        ' Clears JPyCode on every supplier, so every row read into ds3 below starts empty,
        ' including rows that held a value before.
        sql50 = "update TSupClient set JPyCode =''"
        PRunTransCmd(sql50)
        Dim ds2 As New DataSet
        Dim ds3 As DataSet
        Dim MnemonicCode As New SystemShare.MnemonicCode
        ' Reads only JID, JSupClientName and JPyCode, the same column list later passed to
        ' PUpDateTableByTrans, so the DataSet and the write-back agree on columns.
        ds3 = PSelectDSWithTrans("TSupClient", "JID,JSupClientName,JPyCode", "")
        ' TMnemonicCode is loaded with all its columns and passed to the batch call as its lookup
        ' table.
        ds2 = PSelectDSWithTrans("TMnemonicCode", " * ", "")
        ' PSetMnemonicCodeByBatch receives the supplier table, the source column JSupClientName,
        ' the TMnemonicCode table and the target column JPyCode. Whatever it writes into ds3's
        ' rows is what the next call saves.
        MnemonicCode.PSetMnemonicCodeByBatch(ds3.Tables(0), "JSupClientName", ds2.Tables(0), "JPyCode")
        ' Writes ds3 back to TSupClient with the column list it was read with. This must run after
        ' the batch call, because until then every JPyCode in ds3 is still empty.
        PUpDateTableByTrans(ds3, "TSupClient", "JID,JSupClientName,JPyCode", "")

    End Sub
End Class
