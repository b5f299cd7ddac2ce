' Rebuilds the SQL Server view VSaleStatus, which lists sale-related stock bill lines and
' adjustment bill lines with their department, stock, employee, customer, area, goods, brand and
' supplier names joined in. Its one method looks up sysobjects for an object with that name, drops
' the view when found, and then runs a fresh CREATE VIEW. Both the lookup and the two statements
' go through the class helpers PSelectDSWithTrans and PRunTransCmd, so they share whatever
' connection and transaction state those helpers keep. Because the drop comes first, calling the
' method again replaces the view definition instead of failing.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Public Class AccountSet

    ''' <summary>
    ''' Takes no arguments and returns nothing; all of its work is the DDL sent through
    ''' PRunTransCmd. When no object named VSaleStatus exists, only the create statement runs.
    ''' </summary>
    Private Sub PAfterCreate2010_3_20100301()
        ' One buffer holds first the drop statement and then the create statement; each is
        ' executed before it is overwritten.
        Dim mStrSql As String = ""
        '修改销售状况统计视图
        If PSelectDSWithTrans("sysobjects", " where name = 'VSaleStatus'").Tables(0).Rows.Count > 0 Then
            ' The drop must come before the create, because CREATE VIEW raises an error when the
            ' name already exists. The check is by name only in sysobjects.
            mStrSql = " Drop View VSaleStatus"
            ' Runs through the same helper as the create, so both statements go the same way.
            PRunTransCmd(mStrSql)
        End If
        ' The derived table TmpSaleStatus unions stock bills of types 1201, 1199, 1206 and 1209
        ' with adjustment bills of type 1402, in both cases only where JUseID >= 0. With UNION ALL
        ' the column names come from the first branch, so the second branch's alias JSaleQty still
        ' lands in JGridQty, and both branches must keep the same column order. Quantity example:
        ' JGridQty 3, JTransRate 12 and JMultiUnitID > 0 give JGridQty 36 and JMultiQty 3. Tax
        ' example: JGridAmt 117 at JTaxRate 0.17 gives JSaleAmt 100.00 and JSaleTax 17.00. The
        ' outer JSalePrice is then 100/36, and the case guard makes it 0 when the quantity is 0.
        mStrSql = "create View VSaleStatus " _
                                & "                   as select " _
                                & "             TmpSaleStatus.JID,TmpSaleStatus.JGridID,TmpSaleStatus.JBillDate,  " _
                                & "               TmpSaleStatus.JBillCode,JCustomBillCode,TmpSaleStatus.JBillType,TmpSaleStatus.JRedkey,  " _
                                & "                       TmpSaleStatus.JDeptID,TmpSaleStatus.JStockID,JBatchCode=isnull(TmpSaleStatus.JBatchCode,''),  " _
                                & "                      JStockCode=isnull(TStock.JClassCode,''),  " _
                                & "                       JStockName=isnull(TStock.JClassName,''),  " _
                                & "                          JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,''),  " _
                                & "                        TmpSaleStatus.JSecondDeptID,JSecondDeptCode=isnull(TSecondDepartment.JClassCode,''),  " _
                                & "                        JSecondDeptName=isnull(TSecondDepartment.JClassName,''),  " _
                                & "                        JSecondDeptType=isnull(TSecondDepartment.JDeptType,0),  " _
                                & "                       TmpSaleStatus.JHandleID, JHandleCode=isnull(TEmployee.JEmpCode,''),  " _
                                & "                       JHandleName=isnull(TEmployee.JEmpName,''), JAreaID=isnull(TSupClient.JAreaID,0),  " _
                                & "                       JAreaCode=isnull(TBasicSort.JClassCode,''), JAreaName=isnull(TBasicSort.JClassName,''),  " _
                                & "                       JSupClientClassID=isnull(TSupClient.JClassID,0), TmpSaleStatus.JSupClientID,  " _
                                & "                       JSupClientCode=isnull(TSupClient.JSupClientCode,''),  " _
                                & "                        JSupClientName=isnull(TSupClient.JSupClientName,''),JAddress=isnull(TSupClient.JAddress,''),  " _
                                & "                 JTele=isnull(TSupClient.JTele,''),          TmpSaleStatus.JPurchSaleMethod,  " _
                                & "                   TmpSaleStatus.JGridType,  " _
                                & "                            TmpSaleStatus.JMemo,TGoods.JClassID,JClassCode=isnull(TGoodsClass.JClassCode,''),  " _
                                & "                        JClassName=isnull(TGoodsClass.JClassName,''),TmpSaleStatus.JGoodsID,TGoods.JGoodsCode,  " _
                                & "                        TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TGoods.JSeasonID,  " _
                                & "                     TGoods.JBrandID,JBrandCode = isnull(TBrand.JClassCode,''),JBrandName = isnull(TBrand.JClassName,''),TGoods.JSex,  " _
                                & "                        TGoods.JPlace,     " _
                                & " JSaleQty=TmpSaleStatus.JGridQty,     " _
                                & " JSalePrice=case JGridQty when 0.0 then 0.0 else JSaleAmt/JGridQty end,     " _
                                & " TmpSaleStatus.JMultiQty,     " _
                                & " JMultiPrice=case JMultiQty when 0 then 0 else JSaleAmt/JMultiQty end,     " _
                                & " TmpSaleStatus.JSaleAmt,TmpSaleStatus.JSaleTax, " _
                                & "                        TmpSaleStatus.JGridAmt,JClrAmt=round(TmpSaleStatus.JClrPrice*TmpSaleStatus.JGridQty,2), " _
                                & "                        TmpSaleStatus.JCostPrice,JSupplierID=TGoods.JSupClientID,TGoods.JSupplyType,  " _
                                & "                        JSupplierCode=case TGoods.JSupplyType when 0 then isnull(TSupplier.JSupClientCode,'')  " _
                                & "                         else isnull(TInSupplier.JClassCode,'') end, JSupplierName=case TGoods.JSupplyType when 0 then  " _
                                & "                        isnull(TSupplier.JSupClientName,'')  else isnull(TInSupplier.JClassName,'') end, " _
                                & " TmpSaleStatus.JByRefBillID,TmpSaleStatus.JByRefBillDate," _
                                & "               JByRefGridID=case when TmpSaleStatus.JByRefBillID>0 then  " _
                                & "                  isnull((select top 1 JID from TStockIOGrid as TMoveOutGrid where TMoveOutGrid.JBillID=TmpSaleStatus.JByRefBillID  " _
                                & "                  and  TmpSaleStatus.JGoodsID=TMoveOutGrid.JGoodsID),0) else 0 end, " _
                                & " TmpSaleStatus.JInOutMethodID   " _
                                & "                       from                                  " _
                                & "       ( select TStockIOBill.JID,JGridID=TStockIOGrid.JID,TStockIOBill.JBillDate,  " _
                                & "                                 TStockIOBill.JBillCode,TStockIOBill.JBillType,TStockIOBill.JRedkey,  " _
                                & "                                 TStockIOBill.JDeptID,TStockIOBill.JSecondDeptID,TStockIOBill.JStockID,  " _
                                & "                            TStockIOBill.JHandleID, TStockIOBill.JSupClientID,TStockIOBill.JPurchSaleMethod,JGridType,  " _
                                & "                          JMemo=TStockIOBill.JMemo + ' '+ isnull(TStockIOGrid.JMemo,''),TStockIOGrid.JGoodsID,TStockIOGrid.JBatchCode,  " _
                                & "              JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end,  " _
                                & "          JMultiQty=JGridQty,  " _
                                & "             JSaleAmt=round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2),  " _
                                & "                                 JSaleTax=TStockIOGrid.JGridAmt-round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2),  " _
                                & "                                 TStockIOGrid.JGridAmt,TStockIOGrid.JClrPrice,TStockIOGrid.JCostPrice, " _
                                & "  JByRefBillID=case when TStockIOBill.JBillType in (1201) then  " _
                                & "                                  isnull((select top 1 JID from TStockIOBill as TMoveOutBill  " _
                                & "                                           where TMoveOutBill.JUseID=TStockIOBill.JID and TMoveOutBill.JBillType=1202),0) " _
                                & "                                when TStockIOBill.JBillType in (1199)  then  TStockIOBill.JUseID else 0 end, " _
                                & "                      JByRefBillDate=case when TStockIOBill.JBillType in (1201) then  " _
                                & "                                  isnull((select top 1 JBillDate from TStockIOBill as TMoveOutBill  " _
                                & "                                           where TMoveOutBill.JUseID=TStockIOBill.JID and TMoveOutBill.JBillType=1202),TStockIOBill.JBillDate) " _
                                & "                                 when TStockIOBill.JBillType in (1199) then isnull((select top 1 TMoveOutBill.JBillDate from TStockIOBill as TMoveOutBill  " _
                                & "                                  where TStockIOBill.JUseID=TMoveOutBill.JID and TMoveOutBill.JBillType=1202),TStockIOBill.JBillDate) " _
                                & "                                 else TStockIOBill.JBillDate end, " _
                                & "                      JInOutMethodID=case when TStockIOBill.JBillType in (1201,1199) then  " _
                                & "                                      isnull((select JPara from TDeptPara where TDeptPara.JParaID=7007 and TDeptPara.JDeptID=TStockIOBill.JDeptID),0) " _
                                & "                      else 0 end,JCustomBillCode " _
                                & "                                    from TStockIOBill             " _
                                & "          left outer join  TStockIOGrid  on TStockIOGrid.JBillID=TStockIOBill.JID  " _
                                & "                                  where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1201,1199,1206,1209) " _
                                & "                           union all                                 " _
                                & "                                 select b.JID,JGridID=g.JID,b.JBillDate,b.JBillCode,  " _
                                & "                                 b.JBillType,JRedkey=0,b.JDeptID,JSecondDeptID=0,JStockID=0,b.JHandleID,  " _
                                & "                                 b.JSupClientID,JPurchSaleMethod=0,JGridType=0,  " _
                                & "                      b.JMemo,g.JGoodsID,JBatchCode='',  " _
                                & "                                 JSaleQty=g.JGridQty-g.JGridQty, JMultiQty=0.0,JSaleAmt=g.JGridAmt,JSaleTax=0.0, " _
                                & "              JGridAmt=g.JGridAmt,JClrPrice=0.0,JCostPrice=0.0, JByRefBillID=0,JByRefBillDate=b.JBillDate,JInOutMethodID=0 " _
                                & "               ,JCustomBillCode   " _
                                & "                             from TAdjBill b  " _
                                & "                                left outer join TAdjGrid g on g.JBillID=b.JID  " _
                                & "                                     where b.JUseID>=0 and b.JBillType=1402 " _
                                & "       ) as TmpSaleStatus " _
                                & "                            left outer join TDepartment on TDepartment.JID=TmpSaleStatus.JDeptID  " _
                                & "                             left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=TmpSaleStatus.JSecondDeptID " _
                                & "                            left outer join TGoods on TGoods.JID=TmpSaleStatus.JGoodsID  " _
                                & "                      left outer join TBrand on TGoods.JBrandID = TBrand.JID  " _
                                & "                            left outer join TSupClient as TSupplier on TSupplier.JID=TGoods.JSupClientID " _
                                & "                           left outer join TDepartment as TInSupplier on TInSupplier.JID=TGoods.JSupClientID " _
                                & "                            left outer join TSupClient on TSupClient.JID=TmpSaleStatus.JSupClientID  " _
                                & "                             left outer join TEmployee on TEmployee.JID=TmpSaleStatus.JHandleID  " _
                                & "                             left outer join TBasicSort on TBasicSort.JID=isnull(TSupClient.JAreaID,0)  " _
                                & "                             left outer join TBasicSort as TGoodsClass on TGoodsClass.JID=TGoods.JClassID   " _
                                & "                        left outer join TStock as TStock on TStock.JID=TmpSaleStatus.JStockID     " _
                                & "  "
        ' The buffer holds only the CREATE VIEW statement. That matters because SQL Server
        ' requires CREATE VIEW to be the only statement in its batch, so no other SQL may be
        ' appended to this string. Adjustment rows reach the view with quantity g.JGridQty -
        ' g.JGridQty, which is 0 unless the grid is null. Their JSalePrice and JMultiPrice are
        ' therefore 0, and their whole amount is counted as JSaleAmt with no tax. For type 1201,
        ' JByRefBillID is the first type-1202 bill whose JUseID points back to this bill. For type
        ' 1199, it is the bill's own JUseID. JByRefBillDate falls back to the bill's own date when
        ' no such bill is found.
        PRunTransCmd(mStrSql)
    End Sub
End Class
