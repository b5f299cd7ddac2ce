' Adds three private schema-upgrade steps to the partial AccountSet class, each sending SQL Server
' statements one at a time through PRunTransCmd. Existence checks go through PSelectDSWithTrans
' against sysobjects in the same transactional context. The first step registers grid columns in
' TBodyCol, rebuilds three views, adds a JDefault column to tstock and recreates two stored
' procedures. Of those procedures, CStockDistributFor4578 calls CCoreGoodsStockCost, which must
' therefore exist whenever it runs. The second step executes nothing. The third grants function
' 61827's operations to user 1 and user group 1 and registers its columns and page setup, guarding
' every insert with "if not exists" so that repeating it adds no duplicates.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System

Partial Public Class AccountSet

    ''' <summary>
    ''' Runs its statements strictly in sequence. The views and procedures are dropped and
    ''' recreated, so this part is repeatable. The TBodyCol inserts and the ALTER TABLE have no
    ''' existence guard, so they expect a schema that does not yet hold those rows or that column; a
    ''' duplicate column makes the ALTER raise an error.
    ''' </summary>
    Private Sub PAfterCreate2009_7_20090730()
        ' Reused as a buffer for each statement; every assignment replaces the previous SQL text
        ' before it is run.
        Dim sSQL As String = ""

        ' The VALUES list is positional with no column list, so it depends on TBodyCol having
        ' exactly nine columns in this order. The two quoted strings are captions stored as
        ' literal Unicode-range text.
        sSQL = "INSERT TBodyCol VALUES (30600, 103, 'JAuthorisationCode', '批准文号', '批准文号', 70, 1, 1, 0)"
        PRunTransCmd(sSQL)

        Dim bExist As Boolean

        ' PSelectDSWithTrans returns a DataSet whose first table holds the sysobjects rows
        ' matching the name. Any row means an object with that name exists. The check is by name
        ' only, not by object type.
        bExist = PSelectDSWithTrans("sysobjects", " where name = 'VPosAdjBillBrow'").Tables(0).Rows.Count > 0
        If bExist Then
            ' CREATE VIEW fails if the name is already taken, so the old definition is dropped
            ' first.
            sSQL = " Drop view VPosAdjBillBrow"
            PRunTransCmd(sSQL)
        End If
        ' The right outer join to TPosAdjGrid yields one row per grid line, with header columns
        ' repeated per line and NULL for lines with no matching bill. JAdjustTypeName maps 0 and 1
        ' to fixed captions and anything else to ''. In JUseState, JChkrID > 0 gives the checked
        ' caption. JChkrID = 0 with JUseID = -1 gives the void caption, and JChkrID = 0 otherwise
        ' gives ''. A negative or NULL JChkrID falls through to NULL because the outer CASE has no
        ' ELSE. TDepartment and TUser are joined twice under aliases to resolve the two department
        ' IDs and the two user IDs separately.
        sSQL = "CREATE VIEW VPosAdjBillBrow                  " + _
            "as                 " + _
            "select                   " + _
            "TPosAdjBill.JID,TPosAdjBill.JBillType,                  " + _
            "TPosAdjBill.JBillDate,                  " + _
            "TPosAdjBill.JBillCode,                  " + _
            "TPosAdjBill.JDeptID,                  " + _
            "JDeptCode=isnull(TDepartment.JClassCode,''),                  " + _
            "JDeptName=isnull(TDepartment.JClassName,''),                  " + _
            "TPosAdjBill.JAdjustType,                  " + _
            "JAdjustTypeName=case TPosAdjBill.JAdjustType                   " + _
            "when 0 then  '机构价格' when 1 then '货品资料价格'                   " + _
            "else '' end,                  " + _
            "TPosAdjBill.JSecondDeptID,                  " + _
            "JSecondDeptCode=isnull(TDepartment2.JClassCode,''),                  " + _
            "JSecondDeptName=isnull(TDepartment2.JClassName,''),                  " + _
            "TPosAdjBill.JHandleID,JHandleCode=isnull(TEmployee.JEmpCode,''),                  " + _
            "JHandleName=isnull(TEmployee.JEmpName,''),                  " + _
            "TPosAdjBill.JInputrID,JInputrCode=isnull(TUser.JUserCode,''),                  " + _
            "JInputrName=isnull(TUser.JUserName,''),                  " + _
            "TPosAdjBill.JChkrID,JChkrCode=isnull(TUser2.JUserCode,''),                  " + _
            "JChkrName=isnull(TUser2.JUserName,''),                  " + _
            "TPosAdjBill.JUseID,                  " + _
            "JUseState=case when TPosAdjBill.JChkrID>0 then '已审'                   " + _
            "when TPosAdjBill.JChkrID=0                   " + _
            "then case when TPosAdjBill.JUseID=-1 then '作废' else '' end end,                  " + _
            "TPosAdjBill.JMemo ,tgoods.jgoodscode                 " + _
            "from TPosAdjBill                  " + _
            "right outer join TPosAdjGrid on TPosAdjGrid.JBillID=TPosAdjBill.JID                 " + _
            "left outer join TGoods on TGoods.JID=TPosAdjGrid.JGoodsID                 " + _
            "left outer join TDepartment on TDepartment.JID=TPosAdjBill.JDeptID                  " + _
            "left outer join TDepartment as TDepartment2 on TDepartment2.JID=TPosAdjBill.JSecondDeptID                  " + _
            "left outer join TEmployee on TEmployee.JID=TPosAdjBill.JHandleID                  " + _
            "left outer join TUser on TUser.JID=TPosAdjBill.JInputrID                  " + _
            "left outer join TUser  as TUser2 on TUser2.JID=TPosAdjBill.JChkrID  "

        PRunTransCmd(sSQL)

        ' In SQL Server, adding a nullable column with a default does not fill existing rows
        ' unless WITH VALUES is given, so existing rows start as NULL here.
        sSQL = "alter table tstock add JDefault bit default 0 "
        PRunTransCmd(sSQL)

        ' Without a WHERE clause this sets JDefault to 0 on every row, replacing the NULLs left by
        ' the ALTER so all rows begin with the same value.
        sSQL = "  update tstock set jdefault = 0 "
        PRunTransCmd(sSQL)


        bExist = PSelectDSWithTrans("sysobjects", " where name = 'VClientPromoSale'").Tables(0).Rows.Count > 0
        If bExist Then
            sSQL = " Drop View VClientPromoSale"
            PRunTransCmd(sSQL)
        End If
        ' A JDeptID of 0 shows a fixed caption instead of a department lookup. When JMultiUnitID
        ' is 0, unit and barcode come from TGoods; otherwise they come from the matching
        ' TMultiUnit row. For the prices, a TGoodsPrice row matching department, goods and unit
        ' wins. For example, promo department 5 with such a row uses TGoodsPrice.JSale3Price. With
        ' no row, isnull turns the missing JDeptID into 0 and the price falls back to TGoods or
        ' TMultiUnit. When JIsPeriod is 1, the begin and end times are shown with CONVERT style
        ' 108 (time only); otherwise style 120 gives date and time.
        sSQL = "create  view VClientPromoSale                   as SELECT                    TClientPromoSale.JID,                    TClientPromoSale.JDeptID,                   JDeptCode=case TClientPromoSale.JDeptID when 0 then '全部' else isnull(TDepartment.JClassCode,'') end,                   JDeptName=case TClientPromoSale.JDeptID when 0 then '全部' else isnull(TDepartment.JClassName,'') end,                   TClientPromoSale.JGoodsID,                     TGoods.JGoodsCode,                    TGoods.JGoodsName,                    TGoods.JModel,                    TClientPromoSale.JMultiUnitID,                    JUnit = CASE TClientPromoSale.JMultiUnitID WHEN 0 THEN TGoods.JUnit ELSE TMultiUnit.JUnit END,                    JBarCode = CASE TClientPromoSale.JMultiUnitID WHEN 0 THEN TGoods.JBarCode ELSE TMultiUnit.JBarCode END,                   TClientPromoSale.JPromoSaleID, TClientPromoSale.JIsPeriod,                    JIsPeriodDisp = CASE TClientPromoSale.JIsPeriod WHEN 1 THEN '是' ELSE '否' END,                   JPointSalePrice = CASE isnull(TGoodsPrice.JDeptID, 0)                    WHEN 0 THEN CASE TClientPromoSale.JMultiUnitID WHEN 0 THEN TGoods.JPointSalePrice                    ELSE TMultiUnit.JPointSalePrice END ELSE TGoodsPrice.JPointSalePrice END,                    JSale3Price = CASE isnull(TGoodsPrice.JDeptID, 0)                    WHEN 0 THEN CASE TClientPromoSale.JMultiUnitID WHEN 0 THEN TGoods.JSale3Price                    ELSE TMultiUnit.JSale3Price END ELSE TGoodsPrice.JSale3Price END,                    TClientPromoSale.JPromoSalePrice,                    TClientPromoSale.JPromoSaleTaxPrice,                  TClientPromoSale.JPromoSaleCost,                    TClientPromoSale.JPromoSaleRate,                    TClientPromoSale.JPeriodDay,                    JPeriodDayDisp= TClientPromoSale.JPeriodDay,                   TClientPromoSale.JBeginTime,                    JBeginTimeDisp = CASE TClientPromoSale.JIsPeriod                    WHEN 1 THEN cast(CONVERT(char(20),TClientPromoSale.JBeginTime, 108) AS varchar(20))                    ELSE cast(CONVERT(char(20), TClientPromoSale.JBeginTime, 120) AS varchar(20)) END,                    TClientPromoSale.JEndTime, JEndTimeDisp = CASE TClientPromoSale.JIsPeriod                    WHEN 1 THEN cast(CONVERT(char(20), TClientPromoSale.JEndTime, 108) AS varchar(20))                    ELSE cast(CONVERT(char(20), TClientPromoSale.JEndTime, 120) AS varchar(20)) END,                    TClientPromoSale.JUserID,                    TUser.JUserCode,                    TUser.JUserName,                    TClientPromoSale.JMemo,                   TClientPromoSale.JUseID                    FROM TClientPromoSale                    LEFT OUTER JOIN TDepartment ON TDepartment.JID = TClientPromoSale.JDeptID                    LEFT OUTER JOIN TGoodsPrice ON TGoodsPrice.JDeptID = TClientPromoSale.JDeptID                    AND TGoodsPrice.JGoodsID = TClientPromoSale.JGoodsID                    AND TGoodsPrice.JMultiUnitID = TClientPromoSale.JMultiUnitID                    LEFT OUTER JOIN TGoods ON TGoods.JID = TClientPromoSale.JGoodsID                    LEFT OUTER JOIN TMultiUnit ON TMultiUnit.JGoodsID = TClientPromoSale.JGoodsID                    AND TMultiUnit.JID = TClientPromoSale.JMultiUnitID                    LEFT OUTER JOIN TUser ON TClientPromoSale.JUserID = TUser.JID    "
        PRunTransCmd(sSQL)

        bExist = PSelectDSWithTrans("sysobjects", " where name = 'VClientPromoSaleBrow'").Tables(0).Rows.Count > 0
        If bExist Then
            sSQL = " Drop View VClientPromoSaleBrow"
            PRunTransCmd(sSQL)
        End If
        ' Matches VClientPromoSale except for the TPromoSaleMember and TSupClient joins. A
        ' promotion with three member rows therefore appears three times, one row per member. A
        ' promotion with no members appears once, with JSupClientID 0 and empty code and name. The
        ' JSupClentCode and JSupClentName column names are spelled as they stand here, and readers
        ' must use these exact names.
        sSQL = "create  view VClientPromoSaleBrow                   as SELECT                    TClientPromoSale.JID,                    TClientPromoSale.JDeptID,                   JDeptCode=case TClientPromoSale.JDeptID when 0 then '全部' else isnull(TDepartment.JClassCode,'') end,                   JDeptName=case TClientPromoSale.JDeptID when 0 then '全部' else isnull(TDepartment.JClassName,'') end,                    JSupClientID=isnull(TPromoSaleMember.JSupClientID,0),                   JSupClentCode=isnull(TSupClient.JSupClientCode,''),                   JSupClentName=isnull(TSupClient.JSupClientName,''),                   TClientPromoSale.JGoodsID,                     TGoods.JGoodsCode,                    TGoods.JGoodsName,                    TGoods.JModel,                    TClientPromoSale.JMultiUnitID,                    JUnit = CASE TClientPromoSale.JMultiUnitID WHEN 0 THEN TGoods.JUnit ELSE TMultiUnit.JUnit END,                    JBarCode = CASE TClientPromoSale.JMultiUnitID WHEN 0 THEN TGoods.JBarCode ELSE TMultiUnit.JBarCode END,                   TClientPromoSale.JPromoSaleID, TClientPromoSale.JIsPeriod,                    JIsPeriodDisp = CASE TClientPromoSale.JIsPeriod WHEN 1 THEN '是' ELSE '否' END,                   JPointSalePrice = CASE isnull(TGoodsPrice.JDeptID, 0)                    WHEN 0 THEN CASE TClientPromoSale.JMultiUnitID WHEN 0 THEN TGoods.JPointSalePrice                    ELSE TMultiUnit.JPointSalePrice END ELSE TGoodsPrice.JPointSalePrice END,                    JSale3Price = CASE isnull(TGoodsPrice.JDeptID, 0)                    WHEN 0 THEN CASE TClientPromoSale.JMultiUnitID WHEN 0 THEN TGoods.JSale3Price                    ELSE TMultiUnit.JSale3Price END ELSE TGoodsPrice.JSale3Price END,                    TClientPromoSale.JPromoSalePrice,                    TClientPromoSale.JPromoSaleTaxPrice,                  TClientPromoSale.JPromoSaleCost,                    TClientPromoSale.JPromoSaleRate,                    TClientPromoSale.JPeriodDay,                    JPeriodDayDisp= TClientPromoSale.JPeriodDay,                   TClientPromoSale.JBeginTime,                    JBeginTimeDisp = CASE TClientPromoSale.JIsPeriod                    WHEN 1 THEN cast(CONVERT(char(20),TClientPromoSale.JBeginTime, 108) AS varchar(20))                    ELSE cast(CONVERT(char(20), TClientPromoSale.JBeginTime, 120) AS varchar(20)) END,                    TClientPromoSale.JEndTime, JEndTimeDisp = CASE TClientPromoSale.JIsPeriod                    WHEN 1 THEN cast(CONVERT(char(20), TClientPromoSale.JEndTime, 108) AS varchar(20))                    ELSE cast(CONVERT(char(20), TClientPromoSale.JEndTime, 120) AS varchar(20)) END,                    TClientPromoSale.JUserID,                    TUser.JUserCode,                    TUser.JUserName,                    TClientPromoSale.JMemo,                   TClientPromoSale.JUseID                    FROM TClientPromoSale                    LEFT OUTER JOIN TPromoSaleMember ON TClientPromoSale.JID = TPromoSaleMember.JPromoSaleID                   LEFT OUTER JOIN TSupClient ON TSupClient.JID = TPromoSaleMember.JSupClientID                    LEFT OUTER JOIN TDepartment ON TDepartment.JID = TClientPromoSale.JDeptID                    LEFT OUTER JOIN TGoodsPrice ON TGoodsPrice.JDeptID = TClientPromoSale.JDeptID                    AND TGoodsPrice.JGoodsID = TClientPromoSale.JGoodsID                    AND TGoodsPrice.JMultiUnitID = TClientPromoSale.JMultiUnitID                    LEFT OUTER JOIN TGoods ON TGoods.JID = TClientPromoSale.JGoodsID                    LEFT OUTER JOIN TMultiUnit ON TMultiUnit.JGoodsID = TClientPromoSale.JGoodsID                    AND TMultiUnit.JID = TClientPromoSale.JMultiUnitID                    LEFT OUTER JOIN TUser ON TClientPromoSale.JUserID = TUser.JID "
        PRunTransCmd(sSQL)

        ' Seventeen positional inserts are sent as one batch, separated only by spaces, which SQL
        ' Server accepts. One row goes to function 30900. Sixteen go to function 61805 at orders
        ' 110 through 260, alternating a price column of width 20 with its amount column of width
        ' 25.
        sSQL = "insert tbodycol values(30900,140,'JMaxInPrice','最高进价','最高进价',80,0,1,0) insert tbodycol values(61805,110,'JWholesalePrice','批发价','',20,0,0,0) insert tbodycol values(61805,120,'JStockWholesalePriceAmt','批发金额','',25,0,0,0) insert tbodycol values(61805,130,'JSale3Price','会员价','',20,0,0,0) insert tbodycol values(61805,140,'JStockSale3PriceAmt','会员金额','',25,0,0,0) insert tbodycol values(61805,150,'JSale4Price','单价4','',20,0,0,0) insert tbodycol values(61805,160,'JStockSale4PriceAmt','单价4金额','',25,0,0,0) insert tbodycol values(61805,170,'JSale5Price','单价5','',20,0,0,0) insert tbodycol values(61805,180,'JStockSale5PriceAmt','单价5金额','',25,0,0,0) insert tbodycol values(61805,190,'JSale6Price','单价6','',20,0,0,0) insert tbodycol values(61805,200,'JStockSale6PriceAmt','单价6金额','',25,0,0,0) insert tbodycol values(61805,210,'JSale7Price','单价7','',20,0,0,0) insert tbodycol values(61805,220,'JStockSale7PriceAmt','单价7金额','',25,0,0,0) insert tbodycol values(61805,230,'JRefCostPrice','参考成本','',20,0,0,0) insert tbodycol values(61805,240,'JStockRefCostPriceAmt','参考成本金额','',25,0,0,0) insert tbodycol values(61805,250,'JMaxInPrice','最高进价','',20,0,0,0) insert tbodycol values(61805,260,'JStockMaxInPriceAmt','最高进价金额','',25,0,0,0) "

        PRunTransCmd(sSQL)

        ' Same drop-then-create pattern as the views. CREATE PROC also fails on an existing name.
        bExist = PSelectDSWithTrans("sysobjects", " where name = 'CCoreGoodsStockCost'").Tables(0).Rows.Count > 0
        If bExist Then
            sSQL = " Drop proc CCoreGoodsStockCost"
            PRunTransCmd(sSQL)
        End If
        sSQL = "create  proc CCoreGoodsStockCost (@sMachineCode varchar(100)='1',@sDeptID varchar(20)='',@sStockID varchar(20)='', @sGoodsID varchar(500)='',@sBuildTable varchar(50)='',@NeedCost int=1)        " + _
            "as  set nocount on declare @sBuildTableStr varchar(50)   declare @sCostPriceTable varchar(50)  declare @sSeleCon varchar(8000)   declare @sSQL varchar(8000)   if @sBuildTable<>'' begin   set @sSQL='if exists(select * from sysobjects where name =''' + @sBuildTable +''')            drop table ' + @sBuildTable   exec (@sSQL) end if @sBuildTable<>''   set @sBuildTableStr=' into ' +@sBuildTable else   set @sBuildTableStr='' set  @sSeleCon ='' if @sDeptID<>'' and @sDeptID<>'0' set  @sSeleCon =' and JDeptID in (' +@sDeptID +')' if @sStockID<>'' and @sStockID<>'0' set  @sSeleCon =@sSeleCon + ' and JStockID in (' +@sStockID +')' if @sGoodsID<>'' and @sGoodsID<>'0' begin  set  @sSeleCon =@sSeleCon + ' and JGoodsID in (' +@sGoodsID +')' end if @sSeleCon<>''  begin    set @sSeleCon=' Where ' +right(@sSeleCon,len(@sSeleCon)-4)  end if @NeedCost=1  begin     set @sCostPriceTable='tmp' + @sMachineCode+ 'CostPrice'       exec CCurCostPrice @sMachineCode,@sDeptID,@sGoodsID  end set @sSQL ='declare @iyear int              declare @imonth int              select @iyear=jpara from tsystempara where jid=41006             select @imonth=jpara from tsystempara where jid=41007             select isnull(JDeptID,0) as JDeptID,JStockID,JGoodsID,JStockQty=sum(JStockQty)                   into #aa     " & vbTab & _
            "    from ( " & vbTab & _
            "        select JDeptID,JStockID,JGoodsID,JStockQty=JOpenQty " & vbTab & _
            "         from TStockAcc   " & vbTab & _
            "       union all       " & vbTab & _
            "         select JDeptID,JStockID,JGoodsID,       " & vbTab & _
            "          JStockQty= case when JBillType in (1101,1102,1103,1104,1299,1106,1108)       " & vbTab & vbTab & _
            "            then JGridQty*JTransRate else -JGridQty*JTransRate end  " & vbTab & vbTab & _
            "  from TStockIOBill b        " & vbTab & vbTab & _
            "  left outer join    " & vbTab & vbTab & _
            "  TStockIOGrid g on g.JBillID=b.JID      " & vbTab & vbTab & _
            "  where b.JUseID>=0 and (b.JBillType in (1102,1103,1104,1106,1108,1202,1203,1204,1205,1216,1206,1208)        " & vbTab & vbTab & _
            "  or (b.JBillType in (1101,1199,1201,1299) and b.JDeptID        " & vbTab & vbTab & _
            "  in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))       " & vbTab & vbTab & _
            "  and year(JBillDate)*100+month(JBillDate) in (@iYear*100 +@iMonth)    " & vbTab & vbTab & _
            "  and b.JPurchSaleMethod not in (4002,5002)    " & vbTab & _
            "       union all       " & vbTab & _
            "          select JDeptID=b.JSecondDeptID,JStockID=b.JMoveInStockID,       " & vbTab & _
            "          g.JGoodsID,   " & vbTab & _
            "          JStockQty= JGridQty*JTransRate    " & vbTab & _
            "          from TStockIOBill b       " & vbTab & _
            "          left outer join  " & vbTab & _
            "          TStockIOGrid g on g.JBillID=b.JID       " & vbTab & _
            "          where b.JBillType in (1205,1216) and b.JUseID>=0       " & vbTab & _
            "          and year(JBillDate)*100+month(JBillDate) in (@iYear*100 +@iMonth)  " & vbTab & _
            "       union all       " & vbTab & _
            "          select b.JDeptID,b.JStockID,b.JGoodsID,       " & vbTab & _
            "          JStockQty=case when b.JBillType in (1110) then b.JStrucQty        " & vbTab & vbTab & _
            "          else -b.JStrucQty end       " & vbTab & _
            "          from TConstructionBill b       " & vbTab & _
            "          where b.JUseID>=0 and b.JBillType in (1110,1210)        " & vbTab & _
            "         and year(JBillDate)*100+month(JBillDate) in (@iYear*100 +@iMonth)   " & vbTab & _
            "      union all       " & vbTab & _
            "          select TStock.JDeptID,g.JStockID,g.JGoodsID,       " & vbTab & _
            "          JStockQty= case when b.JBillType in (1210) then g.JGridQty        " & vbTab & vbTab & _
            "          else -g.JGridQty end  " & vbTab & _
            "          from TConstructionGrid g      " & vbTab & _
            "          left outer join TConstructionBill b on b.JID=g.JBillID       " & vbTab & _
            "          left outer join TStock on TStock.JID=g.JStockID       " & vbTab & _
            "          where b.JUseID>=0 and b.JBillType in (1110,1210)        " & vbTab & _
            "          and year(JBillDate)*100+month(JBillDate) in (@iYear*100 +@iMonth)       " & vbTab & _
            "       union all    " & vbTab & _
            "          select TStock.JDeptID,b.JStockID,g.JGoodsID,       " & vbTab & _
            "          JStockQty=sum(case g.JMultiUnitID when 0 then -g.JGridQty        " & vbTab & vbTab & _
            "          else -g.JGridQty*JTransRate end )      " & vbTab & _
            "          from TPosBill b      " & vbTab & _
            "          left outer join TPosGrid g on g.JBillID=b.JID       " & vbTab & _
            "          left outer join TStock on b.JStockID=TStock.JID       " & vbTab & _
            "          where year(JBillDate)*100+month(JBillDate) in (@iYear*100 +@iMonth)  " & vbTab & _
            "          group by TStock.JDeptID,b.JStockID,g.JGoodsID " & vbTab & _
            "       union all       " & vbTab & _
            "          select TStock.JDeptID,b.JStockID,g.JGoodsID,       " & vbTab & _
            "          JStockQty=sum(case g.JMultiUnitID when 0 then -g.JGridQty        " & vbTab & vbTab & _
            "          else -g.JGridQty*JTransRate end )      " & vbTab & _
            "          from TPosBillHist b      " & vbTab & _
            "          left outer join TPosGridHist g on g.JBillID=b.JBillID       " & vbTab & _
            "          left outer join TStock on b.JStockID=TStock.JID             " & vbTab & _
            "          where year(JBillDate)*100+month(JBillDate) in (@iYear*100 +@iMonth)  " & vbTab & _
            "          group by TStock.JDeptID,b.JStockID,g.JGoodsID " & vbTab & _
            ")  as TGoodsStock '+@sSeleCon +'         group by JDeptID,JStockID,JGoodsID'    if @NeedCost=1    begin       set @sSQL=@sSQL+' select #aa.*,isnull(jcostprice,0) as jcostprice,jcostamt=isnull(#aa.jstockqty*jcostprice,0) '+ @sBuildTableStr +'            from #aa            left outer join '+@sCostPriceTable+' on #aa.jdeptid ='+ @sCostPriceTable+'.jdeptid and #aa.jgoodsid ='+@sCostPriceTable+'.jgoodsid '   end else   set @sSQL=@sSQL+' select * '+ @sBuildTableStr +' from #aa' exec(@sSQL)  "
        ' Registers the stock procedure before CStockDistributFor4578 is created; the latter calls
        ' it by name at run time.
        PRunTransCmd(sSQL)

        bExist = PSelectDSWithTrans("sysobjects", " where name = 'CStockDistributFor4578'").Tables(0).Rows.Count > 0
        If bExist Then
            sSQL = " Drop proc CStockDistributFor4578"
            PRunTransCmd(sSQL)
        End If
        ' Table names embed @sMachineCode, so callers with different machine codes write separate
        ' tables. The result table is dropped first. CCoreGoodsStockCost then fills
        ' tmp<machine>CoreGoodsStock, with cost columns only when @iNeedCostPrice is 1. That is
        ' why @sPriceAmt stays empty otherwise: jcostamt would not exist. JStockPrice is a
        ' weighted average cost. For example, rows with qty 2 and amount 10 plus qty 3 and amount
        ' 20 give 30/5 = 6, and a total qty of 0 gives 0. Stock ID 0 and goods with
        ' JMainProductsMark from 10 to 19 are excluded; a missing TGoods row is also excluded,
        ' since NOT BETWEEN on NULL is not true. @sGoodsPrice is appended to both the select and
        ' the group by, so it must be a comma-led list valid in both. With @bSelect=1, @sFields,
        ' @SeleCondition and @sGroupByFields are concatenated verbatim after the table name, so
        ' callers supply their own leading spaces and keywords.
        sSQL = " create proc CStockDistributFor4578          (@sMachineCode varchar(100)='1',@sDeptID varchar(200)='',@sStockID varchar(200)='',          @sGoodsID varchar(500)='',@sFields varchar(1000)='',@sGroupByFields varchar(1000)='',          @SeleCondition varchar(1000)='',@bSelect int=0,@sGoodsPrice varchar(200)='',@iNeedCostPrice int=1)            as          set nocount on          declare @sSQL varchar(3000)             declare @sBuildTable varchar(200)           declare @sFromTable varchar(200)           set @sBuildTable='tmp'+ @sMachineCode+'DistributFor4578'          set @sFromTable='tmp'+ @sMachineCode+'CoreGoodsStock'          set @sSQL='if exists(select * from sysobjects where name ='''" + " +@sBuildTable+''')          drop table '+@sBuildTable          exec(@sSQL)          exec CCoreGoodsStockCost @sMachineCode,@sDeptID,@sStockID,@sGoodsID,@sFromTable,@iNeedCostPrice         declare @sPriceAmt varchar(500)         set @sPriceAmt=''         if @iNeedCostPrice=1           begin             set @sPriceAmt='JStockPrice=case sum('+ @sFromTable +'.jstockqty) when 0 then 0 else round(sum('+ @sFromTable +'.jcostamt)/sum('+ @sFromTable +'.jstockqty),6) end,                                       JStockAmt=sum('+ @sFromTable +'.jcostamt),'                  end         set @sSQL='select '+ @sFromTable +'.JDeptID,'+ @sFromTable +'.JStockID,JStockName=TStock.JClassName,g.JClassID,                   '+ @sFromTable +'.JGoodsID,g.JGoodsCode,g.JBarCode,g.JGoodsName,g.JModel,                   g.JUnit,JSupplierID=g.JSupClientID,g.JSupplyType,g.JSeasonID,                   g.JBrandID,g.JSex,g.JPlace,g.JAuxClassID1,g.JAuxClassID2,g.JUseAuxID,               g.JNoUse,                  JStockQty=sum('+ @sFromTable +'.jstockqty), ' + @sPriceAmt +                  'g.JPointSalePrice,JPointSaleAmt=round(sum('+ @sFromTable +'.JStockQty*g.JPointSalePrice),2) ' + @sGoodsPrice +         ' into ' + @sBuildTable +                   ' from '+ @sFromTable +                ' left outer join TGoods g on g.JID='+ @sFromTable +'.JGoodsID              left outer join TStock on TStock.JID='+ @sFromTable +'.JStockID                   where '+ @sFromTable +'.JStockID <> 0    and g.JMainProductsMark not between 10 and 19               group by '+ @sFromTable +'.JDeptID,'+ @sFromTable +'.JStockID,TStock.JClassName,                   '+ @sFromTable +'.JGoodsID,g.JGoodsCode,g.JBarCode,g.JGoodsName,                   g.JModel,g.JUnit,g.JSupClientID,g.JSupplyType,g.JSeasonID,                   g.JBrandID,g.JSex,g.JPlace,g.JAuxClassID1,g.JAuxClassID2,g.JUseAuxID,                   g.JNoUse,g.JClassID,g.JPointSalePrice' + @sGoodsPrice         exec(@sSQL)          if @bSelect=1          exec('select ' + @sFields +' from '+@sBuildTable +@SeleCondition+@sGroupByFields)  "
        PRunTransCmd(sSQL)

    End Sub

    ''' <summary>
    ''' Assigns an empty string and runs nothing; calling it changes no schema or data.
    ''' </summary>
    Private Sub PAfterCreate2009_7_20090731()
        Dim sSQL As String = ""

    End Sub

    ''' <summary>
    ''' Every statement here is guarded by "if not exists", so the step can run again without
    ''' inserting duplicate rows.
    ''' </summary>
    Private Sub PAfterCreate2009_7_20090804()
        Dim sSQL As String = ""

        ' Each grant is the triple user 1, function 61827, operation. The guard checks that exact
        ' triple, so a different operation for the same function is still added.
        sSQL = "if not exists (select * from tuserfunc where juserid=1 and jfunctionid=61827 and joperationid=35050)insert into tuserfunc values(1,61827,35050) "
        PRunTransCmd(sSQL)
        sSQL = "if not exists (select * from tuserfunc where juserid=1 and jfunctionid=61827 and joperationid=35051)insert into tuserfunc values(1,61827,35051) "
        PRunTransCmd(sSQL)
        sSQL = "if not exists (select * from tuserfunc where juserid=1 and jfunctionid=61827 and joperationid=35060)insert into tuserfunc values(1,61827,35060) "
        PRunTransCmd(sSQL)

        ' Mirrors the three user grants for user group 1 with the same guard-per-triple rule.
        sSQL = "if not exists (select * from tusergroupfunc where jusergroupid=1 and jfunctionid=61827 and joperationid=35050)insert into tusergroupfunc values(1,61827,35050) "
        PRunTransCmd(sSQL)
        sSQL = "if not exists (select * from tusergroupfunc where jusergroupid=1 and jfunctionid=61827 and joperationid=35051)insert into tusergroupfunc values(1,61827,35051) "
        PRunTransCmd(sSQL)
        sSQL = "if not exists (select * from tusergroupfunc where jusergroupid=1 and jfunctionid=61827 and joperationid=35060)insert into tusergroupfunc values(1,61827,35060) "
        PRunTransCmd(sSQL)

        ' The guard checks only function ID and field name, so an existing JGoodsCode row with a
        ' different order or width is left as is. Sort orders run 10 through 70 in steps of 10
        ' across the seven columns.
        sSQL = "if not exists (select * from tbodycol where jfunctionid=61827 and jfieldname='JGoodsCode' ) insert into tbodycol values(61827,10,'JGoodsCode','货品编码','货品编码',25,1,1,1) "
        PRunTransCmd(sSQL)
        sSQL = "if not exists (select * from tbodycol where jfunctionid=61827 and jfieldname='JGoodsName' ) insert into tbodycol values(61827,20,'JGoodsName','货品名称','货品名称',25,1,1,1) "
        PRunTransCmd(sSQL)
        sSQL = "if not exists (select * from tbodycol where jfunctionid=61827 and jfieldname='JModel' ) insert into tbodycol values(61827,30,'JModel','规格','规格',25,1,1,1) "
        PRunTransCmd(sSQL)
        sSQL = "if not exists (select * from tbodycol where jfunctionid=61827 and jfieldname='JUnit' ) insert into tbodycol values(61827,40,'JUnit','单位','单位',25,1,1,1) "
        PRunTransCmd(sSQL)
        sSQL = "if not exists (select * from tbodycol where jfunctionid=61827 and jfieldname='JMoveInQty' ) insert into tbodycol values(61827,50,'JMoveInQty','调入','调入',25,1,1,1) "
        PRunTransCmd(sSQL)
        sSQL = "if not exists (select * from tbodycol where jfunctionid=61827 and jfieldname='JMoveOutQty' ) insert into tbodycol values(61827,60,'JMoveOutQty','调出','调出',25,1,1,1) "
        PRunTransCmd(sSQL)
        sSQL = "if not exists (select * from tbodycol where jfunctionid=61827 and jfieldname='JStockQty' ) insert into tbodycol values(61827,70,'JStockQty','结存数量','结存数量',25,1,1,1) "
        PRunTransCmd(sSQL)

        ' Inserts a positional page-setup row only when report 61827 has none. An existing row,
        ' whatever its values, is kept.
        sSQL = "if not exists (select * from tpagesetup where jreportid=61827) insert into tpagesetup values(61827,'A4',0,150,150,200,200) "
        PRunTransCmd(sSQL)
    End Sub

End Class
