' Upgrades the database schema by running a fixed sequence of SQL statements from the single
' private routine PAfterCreate2010_1_20100111 of the partial AccountSet class. It rebuilds the
' sales views VSaleStatus and VSaleAnalyse, registers a JCustomBillCode column in tbodycol for two
' function IDs, recreates the TCookMethod table, adds rows to TUserFunc and TUserGroupFunc, and
' adds a JCookMethod column to TPosGrid and TPosGridHist. Existence checks go through
' PSelectDSWithTrans, and every statement is passed to PRunTransCmd one after another, in the
' order written. The order matters: VSaleAnalyse reads from VSaleStatus, and the JCookMethod
' update needs that column to be added first.
Imports System.Data.SqlClient
Imports SystemShare
Imports SystemShare.DbLib
Partial Public Class AccountSet
#Region "程序自动生成的私有函数"
    ''*********************************************************************************
    ''**  说明：上一个版本快照版本生成函数
    Private Sub PAfterCreate2010_1_20100111()
        Dim lStr As String = ""
        Dim lFunIDDS As DataSet = Nothing

        ' Looks the view name up in sysobjects, where a match of any object type counts. The drop
        ' runs only when at least one row comes back, so on a database that lacks the view the
        ' drop is skipped and only the CREATE runs.
        lFunIDDS = Me.PSelectDSWithTrans("sysobjects", " where name = 'VSaleStatus'")
        If lFunIDDS.Tables(0).Rows.Count > 0 Then
            lStr = " Drop View VSaleStatus"
            PRunTransCmd(lStr)
        End If
        ' VSaleStatus gives one line per grid row. In the inner query, multi-unit quantities
        ' (JMultiUnitID > 0) are converted: 3 units with JTransRate 12 give JGridQty 36, while
        ' JMultiQty keeps 3. JSaleAmt strips tax from the gross amount: JGridAmt 117 at JTaxRate
        ' 0.17 gives round(117/1.17,2) = 100.00, so JSaleTax is 17.00. The outer select divides
        ' JSaleAmt by each quantity to get the prices, returning 0 when the quantity is 0 instead
        ' of dividing by zero. It left joins the lookup tables, so missing codes and names become
        ' '' or 0.
        lStr = "CREATE View VSaleStatus                                as select                          TmpSaleStatus.JID,TmpSaleStatus.JGridID,TmpSaleStatus.JBillDate,                            TmpSaleStatus.JBillCode,JCustomBillCode, TmpSaleStatus.JBillType,TmpSaleStatus.JRedkey,                                    TmpSaleStatus.JDeptID,TmpSaleStatus.JStockID,JBatchCode=isnull(TmpSaleStatus.JBatchCode,''),                                   JStockCode=isnull(TStock.JClassCode,''),                                    JStockName=isnull(TStock.JClassName,''),                                       JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,''),                                     TmpSaleStatus.JSecondDeptID,JSecondDeptCode=isnull(TSecondDepartment.JClassCode,''),                                     JSecondDeptName=isnull(TSecondDepartment.JClassName,''),                                     JSecondDeptType=isnull(TSecondDepartment.JDeptType,0),                                    TmpSaleStatus.JHandleID, JHandleCode=isnull(TEmployee.JEmpCode,''),                                    JHandleName=isnull(TEmployee.JEmpName,''), JAreaID=isnull(TSupClient.JAreaID,0),                                    JAreaCode=isnull(TBasicSort.JClassCode,''), JAreaName=isnull(TBasicSort.JClassName,''),                                    JSupClientClassID=isnull(TSupClient.JClassID,0), TmpSaleStatus.JSupClientID,                                    JSupClientCode=isnull(TSupClient.JSupClientCode,''),                                     JSupClientName=isnull(TSupClient.JSupClientName,''),JAddress=isnull(TSupClient.JAddress,''),                      JTele=isnull(TSupClient.JTele,''),                      TmpSaleStatus.JPurchSaleMethod,                                TmpSaleStatus.JGridType,                                         TmpSaleStatus.JMemo,TGoods.JClassID,JClassCode=isnull(TGoodsClass.JClassCode,''),                                     JClassName=isnull(TGoodsClass.JClassName,''),TmpSaleStatus.JGoodsID,TGoods.JGoodsCode,                                     TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TGoods.JSeasonID,                                  TGoods.JBrandID,JBrandCode = isnull(TBrand.JClassCode,''),JBrandName = isnull(TBrand.JClassName,''),TGoods.JSex,                                     TGoods.JPlace,                  JSaleQty=TmpSaleStatus.JGridQty,                  JSalePrice=case JGridQty when 0.0 then 0.0 else JSaleAmt/JGridQty end,                  TmpSaleStatus.JMultiQty,                  JMultiPrice=case JMultiQty when 0 then 0 else JSaleAmt/JMultiQty end,                  TmpSaleStatus.JSaleAmt,TmpSaleStatus.JSaleTax,                                     TmpSaleStatus.JGridAmt,JClrAmt=round(TmpSaleStatus.JClrPrice*TmpSaleStatus.JGridQty,2),                                     TmpSaleStatus.JCostPrice,JSupplierID=TGoods.JSupClientID,TGoods.JSupplyType,                                     JSupplierCode=case TGoods.JSupplyType when 0 then isnull(TSupplier.JSupClientCode,'')                                      else isnull(TInSupplier.JClassCode,'') end, JSupplierName=case TGoods.JSupplyType when 0 then                                     isnull(TSupplier.JSupClientName,'')  else isnull(TInSupplier.JClassName,'') end,                              TmpSaleStatus.JByRefBillID,TmpSaleStatus.JByRefBillDate,                            JByRefGridID=case when TmpSaleStatus.JByRefBillID>0 then                               isnull((select top 1 JID from TStockIOGrid as TMoveOutGrid where TMoveOutGrid.JBillID=TmpSaleStatus.JByRefBillID                               and  TmpSaleStatus.JGoodsID=TMoveOutGrid.JGoodsID),0) else 0 end,                             TmpSaleStatus.JInOutMethodID                                    from                                               (                    select TStockIOBill.JID,JGridID=TStockIOGrid.JID,TStockIOBill.JBillDate,                                              TStockIOBill.JBillCode,TStockIOBill.JBillType,TStockIOBill.JRedkey,                                              TStockIOBill.JDeptID,TStockIOBill.JSecondDeptID,TStockIOBill.JStockID,                                         TStockIOBill.JHandleID, TStockIOBill.JSupClientID,TStockIOBill.JPurchSaleMethod,JGridType,                                         TStockIOBill.JMemo,TStockIOGrid.JGoodsID,TStockIOGrid.JBatchCode,                           JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end,                       JMultiQty=JGridQty,                           JSaleAmt=round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2),                                              JSaleTax=TStockIOGrid.JGridAmt-round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2),                                              TStockIOGrid.JGridAmt,TStockIOGrid.JClrPrice,TStockIOGrid.JCostPrice,                                   JByRefBillID=case when TStockIOBill.JBillType in (1201) then                                                 isnull((select top 1 JID from TStockIOBill as TMoveOutBill                                                          where TMoveOutBill.JUseID=TStockIOBill.JID and TMoveOutBill.JBillType=1202),0)                                             when TStockIOBill.JBillType in (1199)  then  TStockIOBill.JUseID else 0 end,                                  JByRefBillDate=case when TStockIOBill.JBillType in (1201) then                                                 isnull((select top 1 JBillDate from TStockIOBill as TMoveOutBill                                                          where TMoveOutBill.JUseID=TStockIOBill.JID and TMoveOutBill.JBillType=1202),TStockIOBill.JBillDate)                                              when TStockIOBill.JBillType in (1199) then isnull((select top 1 TMoveOutBill.JBillDate from TStockIOBill as TMoveOutBill                                               where TStockIOBill.JUseID=TMoveOutBill.JID and TMoveOutBill.JBillType=1202),TStockIOBill.JBillDate)                                              else TStockIOBill.JBillDate end,                                  JInOutMethodID=case when TStockIOBill.JBillType in (1201,1199) then                                                   isnull((select JPara from TDeptPara where TDeptPara.JParaID=7007 and TDeptPara.JDeptID=TStockIOBill.JDeptID),0)                       else 0 end                                                 ,JCustomBillCode                    from TStockIOBill                          left outer join  TStockIOGrid  on TStockIOGrid.JBillID=TStockIOBill.JID                                               where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1201,1199,1206,1209)                                        union all                                              select b.JID,JGridID=g.JID,b.JBillDate,b.JBillCode,                                              b.JBillType,JRedkey=0,b.JDeptID,JSecondDeptID=0,JStockID=0,b.JHandleID,                                              b.JSupClientID,JPurchSaleMethod=0,JGridType=0,                              	  b.JMemo,g.JGoodsID,JBatchCode='',                                              JSaleQty=g.JGridQty-g.JGridQty, JMultiQty=0.0,JSaleAmt=g.JGridAmt,JSaleTax=0.0,                           JGridAmt=g.JGridAmt,JClrPrice=0.0,JCostPrice=0.0, JByRefBillID=0,JByRefBillDate=b.JBillDate,JInOutMethodID=0                            ,JCustomBillCode                                          from TAdjBill b                                             left outer join TAdjGrid g on g.JBillID=b.JID                                                  where b.JUseID>=0 and b.JBillType=1402                    ) as TmpSaleStatus                                         left outer join TDepartment on TDepartment.JID=TmpSaleStatus.JDeptID                                          left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=TmpSaleStatus.JSecondDeptID                                         left outer join TGoods on TGoods.JID=TmpSaleStatus.JGoodsID                                   left outer join TBrand on TGoods.JBrandID = TBrand.JID                                         left outer join TSupClient as TSupplier on TSupplier.JID=TGoods.JSupClientID                                        left outer join TDepartment as TInSupplier on TInSupplier.JID=TGoods.JSupClientID                                         left outer join TSupClient on TSupClient.JID=TmpSaleStatus.JSupClientID                                          left outer join TEmployee on TEmployee.JID=TmpSaleStatus.JHandleID                                          left outer join TBasicSort on TBasicSort.JID=isnull(TSupClient.JAreaID,0)                                          left outer join TBasicSort as TGoodsClass on TGoodsClass.JID=TGoods.JClassID                                     left outer join TStock as TStock on TStock.JID=TmpSaleStatus.JStockID     "
        ' Besides bills of types 1201, 1199, 1206 and 1209, the view unions TAdjBill rows of type
        ' 1402. A UNION takes its column names from its first branch, so that branch's JSaleQty
        ' fills JGridQty. Its value is g.JGridQty - g.JGridQty, which is 0, so those rows carry an
        ' amount but no quantity, and their JSalePrice becomes 0. For type 1201, JByRefBillID and
        ' JByRefBillDate come from a type 1202 bill whose JUseID points back to this bill, falling
        ' back to 0 and to the bill's own date. For type 1199, the bill's own JUseID is used.
        Me.PRunTransCmd(lStr)
        ' Checked only after VSaleStatus has been rebuilt, so VSaleAnalyse is recreated against
        ' the new VSaleStatus column list.
        lFunIDDS = Me.PSelectDSWithTrans("sysobjects", " where name = 'VSaleAnalyse'")
        If lFunIDDS.Tables(0).Rows.Count > 0 Then
            lStr = " Drop View VSaleAnalyse"
            PRunTransCmd(lStr)
        End If
        ' Cost comes from the row's own JCostPrice when JPurchSaleMethod is 5002. Otherwise it
        ' comes from VSaleCostPrice, matched on the bill's year, month, department and goods, and
        ' is 0 when there is no match. For example, with JSaleAmt 100, JSaleQty 4 and a cost of
        ' 20.5, JCostAmt is round(20.5*4,2) = 82.00 and JGPAmt is 18.00. The percent columns are
        ' fixed at 0.0 in the view.
        lStr = "CREATE View VSaleAnalyse              as select              VSaleStatus.JID,VSaleStatus.JBillDate,VSaleStatus.JBillCode,             VSaleStatus.JBillType, VSaleStatus.JRedkey,VSaleStatus.JDeptID,             VSaleStatus.JStockID, VSaleStatus.JStockCode,  VSaleStatus.JStockName,            VSaleStatus.JDeptCode, VSaleStatus.JDeptName, VSaleStatus.JSecondDeptID,             VSaleStatus.JSecondDeptCode,VSaleStatus.JSecondDeptName,              VSaleStatus.JHandleID,VSaleStatus.JHandleCode,VSaleStatus.JHandleName,             VSaleStatus.JAreaID, VSaleStatus.JAreaCode,VSaleStatus.JAreaName,             VSaleStatus.JSupClientClassID,VSaleStatus.JSupClientID,              VSaleStatus.JSupClientCode,VSaleStatus.JSupClientName,             VSaleStatus.JSecondDeptType, VSaleStatus.JMemo,             VSaleStatus.JClassID,VSaleStatus.JClassCode,VSaleStatus.JClassName,              VSaleStatus.JGoodsID,VSaleStatus.JGoodsCode,VSaleStatus.JGoodsName,             VSaleStatus.JModel, VSaleStatus.JUnit,VSaleStatus.JSeasonID,             VSaleStatus.JBrandID,VSaleStatus.JBrandCode,VSaleStatus.JBrandName,VSaleStatus.JSex, VSaleStatus.JPlace,             VSaleStatus.JSaleQty,JSaleQuantityPercent=0.0,           VSaleStatus.JSaleAmt,            VSaleStatus.JSaleTax,             JSaleAmountPercent=0.0,           VSaleStatus.JGridAmt,           VSaleStatus.JClrAmt,              JCostPrice=case VSaleStatus.JPurchSaleMethod when 5002  then VSaleStatus.JCostPrice              else isnull(VSaleCostPrice.JCostPrice,0.0) end,              JCostAmt=round(case VSaleStatus.JPurchSaleMethod when 5002 then VSaleStatus.JCostPrice               else isnull(VSaleCostPrice.JCostPrice,0.0) end * VSaleStatus.JSaleQty,2),              JGPAmt=VSaleStatus.JSaleAmt-round(case VSaleStatus.JPurchSaleMethod when 5002               then VSaleStatus.JCostPrice else isnull(VSaleCostPrice.JCostPrice,0.0)            end * VSaleStatus.JSaleQty,2),              JGPPercent=0.0,JSingleGPPercent=0.0,VSaleStatus.JSupplierID,VSaleStatus.JSupplyType,              VSaleStatus.JSupplierCode,VSaleStatus.JSupplierName,VSaleStatus.JGridType             from VSaleStatus                left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(VSaleStatus.JBillDate)                   and VSaleCostPrice.JMonth=month(VSaleStatus.JBillDate)                  and VSaleCostPrice.JDeptID=VSaleStatus.JDeptID            and VSaleCostPrice.JGoodsID=VSaleStatus.JGoodsID"
        Me.PRunTransCmd(lStr)
        '加销售单自定义编号
        lStr = "if not exists(select * from tbodycol where jfunctionid=61208 and jfieldname ='JCustomBillCode') insert tbodycol values(61208,18,'JCustomBillCode','自定义编号','',30,0,0,0,105) "
        ' The not exists guard means each insert adds its row only once per function ID, so
        ' running the routine again still leaves one JCustomBillCode row each for 61208 and 61214.
        ' The values are listed by position, so the insert depends on the column order of
        ' tbodycol.
        Me.PRunTransCmd(lStr)
        lStr = "if not exists(select * from tbodycol where jfunctionid=61214 and jfieldname ='JCustomBillCode') insert tbodycol values(61214,18,'JCustomBillCode','自定义编号','',30,0,0,0,105) "
        Me.PRunTransCmd(lStr)

        '创建TCookMethod
        lStr = "IF EXISTS(SELECT * FROM sysobjects WHERE id = object_id(N'TCookMethod') AND objectproperty(id, N'IsUserTable') = 1) " & _
        "	DROP TABLE TCookMethod "
        ' The drop applies only to a user table named TCookMethod. Any rows already in it are
        ' lost, and the recreated table starts empty with its identity counting again from 1.
        PRunTransCmd(lStr)

        ' JID is an identity key starting at 1. Every other column has a default, so an insert may
        ' supply only some of them.
        lStr = "CREATE TABLE TCookMethod ( " & _
        "	JID INT IDENTITY(1, 1) PRIMARY KEY NOT NULL, " & _
        "	JMethodClass VARCHAR(50) DEFAULT '', " & _
        "	JMethodName VARCHAR(50) DEFAULT '', " & _
        "	JAffectMoney DECIMAL(18, 4) DEFAULT 0, " & _
        "	JFunctionID INT DEFAULT 0, " & _
        "	JOrderByID INT DEFAULT 0 " & _
        ") "
        PRunTransCmd(lStr)

        ' These six inserts give their values by position and have no existence check, unlike the
        ' tbodycol inserts, so each run of the routine tries to add the same rows again.
        lStr = "INSERT TUserFunc VALUES (1, 31010, 35010) INSERT TUserFunc VALUES (1, 31010, 35020) INSERT TUserFunc VALUES (1, 31010, 35030) INSERT TUserGroupFunc VALUES (1, 31010, 35010) INSERT TUserGroupFunc VALUES (1, 31010, 35020) INSERT TUserGroupFunc VALUES (1, 31010, 35030) "
        PRunTransCmd(lStr)


        ' Neither ALTER checks whether JCookMethod already exists, so this statement relies on the
        ' column being absent. A column added this way with a DEFAULT is nullable, and SQL Server
        ' fills the rows already in the table with NULL rather than the default.
        lStr = "ALTER TABLE TPosGrid ADD JCookMethod VARCHAR(50) DEFAULT ''  ALTER TABLE TPosGridHist ADD JCookMethod VARCHAR(50) DEFAULT '' "
        PRunTransCmd(lStr)

        ' Sets every existing row to '' so that old rows hold the same value that new rows get
        ' from the default. It runs as a separate command after the ALTER because SQL Server
        ' cannot compile a batch that refers to a column added earlier in that same batch.
        lStr = "UPDATE TPosGrid SET JCookMethod = ''  UPDATE TPosGridHist SET JCookMethod = '' "
        PRunTransCmd(lStr)

    End Sub

#End Region

End Class
