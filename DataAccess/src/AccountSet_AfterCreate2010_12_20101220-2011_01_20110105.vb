Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data.SqlClient

Partial Public Class AccountSet

#Region "以前发过的补丁"
    Private Sub PAfterCreate2010_12_20101220()

        Dim SSql As String = ""
        SSql = "CREATE VIEW VGridOfOrderCode  " & _
                "AS " & _
                "SELECT   " & _
                "             TOrderGrid.JBillID, " & _
                "             TOrderGrid.JGoodsID, " & _
                "             TGoods.JGoodsCode, " & _
                "             TGoods.JGoodsName,  " & _
                "             TGoods.JModel, " & _
                "             TGoods.JUnit, " & _
                "             TGoods.JBarCode, " & _
                "             TGoods.JBrandID,  " & _
                "             JBrandName=isnull(TBrand.JClassName,''),  " & _
                "             TGoods.JSeasonID, " & _
                "             JSeasonName=isnull(TClothingSeason.JClassName,''),  " & _
                "             JSex=case TGoods.JSex when 0 then '男' when 1 then '女' else '' end,  " & _
                "             TGoods.JPlace, " & _
                "             TGoods.JAuxClassID1, " & _
                "             TGoods.JAuxClassID2, " & _
                "         TGoods.JUseAuxID,  " & _
                "             TOrderGrid.JGridQty, " & _
                "             TGoods.JWholeSalePrice, " & _
                "             TGoods.JPointSalePrice, " & _
                "             TGoods.JSale3Price, " & _
                "             TGoods.JMemo from TOrderGrid  " & _
                "              left outer join TGoods on TGoods.JID=TOrderGrid.JGoodsID  " & _
                "              left outer join TBrand on TBrand.JID=TGoods.JBrandID  " & _
                "              left outer join TClothingSeason on TClothingSeason.JID=TGoods.JSeasonID "
        PRunTransCmd(SSql)

        SSql = "CREATE  VIEW VGridAuxOfOrderCodeManual   " & _
                "AS " & _
                "SELECT TOrderGridAux.JBillID, " & _
                "       TOrderGridAux.JGoodsID, " & _
                "       TOrderGridAux.JAuxAttID1, " & _
                "       VAuxRelationManual.JAuxAttCode1, " & _
                "       VAuxRelationManual.JAuxAttName1, " & _
                "       TOrderGridAux.JAuxAttID2, " & _
                "       VAuxRelationManual.JAuxAttCode2, " & _
                "       VAuxRelationManual.JAuxAttName2, " & _
                "       VAuxRelationManual.JAuxCode, " & _
                "       TOrderGridAux.JAuxQty, " & _
                "       JOrderID = 0 " & _
                "FROM   TOrderGridAux " & _
                "       LEFT OUTER JOIN TGoods " & _
                "            ON  TGoods.JID = TOrderGridAux.JGoodsID " & _
                "       LEFT OUTER JOIN VAuxRelationManual " & _
                "            ON  VAuxRelationManual.JGoodsID = TOrderGridAux.JGoodsID " & _
                "            AND VAuxRelationManual.JAuxAttID1 = TOrderGridAux.JAuxAttID1 " & _
                "            AND VAuxRelationManual.JAuxAttID2 = TOrderGridAux.JAuxAttID2 "
        PRunTransCmd(SSql)

        SSql = "CREATE  VIEW VGridAuxOfOrderCode  " & _
                "AS " & _
                "SELECT TOrderGridAux.JBillID, " & _
                "       TOrderGridAux.JGoodsID, " & _
                "       TOrderGridAux.JAuxAttID1, " & _
                "       JAuxAttCode1 = ISNULL(TGoodsAuxAtt1.JClassCode, ''), " & _
                "       JAuxAttName1 = ISNULL(TGoodsAuxAtt1.JClassName, ''), " & _
                "       TOrderGridAux.JAuxAttID2, " & _
                "       JAuxAttCode2 = ISNULL(TGoodsAuxAtt2.JClassCode, ''), " & _
                "       JAuxAttName2 = ISNULL(TGoodsAuxAtt2.JClassName, ''), " & _
                "       TOrderGridAux.JAuxQty, " & _
                "       JOrderID = ISNULL(VAuxRelation.JOrderID, 0) " & _
                "FROM   TOrderGridAux " & _
                "       LEFT OUTER JOIN TGoods " & _
                "            ON  TGoods.JID = TOrderGridAux.JGoodsID " & _
                "       LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1 " & _
                "            ON  TGoodsAuxAtt1.JID = TOrderGridAux.JAuxAttID1 " & _
                "       LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2 " & _
                "            ON  TGoodsAuxAtt2.JID = TOrderGridAux.JAuxAttID2 " & _
                "       LEFT OUTER JOIN VAuxRelation AS VAuxRelation " & _
                "            ON  VAuxRelation.JClassID = TGoods.JAuxClassID2 " & _
                "            AND VAuxRelation.JAuxAttID = TGoodsAuxAtt2.JID "
        PRunTransCmd(SSql)
        SSql = "insert tusergroupfunc values(1,30633,35010) insert tuserfunc values(1,30633,35010)  "
        PRunTransCmd(SSql)
        SSql = "CREATE PROC CUpdateTAccBillNumber " & _
    "    @curryear INT " & _
    "AS " & _
    "SET NOCOUNT ON " & _
    "DECLARE @nextyear INT " & _
    "DECLARE @month INT " & _
    "DECLARE @dept INT " & _
    "DECLARE @class INT " & _
    "SET @nextyear = @curryear + 1 " & _
    "TRUNCATE TABLE TAccBillNumber " & _
    "DECLARE deptcur CURSOR FOR " & _
    "SELECT JID FROM TDepartment " & _
    "OPEN deptcur " & _
    "FETCH NEXT FROM deptcur INTO @dept " & _
    "WHILE @@FETCH_STATUS = 0 " & _
    "BEGIN " & _
    "    DECLARE classcur CURSOR FOR " & _
    "    SELECT JID FROM TAccBillClass " & _
    "        OPEN classcur " & _
    "    FETCH NEXT FROM classcur INTO @class " & _
    "    WHILE @@FETCH_STATUS = 0 " & _
    "    BEGIN " & _
    "        SET @month = 1 " & _
    "        WHILE @month <= 12 " & _
    "        BEGIN " & _
    "            INSERT INTO TAccBillNumber " & _
    "            (JDeptID, JBillInfoID, JBillLastNO, JMonthNO, JYear) " & _
    "            VALUES " & _
    "            (@dept, @class, 0, @month, @curryear) " & _
    " " & _
    "            INSERT INTO TAccBillNumber " & _
    "            (JDeptID, JBillInfoID, JBillLastNO, JMonthNO, JYear) " & _
    "            VALUES " & _
    "            (@dept, @class, 0, @month, @nextyear) " & _
    "                     " & _
    "            SET @month = @month + 1 " & _
    "        END " & _
    "                 " & _
    "        FETCH NEXT FROM classcur INTO @class " & _
    "    END " & _
    "     " & _
    "    CLOSE classcur " & _
    "    DEALLOCATE classcur " & _
    "     " & _
    "    FETCH NEXT FROM deptcur INTO @dept " & _
    "END " & _
    "CLOSE deptcur " & _
    "DEALLOCATE deptcur "
        PRunTransCmd(SSql)
        SSql = "alter  Proc CBuildPurchOrderBillBrow(@MachineCode Varchar(50)='123',@sDeptID Varchar(500)='',@sSencondDeptID varchar(500)='', " & _
        " @sVConStr varchar(2000)='',@sBeginDate varchar(50)='',@sEndDate varchar(50)='') " & _
        " as  " & _
        " declare @TmpBuilTable varchar(50) " & _
        " declare @TmpSaleTable varchar(50)   " & _
        " declare @sCon varchar(1000) " & _
        " declare @sBillDate varchar(1000) " & _
        " set @sBillDate='' " & _
        " if @sBeginDate<>'' " & _
        " set @sBillDate=@sBillDate+'  and JBillDate >= '''+ @sBeginDate +''' ' " & _
        " if @sEndDate<>'' " & _
        " set @sBillDate=@sBillDate+' and JBillDate <= '''+@sEndDate+''' ' " & _
        " if @sSencondDeptID<>'' " & _
        " set @sBillDate=@sBillDate+' and JDeptID in('+@sSencondDeptID+')' " & _
        " if @sVConStr<>'' " & _
        " set @sVConStr=replace( @sVConStr,'where','and') " & _
        " if @sDeptID<>'' " & _
        " set @sVConStr=@sVConStr +' and TOrderBill.JDeptID in('+@sDeptID+')' " & _
        " if @sSencondDeptID<>'' " & _
        " set @sVConStr=@sVConStr +' and JSecondDeptID in('+@sSencondDeptID+')' " & _
        " set @TmpBuilTable='tempdb.dbo.Tmp'+@MachineCode " & _
        " set @TmpSaleTable='tempdb.dbo.TmpSale'+@MachineCode " & _
        " set @sCon='if exists(select * from tempdb.dbo.sysobjects where name =''Tmp' + @MachineCode+''') " & _
        "               drop table ' + @TmpBuilTable " & _
        "    exec (@sCon)  " & _
        " set @sCon='if exists(select * from tempdb.dbo.sysobjects where name =''TmpSale' + @MachineCode+''') " & _
        "               drop table ' + @TmpSaleTable " & _
        "    exec (@sCon) " & _
        " exec CCoreGoodsStockCost  @sDeptID=@sSencondDeptID,@sStockID='',@sGoodsID='',@sBuildTable=@TmpBuilTable,@NeedCost=0   " & _
        " " & _
        " Exec('select TOrderGrid.JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,TOrderBill.JDeptID,TGoods.JSupClientID,JChkrQty=JChkrQty-isnull(TSBill.JGridQty,0), " & _
        "    JSecondDeptID into '+ @TmpSaleTable +' from TOrderBill " & _
        "    left outer join(select JBillID,JGoodsID,JChkrQty=case when JMultiUnitID>0 then JTransRate*JChkrQty else JChkrQty end from TOrderGrid) as TOrderGrid " & _
        "    on TOrderBill.JID=JBillID left outer join TGoods " & _
        "    on TGoods.JID=TOrderGrid.JGoodsID " & _
        "    left outer join (select JDeptID as JBillDeptID,JGoodsID,JSupclientID,JGridQty=sum(JGridQty) from TStockIOBill " & _
        "   left outer join (select JBillID,JGoodsID,JGridQty=case when JMultiUnitID>0 then JTransRate*JGridQty else JGridQty end from TStockIOGrid) as g " & _
        "  on TStockIOBill.JID=g.JBillID where JBillType in(1101,1299) '+ @sBillDate + ' group by JDeptID,JGoodsID,JSupclientID ) as TSBill " & _
        "  on TSBill.JBillDeptID=JSecondDeptID and TGoods.JSupClientID=TSBill.JSupclientID and TSBill.JGoodsID =TOrderGrid.JGoodsID  " & _
        "   where  JBillType=1303 and TOrderBill.JUseID>=0 and JChkrID >0 and TGoods.JSupClientID >0 and JChkrQty > isnull(TSBill.JGridQty,0)  " & _
        "    '+@sVConStr+' ') " & _
        "    declare  @MoveInsql  nvarchar(4000) " & _
        "    declare  @aa nvarchar(4000) " & _
        "  set @aa='  " & _
        "     select @mySql=''''  " & _
        "     select @mySql=@mySql+''  " & _
        "     ,[JDeptID''+convert(varchar(20),JDeptID)+'']=isnull(sum(case when JDeptID = ''+convert " & _
        "  (varchar(10),JDeptID)+''  then JChkrQty else 0 end),0)''  " & _
        "     from '+@TmpSaleTable+'  group by JDeptID Order by JDeptID  ' " & _
        "  exec sp_executesql @aa,N'@mySql varchar(8000) output',@MoveInsql output " & _
        " exec('select TSaleBill.*,JStockQty=isnull(JStockQty,0),JDiffQty=JChkrQty-ISnull(JStockQty,0),JGridQty=case when JChkrQty-ISnull(JStockQty,0)>0 then cast(JChkrQty-ISnull(JStockQty,0) as decimal(18,3)) else 0 end   " & _
        "        from (select JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JSupClientID '+ @MoveInsql +',JChkrQty=sum(JChkrQty),JSecondDeptID " & _
        " from '+ @TmpSaleTable +' group by JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JSupClientID,JSecondDeptID) as TSaleBill " & _
        " left outer join(select JDeptID,JGoodsID,JStockQty=sum(JStockQty) from '+ @TmpBuilTable +' " & _
        " group by JDeptID,JGoodsID ) as TStockQty on TSaleBill.JSecondDeptID=TStockQty.JDeptID " & _
        " and TSaleBill.JGoodsID=TStockQty.JGoodsID  ')   "
        PRunTransCmd(SSql)
        SSql = "alter Proc CBuildPurchOrderBillBrowAux(@MachineCode Varchar(50)='123',@sDeptID Varchar(500)='',@sSencondDeptID varchar(500)='', " & _
       " @sVConStr varchar(2000)='',@sBeginDate varchar(50)='',@sEndDate varchar(50)='') " & _
       " as   " & _
       " declare @TmpBuilTable varchar(50)   " & _
       " declare @TmpSaleTable varchar(50) " & _
       " declare @sCon varchar(1000) " & _
       " declare @sBillDate varchar(1000) " & _
       " set @sBillDate='' " & _
       " if @sBeginDate<>'' " & _
       " set @sBillDate=@sBillDate+'  and JBillDate >= '''+ @sBeginDate +''' ' " & _
       " if @sEndDate<>'' " & _
       " set @sBillDate=@sBillDate+' and JBillDate <= '''+@sEndDate+''' ' " & _
       " if @sSencondDeptID<>'' " & _
       " set @sBillDate=@sBillDate+' and JDeptID in('+@sSencondDeptID+')' " & _
       " if @sVConStr<>'' " & _
       " set @sVConStr=replace( @sVConStr,'where','and') " & _
       " if @sDeptID<>'' " & _
       " set @sVConStr=@sVConStr +' and TOrderBill.JDeptID in('+@sDeptID+')' " & _
       " if @sSencondDeptID<>'' " & _
       " set @sVConStr=@sVConStr +' and JSecondDeptID in('+@sSencondDeptID+')' " & _
       " set @TmpBuilTable='tempdb.dbo.Tmp'+@MachineCode " & _
       " set @TmpSaleTable='tempdb.dbo.TmpSale'+@MachineCode " & _
       " set @sCon='if exists(select * from tempdb.dbo.sysobjects where name =''Tmp' + @MachineCode+''') " & _
       "               drop table ' + @TmpBuilTable " & _
       "    exec (@sCon) " & _
       " set @sCon='if exists(select * from tempdb.dbo.sysobjects where name =''TmpSale' + @MachineCode+''') " & _
       "               drop table ' + @TmpSaleTable " & _
       "    exec (@sCon) " & _
       " exec CCoreAuxGoodsStockCost  @sDeptID=@sSencondDeptID,@sStockID='',@sGoodsID='',@sBuildTable=@TmpBuilTable,@NeedCost=0  " & _
       " Exec('select TOrderBill.JDeptID,g.JGoodsID,TGoods.JSupClientID,JAuxAttID1=isnull(JAuxAttID1,0),JAuxAttID2=isnull(JAuxAttID2,0), " & _
       "       JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1=isnull(TAux1.JClassName,''''),JAuxAttName2=isnull(TAux2.JClassName,''''), " & _
       "       JChkrQty=case when JMultiUnitID >0 then isnull(JAuxChkrQty,JChkrQty)*JTransRate-isnull(TSBill.JGridQty,0) else isnull(JAuxChkrQty,JChkrQty)-isnull(TSBill.JGridQty,0) end ,JSecondDeptID into '+ @TmpSaleTable +' from  " & _
       "     TOrderBill left outer join TOrderGrid g " & _
       "       on TOrderBill.JID=g.JBillID " & _
       "       left outer join TOrderGridAux x " & _
       "       on g.JBillID=x.JBillID and g.JGoodsID=x.JGoodsID " & _
       "       left outer join TGoods on TGoods.JID=g.JGoodsID " & _
       "       left outer join TGoodsAuxatt as TAux1 " & _
       "        on taux1.JID=JAuxAttID1 " & _
       "       left outer join TGoodsAuxatt as TAux2 " & _
       "       on taux2.JID=JAuxAttID2 " & _
       "     left outer join (select JDeptID as JbillDeptID,g.JGoodsID,JSupclientID,JAuxID1=isnull(JAuxAttID1,0),JAuxID2=isnull(JAuxAttID2,0), " & _
       "      JGridQty=sum(case when JMultiUnitID >0 then isnull(JAuxQty,JGridQty)*JTransRate else isnull(JAuxQty,JGridQty) end)  from TStockIOBill " & _
       "      left outer join TStockIOGrid g on g.JbillID=TStockIOBill.JID " & _
       "      left outer join TStockIOGridAux x on x.JBillID=g.JBillID and x.JGoodsID=g.JGoodsid " & _
       "      where JBillType in(1101,1299) '+ @sBillDate + ' group by JDeptID,g.JGoodsID,JSupclientID,isnull(JAuxAttID1,0),isnull(JAuxAttID2,0) ) as TSBill  " & _
       "       on tsbill.JBillDeptID=JSecondDeptID and JAuxID1=JAuxAttID1 and JAuxID2=JAuxAttID2 and TSBill.JGoodsID=g.JGoodsID and TSBill.JSupClientID=TGoods.JSupClientID " & _
       "     where  JBillType=1303 and TOrderBill.JUseID>=0 and JChkrID >0 and TGoods.JSupClientID >0  " & _
       "        '+@sVConStr+' ')  " & _
       "      " & _
       "       declare  @MoveInsql  nvarchar(4000)  " & _
       "       declare  @aa nvarchar(4000) " & _
       "        set @aa='  " & _
       "           select @mySql=''''  " & _
       "           select @mySql=@mySql+''  " & _
       "           ,[JDeptID''+convert(varchar(20),JDeptID)+'']=isnull(sum(case when JDeptID = ''+convert " & _
       "         (varchar(10),JDeptID)+''  then JChkrQty else 0 end),0)''  " & _
       "           from '+@TmpSaleTable+' Group By JDeptID Order by JDeptID' " & _
       "           exec sp_executesql @aa,N'@mySql varchar(8000) output',@MoveInsql output " & _
       "        Exec('select tSaleGoods.*,JStockQty=ISnull(JStockQty,0),JDiffQty=JChkrQty-ISnull(JStockQty,0),JGridQty=case when JChkrQty-ISnull(JStockQty,0)>0 then JChkrQty-ISnull(JStockQty,0) else 0 end from ( " & _
       "       select JGoodsID,JSupClientID,JAuxAttID1,JAuxAttID2,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1,JAuxAttName2 '+@MoveInsql+',JChkrQty=Sum(JChkrQty),JSecondDeptID from '+ @TmpSaleTable +'  " & _
       "      where  JChkrQty>0 " & _
       "     group by JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttID1,JAuxAttID2,JAuxAttName1,JAuxAttName2, " & _
       "       JSecondDeptID,JSupClientID ) as tSaleGoods " & _
       "       left outer join(select JDeptID,JGoodsID,JAuxAttID1,JAuxAttID2,JStockQty=sum(JStockQty) from '+ @TmpBuilTable +' " & _
       "        group by JDeptID,JGoodsID,JAuxAttID1,JAuxAttID2) as TStockQty on tSaleGoods.JSecondDeptID=TStockQty.JDeptID " & _
       "       and tSaleGoods.JGoodsID=TStockQty.JGoodsID  " & _
       "        and tSaleGoods.JAuxAttID1=TStockQty.JAuxAttID1 and tSaleGoods.JAuxAttID2=TStockQty.JAuxAttID2')  "
        PRunTransCmd(SSql)
    End Sub

    Private Sub PAfterCreate2011_01_20110105()
        Dim SSql As String = ""
        SSql = "alter VIEW VMoveInList  AS     " & _
            "     SELECT TStockIOBill.JID, " & _
            "       TStockIOBill.JBillType, " & _
            "       TStockIOBill.JBillDate, " & _
            "       TStockIOBill.JBillCode, " & _
            "       TStockIOBill.JDeptID, " & _
            "       JDeptCode = TDepartment.JClassCode, " & _
            "       JDeptName = TDepartment.JClassName, " & _
            "       TStockIOBill.JStockID, " & _
            "       TStockIOBill.JSupClientID, " & _
            "       TStockIOBill.JHandleID, " & _
            "       TStockIOBill.JOperType, " & _
            "       TGoods.JClassID, " & _
            "       TStockIOGrid.JGoodsID, " & _
            "       TGoods.JGoodsCode, " & _
            "       TGoods.JGoodsName, " & _
            "       TGoods.JModel, " & _
            "       TGoods.JUnit, " & _
            "       JGridQty = CASE " & _
            "                        WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate " & _
            "                       ELSE JGridQty " & _
            "                  END, " & _
            "       JGridAmt = TStockIOGrid.JGridAmt, " & _
            "       TStockIOGrid.JPointSalePrice, " & _
            "       JPointSaleAmt = TStockIOGrid.JPointSalePrice * ( " & _
            "           CASE " & _
            "                 WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate " & _
            "                ELSE JGridQty " & _
            "           END " & _
            "       ), " & _
            "       TStockIOBill.JHandleID2, " & _
            "       JEmpName2 = CASE TStockIOBill.JHandleID2 " & _
            " 	       WHEN 0 THEN '' " & _
            " 	       ELSE TEmployee.JEmpName END, " & _
            "       TStockIOBill.JMemo, " & _
            "       JSummary = ISNULL('[' + TSupClient.JSupClientName + ']', '') +  " & _
            "       TStockIOBill.JMemo " & _
            "FROM   TStockIOBill " & _
            "       LEFT OUTER JOIN TStockIOGrid " & _
            "            ON  TStockIOGrid.JBillID = TStockIOBill.JID " & _
            "       LEFT OUTER JOIN TGoods " & _
            "            ON  TGoods.JID = TStockIOGrid.JGoodsID " & _
            "       LEFT OUTER JOIN TSupClient " & _
            "            ON  TSupClient.JID = TStockIOBill.JSupClientID " & _
            "       LEFT OUTER JOIN TEmployee " & _
            "			ON  TEmployee.JID = TStockIOBill.JHandleID2 " & _
            "       INNER JOIN TDepartment " & _
            "            ON  TStockIOBill.JDeptID = TDepartment.JID " & _
            "WHERE  TStockIOBill.JBillType IN (1102, 1202) " & _
            "       AND TStockIOBill.JUseID >= 0 "
        PRunTransCmd(SSql)

        SSql = "alter PROCEDURE CMoveInStatus" & _
            "(@sCon VARCHAR(1000) = ' where JStockID=1') AS " & _
            "	SET NOCOUNT ON " & _
            "       " & _
            "	SELECT * INTO #VMoveInList " & _
            "	FROM   ( " & _
            "	           SELECT VMoveInList.*, " & _
            "	                  TAuxMultiUnit.JMultiUnit " & _
            "	           FROM   VMoveInList " & _
            "	                  LEFT OUTER JOIN TAuxMultiUnit " & _
            "	                       ON  TAuxMultiUnit.JGoodsID = VMoveInList.JGoodsID " & _
            "	       ) AS a " & _
            "	     " & _
            "	exec(     " & _
            "	'select JDeptCode,JDeptName,JGoodsID,JGoodsCode,JGoodsName,JModel,JEmpName2,JUnit,JMultiUnit,     " & _
            "	JGridQty=sum(JGridQty),JAuxStockText='''',JGridAmt=sum(JGridAmt),     " & _
            "	JPointSalePrice=case when isnull(sum(JGridQty),0)=0 then 0.0 else sum(JPointSaleAmt)/sum(JGridQty) end,     " & _
            "	JPointSaleAmt=sum(JPointSaleAmt)      " & _
            "	 from #VMoveInList ' + @sCon + '      " & _
            "	 group by JDeptCode,JDeptName,JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit,JMultiUnit,JEmpName2'     " & _
            "	) "
        PRunTransCmd(SSql)

        SSql = "ALTER VIEW VMoveIOList                      AS      SELECT TStockIOBill.JID, " & _
            "       TStockIOBill.JBillType, " & _
            "       TStockIOBill.JBillDate, " & _
            "       TStockIOBill.JBillCode, " & _
            "       TStockIOBill.JDeptID, " & _
            "       JDeptCode = TDepartment.JClassCode, " & _
            "       JDeptName = TDepartment.JClassName, " & _
            "       TStockIOBill.JStockID, " & _
            "       TStockIOBill.JSupClientID, " & _
            "       TStockIOBill.JHandleID, " & _
            "       TStockIOBill.JOperType, " & _
            "       TGoods.JClassID, " & _
            "       TStockIOGrid.JGoodsID, " & _
            "       TGoods.JGoodsCode, " & _
            "       TGoods.JGoodsName, " & _
            "       TGoods.JModel, " & _
            "       TGoods.JUnit, " & _
            "       TStockIOGrid.JGridQty, " & _
            "       JGridAmt = CASE JBillType " & _
            "                       WHEN 1102 THEN TStockIOGrid.JGridAmt " & _
            "                       WHEN 1202 THEN ROUND( " & _
            "                                TStockIOGrid.JGridQty * ISNULL(VSaleCostPrice.JCostPrice, 0), " & _
            "                                2 " & _
            "                            ) " & _
            "                  END, " & _
            "       TStockIOBill.JHandleID2, " & _
            "       JEmpName2 = CASE TStockIOBill.JHandleID2 " & _
            " 	       WHEN 0 THEN '' " & _
            " 	       ELSE TEmployee.JEmpName END, " & _
            "       TStockIOBill.JMemo, " & _
            "       JSummary = ISNULL('[' + TSupClient.JSupClientName + ']', '') +  " & _
            "       TStockIOBill.JMemo " & _
            "FROM   TStockIOBill " & _
            "       LEFT OUTER JOIN ( " & _
            "                SELECT JID, " & _
            "                       JBillID, " & _
            "                       JGoodsID, " & _
            "                       JGridQty = CASE " & _
            "                                        WHEN JMultiUnitID > 0 THEN JGridQty * " & _
            "                                             JTransRate " & _
            "                                       ELSE JGridQty " & _
            "                                  END, " & _
            "                       JGridAmt, " & _
            "                       JGridPrice = CASE " & _
            "                                          WHEN JMultiUnitID > 0 " & _
            "                AND JTransRate > 0 THEN JGridPrice / JTransRate ELSE JGridPrice " & _
            "                     END, " & _
            "                JOldPrice, " & _
            "                JCostPrice, " & _
            "                JTaxRate, " & _
            "                JDiscRate, " & _
            "                JUseID, " & _
            "                JUseBillType, " & _
            "                JMemo, " & _
            "                JClrPrice, " & _
            "                JOrderID, " & _
            "                JBatchCode, " & _
            "                JProductiveDaten, " & _
            "                JExpirationDaten, " & _
            "                JSharedFeeAmt, " & _
            "                JStockOutQty, " & _
            "                JIsPresent, " & _
            "                JSetID, " & _
            "                JExchangeRate, " & _
            "                JFCurrencyPrice, " & _
            "                JFCurrencyAmt, " & _
            "                JPointSalePrice, " & _
            "                JMultiUnitID, " & _
            "                JMultiUnitText, " & _
            "                JTransRate FROM TStockIOGrid " & _
            "            ) AS TStockIOGrid " & _
            "            ON  TStockIOGrid.JBillID = TStockIOBill.JID " & _
            "       LEFT OUTER JOIN TGoods " & _
            "            ON  TGoods.JID = TStockIOGrid.JGoodsID " & _
            "       LEFT OUTER JOIN TSupClient " & _
            "            ON  TSupClient.JID = TStockIOBill.JSupClientID " & _
            "       LEFT OUTER JOIN VSaleCostPrice " & _
            "            ON  VSaleCostPrice.JYear = YEAR(TStockIOBill.JBillDate) " & _
            "            AND VSaleCostPrice.JMonth = MONTH(TStockIOBill.JBillDate) " & _
            "            AND VSaleCostPrice.JDeptID = TStockIOBill.JDeptID " & _
            "            AND VSaleCostPrice.JGoodsID = TStockIOGrid.JGoodsID " & _
            "       LEFT OUTER JOIN TEmployee " & _
            "			ON  TEmployee.JID = TStockIOBill.JHandleID2 " & _
            "       INNER JOIN TDepartment " & _
            "            ON  TStockIOBill.JDeptID = TDepartment.JID " & _
            "WHERE  TStockIOBill.JBillType IN (1102, 1202) " & _
            "       AND TStockIOBill.JUseID >= 0 "
        PRunTransCmd(SSql)


        SSql = "alter  PROCEDURE CMoveOutStatus                          ( " & _
            "                              @sCon   varchar(1000)=' where JStockID=1', " & _
            "                       @iCostMethod int =0 " & _
            "                                   )    " & _
            "                       AS	                         SET NOCOUNT ON " & _
            "                        if @iCostMethod=0     " & _
            "                      begin                       select *  into #VMoveIOList   " & _
            "                     from                       " & _
            "                     (select VMoveIOList.*,TAuxMultiUnit.JMultiUnit from  VMoveIOList " & _
            "                     left outer join TAuxMultiUnit on  TAuxMultiUnit.JGoodsID=VMoveIOList.JGoodsID " & _
            "                     ) as a " & _
            "                      exec('select JDeptCode,JDeptName,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JMultiUnit,JEmpName2, " & _
            "                     JGridQty=sum(JGridQty),JAuxStockText='''',JGridAmt=sum(JGridAmt) from #VMoveIOList ' + @sCon + ' " & _
            "                      group by JDeptCode,JDeptName,JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit,JMultiUnit,JEmpName2') " & _
            "                     end " & _
            "                      else " & _
            "                     begin " & _
            "                       select *  into #VMoveInList " & _
            "                      from " & _
            "                      (select VMoveInList.*,TAuxMultiUnit.JMultiUnit from  VMoveInList " & _
            "                     left outer join TAuxMultiUnit on  TAuxMultiUnit.JGoodsID=VMoveInList.JGoodsID " & _
            "                     ) as a " & _
            "                      exec('select JDeptCode,JDeptName,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JMultiUnit,JEmpName2, " & _
            "                     JGridQty=sum(JGridQty),JAuxStockText='''',JGridAmt=sum(JGridAmt) from #VMoveInList ' + @sCon + ' " & _
            "                      group by JDeptCode,JDeptName,JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit,JMultiUnit,JEmpName2') " & _
            "                      end   " & _
            " "
        PRunTransCmd(SSql)

        SSql = "INSERT INTO TopBottom VALUES(1202,400,'送货员','送 货 员:',130,31,0,1,'' ) "
        PRunTransCmd(SSql)

        SSql = "INSERT INTO TopBottom VALUES(1108,50,'收货员','收 货 员:',135,31,0,1,'' ) "
        PRunTransCmd(SSql)

        SSql = "INSERT INTO TopBottom VALUES(1208,50,'送货员','送 货 员:',130,31,0,1,'' ) "
        PRunTransCmd(SSql)

        SSql = "UPDATE TopBottom SET JSystemName = '收货员',jcustomname = '收 货 员:' WHERE JFunctionID = 1102 AND JSystemName = '送货员' "
        PRunTransCmd(SSql)
    End Sub
#End Region

#Region "数据初始化"

#End Region


End Class
