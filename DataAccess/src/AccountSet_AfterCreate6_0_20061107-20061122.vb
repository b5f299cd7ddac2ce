' Upgrade steps for an account database on SQL Server, kept in one part of the AccountSet class.
' Each PAfterCreate method runs a fixed sequence of SQL statements through PRunTransCmd, and uses
' PSelectDSWithTrans on sysobjects to test whether a table or view exists before creating or
' dropping it. Columns are added and then back-filled with separate UPDATE commands. Views are
' dropped and recreated. Grid layouts and permissions are registered by filling the class-level
' arrays iArr1 and so on and passing them to PInsTBodyColValue, PInsUserFuncValue and
' PInsUserGroupFuncValue. Within each method the order matters: a table or column must exist
' before the statements that fill or read it.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.SqlDbType

Partial Public Class AccountSet

    ''' <summary>
    ''' Adds the TContractGridAux quantity table, adds and back-fills new columns on four existing
    ''' tables, and registers bill type 1311 with its number, grid columns and permissions. It then
    ''' rebuilds VSaleContractCarryOutStatus so the view covers both 1309 and 1311 contracts.
    ''' </summary>
    Private Sub PAfterCreate6_0_20061107()
        Dim sSQL As String

        ' True when sysobjects already has an object with the given name, whatever its type, so
        ' the CREATE runs only on databases that lack it.
        Dim bolExist As Boolean

        '创建辅助属性订货单，采购合同，销售合同，采购单，销售单相应的辅助属性数量信息表
        bolExist = PSelectDSWithTrans("sysobjects", " where name = 'TContractGridAux'").Tables(0).Rows.Count > 0
        If bolExist = False Then
            ' Every row is keyed by the identity JID. All other columns default to 0, so an insert
            ' that omits them still gets numeric values.
            sSQL = "CREATE TABLE TContractGridAux(" & _
                        "   JID int IDENTITY(1,1)," & _
                        "   JBillID int DEFAULT 0," & _
                        "   JGoodsID int DEFAULT 0," & _
                        "   JAuxAttID1 int DEFAULT 0," & _
                        "   JAuxAttID2 int DEFAULT 0," & _
                        "   JAuxQty decimal(18,6) DEFAULT 0," & _
                        "   PRIMARY KEY(JID)" & _
                        ") "
            PRunTransCmd(sSQL)
        End If

        '新增预警周期字段
        '警告通知内容表
        sSQL = "if exists (Select * From sysobjects where name ='TWarningInform') " & _
            " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JPreDays' " & _
            "and id = (Select id From sysobjects   where name ='TWarningInform')) " & _
            "ALTER TABLE TWarningInform ADD JPreDays int default 0 "
        ' The nested IF makes the ALTER run only when the table exists and the column is still
        ' missing, so running this step again does nothing.
        PRunTransCmd(sSQL)

        ' Adding a nullable column with a default does not fill existing rows in SQL Server; they
        ' stay NULL. That is why each new column is followed by a separate UPDATE. It is sent as
        ' its own command because a batch is compiled before it runs, so an UPDATE naming a column
        ' added in the same batch would fail.
        sSQL = "Update TWarningInform set JPreDays='' "
        PRunTransCmd(sSQL)

        '订货单单据表
        sSQL = "if exists (Select * From sysobjects where name ='TOrderBill') " & _
            " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JUseBillType' " & _
            "and id = (Select id From sysobjects   where name ='TOrderBill')) " & _
            "ALTER TABLE TOrderBill ADD JUseBillType int default 0 "
        PRunTransCmd(sSQL)

        sSQL = "Update TOrderBill set JUseBillType=0 "
        PRunTransCmd(sSQL)

        '订货单单据分录表
        sSQL = "if exists (Select * From sysobjects where name ='TOrderGrid') " & _
            " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JUseBillType' " & _
            "and id = (Select id From sysobjects   where name ='TOrderGrid')) " & _
            "ALTER TABLE TOrderGrid ADD JUseBillType int default 0 "
        PRunTransCmd(sSQL)

        ' The two updates split rows on JUseID. For example, 5 gives 1303, while 0 or -1 gives 0.
        ' A NULL JUseID matches neither condition, so that row keeps the NULL left by the ALTER.
        sSQL = "Update TOrderGrid set JUseBillType=1303 where JUseID >0 "
        PRunTransCmd(sSQL)
        sSQL = "Update TOrderGrid set JUseBillType=0 where JUseID <=0 "
        PRunTransCmd(sSQL)

        '合同分录表新增成本单价字段
        sSQL = "if exists (Select * From sysobjects where name ='TContractGrid') " & _
            " If Not Exists (SELECT * FROM syscolumns WHERE name = 'JCostPrice' " & _
            "and id = (Select id From sysobjects   where name ='TContractGrid')) " & _
            "ALTER TABLE TContractGrid ADD JCostPrice decimal(18,6) default 0 "
        PRunTransCmd(sSQL)

        ' Back-fills the new cost price so existing contract lines read 0 rather than NULL.
        sSQL = "Update TContractGrid set JCostPrice=0 "
        PRunTransCmd(sSQL)

        '采购合同单
        sSQL = " if not Exists (select * from TBillInfo where JID =1311) insert into TBillInfo values(1311,'采购合同','CP',0) "
        ' The NOT EXISTS guard keeps a rerun from inserting a second 1311 row. The VALUES list is
        ' positional, so it depends on TBillInfo having exactly these four columns in this order.
        PRunTransCmd(sSQL)

        '同步修改销售合同单的名称
        sSQL = " Update TBillInfo set JName ='销售合同' where JID =1309"
        PRunTransCmd(sSQL)

        ' Runs after the TBillInfo row for 1311 is in place.
        PInsTBillNumber(1311)

        '购货合同
        iArr1 = {1311, 1311, 1311, 1311, 1311, 1311, 1311, 1311, 1311, 1311, 1311, 1311, 1311}
        iArr2 = {5, 10, 15, 20, 30, 40, 45, 60, 65, 80, 85, 90, 110}
        sArr3 = {"'JGridOrderID'", "'JGoodsCode'", "'JBarCode'", "'JGoodsName'", "'JModel'", "'JUnit'", "'JDrawingNumber'", _
                 "'JGridPrice'", "'JGridQty'", "'JGridAmt'", "'JDiscSubTotal'", "'JTaxRate'", "'JFreightAmt'"}
        sArr4 = {"'序号'", "'货品编码'", "'条形码'", "'货品名称'", "'规格'", _
            "'单位'", "'编号'", "'单价'", "'数量'", "'金额'", "'折扣后小计'", "'税率'", "'运费'"}
        sArr5 = {"'序号'", "'货品编码'", "'条形码'", "'货品名称'", "'规格'", _
           "'单位'", "'编号'", "'单价'", "'数量'", "'金额'", "'[d]折扣后小计'", "'税率'", "'运费'"}
        iArr6 = {10, 25, 40, 45, 20, 15, 20, 22, 22, 28, 25, 15, 20}
        iArr7 = {1, 1, 0, 1, 1, 1, 0, 1, 1, 1, 0, 0, 0}
        iArr8 = {1, 1, 1, 1, 1, 1, 0, 1, 1, 1, 0, 1, 0}

        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8)

        '增加采购合同权限
        iArr1 = {1, 1, 1, 1, 1, 1, 1, 1}
        iArr2 = {1311, 1311, 1311, 1311, 1311, 1311, 1311, 30094}
        iArr3 = {35010, 35020, 35030, 35040, 35050, 35051, 35060, 35010}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        ' Repeats the same eight id and code pairs once with first value 1 and once with 2, giving
        ' 16 triples.
        iArr1 = {1, 1, 1, 1, 1, 1, 1, 1, 2, 2, 2, 2, 2, 2, 2, 2}
        iArr2 = {1311, 1311, 1311, 1311, 1311, 1311, 1311, 30094, 1311, 1311, 1311, 1311, 1311, 1311, 1311, 30094}
        iArr3 = {35010, 35020, 35030, 35040, 35050, 35051, 35060, 35010, _
                 35010, 35020, 35030, 35040, 35050, 35051, 35060, 35010}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        Dim bolExsit As Boolean
        ' CREATE VIEW fails if the view already exists, so any old definition is dropped first.
        bolExsit = PSelectDSWithTrans("sysobjects", " where name = 'VSaleContractCarryOutStatus'").Tables(0).Rows.Count > 0
        If bolExsit = True Then
            sSQL = " Drop View VSaleContractCarryOutStatus"
            PRunTransCmd(sSQL)
        End If
        ' The inner contract query sums TContractGrid quantity per bill and goods for types 1309
        ' and 1311. Its unit price is total amount divided by total quantity, rounded to 6 places,
        ' and 0 when the quantity sums to 0. For example, lines with amounts 200 and 150 and
        ' quantities 10 and 5 give 350/15 = 23.333333. The stock query sums quantities of 1201
        ' bills that point at 1309 and 1101 bills that point at 1311. The two sides match on bill
        ' id, bill type and goods.
        sSQL = "CREATE VIEW VSaleContractCarryOutStatus " & _
                    "  as select VSaleContractBill.JID,VSaleContractBill.JBillType,VSaleContractBill.JBillDate,  " & _
                    " VSaleContractBill.JBillCode,VSaleContractBill.JDeptID,JDeptName=isnull(TDepartment.JClassName,''),  " & _
                    " VSaleContractBill.JSupClientID,  " & _
                    " JSupClientName=isnull(TSupClient.JSupClientName,''),JUseBillType=isnull(VSaleBill.JBillType,0),  " & _
                    " VSaleContractBill.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode,TGoods.JGoodsName,  " & _
                    " TGoods.JModel,TGoods.JUnit,VSaleContractBill.JGridQty,VSaleContractBill.JGridPrice,  " & _
                    " JCarryOutQty=isnull(VSaleBill.JGridQty,0.0),  " & _
                    " JBalanceQty=case when VSaleContractBill.JGridQty>isnull(VSaleBill.JGridQty,0.0)   " & _
                    " then VSaleContractBill.JGridQty-isnull(VSaleBill.JGridQty,0.0) else 0 end,  " & _
                    " JCarryOutStatus=case when VSaleContractBill.JGridQty>isnull(VSaleBill.JGridQty,0) then 0 else 1 end  " & _
                    " from    " & _
                    "(select TContractBill.JID,TContractBill.JBillType,TContractBill.JBillDate,TContractBill.JBillCode,  " & _
                    " TContractBill.JDeptID,TContractBill.JSupClientID,TContractGrid.JGoodsID,  " & _
                    " JGridQty=sum(TContractGrid.JGridQty),  " & _
                    " JGridPrice=case sum(TContractGrid.JGridQty) when 0 then 0 else round(sum(TContractGrid.JGridAmt)/sum(TContractGrid.JGridQty),6) end  " & _
                    " from TContractBill   " & _
                    " left outer join TContractGrid on TContractGrid.JBillID=TContractBill.JID  " & _
                    " where TContractBill.JBillType in (1309,1311) and TContractBill.JUseID>=0  " & _
                    " group by TContractBill.JID,TContractBill.JBillType,TContractBill.JBillDate,TContractBill.JBillCode,  " & _
                    " TContractBill.JDeptID,TContractBill.JSupClientID,TContractGrid.JGoodsID)  " & _
                    " as VSaleContractBill   " & _
                    "left outer join    " & _
                    "(select TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID,  " & _
                    " JGridQty=sum(TStockIOGrid.JGridQty)  " & _
                    " from TStockIOBill   " & _
                    " left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
                    " where ((TStockIOBill.JBillType = 1201 and TStockIOBill.JUseBillType=1309) or (TStockIOBill.JBillType = 1101 and TStockIOBill.JUseBillType=1311)) and TStockIOBill.JUseID>0  " & _
                    " group by TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID)  " & _
                    " as VSaleBill  " & _
                    " on VSaleBill.JUseID=VSaleContractBill.JID and VSaleBill.JUseBillType=VSaleContractBill.JBillType   " & _
                    " and VSaleBill.JGoodsID=VSaleContractBill.JGoodsID   " & _
                    " left outer join TDepartment on TDepartment.JID=VSaleContractBill.JDeptID  " & _
                    " left outer join TSupClient on TSupClient.JID=VSaleContractBill.JSupClientID  " & _
                    " left outer join TGoods on TGoods.JID=VSaleContractBill.JGoodsID  "
        ' Balance is contract quantity minus carried-out quantity, floored at 0. Status is 0 while
        ' the contract exceeds delivery and 1 otherwise. For example, contract 100 and delivered
        ' 30 give balance 70 and status 0; delivered 120 gives balance 0 and status 1. CREATE VIEW
        ' must be the only statement in its batch, which is why it is sent alone.
        PRunTransCmd(sSQL)
    End Sub

    ''' <summary>
    ''' Rebuilds the purchase and sale carry-out views for order lines with auxiliary attributes.
    ''' Each view is dropped if present and then recreated.
    ''' </summary>
    Private Sub PAfterCreate6_0_20061115()
        Dim sSQL As String
        Dim bolExsit As Boolean

        '抛转履行状态视图:采购跟踪(辅助属性订货单->辅助属性采购单)
        bolExsit = PSelectDSWithTrans("sysobjects", " where name = 'VAuxPurchOrderCarryOutStatus'").Tables(0).Rows.Count > 0
        If bolExsit = True Then
            sSQL = " Drop View VAuxPurchOrderCarryOutStatus"
            PRunTransCmd(sSQL)
        End If
        ' Order side: bills of type 1301 with JUseID >= 0, keeping only rows where either
        ' attribute id is above 0. Receipt side: 1101 bills for departments whose TDeptPara 7007
        ' value is 0, or 1102 bills for departments where it is 1, in both cases pointing at a
        ' 1301 order. Both sides turn NULL attribute ids into 0 with isnull, so the equality join
        ' on both attributes still matches when one of them is unset.
        sSQL = "CREATE VIEW VAuxPurchOrderCarryOutStatus" & _
         " as select JBillID=VPurchOrderBill.JID,VPurchOrderBill.JGoodsID," & _
         " VPurchOrderBill.JAuxAttID1,JClassCode1=TGoodsAuxAtt1.JClassCode,JClassName1=TGoodsAuxAtt1.JClassName," & _
         " VPurchOrderBill.JAuxAttID2,JClassCode2=TGoodsAuxAtt2.JClassCode,JClassName2=TGoodsAuxAtt2.JClassName," & _
         " VPurchOrderBill.JAuxQty,JCarryOutQty=isnull(VPurchBill.JAuxQty,0.0)," & _
         " JBalanceQty=case when VPurchOrderBill.JAuxQty>isnull(VPurchBill.JAuxQty,0.0) " & _
         " then VPurchOrderBill.JAuxQty-isnull(VPurchBill.JAuxQty,0.0) else 0 end," & _
         " JCarryOutStatus=case when VPurchOrderBill.JAuxQty>isnull(VPurchBill.JAuxQty,0) then 0 else 1 end," & _
         " VPurchOrderBill.JChkrID from " & _
         " " & vbTab & "(select TOrderBill.JID,TOrderBill.JBillType,TOrderGridAux.JGoodsID," & _
         "         JAuxAttID1=isnull(TOrderGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TOrderGridAux.JAuxAttID2,0)," & _
         "         JAuxQty=sum(TOrderGridAux.JAuxQty),TOrderBill.JChkrID" & _
         " " & vbTab & "from TOrderBill" & _
         "          left outer join TOrderGridAux on TOrderGridAux.JBillID=TOrderBill.JID " & _
         " " & vbTab & "where TOrderBill.JBillType=1301 and TOrderBill.JUseID>=0" & _
         "         and (isnull(TOrderGridAux.JAuxAttID1,0)>0 or isnull(TOrderGridAux.JAuxAttID2,0)>0)" & _
         " " & vbTab & "group by TOrderBill.JID,TOrderBill.JBillType,TOrderGridAux.JGoodsID," & _
         "         TOrderGridAux.JAuxAttID1,TOrderGridAux.JAuxAttID2,TOrderBill.JChkrID) as VPurchOrderBill" & _
         " left outer join " & _
         " " & vbTab & "(select TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGridAux.JGoodsID," & _
         "         JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0)," & _
         "         JAuxQty=sum(TStockIOGridAux.JAuxQty)" & _
         " " & vbTab & "from TStockIOBill" & _
         "          left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
         " " & vbTab & "where ((TStockIOBill.JBillType = 1101 and JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)) " & _
         " " & vbTab & "or (TStockIOBill.JBillType = 1102 and JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1))) " & _
         " " & vbTab & "and TStockIOBill.JUseBillType=1301 and TStockIOBill.JUseID>0" & _
         "         and (isnull(TStockIOGridAux.JAuxAttID1,0)>0 or isnull(TStockIOGridAux.JAuxAttID2,0)>0)" & _
         " " & vbTab & "group by TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGridAux.JGoodsID," & _
         "         TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2) as VPurchBill" & _
         " on VPurchBill.JUseID=VPurchOrderBill.JID and VPurchBill.JUseBillType=VPurchOrderBill.JBillType " & _
         " and VPurchBill.JGoodsID=VPurchOrderBill.JGoodsID " & _
         " and VPurchBill.JAuxAttID1=VPurchOrderBill.JAuxAttID1 and VPurchBill.JAuxAttID2=VPurchOrderBill.JAuxAttID2 " & _
         " left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=VPurchOrderBill.JAuxAttID1" & _
         " left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=VPurchOrderBill.JAuxAttID2 "
        ' Same balance rule as the contract view. For example, an order line with quantity 50 for
        ' attributes (3, 0) and 20 received gives carried-out 20, balance 30 and status 0. The two
        ' TGoodsAuxAtt aliases supply the code and name for each attribute.
        PRunTransCmd(sSQL)

        '抛转履行状态视图:销售跟踪(辅助属性订货单->辅助属性销售单)
        bolExsit = PSelectDSWithTrans("sysobjects", " where name = 'VAuxSaleOrderCarryOutStatus'").Tables(0).Rows.Count > 0
        If bolExsit = True Then
            sSQL = " Drop View VAuxSaleOrderCarryOutStatus"
            PRunTransCmd(sSQL)
        End If
        ' Same shape as the purchase view, but the order type is 1302 and the stock side counts
        ' only 1201 bills pointing at a 1302 order, with no department filter.
        sSQL = "CREATE VIEW VAuxSaleOrderCarryOutStatus" & _
         " as select JBillID=VSaleOrderBill.JID,VSaleOrderBill.JGoodsID," & _
         " VSaleOrderBill.JAuxAttID1,JClassCode1=TGoodsAuxAtt1.JClassCode,JClassName1=TGoodsAuxAtt1.JClassName," & _
         " VSaleOrderBill.JAuxAttID2,JClassCode2=TGoodsAuxAtt2.JClassCode,JClassName2=TGoodsAuxAtt2.JClassName," & _
         " VSaleOrderBill.JAuxQty,JCarryOutQty=isnull(VSaleBill.JAuxQty,0.0)," & _
         " JBalanceQty=case when VSaleOrderBill.JAuxQty>isnull(VSaleBill.JAuxQty,0.0) " & _
         " then VSaleOrderBill.JAuxQty-isnull(VSaleBill.JAuxQty,0.0) else 0 end," & _
         " JCarryOutStatus=case when VSaleOrderBill.JAuxQty>isnull(VSaleBill.JAuxQty,0) then 0 else 1 end," & _
         " VSaleOrderBill.JChkrID from " & _
         " " & vbTab & "(select TOrderBill.JID,TOrderBill.JBillType,TOrderGridAux.JGoodsID," & _
         "         JAuxAttID1=isnull(TOrderGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TOrderGridAux.JAuxAttID2,0)," & _
         "         JAuxQty=sum(TOrderGridAux.JAuxQty),TOrderBill.JChkrID" & _
         " " & vbTab & "from TOrderBill" & _
         "          left outer join TOrderGridAux on TOrderGridAux.JBillID=TOrderBill.JID " & _
         " " & vbTab & "where TOrderBill.JBillType=1302 and TOrderBill.JUseID>=0" & _
         "         and (isnull(TOrderGridAux.JAuxAttID1,0)>0 or isnull(TOrderGridAux.JAuxAttID2,0)>0)" & _
         " " & vbTab & "group by TOrderBill.JID,TOrderBill.JBillType,TOrderGridAux.JGoodsID," & _
         "         TOrderGridAux.JAuxAttID1,TOrderGridAux.JAuxAttID2,TOrderBill.JChkrID) as VSaleOrderBill" & _
         " left outer join " & _
         " " & vbTab & "(select TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGridAux.JGoodsID," & _
         "         JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0)," & _
         "         JAuxQty=sum(TStockIOGridAux.JAuxQty)" & _
         " " & vbTab & "from TStockIOBill" & _
         "          left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
         " " & vbTab & "where TStockIOBill.JBillType = 1201 and TStockIOBill.JUseBillType=1302 and TStockIOBill.JUseID>0" & _
         "         and (isnull(TStockIOGridAux.JAuxAttID1,0)>0 or isnull(TStockIOGridAux.JAuxAttID2,0)>0)" & _
         " " & vbTab & "group by TStockIOBill.JBillType,TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGridAux.JGoodsID," & _
         "         TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2) as VSaleBill on VSaleBill.JUseID=VSaleOrderBill.JID and VSaleBill.JUseBillType=VSaleOrderBill.JBillType " & _
         " and VSaleBill.JGoodsID=VSaleOrderBill.JGoodsID " & _
         " and VSaleBill.JAuxAttID1=VSaleOrderBill.JAuxAttID1 and VSaleBill.JAuxAttID2=VSaleOrderBill.JAuxAttID2 " & _
         " left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=VSaleOrderBill.JAuxAttID1" & _
         " left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=VSaleOrderBill.JAuxAttID2 "
        PRunTransCmd(sSQL)

    End Sub

    ''' <summary>
    ''' Creates TInOutType, seeds it, and maps old JOperType codes on stock bills to the new ids. It
    ''' then creates TSupClientGoodsPrice and grants permissions for 20021 and 30160.
    ''' </summary>
    Private Sub PAfterCreate6_0_20061118()
        Dim sSQL As String
        Dim bolExist As Boolean

        '出入库类型
        bolExist = PSelectDSWithTrans("sysobjects", " where name = 'TInOutType'").Tables(0).Rows.Count <= 0
        If bolExist = True Then
            sSQL = "CREATE TABLE TInOutType( " & _
                       "JID int IDENTITY(1,1), " & _
                       " JClassCode varchar(30) not null , " & _
                       " JClassName varchar(60) not null , " & _
                       " JInOutType int default 0, " & _
                       " JPreSetID int default 0, " & _
                       " JParentID int default 0, " & _
                       " PRIMARY KEY(JID))"
            PRunTransCmd(sSQL)

        End If

        ' The five values fill every column except the identity JID. The third value is 1 for the
        ' three inbound entries and 2 for the three outbound ones. On a newly created empty table,
        ' IDENTITY(1,1) gives these rows JID 1 to 6 in this order, which is the numbering the
        ' remap below writes into TStockIOBill.
        sSQL = "insert into TInOutType values('9106','采购',1,1,0)" & _
            " insert into TInOutType values('9108','生产入库',1,1,0)" & _
            " insert into TInOutType values('9111','其他入库',1,1,0)" & _
            " insert into TInOutType values('9001','销售',2,1,0)" & _
            " insert into TInOutType values('9003','领料',2,1,0)" & _
            " insert into TInOutType values('9011','其他出库',2,1,0)"
        PRunTransCmd(sSQL)

        '旧的出入库类型代码转为新代码
        '9106 -> 1 采购
        '9108 -> 2 生产入库
        '9111 -> 3 其他入库
        '9001 -> 4 销售
        '9003 -> 5 领料
        '9011 -> 6 其他出库

        sSQL = " Update TStockIOBill set JOperType =1 where JBillType =1102 and JOperType =9106 " & _
                " Update TStockIOBill set JOperType =2 where JBillType =1102 and JOperType =9108 " & _
                " Update TStockIOBill set JOperType =3 where JBillType =1102 and JOperType =9111 " & _
                " Update TStockIOBill set JOperType =4 where JBillType =1202 and JOperType =9001 " & _
                " Update TStockIOBill set JOperType =5 where JBillType =1202 and JOperType =9003 " & _
                " Update TStockIOBill set JOperType =6 where JBillType =1202 and JOperType =9011 " & _
                " Update TStockIOBill set JOperType =3 where JBillType =1108 and JOperType =9111 " & _
                " Update TStockIOBill set JOperType =6 where JBillType =1208 and JOperType =9011"

        ' Each update is limited to one bill type: 1102 for inbound codes, 1202 for outbound
        ' codes, 1108 only for 9111 and 1208 only for 9011. For example, a 1202 bill with
        ' JOperType 9003 becomes 5. Values 1 to 6 match no old code, so rows already converted are
        ' left unchanged if this runs again.
        PRunTransCmd(sSQL)

        '供应商货品进价
        bolExist = PSelectDSWithTrans("sysobjects", " where name = 'TSupClientGoodsPrice'").Tables(0).Rows.Count <= 0
        If bolExist = True Then
            ' The unique constraint allows at most one default price per supplier, goods and unit
            ' combination. A second insert for the same three ids fails.
            sSQL = "CREATE TABLE TSupClientGoodsPrice( " & _
                              "JID int IDENTITY(1,1), " & _
                              " JSupClientID int default 0, " & _
                              " JGoodsID int default 0, " & _
                              " JMultiUnitID int default 0, " & _
                              " JDefaultPrice decimal(18,6) default 0, " & _
                              " PRIMARY KEY(JID), " & _
                              "Constraint SupClientGoodsMulID " & _
                              " unique (JSupClientID,JGoodsID,JMultiUnitID))"
            PRunTransCmd(sSQL)

        End If

        '系统设置权限:供应商货品进价

        iArr1 = {1, 1}
        ' Both ids are granted code 35010 through the user-level helper.
        iArr2 = {20021, 30160}   '20021-系统参数
        '30160-供应商货品进价
        iArr3 = {35010, 35010}

        PInsUserFuncValue(iArr1, iArr2, iArr3)


        ' Each id is paired with first value 1 and with 2, giving four triples that all carry
        ' 35010.
        iArr1 = {1, 2, 1, 2}
        iArr2 = {20021, 20021, 30160, 30160}
        iArr3 = {35010, 35010, 35010, 35010}

        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

    End Sub

    ''' <summary>
    ''' Has no statements, so calling it leaves the database unchanged.
    ''' </summary>
    Private Sub PAfterCreate6_0_20061122()

    End Sub

End Class
