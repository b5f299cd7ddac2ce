' Applies two rounds of database schema and seed-data changes by sending SQL text to PRunTransCmd
' and passing parallel arrays to PInsUserFuncValue and PInsUserGroupFuncValue. The first method
' fills null parent ids, registers values for function 61314, adds header rows and grid columns,
' sets a page setup and rebuilds the VLFlowStockInCarryOutStatus view. The second relabels one
' custom field and sets up function 61315 the same way. Both methods reuse iArr1, iArr2 and iArr3,
' which are not local to either method, and reallocate them before each call. Only some inserts
' check whether the row already exists, so a rerun repeats the unchecked ones.
Partial Public Class AccountSet

    ''' <summary>
    ''' Each PRunTransCmd call sends its whole string as one batch, so a string holding several
    ''' insert statements runs them together with only spaces between them.
    ''' </summary>
    Private Sub PAfterCreate7_5_20080410()

        Dim TempStr As String
        Dim TempDS As DataSet


        ' Runs first and changes every TSupClient row whose JParentID is null to 0; rows that
        ' already hold a value are left alone.
        TempStr = "update TSupClient set JParentID=0 where  JParentID is null "
        PRunTransCmd(TempStr)
        ' ReDim without Preserve discards the earlier contents, and an upper bound of 2 gives
        ' three slots. Element i of the three arrays together forms one triple, here 1 with 61314
        ' and each of 35050, 35051 and 35060.
        ReDim iArr1(2)
        ReDim iArr2(2)
        ReDim iArr3(2)
        iArr1(0) = 1
        iArr1(1) = 1
        iArr1(2) = 1
        iArr2(0) = 61314
        iArr2(1) = 61314
        iArr2(2) = 61314
        iArr3(0) = 35050
        iArr3(1) = 35051
        iArr3(2) = 35060
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        ' Six triples: the first-array values 1,1,1,2,2,2 pair each of 35050, 35051 and 35060 once
        ' with 1 and once with 2, all under 61314.
        ReDim iArr1(5)
        ReDim iArr2(5)
        ReDim iArr3(5)
        iArr1(0) = 1
        iArr1(1) = 1
        iArr1(2) = 1
        iArr1(3) = 2
        iArr1(4) = 2
        iArr1(5) = 2
        iArr2(0) = 61314
        iArr2(1) = 61314
        iArr2(2) = 61314
        iArr2(3) = 61314
        iArr2(4) = 61314
        iArr2(5) = 61314
        iArr3(0) = 35050
        iArr3(1) = 35051
        iArr3(2) = 35060
        iArr3(3) = 35050
        iArr3(4) = 35051
        iArr3(5) = 35060

        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        ' Bounds of 0 give one-element arrays, so this passes the single triple (1, 80133, 35010).
        ReDim iArr1(0)
        ReDim iArr2(0)
        ReDim iArr3(0)
        iArr1(0) = 1
        iArr2(0) = 80133
        iArr3(0) = 35010
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        ' The same 80133 and 35010 pair is given for both 1 and 2.
        ReDim iArr1(1)
        ReDim iArr2(1)
        ReDim iArr3(1)
        iArr1(0) = 1
        iArr1(1) = 2
        iArr2(0) = 80133
        iArr2(1) = 80133
        iArr3(0) = 35010
        iArr3(1) = 35010
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        ' Scaling must come before the inserts. An existing number such as 13 becomes 130, which
        ' leaves 131 to 134 free for the new rows; inserting first would turn them into 1310 to
        ' 1340. The inserts have no existence check, so each run adds them again and scales the
        ' earlier rows once more.
        TempStr = "update topbottom set JNameNumber=JNameNumber*10 where jfunctionid=1102   "
        PRunTransCmd(TempStr)
        TempStr = "insert into topbottom values(1102,131,'往来单位地址','客户地址:',20,140,0,0,'')   insert into topbottom values(1102,132,'往来单位电话','客户电话:',20,146,0,0,'')   insert into topbottom values(1102,133,'货运地址','货运地址:',135,140,0,0,'')   insert into topbottom values(1102,134,'货运站','货运站:',135,146,0,0,'')   "
        PRunTransCmd(TempStr)

        ' Repeats the 1102 scaling and the same four inserts for function 1202, with identical
        ' values.
        TempStr = "update topbottom set JNameNumber=JNameNumber*10 where jfunctionid=1202   "
        PRunTransCmd(TempStr)
        TempStr = "insert into topbottom values(1202,131,'往来单位地址','客户地址:',20,140,0,0,'')   insert into topbottom values(1202,132,'往来单位电话','客户电话:',20,146,0,0,'')   insert into topbottom values(1202,133,'货运地址','货运地址:',135,140,0,0,'')   insert into topbottom values(1202,134,'货运站','货运站:',135,146,0,0,'')  "
        PRunTransCmd(TempStr)

        ' The if not exists check covers both function id and JFieldName, so a rerun adds no
        ' second JStockName column. The four statements differ only in function id.
        TempStr = "if not exists(select * from TBodyCol where JFunctionID=61301 and JFieldName='JStockName') insert into TBodyCol values(61301,11,'JStockName','仓库名称','',25,1,1,0) "
        PRunTransCmd(TempStr)
        TempStr = "if not exists(select * from TBodyCol where JFunctionID=61302 and JFieldName='JStockName') insert into TBodyCol values(61302,11,'JStockName','仓库名称','',25,1,1,0) "
        PRunTransCmd(TempStr)
        TempStr = "if not exists(select * from TBodyCol where JFunctionID=61309 and JFieldName='JStockName') insert into TBodyCol values(61309,11,'JStockName','仓库名称','',25,1,1,0) "
        PRunTransCmd(TempStr)
        TempStr = "if not exists(select * from TBodyCol where JFunctionID=61307 and JFieldName='JStockName') insert into TBodyCol values(61307,11,'JStockName','仓库名称','',25,1,1,0) "
        PRunTransCmd(TempStr)

        ' The check tests only JBillDate. If that row exists, the whole begin/end block of fifteen
        ' columns is skipped, even when others among them are missing. JCarryOutQty, JBalanceQty
        ' and JCarryOutStatus match column names of the view built below.
        TempStr = "if not exists(select * from TBodyCol where JFunctionID=61314 and JFieldName='JBillDate') " & _
        " begin " & _
        "insert into TBodyCol values(61314,1,'JBillDate','开单日期','',20,1,1,0) " & _
        "insert into TBodyCol values(61314,5,'JBillCode','单据编号','',30,1,1,0) " & _
        "insert into TBodyCol values(61314,10,'JDeptName','机构','',25,1,1,0) " & _
        "insert into TBodyCol values(61314,11,'JStockName','仓库名称','',25,1,1,0) " & _
        "insert into TBodyCol values(61314,15,'JSupClientName','单位名称','',35,1,1,0) " & _
        "insert into TBodyCol values(61314,20,'JGoodsCode','货品编码','',25,1,1,0) " & _
        "insert into TBodyCol values(61314,25,'JGoodsName','货品名称','',	40,1,1,0) " & _
        "insert into TBodyCol values(61314,30,'JModel','规格','',	20,1,1,0) " & _
        "insert into TBodyCol values(61314,35,'JUnit','单位','',15,1,1,0) " & _
        "insert into TBodyCol values(61314,37,'JAuxAttName1','颜色','',15,1,1,0) " & _
        "insert into TBodyCol values(61314,39,'JAuxAttName2','尺码','',15,1,1,0) " & _
        "insert into TBodyCol values(61314,40,'JGridQty','销售数量','',20,1,1,0) " & _
        "insert into TBodyCol values(61314,45,'JCarryOutQty','完成数量','',20,1,1,0) " & _
        "insert into TBodyCol values(61314,50,'JBalanceQty','未完成数量','',20,1,1,0) " & _
        "insert into TBodyCol values(61314,55,'JCarryOutStatus','执行情况','',20,1,1,0) " & _
        " end "
        PRunTransCmd(TempStr)

        ' This insert has no existence check, unlike the TBodyCol block above it.
        TempStr = "insert into TPageSetup values(61314,'A4',0,150,150,200,200) "
        PRunTransCmd(TempStr)


        ' CREATE VIEW fails when the name already exists, so the view is looked up in sysobjects
        ' and dropped first, which makes the rebuild repeatable.
        TempDS = PSelectDSWithTrans("sysobjects", " where name = 'VLFlowStockInCarryOutStatus'")
        If TempDS.Tables(0).Rows.Count > 0 Then
            TempStr = " Drop View VLFlowStockInCarryOutStatus"
            PRunTransCmd(TempStr)
        End If
        ' VStockInBill sums grid quantity per 1102 bill and goods. It keeps only departments whose
        ' TDeptPara 7007 is 1, JUseID >= 0 and JUseBillType not 1299. VPurchBill sums the
        ' quantities of 1101 and 1299 bills whose JUseID points back at a 1102 bill. The two are
        ' joined on bill id and goods, and a missing match counts as 0. With JRedKey 0, quantity
        ' 10 with 4 referenced gives JBalanceQty 6, JCarryOutID 0 and the incomplete label, while
        ' 10 referenced gives 0 and 1. For a nonzero JRedKey the sign flips: -10 with -4
        ' referenced gives balance 6, still incomplete.
        TempStr = "CREATE VIEW VLFlowStockInCarryOutStatus     	as select VStockInBill.JID,VStockInBill.JBillType,VStockInBill.JBillDate,VStockInBill.JBillCode,     	VStockInBill.JDeptID,JDeptCode=isnull(TDepartment.JClassCode,''),     	JDeptName=isnull(TDepartment.JClassName,''),VStockInBill.JStockID,         JStockCode=TStock.JClassCode,JStockName=TStock.JClassName,VStockInBill.JHandleID,     	VStockInBill.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''),     	JSupClientName=isnull(TSupClient.JSupClientName,''),TGoods.JClassID,VStockInBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,     	TGoods.JModel,TGoods.JUnit,VStockInBill.JGridQty,JCarryOutQty=isnull(VPurchBill.JGridQty,0.0),     	JBalanceQty=case VStockInBill.JRedKey when 0 then VStockInBill.JGridQty-isnull(VPurchBill.JGridQty,0.0)     	else isnull(VPurchBill.JGridQty,0.0)-VStockInBill.JGridQty end,     	JCarryOutID=case VStockInBill.JRedKey when 0 then     	case when VStockInBill.JGridQty>isnull(VPurchBill.JGridQty,0) then 0 else 1 end else      	case when VStockInBill.JGridQty<isnull(VPurchBill.JGridQty,0) then 0 else 1 end end,     	JCarryOutStatus=case VStockInBill.JRedKey when 0 then     	case when VStockInBill.JGridQty>isnull(VPurchBill.JGridQty,0) then '未完成' else '完成' end else      	case when VStockInBill.JGridQty<isnull(VPurchBill.JGridQty,0) then '未完成' else '完成' end end,     	JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 end   from      (select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JRedKey,TStockIOBill.JBillDate,     TStockIOBill.JBillCode,TStockIOBill.JDeptID,TStockIOBill.JStockID,JHandleID,TStockIOBill.JSupClientID,     TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty),     TStockIOBill.JUseBillType     from TStockIOBill      left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID     where TStockIOBill.JBillType=1102 and TStockIOBill.JDeptID      in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) and TStockIOBill.JUseID>=0    and TStockIOBill.JUseBillType<>1299    group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JRedKey,TStockIOBill.JBillDate,     TStockIOBill.JBillCode,TStockIOBill.JDeptID,     TStockIOBill.JStockID,TStockIOBill.JHandleID,TStockIOBill.JSupClientID,TStockIOGrid.JGoodsID,   TStockIOBill.JUseBillType)     as VStockInBill     	left outer join      (select TStockIOBill.JUseID,TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty)     from TStockIOBill      left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID     where TStockIOBill.JBillType in (1101,1299) and TStockIOBill.JUseBillType=1102 and TStockIOBill.JUseID>0     group by TStockIOBill.JUseID,TStockIOGrid.JGoodsID)     as VPurchBill     on VPurchBill.JUseID=VStockInBill.JID and VPurchBill.JGoodsID=VStockInBill.JGoodsID      left outer join TDepartment on TDepartment.JID=VStockInBill.JDeptID     left outer join TSupClient on TSupClient.JID=VStockInBill.JSupClientID     left outer join TGoods on TGoods.JID=VStockInBill.JGoodsID   left outer join TStock on TStock.JID=VStockInBill.JStockID "
        ' JUseAuxID in the view is 1 when JAuxClassID1, JAuxClassID2 or JUseAuxID is above 0.
        ' JStockCode and JStockName are not wrapped in isnull, so a bill with no TStock match
        ' yields nulls there.
        PRunTransCmd(TempStr)
    End Sub
    ''' <summary>
    ''' Relabels the JSalePrice6 custom field and sets up function 61315 with the same triple
    ''' pattern used for 61314 above.
    ''' </summary>
    Private Sub PAfterCreate7_5_20080416()
        Dim TempStr As String

        ' Matches by JFieldName only, so every row with that field name gets both names set.
        TempStr = " update TCustomFieldsName  set JSystemName='单价6',JCustomName='单价6' where JFieldName='JSalePrice6' "
        PRunTransCmd(TempStr)

        ' Three triples for 61315, which mirror the first 61314 call.
        ReDim iArr1(2)
        ReDim iArr2(2)
        ReDim iArr3(2)
        iArr1(0) = 1
        iArr1(1) = 1
        iArr1(2) = 1
        iArr2(0) = 61315
        iArr2(1) = 61315
        iArr2(2) = 61315
        iArr3(0) = 35050
        iArr3(1) = 35051
        iArr3(2) = 35060
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        ' Six triples that repeat 35050, 35051 and 35060 for both 1 and 2.
        ReDim iArr1(5)
        ReDim iArr2(5)
        ReDim iArr3(5)
        iArr1(0) = 1
        iArr1(1) = 1
        iArr1(2) = 1
        iArr1(3) = 2
        iArr1(4) = 2
        iArr1(5) = 2
        iArr2(0) = 61315
        iArr2(1) = 61315
        iArr2(2) = 61315
        iArr2(3) = 61315
        iArr2(4) = 61315
        iArr2(5) = 61315
        iArr3(0) = 35050
        iArr3(1) = 35051
        iArr3(2) = 35060
        iArr3(3) = 35050
        iArr3(4) = 35051
        iArr3(5) = 35060

        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        ' Ten columns at positions 1 to 10 go in one batch with no existence check, so a rerun
        ' inserts duplicates. The four price and rate columns carry 0,0 in the sixth and seventh
        ' values, where the others carry 1,1.
        TempStr = "insert into TBodyCol values(61315,1,'JCode','编号','',30,1,1,0) insert into TBodyCol values(61315,2,'JName','名称','',30,1,1,0) insert into TBodyCol values(61315,3,'JModel','规格','',25,1,1,0) insert into TBodyCol values(61315,4,'JUnit','单位','',15,1,1,0) insert into TBodyCol values(61315,5,'JOrderQty','订货数量','',20,1,1,0) insert into TBodyCol values(61315,6,'JOrderPrice','单价','',25,0,0,0) insert into TBodyCol values(61315,7,'JTaxOrderPrice','含税单价','',25,0,0,0) insert into TBodyCol values(61315,8,'JTaxRate','税率','',25,0,0,	0) insert into TBodyCol values(61315,9,'JDiscRate','折扣率','',25,0,0,0) insert into TBodyCol values(61315,10,'JGridAmt','金额','',25,1,1,0) "
        PRunTransCmd(TempStr)

    End Sub


End Class
