Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Object
Imports System.reflection

Partial Public Class AccountSet
    Private Sub PAfterCreate2009_8_20090825()
        Dim sSql As String = ""
        If PSelectDSWithTrans("sysobjects", " where name = 'VBank'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop VIEW VBank"
            PRunTransCmd(sSql)
        End If
        sSql = "create View VBank  as "
        sSql = sSql & "select TBank.JID,TBank.JDeptID,TBank.JBankType,  "
        sSql = sSql & " JBankTypeName = case TBank.JBankType when 0 then '现金' else '银行' end, "
        sSql = sSql & " JDeptCode =case TBank.JDeptID when 0 then '' else TDepartment.JClassCode end,  "
        sSql = sSql & " JDeptName =case TBank.JDeptID when 0 then '' else TDepartment.JClassName end,  "
        sSql = sSql & " TBank.JBankCode,TBank.JBankName,TBank.JSimpName,TBank.JAccID,  "
        sSql = sSql & " JClassName=case TBank.JClassID when 0 then '' else TBasicSort.JClassName end, "
        sSql = sSql & " JIsUsed=case ( "
        sSql = sSql & "	select top 1 count(*) from TBankIOBill where JBankID = TBank.JID and JUseID>=0) "
        sSql = sSql & "  	+(select top 1 count(*) from TBankTransBill where (JPayBankID = TBank.JID or JCollectBankID = TBank.JID) and JUseID>=0) "
        sSql = sSql & "  	+(select top 1 count(*) from TBankAccHist where JBankID = TBank.JID) "
        sSql = sSql & "  	+(select top 1 count(*) from TIncomeExpensesBill where JBankID = TBank.JID and JUseID>=0) "
        sSql = sSql & "  	+(select top 1 count(*) from TPayCollectBill where JBankID = TBank.JID and JUseID>=0) "
        sSql = sSql & " 	+(select top 1 count(*) from TPayCollectAccGrid left outer join TPayCollectBill on TPayCollectAccGrid.JBillID=TPayCollectBill.JID  "
        sSql = sSql & "  	                  where TPayCollectAccGrid.JBankID = TBank.JID and TPayCollectBill.JUseID>=0)   "
        sSql = sSql & "	+(select top 1 count(*) from TInOneAccBill where JBankID = TBank.JID and JUseID>=0) "
        sSql = sSql & "	+(select top 1 count(*) from TShiftClrBill where JBankID = TBank.JID and JUseID>=0) "
        sSql = sSql & "	+(select top 1 count(*) from TPreCollect left outer join TOrderBill on TOrderBill.JID=TPreCollect.JBillID and TOrderBill.JBillType=TPreCollect.JBilltype  "
        sSql = sSql & "                             where JBankID = TBank.JID and JUseID>=0) "
        sSql = sSql & "	+(select top 1 count(*) from TPreCollect left outer join TStockIOBill on TStockIOBill.JID=TPreCollect.JBillID and TStockIOBill.JBillType=TPreCollect.JBilltype  "
        sSql = sSql & "                             where JBankID = TBank.JID and JUseID>=0 ) "
        sSql = sSql & " when 0 then 0 else 1 end  "
        sSql = sSql & " From TBank  "
        sSql = sSql & "  LEFT OUTER JOIN TDepartment on TBank.JDeptID = TDepartment.JID  "
        sSql = sSql & "  LEFT OUTER JOIN TBasicSort on TBank.JClassID=TBasicSort.JID "
        PRunTransCmd(sSql)

        sSql = " alter table tbank add JDefault int default 0"
        PRunTransCmd(sSql)

        sSql = "update tbank set JDefault=0"
        PRunTransCmd(sSql)


        sSql = "create table TCompanyInfo ( JID int identity primary key , JCompanyName varchar(60), JAddress varchar(200), JPhone varchar(50) , JFax varchar(120), JQQ varchar(50), JEmail varchar(50), JMSN varchar(60)  ) "
        PRunTransCmd(sSql)

        sSql = "insert TCompanyInfo values('','','','','','','')"
        PRunTransCmd(sSql)

        sSql = "update tbodycol set JFieldName='JSaleQty',JSystemName='销售收入(数量)' where JFieldName='JPDASaleQty'  update tbodycol set JFieldName='JSalePrice',JSystemName='销售收入(售价)'  where JFieldName='JPDASalePrice'   update tbodycol set JFieldName='JSaleAmt',JSystemName='销售收入(金额)'  where JFieldName='JPDASaleAmt'    "
        PRunTransCmd(sSql)

    End Sub

    Private Sub PAfterCreate2009_8_20090827()
        Dim sSql As String
        If PSelectDSWithTrans("sysobjects", " where name = 'CSalePAL'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop proc CSalePAL"
            PRunTransCmd(sSql)
        End If


        sSql = " create proc CSalePAL(@iBillDate int,@iDeptID int,@iUserID int)   "
        sSql = sSql & "        as  "
        sSql = sSql & "  set nocount on  "
        sSql = sSql & " if object_id('tempdb..#tmpDept') is not null  "
        sSql = sSql & " begin  "
        sSql = sSql & "  drop table #tmpDept  "
        sSql = sSql & " end  "
        sSql = sSql & " select JDeptID into #tmpDept from TUserDeptFunc where 1=0  "
        sSql = sSql & " if(@iDeptID=0)  "
        sSql = sSql & " begin  "
        sSql = sSql & "  insert into #tmpDept select JDeptID from TUserDeptFunc where JUserID=@iUserID  "
        sSql = sSql & " end  "
        sSql = sSql & " else  "
        sSql = sSql & " begin  "
        sSql = sSql & "  insert into #tmpDept select JDeptID from TUserDeptFunc where JUserID=@iUserID and JDeptID=@iDeptID  "
        sSql = sSql & " end  "
        sSql = sSql & "  "
        sSql = sSql & " select JAccItem='营业收入', JMonthAmt=sum(case when JAmtType=1 then JBillAmt else 0 end),  "
        sSql = sSql & "                 JYearAmt=sum(case when JAmtType=2 then JBillAmt else 0 end) into #tmpA   "
        sSql = sSql & " from ( "
        sSql = sSql & " select JAmtType=1, JBillAmt=isnull(sum(JBillAmt),0) from tstockiobill "
        sSql = sSql & " where JDeptID in (select JDeptID from #tmpDept) and JBillType in (1201,1299) and JUseID=0 and  Year(JBillDate)*100 +Month(JBillDate) =@iBillDate "
        sSql = sSql & " union all "
        sSql = sSql & " select JAmtType=2,JBillAmt=isnull(sum(JBillAmt),0)  from tstockiobill "
        sSql = sSql & " where JDeptID in (select JDeptID from #tmpDept)  and JBillType in (1201,1299) and JUseID=0 and  Year(JBillDate)*100 +Month(JBillDate) <=@iBillDate "
        sSql = sSql & " ) as a "
        sSql = sSql & " select JAmtType=1,tbasicsort.JID,JClassName,JGridAmt=isnull(sum(JGridAmt),0),JSharedFeeAmt= isnull(sum(JSharedFeeAmt),0)  into #tmpTB   "
        sSql = sSql & "     from ( "
        sSql = sSql & "           select JID,JClassName,jfunctionid from tbasicsort  "
        sSql = sSql & "            union all   "
        sSql = sSql & "               select JID=0,JClassName='无分类',jfunctionid=30600 "
        sSql = sSql & "             ) as tbasicsort "
        sSql = sSql & " left outer join TGoods on TGoods.JClassID =tbasicsort.JID "
        sSql = sSql & " left outer join  "
        sSql = sSql & " ( "
        sSql = sSql & " select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0) ,JSharedFeeAmt= isnull(sum(JSharedFeeAmt),0) from TStockIOGrid "
        sSql = sSql & " where JBillID in (select JID from TStockIOBill where  JDeptID in (select JDeptID from #tmpDept)  and   JUseID=0 and JBillType in (1101,1299) "
        sSql = sSql & "                     and  Year(JBillDate)*100 +Month(JBillDate) =@iBillDate) "
        sSql = sSql & " group by JGoodsID "
        sSql = sSql & " ) as b on b.JGoodsID=TGoods.JID "
        sSql = sSql & " where tbasicsort.jfunctionid=30600 "
        sSql = sSql & " group by tbasicsort.JID,JClassName "
        sSql = sSql & " union all "
        sSql = sSql & " select JAmtType=2,tbasicsort.JID,JClassName,JGridAmt=isnull(sum(JGridAmt),0),JSharedFeeAmt= isnull(sum(JSharedFeeAmt),0) "
        sSql = sSql & " from ( "
        sSql = sSql & "           select JID,JClassName,jfunctionid from tbasicsort  "
        sSql = sSql & "            union all   "
        sSql = sSql & "               select JID=0,JClassName='无分类',jfunctionid=30600 "
        sSql = sSql & "             ) as tbasicsort "
        sSql = sSql & " left outer join TGoods on TGoods.JClassID =tbasicsort.JID "
        sSql = sSql & " left outer join  "
        sSql = sSql & " ( "
        sSql = sSql & " select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0)  ,JSharedFeeAmt= isnull(sum(JSharedFeeAmt),0) from TStockIOGrid "
        sSql = sSql & " where JBillID in (select JID from TStockIOBill where  JDeptID in (select JDeptID from #tmpDept)  and  JUseID=0 and JBillType in (1101,1299) "
        sSql = sSql & "                     and  Year(JBillDate)*100 +Month(JBillDate) <=@iBillDate) "
        sSql = sSql & " group by JGoodsID "
        sSql = sSql & " ) as b on b.JGoodsID=TGoods.JID "
        sSql = sSql & " where tbasicsort.jfunctionid=30600 "
        sSql = sSql & " group by tbasicsort.JID,JClassName "
        sSql = sSql & "  "
        sSql = sSql & "	select JAmtType,JID,JClassName,JGridAmt into #tmpCost from #tmpTB where JAmtType=1 "
        sSql = sSql & "	union all "
        sSql = sSql & "	select JAmtType,JID=-1000,JClassName='运费',JGridAmt=isnull(sum(JSharedFeeAmt) ,0) from #tmpTB  "
        sSql = sSql & "	where JAmtType=1 "
        sSql = sSql & "	group by JAmtType "
        sSql = sSql & "	union all "
        sSql = sSql & "	select JAmtType,JID,JClassName,JGridAmt from #tmpTB where JAmtType=2 "
        sSql = sSql & "	union all "
        sSql = sSql & "	select JAmtType,JID=-1000,JClassName='运费',JGridAmt=isnull(sum(JSharedFeeAmt) ,0) from #tmpTB  "
        sSql = sSql & "	where JAmtType=2 "
        sSql = sSql & "	group by JAmtType "
        sSql = sSql & "   "
        sSql = sSql & " select JAccItem='营业成本', JMonthAmt=sum(case when JAmtType=1 then JGridAmt else 0 end),  "
        sSql = sSql & "                 JYearAmt=sum(case when JAmtType=2 then JGridAmt else 0 end) into #tmpB   "
        sSql = sSql & " from #tmpCost  "
        sSql = sSql & " select JAccItem='    营业成本-' + JClassName, JMonthAmt=sum(case when JAmtType=1 then JGridAmt else 0 end),  "
        sSql = sSql & "                 JYearAmt=sum(case when JAmtType=2 then JGridAmt else 0 end) into #tmpC   "
        sSql = sSql & " from #tmpCost  "
        sSql = sSql & " group by #tmpCost.JID,JClassName  "
        sSql = sSql & " select JAccItem='营业毛利',JMonthAmt=isnull(sum(JMonthAmt),0),JYearAmt=isnull(sum(JYearAmt),0) into #tmpD   "
        sSql = sSql & " from  "
        sSql = sSql & " ( "
        sSql = sSql & " select JMonthAmt,JYearAmt from #tmpA "
        sSql = sSql & " union all "
        sSql = sSql & " select -JMonthAmt,-JYearAmt from #tmpB"
        sSql = sSql & " ) as a "
        sSql = sSql & " select JAmtType=1, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) into #tmpExpenses from  TIncomeExpenses  "
        sSql = sSql & "  left outer join  "
        sSql = sSql & " ( "
        sSql = sSql & "select JClassID,JGridAmt from TIncomeExpensesGrid  "
        sSql = sSql & "  where JBillID in (select JID from TIncomeExpensesBill where JBillType=1503 and JUseID=0  "
        sSql = sSql & "                   and JDeptID in (select JDeptID from #tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate)=@iBillDate ) "
        sSql = sSql & " ) as a on a.JClassID=TIncomeExpenses.JID  "
        sSql = sSql & " where JItemType=21 "
        sSql = sSql & " group by JID, JClassName "
        sSql = sSql & " union all  "
        sSql = sSql & "  select JAmtType=2, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) from  TIncomeExpenses  "
        sSql = sSql & "  left outer join  "
        sSql = sSql & " ( "
        sSql = sSql & "select JClassID,JGridAmt from TIncomeExpensesGrid  "
        sSql = sSql & " where JBillID in (select JID from TIncomeExpensesBill where JBillType=1503 and JUseID=0  "
        sSql = sSql & "                   and JDeptID in (select JDeptID from #tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate)<=@iBillDate ) "
        sSql = sSql & " ) as a on a.JClassID=TIncomeExpenses.JID  "
        sSql = sSql & " where JItemType=21 "
        sSql = sSql & " group by JID, JClassName  "
        sSql = sSql & " select JAccItem='营业费用',JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end),  "
        sSql = sSql & "                       JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpE   "
        sSql = sSql & " from #tmpExpenses "
        sSql = sSql & " select JAccItem='    营业费用-'+ JClassName,JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end),  "
        sSql = sSql & "                       JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpF   "
        sSql = sSql & " from #tmpExpenses "
        sSql = sSql & " group by JID, JClassName "
        sSql = sSql & " select JAmtType=1, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) into #tmpExpenses1 from  TIncomeExpenses  "
        sSql = sSql & "  left outer join  "
        sSql = sSql & " ( "
        sSql = sSql & "select JClassID,JGridAmt from TIncomeExpensesGrid  "
        sSql = sSql & " where JBillID in (select JID from TIncomeExpensesBill where JBillType=1504 and JUseID=0  "
        sSql = sSql & "                   and JDeptID in (select JDeptID from #tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate)=@iBillDate ) "
        sSql = sSql & " ) as a on a.JClassID=TIncomeExpenses.JID  "
        sSql = sSql & " where JItemType=12 "
        sSql = sSql & " group by JID, JClassName "
        sSql = sSql & " union all  "
        sSql = sSql & "  select JAmtType=2, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) from  TIncomeExpenses  "
        sSql = sSql & "  left outer join  "
        sSql = sSql & " ( "
        sSql = sSql & "select JClassID,JGridAmt from TIncomeExpensesGrid  "
        sSql = sSql & " where JBillID in (select JID from TIncomeExpensesBill where JBillType=1504 and JUseID=0  "
        sSql = sSql & "                   and JDeptID in (select JDeptID from #tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate)<=@iBillDate ) "
        sSql = sSql & " ) as a on a.JClassID=TIncomeExpenses.JID  "
        sSql = sSql & " where JItemType=12 "
        sSql = sSql & " group by JID, JClassName "
        sSql = sSql & " select JAccItem='营业外收入',JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end),  "
        sSql = sSql & "                       JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpG   "
        sSql = sSql & " from #tmpExpenses1 "
        sSql = sSql & " select JAccItem='    营业外收入-'+ JClassName,JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end),  "
        sSql = sSql & "                       JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpH   "
        sSql = sSql & " from #tmpExpenses1 "
        sSql = sSql & " group by JID, JClassName "
        sSql = sSql & " select JAmtType=1, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) into #tmpExpenses2 "
        sSql = sSql & "  from  TIncomeExpenses  "
        sSql = sSql & "  left outer join  "
        sSql = sSql & " ( "
        sSql = sSql & "select JClassID,JGridAmt from TIncomeExpensesGrid  "
        sSql = sSql & " where JBillID in (select JID from TIncomeExpensesBill where JBillType=1503 and JUseID=0  "
        sSql = sSql & "                   and JDeptID in (select JDeptID from #tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate)=@iBillDate ) "
        sSql = sSql & " ) as a on a.JClassID=TIncomeExpenses.JID  "
        sSql = sSql & " where JItemType=25 "
        sSql = sSql & " group by JID, JClassName "
        sSql = sSql & " union all  "
        sSql = sSql & "  select JAmtType=2, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) from  TIncomeExpenses  "
        sSql = sSql & "  left outer join  "
        sSql = sSql & " ( "
        sSql = sSql & "select JClassID,JGridAmt from TIncomeExpensesGrid  "
        sSql = sSql & " where JBillID in (select JID from TIncomeExpensesBill where JBillType=1503 and JUseID=0  "
        sSql = sSql & "                   and JDeptID in (select JDeptID from #tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate)<=@iBillDate ) "
        sSql = sSql & " ) as a on a.JClassID=TIncomeExpenses.JID  "
        sSql = sSql & " where JItemType=25 "
        sSql = sSql & " group by JID, JClassName  "
        sSql = sSql & " select JAccItem='营业外支出',JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end),  "
        sSql = sSql & "                       JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpI   "
        sSql = sSql & " from #tmpExpenses2 "
        sSql = sSql & " select JAccItem='    营业外支出-'+ JClassName,JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end),  "
        sSql = sSql & "                       JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpJ   "
        sSql = sSql & " from #tmpExpenses2 "
        sSql = sSql & " group by JID, JClassName "
        sSql = sSql & " select JAccItem='本月损益',JMonthAmt=isnull(sum(JMonthAmt),0),JYearAmt=0 into #tmpK  "
        sSql = sSql & " from  "
        sSql = sSql & " ( "
        sSql = sSql & " select JMonthAmt,JYearAmt=0 from #tmpA "
        sSql = sSql & " union all "
        sSql = sSql & " select -JMonthAmt,JYearAmt=0 from #tmpB"
        sSql = sSql & " union all "
        sSql = sSql & " select -JMonthAmt,JYearAmt=0 from #tmpE "
        sSql = sSql & " union all "
        sSql = sSql & " select JMonthAmt,JYearAmt=0 from #tmpG "
        sSql = sSql & " union all "
        sSql = sSql & " select -JMonthAmt,JYearAmt=0 from #tmpI "
        sSql = sSql & " ) as a "
        sSql = sSql & " select JAccItem, JMonthAmt,JYearAmt from #tmpA  "
        sSql = sSql & " union all "
        sSql = sSql & " select JAccItem, JMonthAmt,JYearAmt from #tmpB  "
        sSql = sSql & " union all "
        sSql = sSql & " select JAccItem, JMonthAmt,JYearAmt from #tmpC  "
        sSql = sSql & " union all "
        sSql = sSql & " select JAccItem, JMonthAmt,JYearAmt from #tmpD  "
        sSql = sSql & " union all "
        sSql = sSql & " select JAccItem, JMonthAmt,JYearAmt from #tmpE  "
        sSql = sSql & " union all "
        sSql = sSql & " select JAccItem, JMonthAmt,JYearAmt from #tmpF  "
        sSql = sSql & " union all "
        sSql = sSql & " select JAccItem, JMonthAmt,JYearAmt from #tmpG  "
        sSql = sSql & " union all "
        sSql = sSql & " select JAccItem, JMonthAmt,JYearAmt from #tmpH  "
        sSql = sSql & " union all "
        sSql = sSql & " select JAccItem, JMonthAmt,JYearAmt from #tmpI  "
        sSql = sSql & " union all "
        sSql = sSql & " select JAccItem, JMonthAmt,JYearAmt from #tmpJ  "
        sSql = sSql & " union all "
        sSql = sSql & " select JAccItem, JMonthAmt,JYearAmt from #tmpK  "
        PRunTransCmd(sSql)

    End Sub


    Private Sub PAfterCreate2009_8_20090830()
        Dim sSql As String = ""
        Dim bFind As Boolean = False

        bFind = PSelectDSWithTrans("sysobjects", " where name = 'CStockDistributFor6'").Tables(0).Rows.Count > 0
        If bFind Then
            sSql = " Drop proc CStockDistributFor6"
            PRunTransCmd(sSql)
        End If


        sSql = " create proc CStockDistributFor6 " & _
    "          (@sMachineCode varchar(100)='1',@sDeptID varchar(200)='', " & _
    "          @sStockID varchar(200)='', " & _
    "          @sGoodsID varchar(500)='', @sPrice varchar(200)='',@NeedCost int =1)   " & _
    "          as " & _
    "          set nocount on     " & _
    "         declare @sSQL varchar(3000)    " & _
    "         declare @sBuildTable varchar(200)  " & _
    "         declare @sFromTable varchar(200)  " & _
    "         set @sBuildTable='tmp'+ @sMachineCode+'DistributFor6' " & _
    "         set @sFromTable='tmp'+ @sMachineCode+'CoreAuxGoodsStock' " & _
    "         set @sSQL='if exists(select * from sysobjects where name =''' +@sBuildTable+''')  " & _
    "          drop table '+@sBuildTable  " & _
    "         exec(@sSQL) " & _
    "         exec CCoreAuxGoodsStockCost @sMachineCode,@sDeptID,@sStockID,@sGoodsID,@sFromTable,@NeedCost " & _
    "  " & _
    "         declare @sCostPriceField varchar(300) " & _
    "        declare @sCostPriceGroupField varchar(300) " & _
    "        if @NeedCost=1  " & _
    "         begin " & _
    "           set @sCostPriceField=' JStockPrice= '+ @sFromTable +'.jcostprice,JStockAmt=sum('+ @sFromTable +'.jcostamt),' " & _
    "            set @sCostPriceGroupField= @sFromTable +'.jcostprice,' " & _
    "          end " & _
    "          else  " & _
    "         begin  " & _
    "           set @sCostPriceField=''  " & _
    "          set @sCostPriceGroupField='' " & _
    "          end " & _
    "          " & _
    " " & _
    "         set @sSQL='select '+ @sFromTable +'.JDeptID,'+ @sFromTable +'.JStockID,g.JClassID, " & _
    "                    '+ @sFromTable +'.JGoodsID,g.JGoodsCode,g.JBarCode,g.JGoodsName,g.JModel, " & _
    "                    g.JUnit,JSupplierID=g.JSupClientID,g.JSupplyType,g.JSeasonID, " & _
    "                    g.JBrandID,g.JSex,g.JPlace,g.JAuxClassID1,g.JAuxClassID2,JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''''), " & _
    "                      JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''''),JAuxAttID2,isnull(TGoodsAuxAtt2.JAttorderID,0) as JAttorderID,g.JUseAuxID, " & _
    "                g.JNoUse,   " & _
    "                JStockQty=sum('+ @sFromTable +'.jstockqty), ' + @sCostPriceField + ' " & _
    "                      g.JPointSalePrice,JPointSaleAmt=round(sum('+ @sFromTable +'.JStockQty*g.JPointSalePrice),2) ' + @sPrice + ' " & _
    "         into '+ @sBuildTable + " & _
    "                   ' from '+ @sFromTable + " & _
    "                ' left outer join TGoods g on g.JID='+ @sFromTable +'.JGoodsID " & _
    "             left outer join TGoodsAuxAtt as TGoodsAuxAtt1 " & _
    "                          on TGoodsAuxAtt1.JID='+ @sFromTable +'.JAuxAttID1 " & _
    "             left outer join TGoodsAuxAtt as TGoodsAuxAtt2 " & _
    "                          on TGoodsAuxAtt2.JID='+ @sFromTable +'.JAuxAttID2" & _
    "            left outer join TStock on TStock.JID='+ @sFromTable +'.JStockID " & _
    "                   where '+ @sFromTable +'.JStockID <> 0 " & _
    "   and g.JMainProductsMark not between 10 and 19 " & _
    "               group by '+ @sFromTable +'.JDeptID,'+ @sFromTable +'.JStockID,g.JClassID, " & _
    "                     '+ @sFromTable +'.JGoodsID,g.JGoodsCode,g.JBarCode,g.JGoodsName, " & _
    "                   g.JModel,g.JUnit,g.JSupClientID,g.JSupplyType,g.JSeasonID, " & _
    "                   g.JBrandID,g.JSex,g.JPlace,g.JAuxClassID1,g.JAuxClassID2, " & _
    "          JAuxAttID1,isnull(TGoodsAuxAtt1.JClassCode,''''), " & _
    "                     isnull(TGoodsAuxAtt1.JClassName,''''),JAuxAttID2,TGoodsAuxAtt2.JAttorderID, " & _
    "          g.JUseAuxID, '+ @sCostPriceGroupField +' " & _
    "                  g.JNoUse,g.JPointSalePrice ' + @sPrice + ' " & _
    "          order by TGoodsAuxAtt2.jattorderid' " & _
    "     exec(@sSQL)  "
        PRunTransCmd(sSql)


        bFind = PSelectDSWithTrans("sysobjects", " where name = 'CStockDistributForVer6'").Tables(0).Rows.Count > 0
        If bFind Then
            sSql = " Drop proc CStockDistributForVer6"
            PRunTransCmd(sSql)
        End If


        sSql = " create PROCEDURE CStockDistributForVer6 " & _
                   "   	( " & _
                 "        @sMachineCode varchar(100)='1', " & _
                 "        @iGroupID int =2,   " & _
                 "        @sCon   varchar(1000)='', " & _
                    "        @sDeptID varchar(200)='',  " & _
                    "        @sStockID varchar(200)='',  " & _
                    "        @sGoodsID varchar(500)='',  " & _
                     "        @sPrice varchar(200)='',  " & _
                         "        @NeedCost int =1" & _
                   "  	)   " & _
                 "	AS       " & _
                 "	SET NOCOUNT ON " & _
                 "	  " & _
                 "	declare @sTmpTable1 varchar(100)  " & _
                 "	declare @sTmpTable2 varchar(100)  " & _
                 "	declare @sTmpTable3 varchar(100)  " & _
                 "      declare @sTmpTable4 varchar(100)   " & _
                 "	declare @AddSql varchar(5000)   " & _
                 "      declare @AddSql2 varchar(5000) " & _
                 "      declare @sSql varchar(8000)  " & _
                 "	SET @sTmpTable1='Tmp1' + @sMachineCode  " & _
                 "	SET @sTmpTable2='Tmp2' + @sMachineCode  " & _
                 "	SET @sTmpTable3='Tmp3' + @sMachineCode " & _
                     "  SET @sTmpTable4='tmp'+ @sMachineCode+'DistributFor6'   " & _
                 "	SET @AddSql=''   " & _
                     "     if len(@sPrice)>0  " & _
                     "     set @sPrice=','+@sPrice " & _
                 "	exec('if exists(select * from sysobjects where name='''+@sTmpTable3+''') Drop Table ' + @sTmpTable3)  " & _
                 "	exec('if exists(select * from sysobjects where name='''+@sTmpTable1+''') Drop Table ' + @sTmpTable1)  " & _
                     "  exec CStockDistributFor6 @sMachineCode,@sDeptID,@sStockID,@sGoodsID,@sPrice,@NeedCost " & _
                 "  	exec('select * into '+ @sTmpTable1 + ' from  ' + @sTmpTable4  + @sCon ) " & _
                                    "     declare @sCostStockAmt varchar(1000) " & _
                        "        declare @sCostPriceField varchar(1000) " & _
                        "        declare @sPriceAmt varchar(700)  " & _
                        "        set @sPriceAmt=''  " & _
                        "if len(@sPrice)>0  " & _
                        "       begin   " & _
                        "		declare @sTmpPrice  varchar(200)  " & _
                        "		set @sTmpPrice=substring(@sPrice,2,len(@sPrice))   " & _
                        "		declare @iCharIndex int  " & _
                        "		set @iCharIndex=0  " & _
                        "		select @iCharIndex=patindex('%,%',@sTmpPrice)   " & _
                        "		  if @iCharIndex=0  " & _
                        "	    begin  " & _
                        "		      set @sPriceAmt =','+@sTmpPrice + ','+ @sTmpPrice + 'Amt=sum(JStockQty)*'+ @sTmpPrice  " & _
                        "          end  " & _
                        "		  while (@iCharIndex>0)  " & _
                        "		   begin  " & _
                        "		      declare @sFiled varchar(100)  " & _
                        "		      set @sFiled=''  " & _
                        "		      select @iCharIndex=patindex('%,%',@sTmpPrice)  " & _
                        "		         if @iCharIndex=0  " & _
                        "		           begin " & _
                        "                         set @sPriceAmt =@sPriceAmt + ',' + @sTmpPrice + ','+ @sTmpPrice + 'Amt=sum(JStockQty)*'+ @sTmpPrice  " & _
                        "              end  " & _
                        "		         else  " & _
                        "		           begin  " & _
                        "			      select @sFiled=substring(@sTmpPrice,1,@iCharIndex-1)  " & _
                        "			      select @sTmpPrice =substring(@sTmpPrice,@iCharIndex+1,len(@sTmpPrice))  " & _
                        "                           set @sPriceAmt = @sPriceAmt + ',' +@sFiled + ','+ @sFiled + 'Amt=sum(JStockQty)*'+ @sFiled  " & _
                        "	                    end  " & _
                        "		   end     " & _
                        "		end   " & _
                        "	" & _
                    "         if @iGroupID=1   " & _
                    "	   begin  " & _
                        "                  if @NeedCost=1 " & _
                        "                 begin " & _
                        "                  set @sCostStockAmt=',[JStockAmt''+convert(varchar(10),JDeptID)+'']=isnull(sum(case when JDeptID = ''  " & _
                        "		             +convert(varchar(10),JDeptID)+'' then JStockAmt end),0)'  " & _
                        "                   set @sCostPriceField='JPrice=case sum(JStockQty) when 0 then 0 else sum(JStockAmt)/sum(JStockQty) end,   " & _
                        "	                                     JAmt=sum(JStockAmt),' " & _
                        "                 end " & _
                        "              else " & _
                        "                 begin " & _
                        "                   set @sCostStockAmt='' " & _
                        "                   set @sCostPriceField=''" & _
                        "                 end " & _
                    "        declare  @aa nvarchar(4000)  " & _
                        "            set @aa='declare @sTable varchar(50)  " & _
                        "		        set @sTable='''+@sTmpTable1+'''  " & _
                        "		        select @mySql=''''  " & _
                        "		        select @mySql=@mySql+''  " & _
                        "	                  ,[JStockQty''+convert(varchar(10),JDeptID)+'']=isnull(sum(case when JDeptID = '' " & _
                        "		             +convert(varchar(10),JDeptID)+'' then JStockQty end),0)  " & _
                        "	                  ' + @sCostStockAmt + ' '' " & _
                        "	        from   " & _
                        "		       '+@sTmpTable1+'   " & _
                        "		       group by JDeptID order by JDeptID' " & _
                        "  	exec sp_executesql @aa,N'@mySql varchar(4000) output',@AddSql2 output  " & _
                    "     set @sSql='Select JGoodsID,JGoodsCode,JBarCode,JGoodsName,JModel,JUnit, " & _
                    "                   JQty=sum(JStockQty), '+ @sCostPriceField +'  " & _
                        "	                 JPointSalePrice, " & _
                        "	                 JPointSaleAmt=sum(JPointSaleAmt) '+ @sPriceAmt + @AddSql2 + ' " & _
                        "	                 from ' + @sTmpTable1 + ' group by JGoodsID,JGoodsCode,JBarCode,JGoodsName,JModel,JUnit,JAuxAttID1,JAuxAttCode1, " & _
                        "                                   JAuxAttName1,JPointSalePrice ' + @sPrice + ' " & _
                        "                                   order by JGoodsCode " & _
                        "	                 drop table ' + @sTmpTable1 " & _
                 "   end  " & _
                 "	if @iGroupID=2   " & _
                 "	 begin  " & _
                    "             if @NeedCost=1 " & _
                    "            begin " & _
                    "             set @sCostStockAmt=',[JStockAmt''+convert(varchar(10),JStockID)+'']=isnull(sum(case when JStockID = '' " & _
                    "			             +convert(varchar(10),JStockID)+'' then JStockAmt end),0)' " & _
                    "              set @sCostPriceField='JPrice=case sum(JStockQty) when 0 then 0 else sum(JStockAmt)/sum(JStockQty) end, " & _
                    "	                             JAmt=sum(JStockAmt),' " & _
                    "            end " & _
                    "         else " & _
                    "            begin " & _
                    "             set @sCostStockAmt='' " & _
                    "             set @sCostPriceField='' " & _
                        "            end " & _
                        "exec('declare TStock_Cursor cursor for   " & _
                        "		      Select JStockID from '+@sTmpTable1+' group by JStockID order by JStockID')   " & _
                        "		declare @iStockID varchar(20)  " & _
                        "		open TStock_Cursor  " & _
                        "		fetch next from TStock_Cursor into @iStockID  " & _
                        "		    while @@fetch_status=0  " & _
                        "		     begin  " & _
                        "		        declare  @tmpsql1 varchar(4000),@tmpsql2 varchar(4000)   " & _
                                        "                  declare  @bb nvarchar(4000) " & _
                                        "                 set @tmpsql1='' " & _
                                        "                 set @tmpsql2='' " & _
                        "		        set @bb='select @mySql=''''  " & _
                        "				select @mySql=@mySql+''  " & _
                        "			        ,[JStockQty''+convert(varchar(10),jstockid)+''_''+convert(varchar(10),Jauxattid2)+'']=isnull(max(case when Jauxattid2 = ''+convert(varchar(10),Jauxattid2) + " & _
                        "				                      '' and JStockID = ''+convert(varchar(10),jstockid)+'' then jstockqty end),0)''  " & _
                        "				from  '+@sTmpTable1+'    " & _
                        "				Where JAuxAttid2<>0 and JStockID ='+@iStockID+ '   " & _
                        "				group by jstockid,Jauxattid2,JAttOrderID order by JStockID,JAttOrderID ' " & _
                        "			exec sp_executesql @bb,N'@mySql varchar(4000) output',@tmpsql1 output   " & _
                        "		        " & _
                    "		        declare  @bb_2 nvarchar(4000) " & _
                    "		        set @bb_2='declare @sTable varchar(50)  " & _
                        "				set @sTable='''+@sTmpTable1+'''  " & _
                        "				select @mySql=''''  " & _
                        "				select @mySql=@mySql+''  " & _
                        "			        ,[JStockQty''+convert(varchar(10),JStockID)+'']=isnull(sum(case when JStockID = ''  " & _
                        "			             +convert(varchar(10),JStockID)+'' then JStockQty end),0)  " & _
                        "	                  ' + @sCostStockAmt + ' '' " & _
                        "				from   " & _
                        "			           '+@sTmpTable1+' where JStockID ='+@iStockID+ '   " & _
                        "			        group by JStockID order by JStockID' " & _
                    "			exec sp_executesql @bb_2,N'@mySql varchar(4000) output',@tmpsql2 output   " & _
                        "       " & _
                        "        set @AddSql=@AddSql+@tmpsql1 +@tmpsql2 " & _
                        "		      fetch next from TStock_Cursor into @iStockID  " & _
                        "		     end  " & _
                        "		close TStock_Cursor  " & _
                        "		deallocate TStock_Cursor    " & _
                        "         " & _
                        "      " & _
                        "     set @sSql='Select JGoodsID,JGoodsCode,JBarCode,JGoodsName,JModel,JUnit,JAuxAttID1,JAuxAttCode1, " & _
                        "                   JAuxAttName1,JQty=sum(JStockQty), " & _
                      "	                 ' + @sCostPriceField + ' " & _
                        "	                 JPointSalePrice, " & _
                        "	                 JPointSaleAmt=sum(JPointSaleAmt)' + @sPriceAmt + @AddSql + ' " & _
                        "	                 from ' + @sTmpTable1 + ' group by JGoodsID,JGoodsCode,JBarCode,JGoodsName,JModel,JUnit,JAuxAttID1,JAuxAttCode1, " & _
                        "                                   JAuxAttName1,JPointSalePrice ' + @sPrice + ' " & _
                        "                                  order by JGoodsCode  " & _
                        "	                 drop table ' + @sTmpTable1 " & _
                "    end   " & _
                    "     if @iGroupID=3   " & _
                 "	 begin  " & _
                    "             if @NeedCost=1 " & _
                    "            begin " & _
                    "             set @sCostStockAmt=',[JStockAmt''+convert(varchar(10),JDeptID)+'']=isnull(sum(case when JDeptID = '' " & _
                    "			             +convert(varchar(10),JDeptID)+'' then JStockAmt end),0)' " & _
                    "              set @sCostPriceField='JPrice=case sum(JStockQty) when 0 then 0 else sum(JStockAmt)/sum(JStockQty) end, " & _
                    "	                             JAmt=sum(JStockAmt),' " & _
                    "            end " & _
                    "         else " & _
                    "            begin " & _
                    "             set @sCostStockAmt='' " & _
                    "             set @sCostPriceField='' " & _
                        "            end " & _
                        "        declare  @cc nvarchar(4000)  " & _
                        "		set @cc='declare @sTable varchar(50)  " & _
                        "			set @sTable='''+@sTmpTable1+'''  " & _
                        "			select @mySql=''''  " & _
                        "			select @mySql=@mySql+''  " & _
                        "		        ,[JQty''+convert(varchar(10),Jauxattid2)+'']=isnull(sum(case when JAuxAttID2 = ''+convert(varchar(10),JAuxAttID2)+'' then jstockqty end),0)''  " & _
                        "			from   " & _
                        "		           (select JAuxAttID2,jattorderid,sum(JStockQty) as JStockQty from '+@sTmpTable1+'  " & _
                        "		            Where JAuxAttid2<>0   " & _
                        "                    group by JAuxAttID2,jattorderid)  " & _
                        "		            as a " & _
                        "			group by JAuxattID2,jattorderid order by JAttOrderID ' " & _
                        "		exec sp_executesql @cc,N'@mySql varchar(4000) output',@AddSql output  " & _
                        "         " & _
                        "        declare  @dd nvarchar(4000) " & _
                        "		set @dd='declare @sTable varchar(50)  " & _
                        "			set @sTable='''+@sTmpTable1+'''  " & _
                        "			select @mySql=''''  " & _
                        "			select @mySql=@mySql+''  " & _
                        "		        ,[JStockQty''+convert(varchar(10),JDeptID)+'']=isnull(sum(case when JDeptID = '' " & _
                        "		             +convert(varchar(10),JDeptID)+'' then JStockQty end),0) " & _
                        "		        ' + @sCostStockAmt + '''  " & _
                        "			from   " & _
                        "		           '+@sTmpTable1+'   " & _
                        "			group by JDeptID ' " & _
                        "		exec sp_executesql @dd,N'@mySql varchar(4000) output',@AddSql2 output   " & _
                        "     set @sSql='Select JGoodsID,JGoodsCode,JBarCode,JGoodsName,JModel,JUnit,JAuxAttID1,JAuxAttCode1, " & _
                        "                   JAuxAttName1'+ @AddSql + ',JQty=sum(JStockQty), " & _
                        "	                ' + @sCostPriceField + ' " & _
                        "	                 JPointSalePrice, " & _
                        "	                 JPointSaleAmt=sum(JPointSaleAmt)' + @sPriceAmt + @AddSql2 + ' " & _
                        "	                 from ' + @sTmpTable1 + ' group by JGoodsID,JGoodsCode,JBarCode,JGoodsName,JModel,JUnit,JAuxAttID1,JAuxAttCode1, " & _
                        "                                   JAuxAttName1,JPointSalePrice ' + @sPrice + ' " & _
                        "                                  order by JGoodsCode  " & _
                        "	                 drop table ' + @sTmpTable1 " & _
                 "    end " & _
                 "   exec(@sSql )  "
        PRunTransCmd(sSql)

    End Sub

    Private Sub PAfterCreate2009_9_20090911()
        Dim sSql As String = ""
        sSql = "CREATE TABLE TFillValuePrintFormat (	JID INT IDENTITY(1, 1), " & _
               "	JOrderID INT DEFAULT 0, " & _
               "	JPrintTxt VARCHAR(2000) DEFAULT '' " & _
               ") "
        PRunTransCmd(sSql)
    End Sub
End Class
