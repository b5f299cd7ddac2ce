' Schema-upgrade steps for one period, each a private routine that builds T-SQL text and runs it
' through PRunTransCmd, with existence checks read back through PSelectDSWithTrans or
' PSelectDSWithTransByCmd. The routines rebuild three views, add and initialise columns, seed
' display-column rows in tbodycol, add a POS parameter per machine and replace a constraint with a
' unique index. Views are dropped only when sysobjects lists them, so a later create never meets
' an existing object. The tbodycol inserts in PAfterCreate2009_12_20091204 pass nine positional
' values, so that routine has to run before PAfterCreate2009_12_20091207 adds a tenth column to
' the table.
Partial Public Class AccountSet

    Private Sub PAfterCreate2009_12_20091201()
        Dim sCmdText As String = ""
        ' The drop runs only when sysobjects has a row with this name, so the step works whether
        ' or not the view already exists.
        If PSelectDSWithTrans("sysobjects", " where name = 'VGoodsAndMultiUnit'").Tables(0).Rows.Count > 0 Then
            sCmdText = " Drop View VGoodsAndMultiUnit"
            Me.PRunTransCmd(sCmdText)

        End If

        ' UNION ALL matches columns by position, so both selects must list the same columns in the
        ' same order. The first branch returns goods that have no default-unit row in TMultiUnit,
        ' with JMultiUnitID=0 and JTransRate=1. The second returns one row per VMultiUnit entry,
        ' keyed by its goods ID, and puts constants in place of place, auxiliary class, tax rate
        ' and change-price.
        sCmdText = " create View VGoodsAndMultiUnit   " + _
                   "as    " + _
                   "select * from (   " + _
                   "select TGoods.JID,JMultiUnitID=0,JBarCode,JGoodsCode,                  " + _
                   "	JGoodsName,JModel,JUnit,TGoods.JMemo,JClassID,JSupClientID,jbrandid,jplace,        " + _
                   "	JEditDeptID,JPointSalePrice,JSale3Price,TGoods.JAuxClassID1,TGoods.JAuxClassID2,TGoods.JUseAuxID,TGoods.JTaxRate,       " + _
                   "	JClassName = CASE JClassID WHEN 0 THEN '' ELSE TBasicsort.JClassName END,                  " + _
                   "	JPriceAttID=isnull(TBasicSort.JPriceAttID,0),JNoUse,JDrawingNumber,TGoods.JPYCode,              " + _
                   "	JRetailDiscRate,JMinInPrice,JWholeSalePrice,JSale4Price,JRefCostPrice,TGoods.JChangePrice,          " + _
                   "	JSale5Price,JSale6Price,JSale7Price,JMainProductsMark,JShareUse,JTransRate=1           " + _
                   "	from TGoods                  " + _
                   "	left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID      " + _
                   "	where TGoods.jid not in(select JGoodsID from TMultiUnit where JDefaultunit=1)                " + _
                   "union all                  " + _
                   "select                " + _
                   "	JID=VMultiUnit.JGoodsID,JMultiUnitID=VMultiUnit.JID,JBarCode,JGoodsCode,           " + _
                   "	JGoodsName,JModel,JUnit,VMultiUnit.JMemo,                  " + _
                   "	JClassID,JSupClientID,jbrandid,JPlace='',         JEditDeptID,JPointSalePrice,JSale3Price,          " + _
                   "JAuxClassID1=0,JAuxClassID2=0,JUseAuxID=0,JTaxRate=0,       " + _
                   "	JClassName = CASE VMultiUnit.JClassID WHEN 0 THEN '' ELSE TBasicsort.JClassName END,                 " + _
                   "	JPriceAttID=isnull(TBasicSort.JPriceAttID,0),JNoUse,JDrawingNumber,VMultiUnit.JPYCode,              " + _
                   "	JRetailDiscRate,JMinInPrice,JWholeSalePrice,JSale4Price,JRefCostPrice,JChangePrice=0,           " + _
                   "	JSale5Price,JSale6Price,JSale7Price ,JMainProductsMark,JShareUse,JTransRate                  " + _
                   "	from VMultiUnit                  " + _
                   "	left outer join TBasicSort on TBasicSort.JID=VMultiUnit.JClassID   " + _
                   ") as TGoodsAndMultiUnit  "
        Me.PRunTransCmd(sCmdText)

    End Sub
    Private Sub PAfterCreate2009_12_20091203()
        Dim sCmdText As String = ""


        ' JReply is added without an existence check, and the update below sets it to 0 on every
        ' row, since the new column otherwise starts out NULL on existing rows.
        sCmdText = "alter table TOrderBill add JReply int  "
        Me.PRunTransCmd(sCmdText)

        sCmdText = "update TOrderBill set JReply =0  "
        Me.PRunTransCmd(sCmdText)
    End Sub
    Private Sub PAfterCreate2009_12_20091204()
        Dim sCmdText As String = ""
        If PSelectDSWithTrans("sysobjects", " where name = 'VPurchaseStatus'").Tables(0).Rows.Count > 0 Then
            sCmdText = " Drop View VPurchaseStatus"
            Me.PRunTransCmd(sCmdText)

        End If

        ' The inner derived table unions stock in/out bill lines of types 1101, 1299, 1106 and
        ' 1109 with adjustment lines of type 1404. Adjustment lines carry zero quantity and an
        ' amount with no tax. The outer query left-joins department, goods, customer/supplier,
        ' employee, area and department price, and CASE on a zero ID returns an empty string
        ' instead of a joined value.
        sCmdText = " create  View VPurchaseStatus " + _
              "              as  " + _
              "  select  " + _
              "             TPurchaseStatus.JID, " + _
              "             TPurchaseStatus.JBillDate, " + _
              "             TPurchaseStatus.JBillCode,  " + _
              "             TPurchaseStatus.JBillType, " + _
              "             TPurchaseStatus.JGridType, " + _
              "             TPurchaseStatus.JRedkey, " + _
              "             TPurchaseStatus.JDeptID," + _
              "      TGoods.JBarCode,isnull(TGoods.JPointSalePrice,0) as JPointSalePrice ," + _
              "   isnull(TGoodsPrice.JPointSalePrice ,0) as JDeptPrice," + _
              "             JDeptCode=case TPurchaseStatus.JDeptID when 0 then '' else TDepartment.JClassCode end,  " + _
              "             JDeptName=case TPurchaseStatus.JDeptID when 0 then '' else TDepartment.JClassName end," + _
              "            TPurchaseStatus.JSecondDeptID," + _
              "              JSecondDeptCode=case TPurchaseStatus.JSecondDeptID when 0 then '' else TSecondDepartment.JClassCode end," + _
              "              JSecondDeptName=case TPurchaseStatus.JSecondDeptID when 0 then ''  else TSecondDepartment.JClassName end, " + _
              "              JHandleID=isnull(TPurchaseStatus.JHandleID,0),   " + _
              "              JHandleCode=case isnull(TPurchaseStatus.JHandleID,0) when 0 then ''  else TEmployee.JEmpCode end,   " + _
              "              JHandleName=case isnull(TPurchaseStatus.JHandleID,0) when 0 then ''  else TEmployee.JEmpName end,   " + _
              "              JAreaID=isnull(TSupClient.JAreaID,0),   " + _
              "   JAreaCode=case isnull(TSupClient.JAreaID,0) when 0 then '' else TBasicSort.JClassCode end,  " + _
              "   JAreaName=case isnull(TSupClient.JAreaID,0) when 0 then '' else TBasicSort.JClassName end,  " + _
              "             JSupClientClassID=isnull(TSupClient.JClassID,0),   " + _
              "             JSupClientID=isnull(TPurchaseStatus.JSupClientID,0),   " + _
              "             JSupClientCode=case isnull(TPurchaseStatus.JSupClientID,0) when 0 then ''  else TSupClient.JSupClientCode end, " + _
              "              JSupClientName=case isnull(TPurchaseStatus.JSupClientID,0) when 0 then ''  else TSupClient.JSupClientName end,  " + _
              "             JClassID=isnull(TGoods.JClassID,0),   " + _
              "             JGoodsID=isnull(TPurchaseStatus.JGoodsID,0),   " + _
              "             JGoodsCode=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JGoodsCode end, " + _
              "              JGoodsName=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JGoodsName end, " + _
              "              JModel=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JModel end, " + _
              "              JUnit=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JUnit end,  " + _
              "             JSupplierID=isnull(TGoods.JSupClientID,0)," + _
              "             JSupplierCode=case isnull(TGoods.JSupClientID,0) when 0 then ''  else TSupClient2.JSupClientCode end,  " + _
              "              JSupplierName=case isnull(TGoods.JSupClientID,0) when 0 then ''  else TSupClient2.JSupClientName end, " + _
              "            JBrandID=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JBrandID end,  " + _
              "             JPurchaseQty=isnull(TPurchaseStatus.JGridQty,0)," + _
              "  JPurchasePrice=case JGridQty when 0.0 then 0.0 else JPurchaseAmt/JGridQty end,  " + _
              "  TPurchaseStatus.JMultiQty,  " + _
              "  JMultiPrice=case JMultiQty when 0 then 0 else JPurchaseAmt/JMultiQty end,  " + _
              "             JPurchaseAmt=isnull(TPurchaseStatus.JPurchaseAmt,0),   " + _
              "             JTaxAmt=isnull(TPurchaseStatus.JPurchaseTax,0), " + _
              "     JGridAmt=isnull(TPurchaseStatus.JGridAmt,0)  ,JPurchaseTax,TPurchaseStatus.JMemo" + _
              "            from                    " + _
              "	(select TStockIOBill.JID,TStockIOBill.JBillDate,              " + _
              "	TStockIOBill.JBillCode,TStockIOBill.JBillType,JGridType,                   " + _
              "	TStockIOBill.JRedkey,TStockIOBill.JDeptID,TStockIOBill.JSecondDeptID,TStockIOBill.JHandleID,                   " + _
              "	TStockIOBill.JSupClientID,TStockIOGrid.JGoodsID,        " + _
              "	JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end,JMultiQty=JGridQty,TStockIOGrid.JMultiUnitText, " + _
              "	                    " + _
              "	JGridAmt=TStockIOGrid.JGridAmt+TStockIOGrid.JSharedFeeAmt,          " + _
              "	JPurchaseAmt=round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+TStockIOGrid.JSharedFeeAmt,                " + _
              "	JPurchaseTax=TStockIOGrid.JGridAmt-round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2),TStockIOGrid.JMemo                  " + _
              "	from TStockIOBill                   " + _
              "	left outer join  TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID                 " + _
              "	where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1101,1299,1106,1109)              " + _
              "	union all                   " + _
              "	select TAdjBill.JID,TAdjBill.JBillDate,TAdjBill.JBillCode,TAdjBill.JBillType,JGridType=0,JRedkey=0,                   " + _
              "	TAdjBill.JDeptID,JSecondDeptID=0,TAdjBill.JHandleID,TAdjBill.JSupClientID,TAdjGrid.JGoodsID,                   " + _
              "	JGridQty=0.0,JMultiQty=0.0,TAdjGrid.JMultiUnitText,JGridAmt,JGridAmt as JPurchaseAmt,JPurchaseTax=0.0,JMemo=''                  " + _
              "	from TAdjBill                   " + _
              "	left outer join TAdjGrid  on TAdjGrid.JBillID=TAdjBill.JID                    " + _
              "	where TAdjBill.JUseID>=0 and TAdjBill.JBillType=1404)           as TPurchaseStatus  " + _
              "                 left outer join TDepartment on TPurchaseStatus.JDeptID=TDepartment.JID  " + _
              "                 left outer join TDepartment as TSecondDepartment on TPurchaseStatus.JSecondDeptID=TSecondDepartment.JID  " + _
              "              left outer join TGoods on TPurchaseStatus.JGoodsID=TGoods.JID  " + _
              "                  " + _
              "           left outer join TSupClient on TPurchaseStatus.JSupClientID=TSupClient.JID   " + _
              "            left outer join TSupClient  as TSupClient2 on TGoods.JSupClientID=TSupClient2.JID  " + _
              "                left outer join TEmployee on TPurchaseStatus.JHandleID=TEmployee.JID   " + _
              "                      " + _
              "left outer join TBasicSort on TBasicSort.JID=TSupClient.JAreaID".Replace("TBasicSort.JID=TSupClient.JAreaID", "TSupClient.JAreaID=TBasicSort.JID") + _
              "      left outer join TGoodsPrice on (TPurchaseStatus.JGoodsID = TGoodsPrice.JGoodsID     and TPurchaseStatus.JDeptID = TGoodsPrice.JDeptID) " + _
              "  "
        Me.PRunTransCmd(sCmdText)


        ' Each string holds several INSERT statements run as one batch. The values are positional,
        ' with no column list, so they depend on tbodycol's current column count.
        sCmdText = "insert into  tbodycol values(61104,22,'JDeptCode','机构编号','',25,0,0,0) insert into  tbodycol values(61104,24,'JDeptName','机构名称','',25,0,0,0) insert into  tbodycol values(61104,26,'JSupClientCode','单位编号','',25,0,0,0) insert into  tbodycol values(61104,28,'JSupClientName','单位名称','',25,0,0,0) insert into  tbodycol values(61104,74,'JMultiQty','辅助数量','',25,0,0,0) insert into  tbodycol values(61104,76,'JMultiPrice','辅助单价','',25,0,0,0) "
        Me.PRunTransCmd(sCmdText)

        ' The same nine-value pattern as above, here using the second-department code and name
        ' fields instead of the customer/supplier ones.
        sCmdText = "insert into  tbodycol values(61215,22,'JDeptCode','机构编号','',25,0,0,0) insert into  tbodycol values(61215,24,'JDeptName','机构名称','',25,0,0,0) insert into  tbodycol values(61215,26,'JSecondDeptCode','单位编号','',25,0,0,0) insert into  tbodycol values(61215,28,'JSecondDeptName','单位名称','',25,0,0,0) "
        Me.PRunTransCmd(sCmdText)


        sCmdText = "insert into  tbodycol values(61209,22,'JDeptCode','机构编号','',25,0,0,0) insert into  tbodycol values(61209,24,'JDeptName','机构名称','',25,0,0,0) insert into  tbodycol values(61209,26,'JSupClientCode','单位编号','',25,0,0,0) insert into  tbodycol values(61209,28,'JSupClientName','单位名称','',25,0,0,0) "
        Me.PRunTransCmd(sCmdText)

        sCmdText = "insert into  tbodycol values(61208,22,'JDeptCode','机构编号','',25,0,0,0) insert into  tbodycol values(61208,24,'JDeptName','机构名称','',25,0,0,0) insert into  tbodycol values(61208,26,'JSupClientCode','单位编号','',25,0,0,0) insert into  tbodycol values(61208,28,'JSupClientName','单位名称','',25,0,0,0) "
        Me.PRunTransCmd(sCmdText)

        sCmdText = "insert into  tbodycol values(61214,22,'JDeptCode','机构编号','',25,0,0,0) insert into  tbodycol values(61214,24,'JDeptName','机构名称','',25,0,0,0) insert into  tbodycol values(61214,26,'JSecondDeptCode','单位编号','',25,0,0,0) insert into  tbodycol values(61214,28,'JSecondDeptName','单位名称','',25,0,0,0) "
        Me.PRunTransCmd(sCmdText)
    End Sub
    Private Sub PAfterCreate2009_12_20091205()
        Dim sCmdText As String = ""
        If PSelectDSWithTrans("sysobjects", " where name = 'VUserDpetStockReportByAll'").Tables(0).Rows.Count > 0 Then
            sCmdText = " Drop View VUserDpetStockReportByAll"
            Me.PRunTransCmd(sCmdText)

        End If

        ' The inner union of both report tables, grouped by user and department, yields each
        ' user/department pair once even when it appears in both tables. Left joins keep pairs
        ' whose user or department row is missing, with NULL user or department columns.
        sCmdText = " create view VUserDpetStockReportByAll  " + _
        "as  " + _
        "select TUser.JUserCode,TUser.JUserName,a.JUserID, " + _
        "    TUser.JNoUse,a.JDeptID,TDepartment.JDeptType,TDepartment.JClassCode,TDepartment.JClassName,TDepartment.JParentID From( " + _
        "        select JUserID,JDeptID from( " + _
        "        select JUserID,JDeptID from  TUserDeptReport  " + _
        "        union all  " + _
        "         select JUserID,JDeptID from  TUserStockReport " + _
        "        ) as b group by JUserID,JDeptID " + _
        "  ) as a  " + _
        "  LEFT OUTER JOIN TUser on a.JUserID = TUser.JID " + _
        "  LEFT OUTER JOIN TDepartment on a.JDeptID = TDepartment.JID  "
        Me.PRunTransCmd(sCmdText)

    End Sub
    Private Sub PAfterCreate2009_12_20091206()
        Dim sCmdText As String = ""
        Dim ds As DataSet

        ' Grouping gives one row per machine ID. A Nothing result or an empty table skips the
        ' loop, so no parameter rows are added.
        ds = PSelectDSWithTransByCmd("select JMachineID from TPosPara  group by  JMachineID")
        If Not ds Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                ' Each machine gets parameter 52 with JPara 1 only if it lacks one, so rerunning
                ' the step adds no duplicates.
                sCmdText = "if not exists(select * from TPosPara Where JParaOrderID= 52 and JMachineID=" & _
                   dr("JMachineID") & ")  " & _
                      " insert TPosPara(JMachineID,JPara,JParaText,JParaOrderID) values(" & dr("JMachineID") & ",1,'',52)"
                Me.PRunTransCmd(sCmdText)

            Next
        End If
    End Sub
    Private Sub PAfterCreate2009_12_20091207()
        Dim sCmdText As String = ""
        ' The column is added only if syscolumns lacks it. The default fills new inserts, and the
        ' updates below set a width for existing rows.
        sCmdText = "if not exists(select * from syscolumns where id=object_id('tbodycol') and name='JCoustomWith') alter table tbodycol add  JCoustomWith int default 0"
        Me.PRunTransCmd(sCmdText)

        ' The updates run in order, so where patterns overlap the later one wins: a field matching
        ' both '%name%' and '%Qty%' ends at 60. The final statement gives 80 to every field
        ' matched by none of the earlier patterns or names, e.g. JPriceAttID, which does not end
        ' in Price.
        sCmdText = "update tbodycol set JCoustomWith=105  where jfieldname like '%code'  " + _
        " update tbodycol set JCoustomWith=100 where jfieldname like '%name%' " + _
        " update tbodycol set JCoustomWith=60  where jfieldname like '%Qty%' " + _
        " update tbodycol set JCoustomWith=60 where jfieldname like '%Price' " + _
        " update tbodycol set JCoustomWith=80 where jfieldname like '%Amt%' " + _
        " update tbodycol set JCoustomWith=50 where jfieldname like '%Rate'" + _
        " update tbodycol set JCoustomWith=50 where jfieldname='JUnit'   " + _
        " update tbodycol set JCoustomWith=150 where jfieldname='JMemo' " + _
         " update tbodycol set JCoustomWith=70 where jfieldname='JModel' " + _
        " update tbodycol set JCoustomWith=80  where jfieldname not like '%code' and jfieldname not like '%name%'  " + _
        " and jfieldname not like '%Qty%' and jfieldname not like '%Price' and jfieldname not like '%Amt%' and jfieldname not like '%Rate'  " + _
        " and jfieldname <> 'JUnit' and jfieldname <> 'JModel' and jfieldname <> 'JMemo'"


        Me.PRunTransCmd(sCmdText)

        ' The default of 30 covers rows inserted later, and the update below sets 30 on every
        ' existing row, overwriting any value already there.
        sCmdText = "if not exists(select * from syscolumns where id=object_id('TWarningInform') and name='JRefreshInterval')  alter table TWarningInform add  JRefreshInterval int default 30"
        Me.PRunTransCmd(sCmdText)

        sCmdText = "Update TWarningInform set JRefreshInterval=30  "
        Me.PRunTransCmd(sCmdText)


        ' The constraint is dropped only when an object of that name belongs to TUserStockReport,
        ' and before the index is created, so the pair is then guarded by the unique index alone.
        sCmdText = "if Exists (select * from sysobjects where name ='TUserStockReport_JUserReportID' " + _
        "and parent_obj= (select id from sysobjects where name ='TUserStockReport')) alter table TUserStockReport drop constraint TUserStockReport_JUserReportID"
        Me.PRunTransCmd(sCmdText)

        ' The nested checks create the index only when neither the old name nor the new one
        ' appears in sysindexes. Creating it requires that no two rows share the same JUserID and
        ' JDeptID.
        sCmdText = "if not exists (select * from sysindexes where name = 'TUserStockReport_JUserReportID') " + _
        "if not exists (select * from sysindexes where name = 'JUserStockReport_JUserReportID') " + _
                " Create unique Index JUserStockReport_JUserReportID on TUserStockReport (JUserID,JDeptID)"
        Me.PRunTransCmd(sCmdText)

    End Sub
End Class
