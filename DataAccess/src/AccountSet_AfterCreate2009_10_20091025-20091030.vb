' Holds post-creation upgrade steps for an account set, which rebuild database objects through
' PRunTransCmd and use PSelectDSWithTrans to check what already exists.
' PAfterCreate2009_10_20091025 replaces the stored procedure CDayDealInGather. That procedure
' turns one department's stock bills into a single itemised income, cost and profit report for a
' given day and for the month to date. The method then adds a JReceiverID column to TStockIOBill
' and zeroes it on existing rows. The statements run one after another through the shared sSQL
' string, so each step assumes the previous one succeeded.
Partial Public Class AccountSet

#Region "账套辅助过程"

    ''' <summary>
    ''' 账套建立之后处理
    ''' </summary>
    Private Sub PAfterCreate2009_10_20091025()
        ' Reused for every statement; each value is sent to PRunTransCmd before the next
        ' assignment overwrites it.
        Dim sSQL As String = ""

        '营业收入及成本
        If PSelectDSWithTrans("sysobjects", " where name = 'CDayDealInGather'").Tables(0).Rows.Count > 0 Then
            ' Removes the old definition so that the create below installs the current one.
            sSQL = " Drop proc CDayDealInGather"
            PRunTransCmd(sSQL)
        End If
        ' The procedure takes @iBillDate as a yyyymmdd integer and compares it with JBillDate
        ' folded the same way, e.g. 2009-10-25 gives 2009*10000+10*100+25 = 20091025. For
        ' month-to-date ranges it converts @iBillDate to a varchar that SQL Server reads as a
        ' date, so 20091025 yields 20091001 to 20091025. #TB1 holds the day's sales bills (types
        ' 1201, 1199) per client, with receivable = bill minus precollected amount. #TB2 holds the
        ' day's purchase bills (1101, 1299) per supplier and carrier, and carrier-less rows are
        ' labelled as no carrier under ID 0. #TB3 holds the month's bills of all four types.
        sSQL = " create proc CDayDealInGather(@iBillDate int,@iDeptID int)" + _
        " as " + _
        " set nocount on" + _
        " select JSupClientName, JBillAmt=isnull(sum(JBillAmt),0),JPreCollectAmt=isnull(sum(JPreCollectAmt),0),JReceivables=sum(isnull(JBillAmt,0)-isnull(JPreCollectAmt,0)) into #TB1 from tstockiobill" + _
        " left outer join TPreCollect on TPreCollect.JBillID=tstockiobill.JID" + _
        " left outer join TSupClient on TSupClient.JID=tstockiobill.JSupClientID" + _
        " where tstockiobill.JDeptID=@iDeptID and tstockiobill.JBillType in (1201,1199) " + _
        " and  JUseID=0 " + _
        " and Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate " + _
        " group by TSupClient.JID,JSupClientName" + _
        " select TSupClient1.JID,TSupClient1.JSupClientName,JSaleCost=isnull(sum(JBillAmt),0)+isnull(sum(JExpensesAmt),0), JBillAmt=isnull(sum(JBillAmt),0),JExpensesAmt=isnull(sum(JExpensesAmt),0), JTransportID=isnull(TSupClient2.JID,0), JExpensesName=isnull(TSupClient2.JSupClientName,'无货运公司') into #TB2 " + _
        " from tstockiobill" + _
        " left outer join TSupClient as TSupClient1 on TSupClient1.JID=tstockiobill.JSupClientID" + _
        " left outer join TSupClient as TSupClient2 on TSupClient2.JID=tstockiobill.JTransportID" + _
        " where tstockiobill.JDeptID=@iDeptID and tstockiobill.JBillType in (1101,1299) " + _
        " and  JUseID=0 " + _
        " and Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate " + _
        " group by TSupClient1.JID,TSupClient1.JSupClientName,TSupClient2.JID,TSupClient2.JSupClientName" + _
        " select JBillType,JBillAmt,JExpensesAmt,JBillDate into #TB3 from tstockiobill " + _
        " where JDeptID=@iDeptID and tstockiobill.JBillType in(1201,1199,1101,1299) and  JUseID=0 " + _
        " and   Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate) " + _
        "     between  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+1 " + _
        "     and  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate))  " + _
        " select JItemName='一、销售收入',JItemAmt=isnull(sum(JBillAmt),0) from #TB1" + _
        " union all" + _
        " select JItemName='  1、营业收现',JItemAmt=isnull(sum(JPreCollectAmt),0) from #TB1" + _
        " union all" + _
        " select JItemName='  2、应收账款',JItemAmt=isnull(sum(isnull(JBillAmt,0)-isnull(JPreCollectAmt,0)),0) from #TB1 " + _
        " union all" + _
        " select JItemName='      '+JSupClientName,JItemAmt=isnull(JReceivables,0) from #TB1" + _
        " where isnull(JReceivables,0)<>0" + _
        " union all" + _
        " select JItemName='本月累计应收款',JItemAmt=isnull(sum(JBillAmt-isnull(JPreCollectAmt,0)-isnull(JCurClrAmt,0)),0) from tstockiobill" + _
        " left outer join TPreCollect on TPreCollect.JBillID=tstockiobill.JID" + _
        " left outer join " + _
        " ( select TPayCollectgrid.JUseID,JCurClrAmt=sum(JCurClrAmt) from TPayCollectgrid" + _
        " left outer join  TPayCollectBill on TPayCollectBill.JID=TPayCollectgrid.JBillID" + _
        " where JDeptID= @iDeptID and " + _
        "  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate) " + _
        "     between  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+1 " + _
        "     and  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate))  " + _
        "   group by TPayCollectgrid.JUseID )as TPayCollectgrid on TPayCollectgrid.JUseID=tstockiobill.JID" + _
        " where JDeptID=@iDeptID and tstockiobill.JBillType in (1201,1199) " + _
        " and   Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate) " + _
        "     between  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+1 " + _
        "     and  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate))  " + _
        " union all" + _
        " select JItemName='二、销售成本',JItemAmt=isnull(sum(JSaleCost),0) from #TB2" + _
        " union all" + _
        " select JItemName='  1、商品成本',JItemAmt=isnull(sum(JBillAmt),0) from #TB2" + _
        " union all" + _
        " select JItemName='      '+JSupClientName,JItemAmt=isnull(sum(JBillAmt),0) from #TB2 where isnull(JBillAmt,0)<>0 " + _
        " group by JID,JSupClientName " + _
        " union all" + _
        " select JItemName='  2、运输费用',JItemAmt=isnull(sum(JExpensesAmt),0) from #TB2" + _
        " union all" + _
        " select JItemName='      '+JExpensesName,JItemAmt=isnull(sum(JExpensesAmt),0) from #TB2 group by JTransportID,JExpensesName " + _
        " union all" + _
        " select JItemName='本月累计应付款',JItemAmt=isnull(sum(JBillAmt+ JExpensesAmt -isnull(JCurClrAmt,0)),0) from tstockiobill " + _
        " left outer join TPreCollect on TPreCollect.JBillID=tstockiobill.JID" + _
        " left outer join " + _
        " ( select TPayCollectgrid.JUseID,JCurClrAmt=sum(JCurClrAmt) from TPayCollectgrid" + _
        " left outer join  TPayCollectBill on TPayCollectBill.JID=TPayCollectgrid.JBillID" + _
        " where JDeptID= @iDeptID and " + _
        "  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate) " + _
        "     between  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+1 " + _
        "     and  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate))  " + _
        "   group by TPayCollectgrid.JUseID )as TPayCollectgrid on TPayCollectgrid.JUseID=tstockiobill.JID" + _
        " where JDeptID=@iDeptID and tstockiobill.JBillType in (1101,1299) and " + _
        "  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate) " + _
        "     between  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+1 " + _
        "     and  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate)) " + _
        " union all" + _
        " select JItemName='三、至本日经营分析',JItemAmt=null" + _
        " union all" + _
        " select JItemName='  1、本日损益', JItemAmt=isnull(sum(case JBillType when 1201 then JBillAmt when 1199 then JBillAmt when 1101 then -JBillAmt when 1299 then  -JBillAmt else 0 end ),0)-isnull(sum(JExpensesAmt),0)  from #TB3" + _
        " where Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate " + _
        " union all" + _
        " select JItemName='  2、本月累计总收入', JItemAmt=isnull(sum(case JBillType when 1201 then JBillAmt when 1199 then  JBillAmt else 0 end ),0) from #TB3" + _
        " union all" + _
        " select JItemName='  3、本月累计总成本', JItemAmt=isnull(sum(case JBillType when 1101 then JBillAmt when 1299 then  JBillAmt else 0 end ),0) +isnull(sum(JExpensesAmt),0)   from #TB3" + _
        " union all" + _
        " select JItemName='  4、本月损益', JItemAmt=isnull(sum(case JBillType when 1201 then JBillAmt when 1199 then JBillAmt when 1101 then -JBillAmt when 1299 then  -JBillAmt else 0 end ),0)-isnull(sum(JExpensesAmt),0)  from #TB3 "
        ' Creates the procedure, whose final UNION ALL returns one two-column set of labelled
        ' rows: section headings, totals, and detail rows indented with spaces. Client rows are
        ' skipped when their receivable is zero. Profit lines count sales types as positive and
        ' purchase types as negative, then subtract expenses, e.g. sales 500, purchases 300 and
        ' expenses 20 give 180.
        PRunTransCmd(sSQL)

        ' The default fills only rows inserted later; existing rows get NULL in the added nullable
        ' column, hence the update that follows.
        sSQL = " alter table TStockIOBill add JReceiverID int default 0 "
        PRunTransCmd(sSQL)
        ' Sets every existing bill to 0 so that rows written before the column existed hold 0
        ' rather than NULL.
        sSQL = "update TStockIOBill set JReceiverID=0 "
        PRunTransCmd(sSQL)
    End Sub

    Private Sub PAfterCreate2009_10_20091030()
        Dim sSQL As String = ""
    End Sub

#End Region

End Class
