' Part of the AccountSet class that holds three database upgrade steps, each sending fixed T-SQL
' through PRunTransCmd and using PSelectDSWithTrans to look up sysobjects. A view is replaced by
' checking sysobjects for its name, dropping it if a row comes back, and then creating it again,
' because CREATE VIEW fails when the name is already taken. The steps also grant
' function/operation rows in tuserfunc and tusergroupfunc, copy column layouts in tbodycol from
' one function id to another, and add tpagesetup rows. Inside a method the order of statements
' matters: views that read other views are created after them, and the account-balance views form
' a chain from voucher lines to period totals to a history-plus-current gather.
Partial Public Class AccountSet

    ''' <summary>
    ''' Rebuilds the shift-record browse view, then grants the new function id to user 1 and user
    ''' group 1, copies its column layout and adds its page setup.
    ''' </summary>
    Private Sub PAfterCreate2009_2_20090413()
        Dim strSql As String = ""
        ' Drop-and-recreate pattern: any row from sysobjects with this name means the view exists
        ' and must be dropped before the CREATE below can succeed.
        Dim dsTmp As DataSet = PSelectDSWithTrans("sysobjects", " where name = 'VShiftRecordBrow'")
        If dsTmp.Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VShiftRecordBrow"
            PRunTransCmd(strSql)
        End If

        ' Joins each shift bill to its grid rows, settlements, its machine's stock (through the
        ' TPosPara row with JParaOrderID = 1), department, input user and second operator.
        ' JDebitAmt and JCreditAmt split the settle/clear difference so at most one of them is
        ' non-zero. For example, settle 100 and clear 120 give debit 20 and credit 0, settle 120
        ' and clear 100 give debit 0 and credit 20, and equal amounts give 0 for both. The final
        ' filter on JShiftClrBillID drops bills that have no grid row, because the left join
        ' leaves that column NULL for them.
        strSql = "create view VShiftRecordBrow " & _
                    "      as  " & _
                    " SELECT TShiftRecordGrid.JID, TShiftRecordBill.JID AS JBillID, " & _
                    "            TShiftRecordGrid.JShiftClrBillID, " & _
                    "            TShiftRecordBill.JInputrID AS JPosOperatorID, ISNULL(TUser.JUserCode, '') " & _
                    "            AS JPosOperatorCode, ISNULL(TUser.JUserName, '') AS JPosOperatorName, " & _
                    "            TShiftRecordBill.JMachineID, VPosPara.JStockID, ISNULL(TStock.JDeptID, 0) " & _
                    "            AS JDeptID, ISNULL(TDepartment.JClassName, '') AS JDeptName, " & _
                    "            TShiftRecordBill.JShiftCode, TShiftRecordGrid.JSettlementID, " & _
                    "            ISNULL(TPosSettlement.JClassName, '') AS JSettlementName, " & _
                    "            TShiftRecordGrid.JSaleType,TShiftRecordBill.JCollectCashAmt, " & _
                    "            case TShiftRecordGrid.JSaleType when  0 then '售货'  when  1 then '售卡' when  2 then '充值' else '' end as JSaleTypeName, " & _
                    "            TShiftRecordGrid.JSettleAmt, TShiftRecordGrid.JClrAmt, " & _
                    "            CASE WHEN TShiftRecordGrid.JSettleAmt > TShiftRecordGrid.JClrAmt THEN 0 ELSE TShiftRecordGrid.JClrAmt " & _
                    "            - TShiftRecordGrid.JSettleAmt END AS JDebitAmt, " & _
                    "            CASE WHEN TShiftRecordGrid.JSettleAmt < TShiftRecordGrid.JClrAmt THEN 0 ELSE TShiftRecordGrid.JSettleAmt " & _
                    "            - TShiftRecordGrid.JClrAmt END AS JCreditAmt, TShiftRecordGrid.JMemo, " & _
                    "            TShiftRecordGrid.JPosOperatorID2, TShiftRecordGrid.JTeamDescID, " & _
                    "            JPosOperatorName2 =case TShiftRecordGrid.JPosOperatorID2 when 0 then '' else TPosOperater2.JUserName end, " & _
                    "         TShiftRecordBill.JOpenAmt, TShiftRecordBill.JBeginTime, " & _
                    "            TShiftRecordBill.JEndTime, ISNULL(TShiftClrBill.JInputrID, 0) AS JInputrID, " & _
                    "            ISNULL(TShiftClrBill.JUseID, 0) AS JUseID " & _
                    "           FROM (TShiftRecordBill LEFT OUTER JOIN " & _
                    "           TShiftRecordGrid ON TShiftRecordBill.JID = TShiftRecordGrid.JBillID " & _
                    "            LEFT OUTER JOIN TPosSettlement ON " & _
                    "            TShiftRecordGrid.JSettlementID = TPosSettlement.JID LEFT OUTER JOIN " & _
                    "               (SELECT JPara AS JStockID, JMachineID, JParaOrderID " & _
                    "              FROM TPosPara " & _
                    "              WHERE JParaOrderID = 1) VPosPara ON " & _
                    "            TShiftRecordBill.JMachineID = VPosPara.JMachineID LEFT OUTER JOIN " & _
                    "           TStock ON TStock.JID = VPosPara.JStockID LEFT OUTER JOIN " & _
                    "           TDepartment ON TDepartment.JID = TStock.JDeptID LEFT OUTER JOIN " & _
                    "           TUser ON TUser.JID = TShiftRecordBill.JInputrID " & _
                    "          LEFT OUTER JOIN TUser as TPosOperater2 ON TPosOperater2.JID =  TShiftRecordGrid.JPosOperatorID2 " & _
                    "          LEFT OUTER JOIN " & _
                    "           TShiftClrBill ON TShiftRecordGrid.JShiftClrBillID = TShiftClrBill.JID ) " & _
                    "           where JShiftClrBillID is not null  "
        PRunTransCmd(strSql)

        ' Several INSERT statements go in one batch; each grants one operation id on the function
        ' for user 1 and group 1, with values matched to the columns by position.
        strSql = "insert into tuserfunc values(1,61763,35050) " & _
                 "insert into tuserfunc values(1,61763,35051) " & _
                 "insert into tuserfunc values(1,61763,35060) " & _
                 "insert into tusergroupfunc values(1,61763,35050) " & _
                 "insert into tusergroupfunc values(1,61763,35051) " & _
                 "insert into tusergroupfunc values(1,61763,35060) "
        PRunTransCmd(strSql)

        ' INSERT ... SELECT copies every tbodycol row of the source function id, replacing only
        ' JFunctionID. The new function therefore shows the same columns, widths and print/display
        ' flags as the source.
        strSql = "insert tbodycol select JFunctionID=61763, JNameNumber,JFieldName,JSystemName, JCustomName,JColumnWidth,JIsPrint, " & _
                 "JIsDisp,JTextAlignID from tbodycol where JFunctionID=61753 "
        PRunTransCmd(strSql)

        ' Positional insert: the function id comes first, followed by paper name and the numeric
        ' page settings, in tpagesetup's column order.
        strSql = "insert tpagesetup values(61763,'A4',1,150,150,200,200) "
        PRunTransCmd(strSql)
    End Sub
    ''' <summary>
    ''' Sets up a second function id from an existing one's layout. Every statement is guarded by IF
    ''' NOT EXISTS, so running the step again after it has succeeded inserts nothing.
    ''' </summary>
    Private Sub PAfterCreate2009_4_20090420()
        Dim strSql As String = ""

        ' The guard checks only the target id, so the copy runs once. If the source id has no
        ' rows, nothing is inserted and a later run would try the copy again.
        strSql = "if not exists(select * from tbodycol where JFunctionID=61525) " & _
                 "insert tbodycol select JFunctionID=61525,JNameNumber,JFieldName, " & _
                 "JSystemName,JCustomName,JColumnWidth, " & _
                 "JIsPrint,JIsDisp,JTextAlignID from tbodycol where jfunctionid= 61524 "
        PRunTransCmd(strSql)

        strSql = "if not exists(select * from tpagesetup where JReportID=61525) " & _
                 "insert tpagesetup values(61525,'A4',0,150,150,200,200) "
        PRunTransCmd(strSql)

        ' One guard covers the whole BEGIN...END block: the tusergroupfunc inserts run only when
        ' tuserfunc has no row for this function, whatever tusergroupfunc already holds.
        strSql = "if not exists(select * from tuserfunc where JFunctionID=61525) " & _
                 "begin " & _
                 "insert tuserfunc values(1,61525,35050) " & _
                 "insert tuserfunc values(1,61525,35051) " & _
                 "insert tuserfunc values(1,61525,35060) " & _
                 "insert tusergroupfunc values(1,61525,35050) " & _
                 "insert tusergroupfunc values(1,61525,35051) " & _
                 "insert tusergroupfunc values(1,61525,35060) " & _
                 "end "
        PRunTransCmd(strSql)
    End Sub
    ''' <summary>
    ''' Adds a quantity column definition and rights, creates the multi-column account tables and
    ''' views, and rebuilds the voucher-list and account-balance view chain. Views that select from
    ''' other views are rebuilt after them: VCurVoucherList first, then the accumulators and
    ''' balances built on it, then the gathers.
    ''' </summary>
    Private Sub PAfterCreate2009_5_20090501()
        Dim strSql As String
        ' The nine positional values follow tbodycol's column order: JFunctionID, JNameNumber,
        ' JFieldName, JSystemName, JCustomName, JColumnWidth, JIsPrint, JIsDisp, JTextAlignID.
        strSql = " insert TBodyCol values(1701,50,'JDebitQty','数量','数量',40,1,1,0)"
        PRunTransCmd(strSql)

      
        Dim dsTmp As DataSet = PSelectDSWithTrans("sysobjects", " where name = 'vposclient'")
        If dsTmp.Tables(0).Rows.Count > 0 Then
            strSql = " Drop View vposclient"
            PRunTransCmd(strSql)
        End If
        ' Although the join is LEFT OUTER from TSupplyDept, the WHERE conditions on TSupClient
        ' columns reject rows with no matching client. Only department-client pairs whose client
        ' has JFunctionID 30700 and JNoUse 0 remain.
        strSql = "create view VPosClient as select TSupClient.JID,TSupClient.JSupClientCode,TSupClient.JSupClientName," & _
                  " TSupplyDept.JDeptID from TSupplyDept left outer join TSupClient on TSupClient.JID=TSupplyDept.JSupplyID" & _
                  " where TSupClient.JFunctionID=30700  and TSupClient.JNoUse =0"
        PRunTransCmd(strSql)

        ' Each grant is checked on its full key (user or group, function, operation) before
        ' inserting, so existing rights are left alone and reruns add no duplicates.
        strSql = "if not exists(select * from tuserfunc where juserid=1 and jfunctionid=30775 and joperationid=35020) insert into tuserfunc values(1,30775,35020)  "
        PRunTransCmd(strSql)
        strSql = "if not exists( select * from TUserGroupFunc where jusergroupid=1 and jfunctionid=30775 and joperationid=35020)  insert into TUserGroupFunc values(1,30775,35020)   "
        PRunTransCmd(strSql)
        strSql = "if not exists(select * from tuserfunc where juserid=1 and jfunctionid=30775 and joperationid=35030)  insert into tuserfunc values(1,30775,35030)   "
        PRunTransCmd(strSql)
        strSql = "if not exists( select * from TUserGroupFunc where jusergroupid=1 and jfunctionid=30775 and joperationid=35030)  insert into TUserGroupFunc values(1,30775,35030)   "
        PRunTransCmd(strSql)

        ' Header table for a multi-column account definition: one row per department/account pair
        ' with a name and memo, keyed by an identity JID.
        strSql = "create table TAccMultiColBill ( JID int IDENTITY primary key," & _
                 " JDeptID int default 0, JAccID int default 0," & _
                 " JMultiColName varchar(60) default '' ," & _
                 " JMemo varchar(300) default '' ) "
        PRunTransCmd(strSql)
        ' Detail rows hang off TAccMultiColBill through JBillID with ON DELETE CASCADE, so
        ' deleting a header removes its rows. For the same reason the header table must be created
        ' before this one.
        strSql = "create table TAccMultiColGrid ( JID int IDENTITY primary key," & _
                 " JBillID int   REFERENCES TAccMultiColBill(JID) ON DELETE CASCADE " & _
                 " DEFAULT 0, JAccID int default 0," & _
                 " JDCID int default 0, JDisplayName varchar(60) default ''," & _
                 " JOrderID int default 0 ) "
        PRunTransCmd(strSql)

        ' Adds account code and name to each header. A JAccID with no matching TAccount row still
        ' appears, with NULL code and name.
        strSql = "create view VAccMultiColBill as " & _
                 "select TAccMultiColBill.JID,TAccMultiColBill.JDeptID,JMultiColName," & _
                 " TAccount.JAccCode,TAccount.JAccName,TAccMultiColBill.JMemo" & _
                 " from TAccMultiColBill left outer join TAccount" & _
                 " on TAccount.JID=TAccMultiColBill.JAccID "
        PRunTransCmd(strSql)

        ' Same lookup for detail rows, keeping JDCID and JOrderID so callers can sort and sign the
        ' columns themselves.
        strSql = "create view VAccMultiColGrid as " & _
                 "select TAccMultiColGrid.JID,TAccMultiColGrid.JBillID,TAccMultiColGrid.JDCID," & _
                 " TAccMultiColGrid.JAccID, TAccount.JAccCode,TAccount.JAccName," & _
                 " TAccMultiColGrid.JDisplayName ,TAccMultiColGrid.JOrderID" & _
                 " from TAccMultiColGrid left outer join TAccount" & _
                 " on TAccount.JID=TAccMultiColGrid.JAccID "
        PRunTransCmd(strSql)
        ' Grants six operation ids on the new function to user 1 and group 1 in one batch.
        strSql = "insert tuserfunc values(1,61764,35050) " & _
                 "insert tuserfunc values(1,61764,35051) " & _
                 "insert tuserfunc values(1,61764,35060) " & _
                 "insert tuserfunc values(1,61764,35010) " & _
                 "insert tuserfunc values(1,61764,35020) " & _
                 "insert tuserfunc values(1,61764,35030) " & _
                 "insert tusergroupfunc values(1,61764,35050) " & _
                 "insert tusergroupfunc values(1,61764,35051) " & _
                 "insert tusergroupfunc values(1,61764,35060) " & _
                 "insert tusergroupfunc values(1,61764,35010) " & _
                 "insert tusergroupfunc values(1,61764,35020) " & _
                 "insert tusergroupfunc values(1,61764,35030) "
        PRunTransCmd(strSql)

        ' Copies the same source layout as the shift-record function, under this step's new
        ' function id.
        strSql = "insert tbodycol  select  JFunctionID=61764,JNameNumber,JFieldName, " & _
                  "JSystemName,JCustomName,JColumnWidth, " & _
                  "JIsPrint,JIsDisp,JTextAlignID from tbodycol where jfunctionid=61753 "
        PRunTransCmd(strSql)

        strSql = "insert tpagesetup values(61764,'A4',1,150,150,200,200) "
        PRunTransCmd(strSql)

        ' Rebuilt first because the accumulator and gather views created later in this method
        ' select from it.
        dsTmp = PSelectDSWithTrans("sysobjects", " where name = 'VCurVoucherList'")
        If dsTmp.Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VCurVoucherList"
            PRunTransCmd(strSql)
        End If
        ' JBillCode pads the numeric bill code to four digits after the class code and a dash.
        ' Class code 'A' with bill code 27 gives len 2, two '0's, and 'A-0027'. With five digits
        ' the REPLICATE count is -1, which SQL Server returns as NULL, so the whole code becomes
        ' NULL.
        strSql = "create	view VCurVoucherList  as  " & _
                 " select  TAccBill.JID,TAccBill.JBillType, TAccBill.JBillDate,TAccBill.JDeptID,  " & _
                 "  	JBillCode=TAccBillClass.JClassCode+'-'+replicate('0',4-len(TAccBill.JBillCode))+cast(TAccBill.JBillCode as varchar(5)),  " & _
                 "  	TAccBill.JClipPages,TAccBill.JMakerID,TAccBill.JChkrID,TAccBill.JInputrID,TAccBill.JCashierID,  " & _
                 "  	TAccGrid.JAccID,TAccount.JDCID,"
        ' JDCName turns the account's JDCID into a one-character label for 1 and for -1; any other
        ' value gives NULL. Missing grid amounts become 0 so later sums never see NULL.
        strSql = strSql & _
                 "	JDCName=case TAccount.JDCID when 1 then '借' when -1 then '贷' end,  " & _
                 "  	JDebitQty=isnull(TAccGrid.JDebitQty,0), JDebitAmt=isnull(TAccGrid.JDebitAmt,0), " & _
                 "  	JCreditQty=isnull(TAccGrid.JCreditQty,0), JCreditAmt=isnull(TAccGrid.JCreditAmt,0),  " & _
                 "  	TAccGrid.JSettlementID, TAccGrid.JSheetNumber,TAccGrid.JSettlementDate,TAccGrid.JAuxDeptID,  " & _
                 "  	TAccGrid.JAuxPersonID, TAccGrid.JAuxSupClientID,JAuxStockID, JAuxGoodsID, JAux1,  " & _
                 "  	JAux2, JAux3, JAux4, JAux5,TAccGrid.JMemo,TAccGrid.JID as JGridID from	TAccBill    " & _
                 "	left outer join TAccGrid on TAccGrid.JBillID=TAccBill.JID  " & _
                 "  	left outer join TAccount on TAccount.JID=TAccGrid.JAccID  " & _
                 "  	left outer join TAccBillClass on TAccBillClass.JID=TAccBill.JBillType "
        ' Keeps only bills in the current period: the year must equal JPara of TFinancePara row
        ' 41009 and the month must equal JPara of row 41010. Bills with negative JUseID are left
        ' out.
        strSql = strSql & _
                 "  where	year(TAccBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  and  " & _
                 "  	month(TAccBill.JBillDate)=(select JPara from TFinancePara where JID=41010) and  " & _
                 "  	TAccBill.JUseID>=0    "
        PRunTransCmd(strSql)

        ' Built on VCurVoucherList and in turn read by VCurMarkAccountBalance, so it is placed
        ' between them.
        dsTmp = PSelectDSWithTrans("sysobjects", " where name = 'VCurMarkAccountAcc'")
        If dsTmp.Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VCurMarkAccountAcc"
            PRunTransCmd(strSql)
        End If
        ' The outer query sums, by period, department, account and every auxiliary key, the union
        ' of stored balances and current voucher lines. Each branch fills the columns it does not
        ' own with zero, so summing combines them.
        strSql = "create view VCurMarkAccountAcc as  select	" & _
                 " JYear,JMonth,JDeptID,JAccID,JAuxDeptID,JAuxPersonID,JAuxSupClientID,	JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5,JAuxiliatyID, " & _
                 " JYearOpenQty=sum(JYearOpenQty),JYearOpenAmt=sum(JYearOpenAmt),JYearDebitQty=sum(JYearDebitQty), " & _
                 " JYearDebitAmt=sum(JYearDebitAmt),JYearCreditQty=sum(JYearCreditQty),	JYearCreditAmt=sum(JYearCreditAmt), " & _
                 "  JOpenQty=sum(JOpenQty),	JOpenAmt=sum(JOpenAmt),JDebitQty=sum(JDebitQty),	JDebitAmt=sum(JDebitAmt), " & _
                 " JCreditQty=sum(JCreditQty),	JCreditAmt=sum(JCreditAmt),JEndQty=sum(JEndQty),JEndAmt=sum(JEndAmt)  " & _
                 " from    ( " & _
                 " select	JYear,JMonth,JDeptID,JAccID,JAuxDeptID,JAuxPersonID,JAuxSupClientID, " & _
                 "	JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5,JAuxiliatyID,	    " & _
                 " JYearOpenQty,JYearOpenAmt,JYearDebitQty,JYearDebitAmt,JYearCreditQty,	JYearCreditAmt,JOpenQty,JOpenAmt,   "
        ' Stored TAccountAcc rows give openings with zero movement and end equal to open. Voucher
        ' rows count their movement as both period and year-to-date movement, with zero opening.
        ' JEndAmt follows the account side: with debit 500 and credit 200, JDCID 1 gives 300 and
        ' JDCID -1 gives -300. Only vouchers with JMakerID > 0 are counted here, unlike
        ' VCurAccountAcc.
        strSql = strSql & _
                "  	JDebitQty=0.0,JDebitAmt=0.0,JCreditQty=0.0,JCreditAmt=0.0,JEndQty=JOpenQty,	JEndAmt=JOpenAmt    " & _
                " 	from	TAccountAcc   " & _
                " union all    " & _
                " 	select	JYear=year(JBillDate),JMonth=month(JBillDate),JDeptID,JAccID,JAuxDeptID,JAuxPersonID,	" & _
                " 	JAuxSupClientID,JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5, 	" & _
                " 	JAuxiliatyID=0,JYearOpenQty=0.0,JYearOpenAmt=0.0,	JYearDebitQty=JDebitQty,JYearDebitAmt=JDebitAmt,    " & _
                " 	JYearCreditQty=JCreditQty,JYearCreditAmt=JCreditAmt,JOpenQty=0.0,	JOpenAmt=0.0,JDebitQty,JDebitAmt,JCreditQty,JCreditAmt,    " & _
                " 	JEndQty=case JDCID when 1 then JDebitQty-JCreditQty when -1 then JCreditQty-JDebitQty end,    " & _
                " 	JEndAmt=case JDCID when 1 then JDebitAmt-JCreditAmt when -1 then JCreditAmt-JDebitAmt end    " & _
                " 	from	VCurVoucherList   where JMakerID>0" & _
                " 	) as TmpCurAccountAcc  group by JYear,JMonth,JDeptID,JAccID,JAuxDeptID,JAuxPersonID,JAuxSupClientID,	" & _
                " 	JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5,JAuxiliatyID  "

        PRunTransCmd(strSql)

        ' Depends on VCurMarkAccountAcc, which was recreated just before it.
        dsTmp = PSelectDSWithTrans("sysobjects", " where name = 'VCurMarkAccountBalance'")
        If dsTmp.Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VCurMarkAccountBalance"
            PRunTransCmd(strSql)
        End If
        ' Adds account class, code, name and side to the accumulated rows and sums again without
        ' JAuxiliatyID. Rows that differ only in that key merge into one balance line.
        strSql = "create view VCurMarkAccountBalance as  select	" & _
            "VCurMarkAccountAcc.JYear,VCurMarkAccountAcc.JMonth,VCurMarkAccountAcc.JDeptID, " & _
            " TAccount.JClassID,VCurMarkAccountAcc.JAccID,TAccount.JAccCode,TAccount.JAccName, " & _
            " TAccount.JDCID,JDCName=case TAccount.JDCID when 1 then '借' when -1 then '贷' end,"
        ' The aggregate columns keep the same names and order as the accumulator so the gather
        ' view can union this view with the history balance view.
        strSql = strSql & _
           " JAuxDeptID,JAuxPersonID,JAuxSupClientID,	" & _
               " JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5, " & _
               " JYearOpenQty=sum(VCurMarkAccountAcc.JYearOpenQty),	" & _
               " JYearOpenAmt=sum(VCurMarkAccountAcc.JYearOpenAmt), " & _
               " 	JYearDebitQty=sum(VCurMarkAccountAcc.JYearDebitQty),	" & _
               " JYearDebitAmt=sum(VCurMarkAccountAcc.JYearDebitAmt), " & _
               " 	JYearCreditQty=sum(VCurMarkAccountAcc.JYearCreditQty),	" & _
               " JYearCreditAmt=sum(VCurMarkAccountAcc.JYearCreditAmt), " & _
               " 	JOpenQty=sum(VCurMarkAccountAcc.JOpenQty),	" & _
               " JOpenAmt=sum(VCurMarkAccountAcc.JOpenAmt), " & _
               " 	JDebitQty=sum(VCurMarkAccountAcc.JDebitQty),	" & _
               " JDebitAmt=sum(VCurMarkAccountAcc.JDebitAmt), " & _
               " 	JCreditQty=sum(VCurMarkAccountAcc.JCreditQty),	" & _
               " JCreditAmt=sum(VCurMarkAccountAcc.JCreditAmt), " & _
               " 	JEndQty=sum(VCurMarkAccountAcc.JEndQty),	" & _
               "JEndAmt=sum(VCurMarkAccountAcc.JEndAmt) " & _
               " from	VCurMarkAccountAcc " & _
               " 	left outer join TAccount on TAccount.JID=VCurMarkAccountAcc.JAccID     " & _
               " group by VCurMarkAccountAcc.JYear,VCurMarkAccountAcc.JMonth,VCurMarkAccountAcc.JDeptID, " & _
               " 	TAccount.JClassID,VCurMarkAccountAcc.JAccID,TAccount.JAccCode, " & _
               " TAccount.JAccName,TAccount.JDCID," & _
               " JAuxDeptID,JAuxPersonID,JAuxSupClientID, " & _
               " 	JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5 "
        PRunTransCmd(strSql)

        ' Must follow VCurMarkAccountBalance, which it unions with VAccountBalanceHist.
        dsTmp = PSelectDSWithTrans("sysobjects", " where name = 'VMarkAccountBalanceGather'")
        If dsTmp.Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VMarkAccountBalanceGather"
            PRunTransCmd(strSql)
        End If
        ' UNION ALL with SELECT * requires VCurMarkAccountBalance and VAccountBalanceHist to have
        ' the same column count and order. JOpenDCID and JEndDCID give the side a balance falls
        ' on: for a debit-side account (JDCID 1) a positive amount gives 1 and a negative one
        ' gives -1. For JDCID -1 the signs swap, so 50 gives -1. Zero gives 0 for either side.
        strSql = "create   view VMarkAccountBalanceGather  as " & _
                " select *,     JOpenDCID=case JDCID when 1 then   " & _
                "                    case when sum(VGather.JOpenAmt)>0 then 1 when  sum(VGather.JOpenAmt)<0 then -1 else 0 end   " & _
                "                 when -1 then    " & _
                "                     case when sum(VGather.JOpenAmt)>0 then -1 when  sum(VGather.JOpenAmt)<0 then 1 else 0 end" & _
                "                    end,    " & _
                "     JEndDCID=case JDCID when 1 then   " & _
                "                    case when sum(VGather.JEndAmt)>0 then 1 when  sum(VGather.JEndAmt)<0 then -1 else 0 end   " & _
                "                 when -1 then    " & _
                "                     case when sum(VGather.JEndAmt)>0 then -1 when  sum(VGather.JEndAmt)<0 then 1 else 0 end" & _
                "                    end" & _
                " from (	select * from VCurMarkAccountBalance  union all" & _
                " select * from VAccountBalanceHist" & _
                "	)  as VGather" & _
                " group by JYear,JMonth,JDeptID,JClassID,JAccID,JAccCode, JAccName,JDCID,JDCName,JAuxDeptID,JAuxPersonID,JAuxSupClientID, " & _
                " JAuxStockID,JAuxGoodsID,JAux1,JAux2,JAux3,JAux4,JAux5," & _
                " JYearOpenQty,JYearOpenAmt,JYearDebitQty,JYearDebitAmt,JYearCreditQty, JYearCreditAmt,JOpenQty,JOpenAmt,JDebitQty,JDebitAmt,JCreditQty," & _
                " JCreditAmt,JEndQty,JEndAmt "
        PRunTransCmd(strSql)


        ' Same accumulation as VCurMarkAccountAcc, but it takes every current voucher line, with
        ' no JMakerID filter.
        dsTmp = PSelectDSWithTrans("sysobjects", " where name = 'VCurAccountAcc'")
        If dsTmp.Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VCurAccountAcc"
            PRunTransCmd(strSql)
        End If
        strSql = "create view VCurAccountAcc as  select	" & _
                 " JYear,JMonth,JDeptID,JAccID,JAuxDeptID,JAuxPersonID,JAuxSupClientID, " & _
                 "	JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5, " & _
                 "	JAuxiliatyID, JYearOpenQty=sum(JYearOpenQty),JYearOpenAmt=sum(JYearOpenAmt),	" & _
                 "	JYearDebitQty=sum(JYearDebitQty), JYearDebitAmt=sum(JYearDebitAmt), " & _
                 " 	JYearCreditQty=sum(JYearCreditQty),JYearCreditAmt=sum(JYearCreditAmt),  " & _
                 " JOpenQty=sum(JOpenQty),JOpenAmt=sum(JOpenAmt),JDebitQty=sum(JDebitQty), " & _
                 "	JDebitAmt=sum(JDebitAmt), JCreditQty=sum(JCreditQty), " & _
                 "	JCreditAmt=sum(JCreditAmt),JEndQty=sum(JEndQty),JEndAmt=sum(JEndAmt)  from  " & _
                 "	( 	select	JYear,JMonth,JDeptID,JAccID,JAuxDeptID,JAuxPersonID,JAuxSupClientID, " & _
                 "	JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5, " & _
                 "	JAuxiliatyID,JYearOpenQty,JYearOpenAmt,JYearDebitQty,JYearDebitAmt, " & _
                 "	JYearCreditQty,JYearCreditAmt,JOpenQty,JOpenAmt,  "
        ' Stored balances contribute only openings, and end equals open, matching the branch
        ' layout of the marked accumulator.
        strSql = strSql & _
                 "  	JDebitQty=0.0,JDebitAmt=0.0,JCreditQty=0.0,JCreditAmt=0.0, " & _
                 "	JEndQty=JOpenQty,JEndAmt=JOpenAmt    " & _
                 "	from	TAccountAcc   " & _
                 "	union all    " & _
                 " 	select	JYear=year(JBillDate),JMonth=month(JBillDate),JDeptID,JAccID, " & _
                 "	JAuxDeptID,JAuxPersonID,JAuxSupClientID, " & _
                 "	JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5, " & _
                 "  	JAuxiliatyID=0,JYearOpenQty=0.0,JYearOpenAmt=0.0,JYearDebitQty=JDebitQty, " & _
                 "	JYearDebitAmt=JDebitAmt,JYearCreditQty=JCreditQty,JYearCreditAmt=JCreditAmt, " & _
                 "	JOpenQty=0.0,JOpenAmt=0.0,JDebitQty,JDebitAmt,JCreditQty,JCreditAmt, "
        ' End quantity and amount are signed by the account's JDCID; a JDCID other than 1 or -1
        ' gives NULL, which SUM skips.
        strSql = strSql & _
                 "	JEndQty=case JDCID when 1 then JDebitQty-JCreditQty when -1 then JCreditQty-JDebitQty end,  " & _
                 "  	JEndAmt=case JDCID when 1 then JDebitAmt-JCreditAmt when -1 then JCreditAmt-JDebitAmt end   " & _
                 " 	from	VCurVoucherList  	) as TmpCurAccountAcc  group by JYear,JMonth,JDeptID,JAccID,JAuxDeptID,JAuxPersonID,JAuxSupClientID, " & _
                 "	JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5,JAuxiliatyID   "
        PRunTransCmd(strSql)

        ' Reads VCurAccountAcc, so it is rebuilt only after that view.
        dsTmp = PSelectDSWithTrans("sysobjects", " where name = 'VCurAccountBalance'")
        If dsTmp.Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VCurAccountBalance"
            PRunTransCmd(strSql)
        End If
        ' Groups by account attributes and auxiliary keys, leaving out JAuxiliatyID, and labels
        ' the side the same way as the marked balance view.
        strSql = "create view VCurAccountBalance as  select	VCurAccountAcc.JYear, VCurAccountAcc.JMonth, " & _
                 "VCurAccountAcc.JDeptID,  TAccount.JClassID,VCurAccountAcc.JAccID,TAccount.JAccCode,TAccount.JAccName,  " & _
                 "TAccount.JDCID,JDCName=case TAccount.JDCID when 1 then '借' when -1 then '贷' end, " & _
                 "JAuxDeptID,JAuxPersonID,JAuxSupClientID, JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5," & _
                 " JYearOpenQty=sum(VCurAccountAcc.JYearOpenQty),JYearOpenAmt=sum(VCurAccountAcc.JYearOpenAmt)," & _
                 "  JYearDebitQty=sum(VCurAccountAcc.JYearDebitQty), JYearDebitAmt=sum(VCurAccountAcc.JYearDebitAmt)," & _
                 "  JYearCreditQty=sum(VCurAccountAcc.JYearCreditQty), JYearCreditAmt=sum(VCurAccountAcc.JYearCreditAmt)," & _
                 "  JOpenQty=sum(VCurAccountAcc.JOpenQty), " & _
                 "JOpenAmt=sum(VCurAccountAcc.JOpenAmt),  JDebitQty=sum(VCurAccountAcc.JDebitQty),  JDebitAmt=sum(VCurAccountAcc.JDebitAmt)," & _
                 "  JCreditQty=sum(VCurAccountAcc.JCreditQty),  " & _
                 "JCreditAmt=sum(VCurAccountAcc.JCreditAmt),  JEndQty=sum(VCurAccountAcc.JEndQty), JEndAmt=sum(VCurAccountAcc.JEndAmt)  from 	VCurAccountAcc  " & _
                 "	left outer join TAccount on TAccount.JID=VCurAccountAcc.JAccID  group by VCurAccountAcc.JYear,VCurAccountAcc.JMonth,VCurAccountAcc.JDeptID," & _
                 "	TAccount.JClassID, VCurAccountAcc.JAccID,TAccount.JAccCode, 	TAccount.JAccName,TAccount.JDCID," & _
                 "	JAuxDeptID,JAuxPersonID,JAuxSupClientID, 	JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5 "
        PRunTransCmd(strSql)

        ' Rebuilt before VVoucherListGather, which unions it with VCurVoucherList.
        dsTmp = PSelectDSWithTrans("sysobjects", " where name = 'VVoucherListHist'")
        If dsTmp.Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VVoucherListHist"
            PRunTransCmd(strSql)
        End If
        ' Selects the same columns, in the same order, as VCurVoucherList; the gather view's
        ' SELECT * union depends on that match.
        strSql = "create view VVoucherListHist  as  " & _
                   " select 	TAccBill.JID,TAccBill.JBillType, TAccBill.JBillDate, TAccBill.JDeptID,   " & _
                   " 	JBillCode=TAccBillClass.JClassCode+'-'+replicate('0',4-len(TAccBill.JBillCode))+cast(TAccBill.JBillCode as varchar(5)),   " & _
                   " 	TAccBill.JClipPages, TAccBill.JMakerID, TAccBill.JChkrID, TAccBill.JInputrID, TAccBill.JCashierID,   " & _
                   " 	TAccGrid.JAccID,TAccount.JDCID,JDCName=case TAccount.JDCID when 1 then '借' when -1 then '贷' end,   " & _
                   " 	JDebitQty=isnull(TAccGrid.JDebitQty,0), JDebitAmt=isnull(TAccGrid.JDebitAmt,0), " & _
                   " 	JCreditQty=isnull(TAccGrid.JCreditQty,0), JCreditAmt=isnull(TAccGrid.JCreditAmt,0),   " & _
                   " 	TAccGrid.JSettlementID,TAccGrid.JSheetNumber,TAccGrid.JSettlementDate,TAccGrid.JAuxDeptID,   "
        ' Keeps bills from periods before the current one by comparing year*100+month values. With
        ' current year Y and month 5, a bill from month 4 of Y gives Y*100+4, which is below
        ' Y*100+5 and is kept; a bill from month 5 is not.
        strSql = strSql & _
                   " 	TAccGrid.JAuxPersonID,TAccGrid.JAuxSupClientID,JAuxStockID, JAuxGoodsID, JAux1,  " & _
                   " 	JAux2, JAux3, JAux4, JAux5, TAccGrid.JMemo ,TAccGrid.JID as JGridID from	TAccBill     " & _
                   " 	left outer join TAccGrid on TAccGrid.JBillID=TAccBill.JID   " & _
                   " 	left outer join TAccount on TAccount.JID=TAccGrid.JAccID   " & _
                   " 	left outer join TAccBillClass on TAccBillClass.JID=TAccBill.JBillType  " & _
                   " where	year(TAccBill.JBillDate)*100+month(TAccBill.JBillDate)< " & _
                   " 		(select JPara from TFinancePara  where JID=41009)*100 +(select JPara from TFinancePara where JID=41010) and  " & _
                   " 	TAccBill.JUseID>=0    "
        PRunTransCmd(strSql)

        dsTmp = PSelectDSWithTrans("sysobjects", " where name = 'VVoucherListGather'")
        If dsTmp.Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VVoucherListGather"
            PRunTransCmd(strSql)
        End If
        ' Joins past-period and current-period voucher lines into one list with no overlap, since
        ' one filter takes periods before the current one and the other takes the current period
        ' only.
        strSql = "create view VVoucherListGather  as  select * from VVoucherListHist       " & _
                 " union all   " & _
                 " select * from VCurVoucherList  "
        PRunTransCmd(strSql)


        dsTmp = PSelectDSWithTrans("sysobjects", " where name = 'VSalePreCollect'")
        If dsTmp.Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VSalePreCollect"
            PRunTransCmd(strSql)
        End If

        ' Unions prepayments tied to order bills with those tied to stock I/O bills. Each branch
        ' fills only its own amount column (bill type 1302 for orders, 1201 for stock I/O),
        ' leaving the other at 0.0. The JUseID >= 0 filters also drop prepayments with no matching
        ' bill, since a NULL JUseID fails the test. Style 120 turns the bill date into
        ' 'yyyy-mm-dd' text.
        strSql = "create view VSalePreCollect as select TmpPreCollect.*," & _
            " JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName," & _
            " JSettlementName=isnull(TSettlement.JClassName,'') from (select " & _
            "  JBillDate =convert(varchar(10),TOrderBill.JBillDate,120),   " & _
            " TOrderBill.JDeptID,   " & _
            " TPreCollect.JBillType,TPreCollect.JSettlementID, " & _
            "JOrderPayAmt=case TPreCollect.JBillType when 1302 then TPreCollect.JPreCollectAmt else 0.0 end, " & _
            " JStockIOPayAmt=0.0  " & _
            " from 	TPreCollect   " & _
            " left outer join TOrderBill on TOrderBill.JID =TPreCollect.JBillID   " & _
            " and TOrderBill.JBillType =TPreCollect.JBillType    " & _
            " Where TOrderBill.JUseID>=0 " & _
            " union all select  JBillDate =convert(varchar(10),TStockIOBill.JBillDate,120),   " & _
            " TStockIOBill.JDeptID,   " & _
            " TPreCollect.JBillType,TPreCollect.JSettlementID, " & _
            "JOrderPayAmt=0.0,  " & _
            " JStockIOPayAmt=case TPreCollect.JBillType when 1201 then TPreCollect.JPreCollectAmt else 0.0 end " & _
            " from 	TPreCollect   " & _
            " left outer join TStockIOBill on TStockIOBill.JID =TPreCollect.JBillID   " & _
            " and TStockIOBill.JBillType =TPreCollect.JBillType    " & _
            " Where TStockIOBill.JUseID>=0) as  TmpPreCollect" & _
            " left outer join TSettlement on TmpPreCollect.JSettlementID =TSettlement.JID   " & _
            " left join TDepartment on TmpPreCollect.JDeptID=TDepartment.JID "
        PRunTransCmd(strSql)

        ' Adds four more column definitions for one function id in a single batch, with display
        ' order numbers 110 to 140 that follow its existing columns.
        strSql = " insert TBodyCol values(61208,110,'JBatchCode','批号','批号',25,0,1,1) " & _
                              " insert TBodyCol values(61208,120,'JTele','联系电话','',30,1,1,1) " & _
                               " insert TBodyCol values(61208,130,'JAddress','单位地址','',40,1,1,1) " & _
                                " insert TBodyCol values(61208,140,'JDeptCode','机构编号','',20,1,1,1) "
        PRunTransCmd(strSql)

    End Sub


End Class
