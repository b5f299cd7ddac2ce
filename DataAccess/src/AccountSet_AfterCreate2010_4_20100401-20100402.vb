' Part of AccountSet: two database update routines, each building SQL text and passing it to
' PRunTransCmd. The first redefines the VSaleOrderCarryOutStatus view, which compares ordered
' quantities with quantities already fulfilled. The second creates the TSMFormat table, adds one
' TUserFunc row and adds the JModifyClientCredit column to tuser. The statements in the second
' routine must run in the order written.
Imports System
Imports System.Data.SqlClient
Imports System.Math
Imports Microsoft.VisualBasic

Partial Public Class AccountSet
#Region " 软件更新专用的函数 "
    ''' <summary>
    ''' Uses ALTER VIEW, so VSaleOrderCarryOutStatus must already exist. The view groups order lines
    ''' of bill type 1302 by bill, goods and unit. It left-joins the summed stock IO lines of bill
    ''' type 1201 whose JUseBillType is 1302 and whose JUseID points back to the order.
    ''' </summary>
    Private Sub PAfterCreate2010_4_20100401()
        Dim Str As String = ""
        ' JGridPrice divides each amount by JDiscRate (when that rate is non-zero) before
        ' totalling, then divides by the total quantity. For example, amount 90 at rate 0.9 over
        ' quantity 4 gives 25; a total quantity of 0 gives 0.0. With 10 ordered and 4 carried out,
        ' JBalanceQty is 6 and JCarryOutStatus is 0. With 12 carried out, JBalanceQty is 0 and
        ' JCarryOutStatus is 1. Orders with no matching stock lines count 0 as carried out.
        Str = "  alter VIEW VSaleOrderCarryOutStatus   " & _
              "     as select VSaleOrderBill.JID,VSaleOrderBill.JBillType,VSaleOrderBill.JBillDate,  " & _
              "     VSaleOrderBill.JBillCode,VSaleOrderBill.JDeptID,JDeptName=isnull(TDepartment.JClassName,'')," & _
              "     VSaleOrderBill.JStockID,JStockName=isnull(TStock.JClassName,''),VSaleOrderBill.JSupClientID," & _
              "     JSupClientName=isnull(TSupClient.JSupClientName,''),JUseBillType=isnull(VSaleBill.JBillType,0)," & _
              "     VSaleOrderBill.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode,TGoods.JGoodsName,   " & _
              "     TGoods.JModel,VSaleOrderBill.JDiscRate, " & _
              "    JUnit=case VSaleOrderBill.JMultiUnitID when 0 then TGoods.JUnit else  TMultiUnit.JUnit  end, " & _
              "    VSaleOrderBill.JMultiUnitID,VSaleOrderBill.JMultiUnitText,VSaleOrderBill.JTransRate, " & _
              "    VSaleOrderBill.JGridQty,VSaleOrderBill.JGridPrice,JCarryOutQty=isnull(VSaleBill.JGridQty,0.0), " & _
              "     JBalanceQty=case when VSaleOrderBill.JGridQty>isnull(VSaleBill.JGridQty,0.0)  " & _
              "     then VSaleOrderBill.JGridQty-isnull(VSaleBill.JGridQty,0.0) else 0 end, " & _
              "     JCarryOutStatus=case when VSaleOrderBill.JGridQty>isnull(VSaleBill.JGridQty,0) then 0 else 1 end, " & _
              "     VSaleOrderBill.JChkrID   " & _
              "     from   " & _
              "    (  " & _
              "	select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode,  " & _
              "    	TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JSupClientID,TOrderGrid.JGoodsID," & _
              "    	JGridQty=sum(TOrderGrid.JGridQty), " & _
              "    	JGridPrice=case sum(TOrderGrid.JGridQty) when 0 then 0.0  " & _
              "    	else round(sum(case JDiscRate when 0 then  TOrderGrid.JGridAmt else  TOrderGrid.JGridAmt/JDiscRate end)/sum(TOrderGrid.JGridQty),6) end," & _
              "    	TOrderGrid.JMultiUnitID,TOrderGrid.JMultiUnitText,TOrderGrid.JTransRate,JDiscRate," & _
              "    	TOrderBill.JChkrID   " & _
              "  	from TOrderBill  " & _
              "    	left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID " & _
              "  	where TOrderBill.JBillType=1302 and TOrderBill.JUseID>=0 " & _
              "  	group by TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode, " & _
              "    	TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JSupClientID,TOrderGrid.JGoodsID,TOrderBill.JChkrID," & _
              "    	TOrderGrid.JMultiUnitID,TOrderGrid.JMultiUnitText,TOrderGrid.JTransRate,JDiscRate" & _
              "    ) " & _
              "     as VSaleOrderBill  " & _
              "     left outer join  " & _
              "     (select TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID, " & _
              "     TStockIOGrid.JMultiUnitID, " & _
              "     JGridQty=sum(TStockIOGrid.JGridQty)   " & _
              "     from TStockIOBill  " & _
              "     left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
              "     where TStockIOBill.JBillType = 1201 and TStockIOBill.JUseBillType=1302 and TStockIOBill.JUseID>0  " & _
              "     group by TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID, " & _
              "     TStockIOGrid.JMultiUnitID) " & _
              "     as VSaleBill   " & _
              "     on VSaleBill.JUseID=VSaleOrderBill.JID and VSaleBill.JUseBillType=VSaleOrderBill.JBillType  " & _
              "      and VSaleBill.JGoodsID=VSaleOrderBill.JGoodsID  " & _
              "      and VSaleBill.JMultiUnitID=VSaleOrderBill.JMultiUnitID  " & _
              "     left outer join TDepartment on TDepartment.JID=VSaleOrderBill.JDeptID " & _
              "     left outer join TStock on TStock.JID=VSaleOrderBill.JStockID " & _
              "     left outer join TSupClient on TSupClient.JID=VSaleOrderBill.JSupClientID " & _
              "     left outer join TGoods on TGoods.JID=VSaleOrderBill.JGoodsID" & _
              "     LEFT outer join TMultiUnit on TMultiUnit.JID=VSaleOrderBill.JMultiUnitID     "
        ' The whole view definition goes through as one statement.
        Me.PRunTransCmd(Str)


    End Sub

    ''' <summary>
    ''' Each statement is sent separately, and later steps depend on earlier ones.
    ''' </summary>
    Private Sub PAfterCreate2010_4_20100402()
        Dim Str As String = ""
        '报表格式设置
        Str = "Create Table TSMFormat ( JID int IDENTITY(1,1), JFunctionID int default 0, JOperationID int default 0, JText varchar(2000) default '' PRIMARY KEY(JID)) "

        ' CREATE TABLE expects TSMFormat not to exist yet. JID is an identity primary key, so
        ' inserts need not supply it.
        Me.PRunTransCmd(Str)

        ' Adds a fixed function and operation pair for user ID 1. Nothing checks for an existing
        ' row first.
        Str = "INSERT INTO TUserFunc(JUSERID,JFunctionID,JOperationID) VALUES(1,80134,35010)"
        Me.PRunTransCmd(Str)

        ' The default of 1 applies only to rows inserted later. Existing rows get NULL in this
        ' nullable column.
        Str = "   alter table tuser add JModifyClientCredit bit default 1 "
        Me.PRunTransCmd(Str)

        ' Fills the column added just above for every existing user. It must run after the ALTER
        ' TABLE, because the column has to exist first.
        Str = "update tuser set JModifyClientCredit=1 "
        Me.PRunTransCmd(Str)

    End Sub

#End Region

End Class
