Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Math
Imports System.Reflection
Partial Public Class AccountSet
    Private Sub PAfterCreate2010_11_20101102()
        Dim bytExcel() As Byte
        Dim brReader As BinaryReader
        Dim dsReport As DataSet
        Dim drBalanceSheet, drIncome As DataRow
        Dim stmResource As Stream
        Dim strSql As String = ""

        ''SalesBlank' */'
        strSql = " insert into tbodycol values(61904,30,'JBillCode','单据编号','',25,0,0,0,80)"
        PRunTransCmd(strSql)

        strSql = "alter view VPosCollectList " & _
               "               as     SELECT TPosCollectList.JID,JBillCode ,TPosCollectList.JBillDate, TPosCollectList.JDeptID, " & _
               "          TDepartment.JClassCode AS JDeptCode, " & _
               "          TDepartment.JClassName AS JDeptName, TPosCollectList.JMachineID, " & _
               "          TPosCollectList.JInputrID, TUser.JUserCode, TUser.JUserName, " & _
               "          TPosCollectList.JSettlementID, ISNULL(TPosSettlement.JClassCode, '') " & _
               "          AS JSettlementCode, ISNULL(TPosSettlement.JClassName, '团购回扣') " & _
               "          AS JSettlementName, TPosCollectList.JCreditCardNO, TPosCollectList.JBillAmt," & _
                "          case  JSaleType when 0 then'售货'when 1 then '售卡'when 2 then '充值' else '' end as JSaleTypeName " & _
               "           FROM (" & _
               "          SELECT TPosBill.JID,JBillCode=JSequenceID, TPosBill.JBillDate, TStock.JDeptID, TPosBill.JMachineID, " & _
               "                  TPosBill.JInputrID, JSettlementID = 1, JCreditCardNO = '', " & _
               "                  JBillAmt = TPosBill.JBillAmt - round(TPosBill.JBillAmt * TPosBill.JCommissionRate, " & _
               "                    2) - isnull(TmpPosCollectGrid.JCollectAmt, 0.0),JSaleType =0 " & _
               "             FROM TPosBill LEFT OUTER JOIN " & _
               "                       (SELECT JBillID, JCollectAmt = SUM(JCollectAmt) " & _
               "                      FROM TPosCollectGrid " & _
               "                      GROUP BY JBillID) AS TmpPosCollectGrid ON " & _
               "                  TmpPosCollectGrid.JBillID = TPosBill.JID " & _
               "             LEFT OUTER JOIN " & _
               "             TStock ON TStock.JID = TPosBill.JStockID " & _
               "          WHERE TPosBill.JBillAmt - round(TPosBill.JBillAmt * TPosBill.JCommissionRate, 2) " & _
               "                  - isnull(TmpPosCollectGrid.JCollectAmt, 0.0) <> 0 " & _
               "             UNION ALL " & _
               "             SELECT TPosBill.JID,JBillCode=JSequenceID, TPosBill.JBillDate, TStock.JDeptID, TPosBill.JMachineID, " & _
               "                  TPosBill.JInputrID, JSettlementID = 0, JCreditCardNO = '', " & _
               "                  JBillAmt = round(TPosBill.JBillAmt * TPosBill.JCommissionRate, 2),JSaleType =0 " & _
               "             FROM TPosBill " & _
               "             LEFT OUTER JOIN " & _
               "             TStock ON TStock.JID = TPosBill.JStockID " & _
               "          WHERE round(TPosBill.JBillAmt * TPosBill.JCommissionRate, 2) <> 0 " & _
               "             UNION ALL " & _
               "             SELECT JID = TPosBillHist.JBillID,JBillCode=JSequenceID, TPosBillHist.JBillDate, TStock.JDeptID, " & _
               "                  TPosBillHist.JMachineID, TPosBillHist.JInputrID, JSettlementID = 1, " & _
               "                  JCreditCardNO = '', " & _
               "                  JBillAmt = TPosBillHist.JBillAmt - round(TPosBillHist.JBillAmt * TPosBillHist.JCommissionRate, " & _
               "                    2) - isnull(TmpPosCollectGridHist.JCollectAmt, 0.0),JSaleType =0 " & _
               "             FROM TPosBillHist LEFT OUTER JOIN " & _
               "                       (SELECT JBillID, JCollectAmt = SUM(JCollectAmt) " & _
               "                      FROM TPosCollectGridHist " & _
               "                      GROUP BY JBillID) AS TmpPosCollectGridHist ON " & _
               "                  TmpPosCollectGridHist.JBillID = TPosBillHist.JBillID " & _
               "           LEFT OUTER JOIN " & _
               "             TStock ON TStock.JID = TPosBillHist.JStockID " & _
               "          WHERE TPosBillHist.JBillAmt - round(TPosBillHist.JBillAmt * TPosBillHist.JCommissionRate, " & _
               "                    2) - isnull(TmpPosCollectGridHist.JCollectAmt, 0.0) <> 0 " & _
               "             UNION ALL " & _
               "             SELECT JID = TPosBillHist.JBillID, JBillCode=JSequenceID,TPosBillHist.JBillDate, TStock.JDeptID, " & _
               "                  TPosBillHist.JMachineID, TPosBillHist.JInputrID, JSettlementID = 0, " & _
               "                  JCreditCardNO = '', " & _
               "                  JBillAmt = round(TPosBillHist.JBillAmt * TPosBillHist.JCommissionRate, 2),JSaleType =0 " & _
               "             FROM TPosBillHist " & _
               "            LEFT OUTER JOIN " & _
               "             TStock ON TStock.JID = TPosBillHist.JStockID " & _
               "           WHERE round(TPosBillHist.JBillAmt * TPosBillHist.JCommissionRate, 2) " & _
               "                  <> 0 " & _
               "             UNION ALL " & _
               "             SELECT TPosBill.JID, JBillCode=JSequenceID,TPosBill.JBillDate,TStock.JDeptID, TPosBill.JMachineID, " & _
               "                  TPosBill.JInputrID, TPosCollectGrid.JSettlementID, " & _
               "                  TPosCollectGrid.JCreditCardNO, JBillAmt = TPosCollectGrid.JCollectAmt,JSaleType =0 " & _
               "             FROM TPosCollectGrid LEFT OUTER JOIN " & _
               "                   TPosBill ON TPosBill.JID = TPosCollectGrid.JBillID " & _
               "           LEFT OUTER JOIN " & _
               "            TStock ON TStock.JID = TPosBill.JStockID " & _
               "           UNION ALL " & _
               "             SELECT JID = TPosBillHist.JBillID,JBillCode=JSequenceID,TPosBillHist.JBillDate, TStock.JDeptID, " & _
               "                  TPosBillHist.JMachineID, TPosBillHist.JInputrID, " & _
               "                  TPosCollectGridHist.JSettlementID, TPosCollectGridHist.JCreditCardNO, " & _
               "                  JBillAmt = TPosCollectGridHist.JCollectAmt,JSaleType =0 " & _
               "             FROM TPosCollectGridHist LEFT OUTER JOIN " & _
               "                   TPosBillHist ON TPosBillHist.JBillID = TPosCollectGridHist.JBillID " & _
               "            LEFT OUTER JOIN " & _
               "             TStock ON TStock.JID = TPosBillHist.JStockID "


        strSql = strSql & _
        "           UNION all  " & _
        "            select TSaveCardSaleBill.JID,TSaveCardSaleBill.JBillCode,JBillDate, JDeptID ,JMachineID = 0,JInputrID, " & _
        "                TSaveCardSaleCollGrid.JSettlementID, JCreditCardNO='',TSaveCardSaleCollGrid.JCollectAmt as JBillAmt, " & _
        "                JSaleType =1 " & _
        "             from TSaveCardSaleBill     " & _
        "                 left outer join TSaveCardSaleCollGrid on " & _
        "                 TSaveCardSaleCollGrid.JBillID = TSaveCardSaleBill.JID " & _
        "           UNION All " & _
        "           select TSaveBill.JID,JBillCode,JBillDate, JDeptID,JMachineID=0,JInputrID, " & _
        "           TSaveCollectGrid.JSettlementID,JCreditCardNO='',TSaveCollectGrid.JCollectAmt as JBillAmt,JSaleType=2 " & _
        "           from TSaveBill  " & _
        "           Left Outer Join  " & _
        "           TSaveCollectGrid ON TSaveCollectGrid.JBillID=TSaveBill.JID " & _
        "           ) " & _
        "           TPosCollectList " & _
        " LEFT OUTER JOIN " & _
        "           TDepartment ON TDepartment.JID = TPosCollectList.JDeptID LEFT OUTER JOIN " & _
        "           TUser ON TUser.JID = TPosCollectList.JInputrID LEFT OUTER JOIN" & _
        "           TPosSettlement ON TPosSettlement.JID = TPosCollectList.JSettlementID  " & _
        "     "
        PRunTransCmd(strSql)


        ''PosAdjuest' */'
        If PSelectDSWithTransByCmd("SELECT * FROM syscolumns WHERE NAME = 'JMultiUnitID' AND id IN (SELECT id FROM sysobjects WHERE NAME = 'TPosAdjGrid')").Tables(0).Rows.Count = 0 Then
            strSql = "ALTER TABLE TPosAdjGrid ADD JMultiUnitID INT "
            PRunTransCmd(strSql)

            strSql = "UPDATE TPosAdjGrid SET JMultiUnitID=0 "
            PRunTransCmd(strSql)
        End If

        strSql = " alter VIEW  VPosAdjGrid    " & _
            " as select      " & _
            "TPosAdjGrid.JID,TPosAdjGrid.JBillID,    " & _
            " TPosAdjGrid.JGoodsID,TGoods.JGoodsCode,    " & _
            " TGoods.JGoodsName,TGoods.JBarCode,    " & _
            " TGoods.JModel, JUnit=case JMultiUnitID when 0 then TGoods.JUnit ELSE TMultiUnit.JUnit end, " & _
            "JTransRate=case JMultiUnitID when 0 then 1 ELSE TMultiUnit.JTransRate end, " & _
            "TPosAdjGrid.JMultiUnitID, " & _
            "TPosAdjGrid.JPointSalePrice,    " & _
            " TPosAdjGrid.JNewPointSalePrice,    " & _
            " TPosAdjGrid.JSale3Price,    " & _
            " TPosAdjGrid.JNewSale3Price,   " & _
            "TPosAdjGrid.JSale4Price,    " & _
            " TPosAdjGrid.JNewSale4Price,   " & _
            "TPosAdjGrid.JSale5Price,    " & _
            " TPosAdjGrid.JNewSale5Price,   " & _
            "TPosAdjGrid.JSale6Price,    " & _
            " TPosAdjGrid.JNewSale6Price,   " & _
            "TPosAdjGrid.JSale7Price,    " & _
            " TPosAdjGrid.JNewSale7Price,    " & _
            " TPosAdjGrid.JWholesalePrice,    " & _
            " TPosAdjGrid.JNewWholesalePrice,   " & _
            "TPosAdjGrid.JRefCostPrice,   " & _
            "TPosAdjGrid.JNewRefCostPrice,   " & _
            "TPosAdjGrid.JMemo,    " & _
            " TPosAdjGrid.JOrderID from TPosAdjGrid    " & _
            " left outer join TGoods on TGoods.JID=TPosAdjGrid.JGoodsID" & _
            " left outer join TMultiUnit on TMultiUnit.JID=TPosAdjGrid.JMultiUnitID    " & _
            "    "
        PRunTransCmd(strSql)

        strSql = "alter PROCEDURE CPosPriceAdjust        " & _
                        "(	@iAdjustType	int,        " & _
                        "	@iBillID	bigint,        " & _
                        "        @iDeptID        bigint        " & _
                        ")        " & _
                "AS	          " & _
                        "Declare @GoodsID	int        " & _
                        "Declare @MultiunitID	int        " & _
                        "Declare @PointSalePrice decimal(16,8)        " & _
                        "Declare @Sale3Price decimal(16,8)        " & _
                        "Declare @Sale4Price decimal(16,8)        " & _
                        "Declare @Sale5Price decimal(16,8)        " & _
                        "Declare @Sale6Price decimal(16,8)        " & _
                        "Declare @Sale7Price decimal(16,8)        " & _
                        "Declare @RefCostPrice decimal(16,8)        " & _
                        "Declare @WholesalePrice decimal(16,8)        " & _
                        "Select @GoodsID	=0     " & _
                        "Select @MultiunitID	=0        " & _
                        "Select @PointSalePrice	=0.0        " & _
                        "Select @Sale3Price	=0.0        " & _
                        "Select @Sale4Price	=0.0        " & _
                        "Select @Sale5Price	=0.0       " & _
                        "Select @Sale6Price	=0.0        " & _
                        "Select @Sale7Price	=0.0       " & _
                        "Select @RefCostPrice	=0.0        " & _
                        "Select @WholesalePrice	=0.0       " & _
                        "if @iAdjustType=0        " & _
                        "begin " & _
                        "        	Set Nocount On        	" & _
                        "        Declare TPosAdjGrid_Cursor Cursor for         " & _
                        "         Select JGoodsID,JMultiunitID,JNewPointSalePrice,JNewSale3Price,JNewSale4Price,JNewSale5Price,JNewSale6Price,JNewSale7Price,JNewRefCostPrice,JNewWholesalePrice From TPosAdjGrid               " & _
                        "       Where JBillID=@iBillID        	" & _
                        "Open TPosAdjGrid_Cursor        	" & _
                        "Fetch Next From TPosAdjGrid_Cursor         " & _
                        "  into @GoodsID,@MultiunitID,@PointSalePrice,@Sale3Price,@Sale4Price,@Sale5Price,@Sale6Price,@Sale7Price,@RefCostPrice,@WholesalePrice       " & _
                        "	While @@Fetch_STATUS=0        	" & _
                        "begin             " & _
                        "	If  exists(Select JID From TGoodsPrice Where JDeptID=@iDeptID and JGoodsID=@GoodsID and JMultiUnitID=@MultiunitID) " & _
                        "	    begin             " & _
                        "       Update TGoodsPrice set JPointSalePrice=@PointSalePrice,JSale3Price=@Sale3Price,JSale4Price=isnull(@Sale4Price,JSale4Price)," & _
                        "       JSale5Price=isnull(@Sale5Price,JSale5Price),JSale6Price=isnull(@Sale6Price,JSale6Price),JSale7Price=isnull(@Sale7Price,JSale7Price),JRefCostPrice=isnull(@RefCostPrice,JRefCostPrice),JWholesalePrice=isnull(@WholesalePrice,JWholesalePrice)              " & _
                        "            where JDeptID=@iDeptID and JGoodsID=@GoodsID and JMultiUnitID=@MultiunitID               " & _
                        "     end                " & _
                        "else " & _
                        "                    begin                " & _
                        "    Insert into TGoodsPrice(JGoodsID,JMultiunitID,JDeptID,JPointSalePrice,JSale3Price,JSale4Price" & _
                        ",JSale5Price,JSale6Price,JSale7Price,JRefCostPrice,JWholesalePrice)" & _
                        "                   values(@GoodsID,@MultiunitID,@iDeptID,@PointSalePrice,@Sale3Price,@Sale4Price,@Sale5Price,@Sale6Price,@Sale7Price,@RefCostPrice,@WholesalePrice)                 " & _
                        "    end " & _
                        "   Fetch Next From TPosAdjGrid_Cursor " & _
                        "     into @GoodsID,@MultiunitID,@PointSalePrice,@Sale3Price,@Sale4Price,@Sale5Price,@Sale6Price,@Sale7Price,@RefCostPrice,@WholesalePrice       " & _
                        "	end        	" & _
                        "Close TPosAdjGrid_Cursor        	" & _
                        "Deallocate TPosAdjGrid_Cursor        	" & _
                        "Set Nocount Off        end        " & _
                        "if @iAdjustType=1        begin " & _
                        "          Set Nocount On        	" & _
                        "Declare TPosAdjGrid_Cursor Cursor for        " & _
                        "          Select JGoodsID,JMultiunitID,JNewPointSalePrice,JNewSale3Price,JNewSale4Price,JNewSale5Price,JNewSale6Price,JNewSale7Price,JNewRefCostPrice,JNewWholesalePrice From TPosAdjGrid              " & _
                        "        Where JBillID=@iBillID        	" & _
                        "Open TPosAdjGrid_Cursor        	" & _
                        "Fetch Next From TPosAdjGrid_Cursor         " & _
                        "  into @GoodsID,@MultiunitID,@PointSalePrice,@Sale3Price,@Sale4Price,@Sale5Price,@Sale6Price,@Sale7Price,@RefCostPrice,@WholesalePrice       " & _
                        "	While @@Fetch_STATUS=0        	" & _
                        "begin " & _
                        "		IF @MultiunitID =0     	" & _
                        "		  Update TGoods Set JPointSalePrice=@PointSalePrice,JSale3Price=@Sale3Price,JSale4Price=isnull(@Sale4Price,JSale4Price)," & _
                        "  JSale5Price=isnull(@Sale5Price,JSale5Price),JSale6Price=isnull(@Sale6Price,JSale6Price),JSale7Price=isnull(@Sale7Price,JSale7Price),JRefCostPrice=isnull(@RefCostPrice,JRefCostPrice),JWholesalePrice=isnull(@WholesalePrice,JWholesalePrice)              " & _
                        "   where JID=@GoodsID        	" & _
                        "		ELSE " & _
                        "           Update TMultiUnit Set JPointSalePrice=@PointSalePrice,JSale3Price=@Sale3Price,JSale4Price=isnull(@Sale4Price,JSale4Price)," & _
                        "  JSale5Price=isnull(@Sale5Price,JSale5Price),JSale6Price=isnull(@Sale6Price,JSale6Price),JSale7Price=isnull(@Sale7Price,JSale7Price),JRefCostPrice=isnull(@RefCostPrice,JRefCostPrice),JWholesalePrice=isnull(@WholesalePrice,JWholesalePrice)              " & _
                        "   where JID=@MultiunitID                                    " & _
                        "       Fetch Next From TPosAdjGrid_Cursor              " & _
                        "   into @GoodsID,@MultiunitID,@PointSalePrice,@Sale3Price,@Sale4Price,@Sale5Price,@Sale6Price,@Sale7Price,@RefCostPrice,@WholesalePrice       " & _
                        "	end        	" & _
                        "Close TPosAdjGrid_Cursor        	" & _
                        "Deallocate TPosAdjGrid_Cursor        	" & _
                        "Set Nocount Off        end    "
        PRunTransCmd(strSql)

        ''AverageCostPrice ' */'
        strSql = "alter  proc CCostPriceForAvg (@sMachineCode varchar(100)='',@sDeptID varchar(8000)='', " & _
                                "@sGoodsID varchar(8000)='',@sFields varchar(8000)='', " & _
                                "@sBeginYM int=0,@sEndYM int=0)           as  " & _
                            "     " & _
                            "    SET NOCOUNT ON     " & _
                            "   declare @sSeleCon varchar(8000)     " & _
                            "   declare @sSeleCon2 varchar(8000)     " & _
                            "   declare @sSql varchar(8000)     " & _
                            "   declare @sBuildTable varchar(100)     " & _
                            "   set @sSeleCon=''     " & _
                            "   set @sSeleCon2=''     " & _
                            "   if @sDeptID<>'' and @sDeptID<>'0' " & _
                            "         begin  "
        strSql = strSql & "   declare @sSql1 nvarchar(4000) " & _
                            "declare @sTmpDeptID varchar(8000) " & _
                            "set @sTmpDeptID='' " & _
                            "set @sSql1=' " & _
                            "set @sTmp='''' " & _
                            "  " & _
                            "select @sTmp=@sTmp +convert(varchar(100), JID)+'','' from  tdepartment where JIndieDeptID in  " & _
                            "  ( " & _
                            " select JIndieDeptID from tdepartment where jid in ('+ @sDeptID+'))' " & _
                            " exec sp_executesql @sSql1,N'@sTmp varchar(4000) output',@sTmpDeptID output " & _
                            "if len(@sTmpDeptID)>0 " & _
                            "   begin " & _
                            "   set @sTmpDeptID=substring(@sTmpDeptID,1,len(@sTmpDeptID)-1)                 " & _
                            "set @sDeptID=@sTmpDeptID " & _
                            "   end " & _
                            "             "
        strSql = strSql & _
                            "   set @sSeleCon=' and JDeptID in ('+@sDeptID+')'     " & _
                            "         end    " & _
                            " if @sGoodsID<>'' and @sGoodsID<>'0'   " & _
                            "   set @sSeleCon=@sSeleCon+' and JGoodsID in (' +@sGoodsID +')'     " & _
                            "   if @sSeleCon<>''   " & _
                            "      set @sSeleCon2 =' Where ' + right(@sSeleCon,len(@sSeleCon)-4)     " & _
                            "  if @sMachineCode<>''   " & _
                            "       begin  " & _
                            "        set @sBuildTable='tmp' + @sMachineCode+ 'CostPrice'     " & _
                            "       " & _
                            "       exec('if exists(select * from sysobjects where name =''' + @sBuildTable +''') " & _
                            "                drop table ' + @sBuildTable)     " & _
                            "    end   " & _
                            "    exec('select JYear=0,JMonth=0,JIndieDeptID=0,JDeptID=0,JGoodsID=0,JCostPrice=convert(decimal(18,6),0.0 )   " & _
                            "   into '+ @sBuildTable +'   from tstockacchist where jid=-1')     " & _
                            "    " & _
                            "  if @sFields=''     " & _
                            "         set @sFields='JYear=isnull(TmpIndieDeptCost.JYear,@iYear)," & _
                            " JMonth=isnull(TmpIndieDeptCost.JMonth,@iMonth),                 " & _
                            "TmpDeptGoods.JIndieDeptID,TmpDeptGoods.JDeptID,TmpDeptGoods.JGoodsID, " & _
                            "                JCostPrice=case when TmpIndieDeptCost.JCostPrice is null " & _
                            "              then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice)  " & _
                            "               when TmpIndieDeptCost.JCostPrice=0 then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice) " & _
                            "               else TmpIndieDeptCost.JCostPrice end'     " & _
                            "" & _
                            "    declare @iCurYear int " & _
                            "    declare @iCurMonth int    " & _
                            " select @iCuryear=jpara from tsystempara where jid=41006   " & _
                            " select @iCurmonth=jpara from tsystempara where jid=41007  " & _
                            " if ((@iCuryear*100+@iCurmonth)>=@sBeginYM and (@iCuryear*100+@iCurmonth)<=@sEndYM) or @sEndYM='0' " & _
                            " begin  "
        strSql = strSql & _
                            "  set @sSql= '    " & _
                            "   	declare @iYear int   " & _
                            "   	declare @iMonth int   " & _
                            "   	select @iyear=jpara from tsystempara where jid=41006    " & _
                            "   	select @imonth=jpara from tsystempara where jid=41007        " & _
                            "         insert into ' + @sBuildTable+ '    " & _
                            "   	 select     " & _
                            "     '+@sFields+'     " & _
                            "    	 from      " & _
                            "   	  (select VDeptRelation.JIndieDeptID,VDeptRelation.JDeptID,     " & _
                            "   	  JGoodsID=TGoods.JID,TGoods.JRefCostPrice     " & _
                            "   	  from TGoods,VDeptRelation '+replace(@sSeleCon2,'JGoodsID','JID')+ ' )     " & _
                            "   	  as TmpDeptGoods " & _
                            "                   left outer join  " & _
                            "                      (select VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID, " & _
                            "                      JCostPrice=case sum(VSeleRecord.JCostQty) when 0 then 0.0  " & _
                            "                     else round(sum(VSeleRecord.JCostAmt)/sum(VSeleRecord.JCostQty),6) end   " & _
                            "                from " & _
                            "                  (select JYear,JMonth,JDeptID,JGoodsID,JOpenQty as JCostQty,JOpenAmt as JCostAmt    " & _
                            "                 		from TStockAcc where JYear*100+JMonth =@iyear *100+@imonth '+@sSeleCon  +'" & _
                            "                          union all   " & _
                            "               		select JYear=year(b.JBillDate),JMonth=month(b.JBillDate),              " & _
                            "              		JDeptID =case b.JBillType when 1216 then JSecondDeptID else b.JDeptID end,            " & _
                            "                g.JGoodsID, JCostQty=case b.JBillType               " & _
                            "                     when 1401 then 0 else case JMultiUnitID when 0 then JGridQty else  JGridQty*JTransRate end end,     " & _
                            "        		JCostAmt=round(g.JGridAmt/(1+g.JTaxRate),2)+g.JSharedFeeAmt      " & _
                            "             		from TStockIOBill b     " & _
                            "              	left outer join TStockIOGrid g on g.JBillID=b.JID       " & _
                            "          	where b.JUseID>=0 and (b.JBillType in (1102,1104,1106,1401,1108,1216)or (b.JBillType in (1101,1299)                 " & _
                            "              		and b.JDeptID in  (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))                 " & _
                            "              		and year(b.JBillDate)*100+month(b.JBillDate)=(@iyear *100+@imonth)     " & _
                            "             		and b.JPurchSaleMethod not in (4002,5002) ' +@sSeleCon + '          " & _
                            "             union all   " & _
                            "                            select JYear=year(b.JBillDate),              " & _
                            "              		JMonth=month(b.JBillDate), b.JDeptID,b.JGoodsID,      " & _
                            "              		JCostQty=b.JStrucQty,JCostAmt=b.JBillAmt                 " & _
                            "              		from TConstructionBill b               " & _
                            "                        where b.JUseID>=0 and b.JBillType in (1110) " & _
                            "              		and year(b.JBillDate)*100+month(b.JBillDate)               " & _
                            "              		=@iyear *100+@imonth ' +@sSeleCon  +'        " & _
                            "        		    union all                 " & _
                            "              		select JYear=year(b.JBillDate),JMonth=month(b.JBillDate),                 " & _
                            "              		TStock.JDeptID,g.JGoodsID, JCostQty=g.JGridQty, " & _
                            "       		      JCostAmt=g.JGridAmt                 " & _
                            "              		from TConstructionGrid g" & _
                            "              		left outer join TConstructionBill b on b.JID=g.JBillID                 " & _
                            "              		left outer join TStock on TStock.JID=g.JStockID where b.JUseID>=0                 " & _
                            "              		and b.JBillType in (1210)  " & _
                            "              		and year(b.JBillDate)*100+month(b.JBillDate)                 " & _
                            "              		=@iyear *100+@imonth  ' +replace(replace(@sSeleCon,'JDeptID','TStock.JDeptID'),'JGoodsID','g.JGoodsID')  +'        " & _
                            "        		    union all               " & _
                            "              		select JYear=year(b.JBillDate),JMonth=month(b.JBillDate),              " & _
                            "              		b.JDeptID,g.JGoodsID,JCostQty=0.0,JCostAmt=g.JGridAmt       " & _
                            "      		        from TAdjBill b    " & _
                            "                 left outer join TAdjGrid g on g.JBillID=b.JID       " & _
                            "                          where b.JUseID>=0  " & _
                            "              		and b.JBillType = 1404 and b.JInventType=1 and year(b.JBillDate)*100+month(b.JBillDate)               " & _
                            "              		=@iyear *100+@imonth '+ @sSeleCon  +'      " & _
                            "                  ) " & _
                            "                  as VSeleRecord     " & _
                            "                  left outer join VDeptRelation on VDeptRelation.JDeptID=VSeleRecord.JDeptID " & _
                            "                  group by VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID) " & _
                            "                  as TmpIndieDeptCost  "
        strSql = strSql & _
                            "       	        on TmpIndieDeptCost.JIndieDeptID=TmpDeptGoods.JIndieDeptID " & _
                            "            	        and TmpIndieDeptCost.JGoodsID=TmpDeptGoods.JGoodsID  " & _
                            "       	        left outer join  " & _
                            "        	        	(select JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID,     " & _
                            "       	        		JStockPrice=round(avg(JStockPrice),6)  from TStockAcc   " & _
                            "       	        		left outer join VDeptRelation on VDeptRelation.JDeptID=TStockAcc.JDeptID      " & _
                            "       	        		group by JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID)   " & _
                            "       	        	as TStockAcc      " & _
                            "       	        	on TStockAcc.JYear=TmpIndieDeptCost.JYear and TStockAcc.JMonth=TmpIndieDeptCost.JMonth  " & _
                            "       	        	and TStockAcc.JIndieDeptID=TmpDeptGoods.JIndieDeptID and TStockAcc.JGoodsID=TmpDeptGoods.JGoodsID '   " & _
                            "  exec(@sSql)  " & _
                            "  end    " & _
                            "  if @sBeginYM<>0 and @sEndYM <>0 and @sBeginYM<(@iCuryear*100+@iCurmonth)  " & _
                            "             begin  " & _
                            "               if len(@sSeleCon2)=0  " & _
                            "                 begin  " & _
                            "                    set @sSeleCon2=' where (JYear *100+JMonth) >= '+ convert(varchar(6),@sBeginYM) " & _
                            "          +' and (JYear *100+JMonth) <='+ convert(varchar(6),@sEndYM)  " & _
                            "                end    " & _
                            "               else  " & _
                            "                  begin " & _
                            "                  set @sSeleCon2=replace(@sSeleCon2,'JDeptID','TStockAccHist.JDeptID') +   " & _
                            "          ' and (JYear *100+JMonth) >= '+ convert(varchar(6),@sBeginYM)  " & _
                            "                 +' and (JYear *100+JMonth) <='+ convert(varchar(6),@sEndYM)  " & _
                            "                 end     " & _
                            "         set @sSql=' insert into ' +@sBuildTable +' " & _
                            "                 select distinct TStockAccHist.JYear,TStockAccHist.JMonth,VDeptRelation." & _
                            "JIndieDeptID,TStockAccHist.JDeptID,TStockAccHist.JGoodsID, " & _
                            "                  JCostPrice=TStockAccHist.JStockPrice " & _
                            "                 from TStockAccHist     " & _
                            "                 left outer join VDeptRelation on VDeptRelation.JDeptID=TStockAccHist.JDeptID  " & _
                            "                 '+ @sSeleCon2  " & _
                            "          exec (@sSql)  " & _
                            "  end"
        PRunTransCmd(strSql)

        strSql = "alter proc CPosBillListCount (@sMachineCode varchar(100)='a1',@Fields varchar(8000)=' * ',                                            @GroupFields varchar(5000)='',                                            @Con varchar(8000)='',@OrderByCon varchar(5000)='',@DateCon varchar(5000)='',                                            @iNeedCost int=0,@sDeptID varchar(8000)='',                                             @sGoodsID varchar(8000)='',@iDispColor int =0,@sBeginYM int,                                               @sEndYM int)                  as                   set nocount on                   declare @sql varchar(8000)                  declare @sIntoTable varchar(100)                  declare @sCorePosTable varchar(100)                  declare @sExtandFields varchar(8000)                  declare @sColorFields varchar(8000)                  declare @sLeftOuterStr varchar(8000)                  declare @sCostTableName varchar(200)                  declare @AddSql varchar(8000)                  set @AddSql=''                  " & _
            "set @sIntoTable ='tmp'+@sMachineCode+'PosBillCount'                  exec('if exists(select * from sysobjects where name =''' + @sIntoTable +''')                             drop table ' + @sIntoTable)                  set @sCorePosTable ='tmp'+@sMachineCode+'CorePosBill'                  exec('if exists(select * from sysobjects where name =''' + @sCorePosTable +''')                             drop table ' + @sCorePosTable)                  if @iNeedCost=0                   begin                    set @sExtandFields=''                    set @sLeftOuterStr=''                   end                  else                   begin                        set @sCostTableName ='tmp' + @sMachineCode+ 'CostPrice'                       " & _
            "set @sExtandFields='JCostPrice=isnull(' + @sCostTableName+ '.JCostPrice,0),                                       	JCostAmt=isnull(round(' + @sCostTableName+ '.JCostPrice*a.JGridQty2,2),0),                                       	JGPAmt=round(case a.JGridQty when 0 then 0.0                                 else a.JGridAmt end/(1+a.JTaxRate),2)-                                          isnull(round(' + @sCostTableName+ '.JCostPrice*a.JGridQty2,2),0),JSingleGPPercent=0.0,'                                            set @sLeftOuterStr=' left outer join ' + @sCostTableName+ ' on TStock.JDeptID ='+@sCostTableName+'.JDeptID                                           and year(a.jbilldate) =' + @sCostTableName+ '.Jyear and month(a.jbilldate) =' + @sCostTableName+ '.JMonth and                                            a.JGoodsID =' + @sCostTableName+ '.JGoodsID '                       " & _
            "exec CCostPriceForAvg @sMachineCode=@sMachineCode,@sDeptID=@sDeptID,@sGoodsID=@sGoodsID,@sBeginYM=@sBeginYM,@sEndYM=@sEndYM                   end                   exec('select * into ' +@sCorePosTable +' from                   	(SELECT b.JID,JMachineID,JStockID,JInputrID,JSequenceID,JBillDate,JCustomID,JBillAmt,           	case when g.JHandleID > 0 then            		g.JHandleID            	else            		b.JHandleID            end as JHandleID,                  	       JMemo,JGridType,JTeamCode,JCommissionRate,b.JSupClientID,           	       JWithdrawID,JClientName,JClientAddress,JTakeMethod,                  	       JAccBillID,JSaleType,JWeather,JHighestTemp,JLowestTemp,JGoodsID,JGridQty,                  	       JGridQty2 = case g.JMultiUnitID when 0 then g.JGridQty                         	                   else g.JGridQty*g.JTransRate end,                   	       JGridAmt,JPointSalePrice, JPointSaleAmt=round(JGridQty*JPointSalePrice,2),                  	       JAuxAttID1,JAuxAttID2,JMultiUnitID,                  	       JTaxRate,JCRCID,JProductCode,JSettlementID,JSaveCardID,JCreditCardNO,                  	       JPriceAttID,JTransRate,g.JSupClientID as JGridSupClientID                   	from TPosBill b                   	left outer join TPosGrid g on b.JID=g.JBillID '+@DateCon +'                   	union all                  " & _
            "	SELECT b.JBillID as JID,JMachineID,JStockID,JInputrID,JSequenceID,JBillDate,JCustomID,JBillAmt,case            	when g.JHandleID > 0 then            		g.JHandleID            	else            		b.JHandleID            end as JHandleID,                  	       JMemo,JGridType,JTeamCode,JCommissionRate,b.JSupClientID,           	       JWithdrawID,JClientName,JClientAddress,JTakeMethod,                  	       JAccBillID,JSaleType,JWeather,JHighestTemp,JLowestTemp,JGoodsID,JGridQty,                  	       JGridQty2 = case g.JMultiUnitID when 0 then g.JGridQty                         	                   else g.JGridQty*g.JTransRate end,                   	       JGridAmt,JPointSalePrice, JPointSaleAmt=round(JGridQty*JPointSalePrice,2),                  	       JAuxAttID1,JAuxAttID2,JMultiUnitID,                  	       JTaxRate,JCRCID,JProductCode,JSettlementID,JSaveCardID,JCreditCardNO,                  	       JPriceAttID,JTransRate,g.JSupClientID as JGridSupClientID                    	from TPosBillHist b                   	left outer join TPosGridHist g on b.JBillID=g.JBillID' +@DateCon+') as a' )                  " & _
            "set @sql=                  'select a.JID,JBillDate,JBillCode = JSequenceID,TStock.JDeptID,JDeptCode=TDepartment.JClassCode,                  JDeptName=TDepartment.JClassName,JStockID,JStockCode=TStock.JClassCode,JStockName=TStock.JClassName,                   JMachineID, g.JClassID,                          JClassCode = isnull(TBasicSort.JClassCode, ''''),                          JClassName = isnull(TBasicSort.JClassName, ''''),                   a.JGoodsID,g.JGoodsCode, g.JGoodsName, g.JModel,                  g.JUnit,                   g.JSeasonID,                  g.JBrandID,            JBrandCode = isnull(TBrand.JClassCode, ''''),                          JBrandName = isnull(TBrand.JClassName, ''''),            g.JSex,                  g.JPlace,                  JAuxAttID1 = isnull(JAuxAttID1, 0),                       JAuxAttCode1=case JAuxAttID1 when 0 then '''' else TGoodsAuxAtt1.JClassCode end,                       jAuxAttName1=case JAuxAttID1 when 0 then '''' else TGoodsAuxAtt1.JClassName end,                        JAuxAttID2=isnull(a.JAuxAttID2,0),                             JAuxAttCode2=case JAuxAttID2 when 0 then '''' else TGoodsAuxAtt2.JClassCode end,                       jAuxAttName2=case JAuxAttID2 when 0 then '''' else TGoodsAuxAtt2.JClassName end,                       " & _
            "JPointSalePrice=case a.JTransRate when 0 then a.JPointSalePrice                                                        else a.JPointSalePrice/a.JTransRate end,                      JGridQty=case a.JTransRate when 0 then a.JGridQty                                  else a.JGridQty*a.JTransRate end,                   JGridPrice = case case a.JTransRate when 0 then a.JGridQty                                    else a.JGridQty*a.JTransRate end                                                   when 0 then 0.0 else round(a.JGridAmt/case                                    a.JTransRate when 0 then a.JGridQty                                                   else a.JGridQty*a.JTransRate end,2) end,                   a.JTaxRate,                      JNoTaxAmt=round(case a.JGridQty when 0 then 0.0                                   else a.JGridAmt end/(1+a.JTaxRate),2),                                     JTaxAmt=case a.JGridQty when 0 then 0.0 else a.JGridAmt end-                                             round(case a.JGridQty when 0 then 0.0                                  else a.JGridAmt end/(1+a.JTaxRate),2),                                    JGridAmt=case a.JGridQty when 0 then 0.0 else a.JGridAmt end,                    JPointSaleAmt,                              JPosDescAmt=0.0,                  '+@sExtandFields+'                                " & _
            "a.JInputrID, JUserCode, JUserName, a.JCustomID,                          JCustomCode= ISNULL(TMemberCard.JEmpCode, ''''),                   JCustomName= ISNULL(TMemberCard.JEmpName, ''''),                      a.JHandleID,                          JHandleCode=ISNULL(TEmployee.JEmpCode, ''''),                   JHandleName=ISNULL(TEmployee.JEmpName, ''''),                   JTeamCode,a.JMemo,JSaleType,                       a.JGridSupClientID as JSupClientID,                  JSupClientCode = isnull(TSupClient2.JSupClientCode,''''),                   JSupClientName = isnull(TSupClient2.JSupClientName,''''),                   g.JSupplyType,                   JSupplierID=g.JSupClientID,                     JSupplierCode=case g.JSupplyType when 0 then                                isnull(TSupClient.JSupClientCode,'''') else isnull(TmpSupplier.JClassCode,'''') end,               JSupplierName=case g.JSupplyType when 0 then                                isnull(TSupClient.JSupClientName,'''') else isnull(TmpSupplier.JClassName,'''') end,                   JWithdrawID,                          a.JPriceAttID                       into ' + @sIntoTable + '                    from                      '+@sCorePosTable +'                    as a                   " & _
            "left outer join TStock on a.JStockID =TStock.JID                  left outer join TDepartment on TDepartment.JID =TStock.JDeptID                  left outer join TGoods g on g.JID=a.JGoodsID                  left outer join TBasicSort on TBasicSort.JID=g.JClassID              left outer join TBrand on TBrand.JID=g.JBrandID            left outer join TUser on TUser.JID=a.JInputrID                  left outer join TMemberCard on TMemberCard.JID=a.JCustomID                  left outer join TEmployee on TEmployee.JID=a.JHandleID                  LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1 ON TGoodsAuxAtt1.JID = a.JAuxAttID1                   LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = a.JAuxAttID2                    left outer join TSupClient on TSupClient.JID=g.JSupClientID                                    left outer join TSupClient as TSupClient2 on TSupClient2.JID=a.JGridSupClientID                                      left outer join TDepartment as TmpSupplier on TmpSupplier.JID=g.JSupClientID  ' +                  @sLeftOuterStr                  exec(@sql)                  " & _
            "if @iDispColor=1                   begin                     declare  @cc nvarchar(4000)                       set @cc='declare @sTable varchar(50)                  	set @sTable='''+@sCorePosTable+'''                  	select @mySql=''''                  	select @mySql=@mySql+''                          ,[JGridQty''+convert(varchar(10),Jauxattid2)+'']                   =isnull(sum(case when JAuxAttID2 = ''+convert(varchar(10),JAuxAttID2)+'' then JGridQty end),0)''                  	from                               (select JAuxAttID2,jattorderid,sum(JGridQty) as JGridQty from '+@sCorePosTable+'                               left outer join TGoodsAuxAtt on TGoodsAuxAtt.JID = '+ @sCorePosTable +'.JAuxAttID2                               Where JAuxAttid2<>0                              group by JAuxAttID2,jattorderid)                               as a                  	group by JAuxattID2,jattorderid order by JAttOrderID '                       exec sp_executesql @cc,N'@mySql varchar(4000) output',@AddSql output                    end                 " & _
            "if CHARINDEX('jdeptcode',@GroupFields)>0 and @iNeedCost>0              begin                  declare @sDepartPosTable varchar(200)                  set @sDepartPosTable ='tmp'+@sMachineCode+'DepartPosBill'                      set @sql=' if exists(select * from sysobjects where name =''' + @sDepartPosTable +''') drop table ' + @sDepartPosTable                   exec (@sql)                  exec('Select ' + @Fields+',JDeptID,JCollectDiscAmt=convert(decimal(18,4),0),             JCollectDiscGPAmt=convert(decimal(18,4),0),JCollectDiscGPPercent=convert(decimal(18,4),0) '              +@AddSql  +' into '+ @sDepartPosTable +' from ' +@sIntoTable + ' '+ @Con +' '              + @GroupFields +',JDeptID '+@OrderByCon)                      " & _
            "set @sql='update ' +@sDepartPosTable +' set JCollectDiscAmt=isnull(b.JCollectDiscAmt,0),             JCollectDiscGPAmt=JGPAmt-isnull(b.JCollectDiscAmt,0)                               from ' +@sDepartPosTable +'                                left outer join (select JDeptID,sum(JCollectDiscAmt) as JCollectDiscAmt from                		(select b.JID,JStockID,JCollectAmt,JCollectDiscAmt=convert(decimal(18,4),JCollectAmt*JFillDisc)                		 from TPosCollectGrid g               		 left outer join TPosBill b on b.JID=g.JBillID               		 where JFillDisc <>0 and b.JID in (select JID from '+@sIntoTable +')               		 union all                		 select b.JBillID as JID,JStockID,JCollectAmt,JCollectDiscAmt=convert(decimal(18,4),JCollectAmt*JFillDisc)                		 from TPosCollectGridHist g               		 left outer join TPosBillHist b on b.JBillID=g.JBillID               		 where JFillDisc <>0 and b.JBillID in (select JID from '+@sIntoTable +')               		) as a                		left outer join TStock on a.JStockID =TStock.JID               		group by JDeptID) as b                             on '+@sDepartPosTable+'.JDeptID = b.JDeptID'                 exec (@sql)                 " & _
            "set @sql='select * from '+ @sDepartPosTable               end               else               set @sql='Select ' + @Fields +@AddSql  +' from ' +@sIntoTable + ' '+ @Con +' '+ @GroupFields +' '+@OrderByCon                   set @sql=@sql+' if exists(select * from sysobjects where name =''' + @sCorePosTable +''')                 drop table ' + @sCorePosTable                 set @sql=@sql+' if exists(select * from sysobjects where name =''' + @sIntoTable +''')                 drop table ' + @sIntoTable                 exec(@sql)     "
        PRunTransCmd(strSql)

        strSql = "if not exists(select * from tpospara where  JParaOrderID=55)  insert tpospara(JMachineID,JPara,JParaText,JParaOrderID) select JMachineID,JPara=0,  JParaText='', JParaOrderID=55 from tpospara group by JMachineID"
        PRunTransCmd(strSql)

        strSql = "IF NOT EXISTS(SELECT * FROM TPosPara WHERE JParaOrderID = 56) BEGIN 	INSERT TPosPara(JMachineID, JPara, JParaText, JParaOrderID) 	SELECT JMachineID, JPara = 0, JParaText = '', JParaOrderID = 56 FROM TPosPara GROUP BY JMachineID END "
        PRunTransCmd(strSql)

        strSql = "INSERT TUserFunc VALUES(1, 30187, 35010) INSERT TUserGroupFunc VALUES(1, 30187, 35010) INSERT TBasicSort SELECT '101', '订货', 0, 30187, 0, 0, 0.0, 0, 0 UNION ALL SELECT '102', '调货', 0, 30187, 0, 0, 0.0, 0, 0 UNION ALL SELECT '103', '加货', 0, 30187, 0, 0, 0.0, 0, 0 UNION ALL SELECT '104', '退货', 0, 30187, 0, 0, 0.0, 0, 0 UNION ALL SELECT '105', '报废', 0, 30187, 0, 0, 0.0, 0, 0 "
        PRunTransCmd(strSql)

        strSql = "ALTER TABLE TOrderBill ADD JFillType INT "
        PRunTransCmd(strSql)

        strSql = "UPDATE TOrderBill SET JFillType = 0 "
        PRunTransCmd(strSql)

        strSql = "ALTER TABLE TMetier ADD JParentID INT"
        PRunTransCmd(strSql)

        strSql = "UPDATE TMetier SET JParentID = ISNULL(m.JID, 0) FROM TMetier LEFT OUTER JOIN TMetier m ON m.JClassCode = TMetier.JParentCode "
        PRunTransCmd(strSql)

        strSql = "INSERT TUserFunc VALUES(1, 30185, 35010) INSERT TUserGroupFunc VALUES(1, 30185, 35010) "
        PRunTransCmd(strSql)

        strSql = "alter table TUserLog add JLoginIP varchar(100) "
        PRunTransCmd(strSql)

        strSql = "update TUserLog set JLoginIP = '0.0.0.0' "
        PRunTransCmd(strSql)

        strSql = "if exists(select * from sysobjects where name = 'VUserLog') drop view VUserLog "
        PRunTransCmd(strSql)

        strSql = "CREATE VIEW VUserLog AS  SELECT TUserLog.JID,        JUserCode = ISNULL(TUser.JUserCode, ''),        JUserName = ISNULL(TUser.JUserName, ''),        JDeptName = ISNULL(TDepartment.JClassName, ''),        TUserLog.JDeptID,        TUserLog.JUserID,        JLoginIP = ISNULL(TUserLog.JLoginIP, '0.0.0.0'),        TUserLog.JLoginTime,        TUserLog.JLogoutTime,        TUserLog.JSpecialExit FROM   TUserLog        LEFT OUTER JOIN TDepartment             ON  TUserLog.JDeptID = TDepartment.JID        LEFT OUTER JOIN TUser             ON  TUserLog.JUserID = TUser.JID "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)VALUES(1407,160,'JRefCostPrice','成本单价','成本单价',25,0,1,7,60)"
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)VALUES(1407,165,'JRefCostAmt','成本金额','成本金额',25,0,1,7,80)"
        PRunTransCmd(strSql)

        If PSelectDSWithTransByCmd("SELECT * FROM syscolumns WHERE NAME = 'JColorName' AND id IN (SELECT id FROM sysobjects WHERE NAME = 'tinventtablegrid')").Tables(0).Rows.Count = 0 Then
            strSql = "insert into tbodycol values (1403,110,'JColorName','颜色','物料属性',20,0,0,0,30) insert into tbodycol values (1407,110,'JColorName','颜色','物料属性',20,0,0,0,30) insert into tbodycol values (1408,110,'JColorName','颜色','物料属性',20,0,1,0,30) alter table tinventtablegrid  ADD JColorName VARCHAR(20) DEFAULT '' "
            PRunTransCmd(strSql)

            strSql = "update tinventtablegrid set JColorName='' "
            PRunTransCmd(strSql)
        End If

        strSql = "alter  view VInventTableGrid as          SELECT TGoods.JGoodsCode, TGoods.JGoodsName, TGoods.JModel, tInventTableGrid.JColorName,           JUnit=case when JMultiUnitID=0 then TGoods.JUnit else isnull(TMultiUnit.JUnit,'') end,                JBrandName =case when TBrand.JClassName is null then '' else TBrand.JClassName end,               JBarCode = case when JMultiUnitID=0 then TGoods.JBarCode else isnull(TMultiUnit.JBarCode,'') end,          TInventTableGrid.JID, TInventTableGrid.JBillID,                TInventTableGrid.JOrderID, TInventTableGrid.JGoodsID, TInventTableGrid.JAuxAttID1,                TInventTableGrid.JAuxAttID2,JMultiUnitID,TInventTableGrid.JTransRate,JMultiUnitText,            JAttOrderID = case when TGoodsAuxAtt2.JAttOrderID is null then 0 else TGoodsAuxAtt2.JAttOrderID end,                " & _
            "JAuxAttCode1 = CASE TInventTableGrid.JAuxAttID1 WHEN 0 THEN '' ELSE TGoodsAuxAtt1.JClassCode                END,                JAuxAttCode2 = CASE TInventTableGrid.JAuxAttID2 WHEN 0 THEN '' ELSE TGoodsAuxAtt2.JClassCode                END,                JAuxAttName1 = CASE TInventTableGrid.JAuxAttID1 WHEN 0 THEN '' ELSE TGoodsAuxAtt1.JClassName                END,                JAuxAttName2 = CASE TInventTableGrid.JAuxAttID2 WHEN 0 THEN '' ELSE TGoodsAuxAtt2.JClassName                END, TInventTableGrid.JBatchCode, TInventTableGrid.JProductiveDaten,                TInventTableGrid.JExpirationDaten, TGoods.JAuthorisationCode,                TGoods.JQualityPeriod, TInventTableGrid.JPointSalePrice,             TInventTableGrid.JStockQty,             JPointSaleStockAmt=TInventTableGrid.JPointSalePrice*TInventTableGrid.JStockQty,                          TInventTableGrid.JGridQty,              JPointSaleAmt=TInventTableGrid.JPointSalePrice*TInventTableGrid.JGridQty,             TInventTableGrid.JAdjQty,              TInventTableGrid.JUseID         " & _
            "FROM TInventTableGrid          LEFT OUTER JOIN TGoods ON TInventTableGrid.JGoodsID = TGoods.JID          LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1 ON TInventTableGrid.JAuxAttID1 = TGoodsAuxAtt1.JID          LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2 ON TInventTableGrid.JAuxAttID2 = TGoodsAuxAtt2.JID     LEFT OUTER JOIN TMultiUnit  on TInventTableGrid.JMultiUnitID= TMultiUnit.JID           LEFT OUTER JOIN TBrand ON TGoods.JBrandID = TBrand.JID   "
        PRunTransCmd(strSql)

        strSql = "alter  PROCEDURE CGoodsStock2            (	@sEndDate varchar(30)='2007-12-31',                     @sFields varchar(1000)='* ',                    @sCon varchar(1000)='',               @iStockID int =0          )            as             DECLARE @SQL     VARCHAR(7000)           declare @iPara6  int       declare @iPara7  int               IF EXISTS (SELECT name FROM tempdb..sysobjects                WHERE id = object_id('tempdb..#tmpGoodsStock'))             DROP table #tmpGoodsStock            begin        set @iPara6= (select JPara from TSystemPara where JID=41006 )*100          set @iPara7= (select JPara from TSystemPara where JID=41007)               " & _
            "select JDeptID,JStockID,JGoodsID,JCurOutQty=sum(JCurOutQty),JStockQty=sum(JStockQty),                      JNowQty=sum(JNowQty),JKeepQty=sum(JKeepQty),JEnsendQty=sum(JEnsendQty)   into #tmpGoodsStock                       from (                     select JDeptID,JStockID,JGoodsID,JCurOutQty=0.0,JStockQty=JOpenQty,JNowQty=JOpenQty,                          JKeepQty=0.0,JEnsendQty=JOpenQty                          from TStockAcc     where JStockID=@iStockID                union all                          " & _
            "select TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOGrid.JGoodsID,                          JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara                           from TSystemPara where JID=41006)*100+@iPara7                          then case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108)                          then 0.0 else case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end end else 0.0 end,                          JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara                           from TSystemPara where JID=41006)*100+@iPara7                          then case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108)                          then case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end                    else -case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end end else 0.0 end,                          " & _
            "JNowQty=case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108)                          then case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end                    else -case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end end,                          JKeepQty=0.0,                          JEnsendQty=case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108)                          then case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end                    else -case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end end                          from TStockIOBill                           left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID                          " & _
            "where TStockIOBill.JUseID>=0 and (TStockIOBill.JBillType                           in (1102,1103,1104,1106,1108,1202,1203,1204,1205,1216,1206,1208)                           or (TStockIOBill.JBillType in (1101,1199,1201,1299) and TStockIOBill.JDeptID                           in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))                          and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)                           in (@iPara6                          +@iPara7,                          @iPara6                          +@iPara7+case when @iPara7=12 then 89 else 1 end)                           and TStockIOBill.JPurchSaleMethod not in (4002,5002) and TStockIOBill.JBillDate<@sEndDate                        and JStockID=@iStockID                    union all                          " & _
            "select JDeptID=TStockIOBill.JSecondDeptID,JStockID=TStockIOBill.JMoveInStockID,                          TStockIOGrid.JGoodsID,JCurOutQty=0.0,                          JStockQty=case year(JBillDate)*100+month(JBillDate)                           when @iPara6                          +@iPara7                          then case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end else 0.0 end,                          JNowQty=case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end,                   JKeepQty=0.0,JEnsendQty=case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end                          from TStockIOBill                           left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID                          where TStockIOBill.JBillType in (1205,1216) and TStockIOBill.JUseID>=0                          and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)                           in (@iPara6                          +@iPara7,                          @iPara6                          +@iPara7+case when @iPara7=12 then 89 else 1 end)                         and TStockIOBill.JBillDate<@sEndDate                            and JMoveInStockID=@iStockID                   union all                        " & _
            "select TConstructionBill.JDeptID,TConstructionBill.JStockID,TConstructionBill.JGoodsID,                          JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara                           from TSystemPara where JID=41006)*100+@iPara7                          then case when TConstructionBill.JBillType in (1110) then 0.0                           else TConstructionBill.JStrucQty end else 0.0 end,                          JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara                           from TSystemPara where JID=41006)*100+@iPara7                          then case when TConstructionBill.JBillType in (1110) then TConstructionBill.JStrucQty                           else -TConstructionBill.JStrucQty end else 0.0 end,                          JNowQty=case when TConstructionBill.JBillType in (1110) then TConstructionBill.JStrucQty                           else -TConstructionBill.JStrucQty end,                          JKeepQty=0.0,                          JEnsendQty=case when TConstructionBill.JBillType in (1110) then TConstructionBill.JStrucQty                           else -TConstructionBill.JStrucQty end                          from TConstructionBill                           " & _
            "where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210)                           and year(TConstructionBill.JBillDate)*100+month(TConstructionBill.JBillDate)                           in (@iPara6                          +@iPara7,                          @iPara6                          +@iPara7+case when @iPara7=12 then 89 else 1 end)                         and TConstructionBill.JBillDate<@sEndDate                              and JStockID=@iStockID                  union all                         " & _
            "select TStock.JDeptID,TConstructionGrid.JStockID,TConstructionGrid.JGoodsID,                          JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara from TSystemPara                           where JID=41006)*100+@iPara7                          then case when TConstructionBill.JBillType in (1210) then 0.0                           else TConstructionGrid.JGridQty end else 0.0 end,                          JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara from TSystemPara                           where JID=41006)*100+@iPara7                          then case when TConstructionBill.JBillType in (1210) then TConstructionGrid.JGridQty                           else -TConstructionGrid.JGridQty end else 0.0 end,                          JNowQty=case when TConstructionBill.JBillType in (1210) then TConstructionGrid.JGridQty                           else -TConstructionGrid.JGridQty end,                          JKeepQty=0.0,                          JEnsendQty=case when TConstructionBill.JBillType in (1210) then TConstructionGrid.JGridQty                           else -TConstructionGrid.JGridQty end                          from TConstructionGrid                          left outer join TConstructionBill on TConstructionBill.JID=TConstructionGrid.JBillID                          left outer join TStock on TStock.JID=TConstructionGrid.JStockID                          " & _
            "where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210)                           and year(TConstructionBill.JBillDate)*100+month(TConstructionBill.JBillDate)                           in (@iPara6                          +@iPara7,                          @iPara6                          +@iPara7+case when @iPara7=12 then 89 else 1 end)                        and TConstructionBill.JBillDate<@sEndDate                             and TConstructionGrid.JStockID=@iStockID                       union all                       " & _
            "select TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOGrid.JGoodsID,                          JCurOutQty=0.0,JStockQty=0.0,JNowQty=0.0,JKeepQty=0.0,                          JEnsendQty=-case when case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate                    else tStockIOGrid.JGridQty end-isnull(VStockOutBill.JGridQty,0)<0 then 0                           else case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate                    else tStockIOGrid.JGridQty end-isnull(VStockOutBill.JGridQty,0) end                          from TStockIOBill                           left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID                          left outer join (select TStockIOBill.JUseID,TStockIOGrid.JGoodsID,                          JGridQty=sum(case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end)                          from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID                          group by TStockIOBill.JUseID,TStockIOGrid.JGoodsID,TStockIOBill.JBillType                          Having TStockIOBill.JBillType=1202)                          as VStockOutBill                          on VStockOutBill.JUseID=TStockIOBill.JID and VStockOutBill.JGoodsID=TStockIOGrid.JGoodsID                          " & _
            "where TStockIOBill.JBillType in (1201) and TStockIOBill.JUseID>=0                          and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1)                         and TStockIOBill.JBillDate<@sEndDate                           and JStockID=@iStockID                       union all                          " & _
            "select TStock.JDeptID,TPosBill.JStockID,TPosGrid.JGoodsID,                          JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara                           from TSystemPara where JID=41006)*100+@iPara7                          then case TPosGrid.JMultiUnitID when 0 then TPosGrid.JGridQty                           else TPosGrid.JGridQty*TPosGrid.JTransRate end else 0.0 end,                          JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara                           from TSystemPara where JID=41006)*100+@iPara7                          then case TPosGrid.JMultiUnitID when 0 then -TPosGrid.JGridQty                           else -TPosGrid.JGridQty*TPosGrid.JTransRate end else 0.0 end,                          JNowQty=case TPosGrid.JMultiUnitID when 0 then -TPosGrid.JGridQty                           else -TPosGrid.JGridQty*TPosGrid.JTransRate end,                          JKeepQty=0.0,                          JEnsendQty=case TPosGrid.JMultiUnitID when 0 then -TPosGrid.JGridQty                           else -TPosGrid.JGridQty*TPosGrid.JTransRate end                          from TPosBill                          left outer join TPosGrid on TPosGrid.JBillID=TPosBill.JID                          left outer join TStock on TPosBill.JStockID=TStock.JID                          where year(TPosBill.JBillDate)*100+month(TPosBill.JBillDate)                           >=@iPara6                          +@iPara7 and TPosBill.JBillDate<@sEndDate                         and JStockID=@iStockID                       union all                          " & _
            "select TStock.JDeptID,TPosBillHist.JStockID,TPosGridHist.JGoodsID,                          JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara                           from TSystemPara where JID=41006)*100+@iPara7                          then case TPosGridHist.JMultiUnitID when 0 then TPosGridHist.JGridQty                           else TPosGridHist.JGridQty*TPosGridHist.JTransRate end else 0.0 end,                          JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara                           from TSystemPara where JID=41006)*100+@iPara7                          then case TPosGridHist.JMultiUnitID when 0 then -TPosGridHist.JGridQty                           else -TPosGridHist.JGridQty*TPosGridHist.JTransRate end else 0.0 end,                          JNowQty=case TPosGridHist.JMultiUnitID when 0 then -TPosGridHist.JGridQty                           else -TPosGridHist.JGridQty*TPosGridHist.JTransRate end,                          JKeepQty=0.0,                          JEnsendQty=case TPosGridHist.JMultiUnitID when 0 then -TPosGridHist.JGridQty                           else -TPosGridHist.JGridQty*TPosGridHist.JTransRate end                          from TPosBillHist                          left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID                          left outer join TStock on TPosBillHist.JStockID=TStock.JID                          where year(TPosBillHist.JBillDate)*100+month(TPosBillHist.JBillDate)                           >=@iPara6                          +@iPara7                          and TPosBillHist.JBillDate<@sEndDate                          and JStockID=@iStockID                         union all                       " & _
            "select TOrderBill.JDeptID,TOrderBill.JStockID,TOrderGrid.JGoodsID,JCurOutQty=0.0,                          JStockQty=0.0,JNowQty=0.0,JKeepQty=case when JMultiunitID >0 then TOrderGrid.JGridQty*JTransRate else TOrderGrid.JGridQty end,                   JEnsendQty=-case when JMultiunitID >0 then TOrderGrid.JGridQty*JTransRate else TOrderGrid.JGridQty end                          from TOrderBill                           left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID                          where TOrderBill.JUseID>=0 and TOrderBill.JBillType=1310 and TOrderBill.JKeepID=1                          and TOrderBill.JBillDate<@sEndDate                           and JStockID=@iStockID                       union all                          " & _
            "select VSaleContractBill.JDeptID,JStockID=0,VSaleContractBill.JGoodsID,                          JCurOutQty=0.0,JStockQty=0.0,JNowQty=0.0,JKeepQty=0.0,                          JEnsendQty=case when VSaleContractBill.JGridQty<isnull(VSaleBill.JGridQty,0.0) then 0.0                          else -(VSaleContractBill.JGridQty-isnull(VSaleBill.JGridQty,0.0)) end                          from                               (select TContractBill.JID,TContractBill.JBillType,TContractBill.JDeptID,                              TContractGrid.JGoodsID,JGridQty=sum(case when JMultiunitID >0 then TContractGrid.JGridQty*JTransRate else TContractGrid.JGridQty end)                              from TContractBill                               left outer join TContractGrid on TContractGrid.JBillID=TContractBill.JID                              where TContractBill.JBillType=1309 and TContractBill.JUseID>=0 and TContractBill.JChkrID>0                              and TContractBill.JBillDate<@sEndDate                               group by TContractBill.JID,TContractBill.JBillType,TContractBill.JDeptID,TContractGrid.JGoodsID)                         as VSaleContractBill                          left outer join                               " & _
            "(select TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID,                              JGridQty=sum(case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else TStockIOGrid.JGridQty end)                              from TStockIOBill                               left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID                              where TStockIOBill.JBillType = 1201 and TStockIOBill.JUseBillType=1309 and TStockIOBill.JUseID>0                              group by TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID)                          as VSaleBill                          on VSaleBill.JUseID=VSaleContractBill.JID and VSaleBill.JUseBillType=VSaleContractBill.JBillType                           and VSaleBill.JGoodsID=VSaleContractBill.JGoodsID                 )                      as TGoodsStock                   group by JDeptID,JStockID,JGoodsID                end             " & _
            "set @SQL=   'select' + @sFields +  ' from (select tmpGoodsStock.JDeptID,tmpGoodsStock.JStockID,TGoods.JClassID,JColorName=isnull(b.JClassName,''''),                      tmpGoodsStock.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,                      tmpGoodsStock.JStockQty,tmpGoodsStock.JNowQty,tmpGoodsStock.JEnsendQty,TGoods.JNoUse ,JMainProductsMark                    from #tmpGoodsStock tmpGoodsStock                      left outer join TGoods on tmpGoodsStock.JGoodsID=TGoods.JID             left outer join (select * from tgoodsauxatt where jfunctionid=30020) b on TGoods.JColorID=b.JID ) as A '+ @sCon            exec(@SQL)  "
        PRunTransCmd(strSql)

        strSql = "alter view VInventCompare as          SELECT ISNULL(TBookBill.JID, TFirmBill.JUseID) AS JBillID, ISNULL(TBookBill.JGoodsID,              TFirmBill.JGoodsID) AS JGoodsID, TGoods.JGoodsCode,              TGoods.JGoodsName, TGoods.JModel,            JUnit= TGoods.JUnit,             JBrandName =isnull(TBrand.JClassName,''),JColorName=isnull(b.JClassName,''),           JMultiUnitID=case when isnull(TBookBill.JMultiUnitID,0)=0 then case when isnull(JFirmMulID,0)=0 then 0 else isnull(JFirmMulID,0)end                        else isnull(TBookBill.JMultiUnitID,0) end,          JTransRate=case when isnull(TBookBill.JTransRate,1)=1 then case when isnull(JFirmTransRate,1)=1 then 1 else isnull(JFirmTransRate,1)end                        else isnull(TBookBill.JTransRate,1) end,          JMultiUnitText=isnull(JMultiUnitText,''),JBookMulText=isnull(JMultiUnitText,''), JFirmMulText=isnull(JFirmMulText,''),                      " & _
            "TGoods.JBarCode, ISNULL(TBookBill.JAuxAttID1, TFirmBill.JAuxAttID1)              AS JAuxAttID1, ISNULL(TGoodsAuxAtt1.JClassCode, '') AS JAuxAttCode1,              ISNULL(TGoodsAuxAtt1.JClassName, '') AS JAuxAttName1,              ISNULL(TGoodsAuxAtt2.JClassCode, '') AS JAuxAttCode2,              ISNULL(TGoodsAuxAtt2.JClassName, '') AS JAuxAttName2,              ISNULL(TBookBill.JAuxAttID2, TFirmBill.JAuxAttID2) AS JAuxAttID2,            JStockQty=isnull(JStockQty,0),JGridQty=isnull(JGridQty,0), JOverOrShortQty=isnull(JGridQty,0)-isnull(JStockQty,0),        isnull(TBookBill.JPointSalePrice,TFirmBill.JPointSalePrice) as JPointSalePrice,         JPointSaleAmt=isnull(TBookBill.JPointSalePrice,TFirmBill.JPointSalePrice)*           (ISNULL(TFirmBill.JGridQty, 0) - ISNULL(TBookBill.JStockQty, 0))           " & _
            "FROM (      		SELECT TInventTableBill.JID, TInventTableGrid.JGoodsID,JMultiUnitID=0,                       JTransRate=1,JMultiUnitText,           			   TInventTableGrid.JAuxAttID1, TInventTableGrid.JAuxAttID2,          			   JStockQty=case when JTransRate=0 then JStockQty else JStockQty * JTransRate end,                    TInventTableGrid.JPointSalePrice         		FROM TInventTableBill LEFT OUTER JOIN         			  TInventTableGrid ON TInventTableGrid.JBillID = TInventTableBill.JID        		WHERE TInventTableBill.JBillType = 1403 AND TInventTableBill.JUseID >= 0               )            TBookBill           FULL OUTER JOIN                 (                " & _
            "SELECT TInventTableBill.JUseID, TInventTableGrid.JGoodsID,JFirmMulID=0,                   JFirmTransRate=1,JFirmMulText='',                   TInventTableGrid.JAuxAttID1, TInventTableGrid.JAuxAttID2,                       JGridQty = SUM(case when JTransRate=0 then JGridQty else JGridQty * JTransRate end),                    max(TInventTableGrid.JPointSalePrice) as JPointSalePrice                FROM TInventTableBill                 LEFT OUTER JOIN TInventTableGrid ON TInventTableGrid.JBillID = TInventTableBill.JID                  WHERE TInventTableBill.JBillType = 1407 AND                       TInventTableBill.JUseID > 0               GROUP BY TInventTableBill.JUseID, TInventTableGrid.JGoodsID,                   TInventTableGrid.JAuxAttID1, TInventTableGrid.JAuxAttID2            )            " & _
            "TFirmBill ON  TFirmBill.JUseID = TBookBill.JID AND TFirmBill.JGoodsID = TBookBill.JGoodsID AND              TFirmBill.JAuxAttID1 = TBookBill.JAuxAttID1 AND              TFirmBill.JAuxAttID2 = TBookBill.JAuxAttID2          LEFT OUTER JOIN TGoods ON TGoods.JID = ISNULL(TBookBill.JGoodsID, TFirmBill.JGoodsID)    LEFT OUTER JOIN (select* from tgoodsauxatt where jfunctionid=30020) b ON TGoods.JColorID = b.JID LEFT OUTER JOIN TGoodsAuxAtt TGoodsAuxAtt1 ON TGoodsAuxAtt1.JID = ISNULL(TBookBill.JAuxAttID1, TFirmBill.JAuxAttID1)         LEFT OUTER JOIN TGoodsAuxAtt TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = ISNULL(TBookBill.JAuxAttID2, TFirmBill.JAuxAttID2)       LEFT OUTER JOIN TBrand ON TGoods.JBrandID = TBrand.JID    "
        PRunTransCmd(strSql)

        strSql = "alter VIEW VInventTableGrid AS        SELECT TGoods.JGoodsCode,        TGoods.JGoodsName,        TGoods.JModel,        JUnit = CASE                      WHEN JMultiUnitID = 0 THEN TGoods.JUnit                     ELSE ISNULL(TMultiUnit.JUnit, '')                END,        JBrandName = CASE                           WHEN TBrand.JClassName IS NULL THEN ''                          ELSE TBrand.JClassName                     END,        JBarCode = CASE                         WHEN JMultiUnitID = 0 THEN TGoods.JBarCode                        ELSE ISNULL(TMultiUnit.JBarCode, '')                   END,tInventTableGrid.JColorName,         TInventTableGrid.JID,        TInventTableGrid.JBillID,        TInventTableGrid.JOrderID,        TInventTableGrid.JGoodsID,        TInventTableGrid.JAuxAttID1,        TInventTableGrid.JAuxAttID2,        JMultiUnitID,        TInventTableGrid.JTransRate,        JMultiUnitText,        " & _
            "JAttOrderID = CASE                            WHEN TGoodsAuxAtt2.JAttOrderID IS NULL THEN 0                           ELSE TGoodsAuxAtt2.JAttOrderID                      END,        JAuxAttCode1 = CASE TInventTableGrid.JAuxAttID1                            WHEN 0 THEN ''                            ELSE TGoodsAuxAtt1.JClassCode                       END,        JAuxAttCode2 = CASE TInventTableGrid.JAuxAttID2                            WHEN 0 THEN ''                            ELSE TGoodsAuxAtt2.JClassCode                       END,        JAuxAttName1 = CASE TInventTableGrid.JAuxAttID1                            WHEN 0 THEN ''                            ELSE TGoodsAuxAtt1.JClassName                       END,        JAuxAttName2 = CASE TInventTableGrid.JAuxAttID2                            WHEN 0 THEN ''                            ELSE TGoodsAuxAtt2.JClassName                       END,        " & _
            "TInventTableGrid.JBatchCode,        TInventTableGrid.JProductiveDaten,        TInventTableGrid.JExpirationDaten,        TGoods.JAuthorisationCode,        TGoods.JQualityPeriod,        TInventTableGrid.JPointSalePrice,        TInventTableGrid.JStockQty,        JPointSaleStockAmt = TInventTableGrid.JPointSalePrice * TInventTableGrid.JStockQty,        TInventTableGrid.JGridQty,        JPointSaleAmt = TInventTableGrid.JPointSalePrice * TInventTableGrid.JGridQty,        TInventTableGrid.JAdjQty,        TInventTableGrid.JUseID,               TGoods.JRefCostPrice,        JSaleRefCostAmt=TGoods.JRefCostPrice* TInventTableGrid.JStockQty,        JRefCostAmt= TGoods.JRefCostPrice* TInventTableGrid.JGridQty   " & _
            "FROM   TInventTableGrid        LEFT OUTER JOIN TGoods             ON  TInventTableGrid.JGoodsID = TGoods.JID        LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1             ON  TInventTableGrid.JAuxAttID1 = TGoodsAuxAtt1.JID        LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2             ON  TInventTableGrid.JAuxAttID2 = TGoodsAuxAtt2.JID        LEFT OUTER JOIN TMultiUnit             ON  TInventTableGrid.JMultiUnitID = TMultiUnit.JID        LEFT OUTER JOIN TBrand             ON  TGoods.JBrandID = TBrand.JID "
        PRunTransCmd(strSql)

        strSql = "alter VIEW VSupClientGoodsPrice  AS SELECT TSupClientGoodsPrice.JID,        TSupClientGoodsPrice.JSupClientID,        JSupClientName = TSupClient.JSupClientName,        JDeptID = TSupplyDept.JDeptID,        TSupClientGoodsPrice.JGoodsID,        TGoods.JGoodsCode,        JBarCode = CASE TSupClientGoodsPrice.JMultiUnitID                        WHEN 0 THEN TGoods.JBarCode                        ELSE TMultiUnit.JBarCode                   END,        TGoods.JGoodsName,        TGoods.JModel,        JUnit = CASE TSupClientGoodsPrice.JMultiUnitID                     WHEN 0 THEN TGoods.JUnit                     ELSE TMultiUnit.JUnit                END,        TSupClientGoodsPrice.JDefaultPrice,        TSupClientGoodsPrice.JDefaultTaxPrice,        TSupClientGoodsPrice.JMultiUnitID " & _
            "FROM   TSupClientGoodsPrice        LEFT OUTER JOIN TGoods             ON  TGoods.JID = TSupClientGoodsPrice.JGoodsID        LEFT OUTER JOIN TSupClient             ON  TSupClientGoodsPrice.JSupClientID = TSupClient.JID        LEFT OUTER JOIN TSupplyDept 			ON TSupClient.JID = TSupplyDept.JSupplyID        LEFT OUTER JOIN TMultiUnit             ON  TMultiUnit.JGoodsID = TSupClientGoodsPrice.JGoodsID             AND TMultiUnit.JID = TSupClientGoodsPrice.JMultiUnitID  "
        PRunTransCmd(strSql)

        strSql = "Create View VGoodsIntegralList as select b.JDeptID,JMemCardID,JGoodsID,b.JInputrID,JCardClassID,JBillDate,JGoodsCode,JGoodsName,JDeptCode=TDepartMent.JClassCode, JDeptName=TDepartMent.JClassName,JEmpCode,JEmpName,JUserCode,JUserName,g.JOutQty,g.JOutCountQty, b.JMemo from TIntegralRealizeGrid g left outer join TIntegralRealizeBill b on g.jbillid=b.jid left outer join TMembercard on b.JMemCardID=TMembercard.JID left outer join TDepartMent on TDepartMent.JID=b.JDeptID left outer join TGoods on TGoods.JID=JGoodsID left outer join tuser  on tuser.jid=b.JInputrID "
        PRunTransCmd(strSql)

        strSql = "insert tuserfunc values(1,61930,35050)    insert tuserfunc values(1,61930,35060)    insert tuserfunc values(1,61930,35051)    insert tusergroupfunc values(1,61930,35050)    insert tusergroupfunc values(1,61930,35060)   insert tusergroupfunc values(1,61930,35051)   insert tbodycol values(61930,5,'JBillDate','兑奖日期','',25,1,1,0,25)   insert tbodycol values(61930,10,'JDeptCode','机构编码','',25,1,1,0,25)   insert tbodycol values(61930,20,'JDeptName','机构名称','',40,1,1,0,40)   insert tbodycol values(61930,30,'JGoodsCode','货品编码','',20,1,1,0,20)   insert tbodycol values(61930,40,'JGoodsName','货品名称','',40,1,1,0,15)   insert tbodycol values(61930,50,'JEmpCode','会员卡号','',25,1,1,0,25)  insert tbodycol values(61930,60,'JEmpName','会员名称','',20	,1,1,0,20)   insert tbodycol values(61930,70,'JUserCode','操作员编码','',10	,1,1,0,20)   insert tbodycol values(61930,80,'JUserName','操作员名称','',20	,1,1,0,20)   insert tbodycol values(61930,90,'JOutQty','兑奖积分','',20	,1,1,0,20)   insert tbodycol values(61930,100,'JOutCountQty','兑奖数量','',20	,1,1,0,20)   insert tbodycol values(61930,110,'JMemo','备注','',20	,1,1,0,20)   insert tpagesetup values(61930,'A4',0,150,150,200,200)    "
        PRunTransCmd(strSql)

        strSql = "insert tuserfunc values(1,61931,35050)    insert tuserfunc values(1,61931,35060)    insert tuserfunc values(1,61931,35051)    insert tusergroupfunc values(1,61931,35050)    insert tusergroupfunc values(1,61931,35060)   insert tusergroupfunc values(1,61931,35051)   insert tbodycol values(61931,10,'JDeptCode','机构编码','',25,1,1,0,25)   insert tbodycol values(61931,20,'JDeptName','机构名称','',40,1,1,0,40)   insert tbodycol values(61931,30,'JGoodsCode','货品编码','',20,1,1,0,20)   insert tbodycol values(61931,40,'JGoodsName','货品名称','',40,1,1,0,15)   insert tbodycol values(61931,50,'JEmpCode','会员卡号','',25,1,1,0,25)  insert tbodycol values(61931,60,'JEmpName','会员名称','',20	,1,1,0,20)   insert tbodycol values(61931,70,'JUserCode','操作员编码','',10	,1,1,0,20)   insert tbodycol values(61931,80,'JUserName','操作员名称','',20	,1,1,0,20)   insert tbodycol values(61931,90,'JOutQty','兑奖积分','',20	,1,1,0,20)   insert tbodycol values(61931,100,'JOutCountQty','兑奖数量','',20	,1,1,0,20)   insert tpagesetup values(61931,'A4',0,150,150,200,200)    "
        PRunTransCmd(strSql)

        strSql = "Create proc CInventPercent(@sMachineCode varchar(50)='12345',@sDeptID varchar(8000)='',    @sCondtion varchar(8000)='', @sBeginYM int=0,@sEndYM int=0 )       as  declare @sCostPriceTable as varchar(50) declare @sSql as varchar(8000)  set @sCostPriceTable='tmp'+ @sMachineCode +'CostPrice' exec CCostPriceForAvg @sMachineCode,@sDeptID,'','',@sBeginYM,@sEndYM set @sSql='select a.JDeptID,JDeptCode=JClassCode,JDeptName=JClassName,JBillInAmt,JBillOutAmt,JStockAmt=isnull(JStockAmt,0), JFullPer =case when isnull(JStockAmt,0)=0 then 0 else round(JBillInAmt/JStockAmt*100,4) end, JDeficPer =case when isnull(JStockAmt,0)=0 then 0 else round(JBillOutAmt/JStockAmt*100,4) end from ( select JDeptID,JBillInAmt=SUM(JBillInAmt),JBillOutAmt=Sum(JBillOutAmt) from( select JDeptID,JBillInAmt=case when JBillType=1104 then JBillAmt else 0 end, JBillOutAmt=case when JBillType=1204 then JBillAmt else 0 end from tStockIOBill  where JBillType in(1104,1204) and JDeptID in('+ @sDeptID +') and (year(JBillDate)*100+month(JBillDate)) >= '+ convert(varchar(6),@sBeginYM) +'  and (year(JBillDate)*100+month(JBillDate)) <= ' + convert(varchar(6),@sEndYM) + ') AS C group by JDeptID ) a " & _
            "left outer join( select tSaleBill.JDeptID,JStockAmt=sum(JGridQty * isnull(JCostPrice,0)) from ( select JYear=year(JBillDate),JMonth=month(JBillDate),JDeptID,JGoodsID,JGridQty=sum(JGridQty) from tStockIOGrid left outer join tStockIOBill on tStockIOBill.JID=JBillID where JBillType=1201 and (year(JBillDate)*100+month(JBillDate)) >= '+ convert(varchar(6),@sBeginYM) +'  and (year(JBillDate)*100+month(JBillDate)) <= ' + convert(varchar(6),@sEndYM) + ' and JDeptID in(' + @sDeptID + ' ) group by JDeptID,JGoodsID,year(JBillDate),month(JBillDate) union all select JYear=year(JBillDate),JMonth=month(JBillDate),JDeptID,JGoodsID,JGridQty=sum(JGridQty) from tPosGrid left outer join tPosBill on JBillID=TPosBill.JID left outer join tstock on JStockID=TStock.JID where (year(JBillDate)*100+month(JBillDate)) >='+ convert(varchar(6),@sBeginYM) +'  and (year(JBillDate)*100+month(JBillDate)) <= '+ convert(varchar(6),@sEndYM) +' and JDeptID in('+ @sDeptID +') group by JDeptID,JGoodsID,year(JBillDate),month(JBillDate) " & _
            "union all select JYear=year(JBillDate),JMonth=month(JBillDate),JDeptID,JGoodsID,JGridQty=sum(JGridQty) from tPosGridHist left outer join tPosBillHist on tPosGridHist.JBillID=tPosBillHist.JBillID left outer join tstock on JStockID=TStock.JID where (year(JBillDate)*100+month(JBillDate)) >= ' + convert(varchar(6),@sBeginYM) +' and (year(JBillDate)*100+month(JBillDate)) <= '+ convert(varchar(6),@sEndYM) +' and JDeptID in('+ @sDeptID +') group by JDeptID,JGoodsID,year(JBillDate),month(JBillDate) ) tSaleBill left outer join '+ @sCostPriceTable +' a on tSaleBill.JYear=a.JYear and tSaleBill.JMonth=a.JMonth and tSaleBill.JDeptID=a.JDeptID and tSaleBill.JGoodsID=a.JGoodsID group by tSaleBill.JDeptID) b  on a.JDeptID=b.JDeptID left outer join tDepartMent  on tdepartment.jid=a.JDeptID' exec( @sSql) exec('drop table ' + @sCostPriceTable +'') "
        PRunTransCmd(strSql)

        strSql = "insert tuserfunc values(1,61839,35050)    insert tuserfunc values(1,61839,35060)    insert tuserfunc values(1,61839,35051)    insert tusergroupfunc values(1,61839,35050)    insert tusergroupfunc values(1,61839,35060)   insert tusergroupfunc values(1,61839,35051)   insert tbodycol values(61839,10,'JDeptCode','机构编码','',25,1,1,0,25)   insert tbodycol values(61839,20,'JDeptName','机构名称','',40,1,1,0,40)   insert tbodycol values(61839,30,'JBillInAmt','盘盈金额','',20,1,1,0,20)   insert tbodycol values(61839,40,'JBillOutAmt','盘亏金额','',15,1,1,0,15)   insert tbodycol values(61839,50,'JStockAmt','销售成本','',25,1,1,0,25)  insert tbodycol values(61839,60,'JFullPer','盘盈百分比','',20	,1,1,0,20)   insert tbodycol values(61839,70,'JDeficPer','盘亏百分比','',20	,1,1,0,20)   insert tpagesetup values(61839,'A4',0,150,150,200,200)    "
        PRunTransCmd(strSql)

        strSql = "if not exists(select id from syscolumns where name = 'JAcademy' and id = (select id from sysobjects where name = 'TEmployee'))   alter table TEmployee add JAcademy varchar(50) default '' "
        PRunTransCmd(strSql)

        strSql = "update TEmployee set JAcademy =''"
        PRunTransCmd(strSql)

        strSql = "if not exists(select id from syscolumns where name = 'JSpeciality' and id = (select id from sysobjects where name = 'TEmployee'))    alter table TEmployee add JSpeciality varchar(50) default '' "
        PRunTransCmd(strSql)

        strSql = "update TEmployee set JSpeciality =''"
        PRunTransCmd(strSql)

        strSql = "if not exists(select id from syscolumns where name = 'JPublicist' and id = (select id from sysobjects where name = 'TEmployee'))    alter table TEmployee add JPublicist varchar(50) default '' "
        PRunTransCmd(strSql)

        strSql = "update TEmployee set JPublicist =''"
        PRunTransCmd(strSql)

        strSql = "if not exists(select id from syscolumns where name = 'JExcelInfo' and id = (select id from sysobjects where name = 'TEmployee'))    alter table TEmployee add JExcelInfo IMAGE  "
        PRunTransCmd(strSql)

        strSql = "if not exists(select id from syscolumns where name = 'JExcelInfo' and id = (select id from sysobjects where name = 'TMemberCard'))   alter table TMemberCard add JExcelInfo IMAGE"
        PRunTransCmd(strSql)

        strSql = "insert into TBodyCol values(31200,51,'JPublicist','政治面貌','政治面貌',20,1,1,1,80)"
        PRunTransCmd(strSql)

        strSql = "insert into TBodyCol values(31200,71,'JAcademy','毕业学院','毕业学院',20,1,1,1,105)"
        PRunTransCmd(strSql)

        strSql = "insert into TBodyCol values(31200,72,'JSpeciality','专业','专业',20,1,1,1,80)"
        PRunTransCmd(strSql)

        strSql = "alter view VEmpBrows    as select   TEmployee.JID,    TEmployee.JEmpCode,    TEmployee.JEmpName,   TEmployee.JTele,    TEmployee.JDeptID,   JDeptName=isnull(TDepartment.JClassName,''),   TEmployee.JSex,   JSexName=case JSex when 0 then '男' when 1 then '女' end,    TEmployee.JBirthDay,  TEmployee.JPublicist,  TEmployee.JEducation, TEmployee.JAcademy,  TEmployee.JSpeciality,  TEmployee.JBirthDayPlace,  TEmployee.JPosition,   TEmployee.JEnterDaten,  TEmployee.JIdentityCode, TEmployee.JEmail,    JAddress=isnull(TCountryCity2.JClassName,'') + isnull(TCountryCity3.JClassName,'') + TEmployee.JAddress ,    TEmployee.JBasicWages,   TEmployee.JMobileNumber,   TEmployee.JForeignName,   TEmployee.JOutDaten,     JNoUse,     JUseState=case JNoUse when 0 then '到职' when 1 then '离职' when 2 then '未到职'  when 3 then  '试用' when 4  then '实习' end     " & _
            "from  TEmployee   left outer join TDepartment on TEmployee.JDeptID=TDepartment.JID     left outer join TCountryCity on TEmployee.JCountryCode=TCountryCity.JClassCode     left outer join TCountryCity as TCountryCity2 on TEmployee.JProvinceCode=TCountryCity2.JClassCode   left outer join TCountryCity as TCountryCity3 on TEmployee.JCityCode=TCountryCity3.JClassCode"
        PRunTransCmd(strSql)

        strSql = "Create Table TExcelReport(JID int primary key identity(1,1),JDeptID int default 0,JBillDate datetime,JBillType int default 0 ,JExcelName Varchar(100) default'',JTicketType int ,JExcel image)"
        PRunTransCmd(strSql)

        strSql = "insert into tuserfunc values(1,80131,35010) insert into tusergroupfunc values(1,80131,35010) "
        PRunTransCmd(strSql)

        strSql = "insert into tuserfunc values(1,30908,35010) insert into tusergroupfunc values(1,30908,35010) insert into tuserfunc values(1,30908,35020) insert into tusergroupfunc values(1,30908,35020)insert into tuserfunc values(1,30908,35030) insert into tusergroupfunc values(1,30908,35030)insert into tuserfunc values(1,30908,35050) insert into tusergroupfunc values(1,30908,35050)insert into tuserfunc values(1,30908,35060) insert into tusergroupfunc values(1,30908,35060)"
        PRunTransCmd(strSql)

        strSql = "CREATE VIEW VExcelReport as SELECT TExcelReport.JID,  TExcelReport.JDeptID,  TExcelReport.JBillDate,TExcelReport.JExcelName, Tdepart.JClassName AS JDeptName, TExcelReport.JTicketType,  TExcelReport.JBillType,  TExcelReport.JExcel, ISNULL(TE.JExcelName, '') AS JExcelModel FROM TExcelReport LEFT OUTER JOIN (SELECT JID, JExcelName  FROM TExcelReport WHERE (JTicketType = - 1)) AS TE ON TE.JID =  TExcelReport.JTicketType LEFT OUTER JOIN TDepartment AS Tdepart ON Tdepart.JID = TExcelReport.JDeptID"
        PRunTransCmd(strSql)

        strSql = "ALTER VIEW VMultiUnit                                AS  SELECT TMultiUnit.JID,        TMultiUnit.JGoodsID,        TGoods.JGoodsCode,        TGoods.JGoodsName,        TGoods.JPYCode,        TGoods.JModel,        TMultiUnit.JUnit,        TGoods.JMemo,        TGoods.JClassID,        TGoods.JSupClientID,        TMultiUnit.JBarCode,        TMultiUnit.JPointSalePrice,        TMultiUnit.JSale3Price,        TMultiUnit.JSale4Price,        TMultiUnit.JSale5Price,        TMultiUnit.JSale6Price,        TMultiUnit.JSale7Price,        TMultiUnit.JWholesalePrice,        TMultiUnit.JRefCostPrice,        TMultiUnit.JTransRate,        TGoods.JNoUse,        TGoods.JDrawingNumber,        TGoods.JRetailDiscRate,        TGoods.JMinInPrice,        TGoods.JMaxInPrice,        TGoods.JMainProductsMark,        TGoods.JSupplyType,        TGoods.JEditDeptID,        TGoods.JQualityPeriod,        TGoods.JAuthorisationCode,        TGoods.JSex AS JSexID,        TGoods.JBrandID,        TGoods.JSeasonID,        JDefaultUnit,        TGoods.JShareUse,        JColorID FROM   TMultiUnit        LEFT OUTER JOIN TGoods             ON  TMultiUnit.JGoodsID = TGoods.JID "
        PRunTransCmd(strSql)

        strSql = "ALTER PROC CSelectGoodsByCon   		    @sVSelectCondition1 VARCHAR(5000),   		    @bDisplayStockQty VARCHAR(20),   		    @sVSelectCondition2 VARCHAR(500) = '',   		    @iUseCode INT = 0   		AS   		SET NOCOUNT OFF   		DECLARE @sSqlcon1  VARCHAR(5000)   		DECLARE @sSqlcon2  VARCHAR(5000) 		DECLARE @Sql  VARCHAR(8000) 		IF @iUseCode = 0   		    SET @sSqlcon1 = ''   		ELSE   			BEGIN 				SET @sSqlcon1 = ' where TGoods.jid not in(select JGoodsID from TMultiUnit where JDefaultunit=1)'   			END 		    " & _
            "SET @Sql = 'select * into #b from ( select TGoods.JID,JMultiUnitID=0,JGoodsMarkCode=JGoodsCode,JGoodsCode,   		JGoodsName,JModel,JUnit,TGoods.JMemo,JClassID,JSupClientID,jbrandid,   		JEditDeptID,JBarCode,JPointSalePrice,JSale3Price,   		JClassName = CASE JClassID WHEN 0 THEN '''' ELSE TBasicsort.JClassName END,   		JPriceAttID=isnull(TBasicSort.JPriceAttID,0),JNoUse,JDrawingNumber,TGoods.JPYCode,   		JRetailDiscRate,JMinInPrice,JWholeSalePrice,JSale4Price,JRefCostPrice,   		JSale5Price,JSale6Price,JSale7Price,JMainProductsMark,JShareUse, 		tgoods.JAuthorisationCode,JTransRate=1,JColorName = ISNULL(TGoodsAuxAtt.JClassName, '''')   		from TGoods   		left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID   		LEFT OUTER JOIN (SELECT JID, JClassName FROM TGoodsAuxAtt WHERE JFunctionID = 30020) TGoodsAuxAtt  		ON TGoodsAuxAtt.JID = TGoods.JColorID   		' + @sSqlcon1 + '   		union all   		" & _
            "select   		JID=VMultiUnit.JGoodsID,JMultiUnitID=VMultiUnit.JID,JGoodsMarkCode=VMultiUnit.JBarCode,JGoodsCode,   		JGoodsName,JModel,JUnit,VMultiUnit.JMemo,   		JClassID,JSupClientID,jbrandid,   		JEditDeptID,JBarCode,JPointSalePrice,JSale3Price,   		JClassName = CASE VMultiUnit.JClassID WHEN 0 THEN '''' ELSE TBasicsort.JClassName END,   		JPriceAttID=isnull(TBasicSort.JPriceAttID,0),JNoUse,JDrawingNumber,VMultiUnit.JPYCode,   		JRetailDiscRate,JMinInPrice,JWholeSalePrice,JSale4Price,JRefCostPrice,   		JSale5Price,JSale6Price,JSale7Price ,JMainProductsMark,JShareUse, 		JAuthorisationCode,JTransRate,JColorName = ISNULL(TGoodsAuxAtt.JClassName, '''')   		from VMultiUnit   		left outer join TBasicSort on TBasicSort.JID=VMultiUnit.JClassID 		LEFT OUTER JOIN (SELECT * FROM TGoodsAuxAtt WHERE JFunctionID = 30020) TGoodsAuxAtt  		ON TGoodsAuxAtt.JID = VMultiUnit.JColorID   		) as TGoodsMuilt ' + @sVSelectCondition1 + '   		" & _
            "if ' + @bDisplayStockQty + ' = 0   		begin select JIsSelected=0,* from #b end   		else   		select JIsSelected=0,TGoodStockQty.JID,TGoodStockQty.JMultiUnitID,JGoodsMarkCode,JGoodsCode,   		JGoodsName,JModel,JUnit,JStockQty =case when JTransRate <>1 then isnull(VGoodsStock.JNowQty, 0)/JTransRate else isnull(VGoodsStock.JNowQty, 0) end,   		JCanOutQty=case when JTransRate <>1 then isnull(VGoodsStock.JEnsendQty,0)/JTransRate else isnull(VGoodsStock.JEnsendQty,0) end,   		TGoodStockQty.JMemo,TGoodStockQty.JClassID,JSupClientID,JPointSalePrice,   		JSupClientName = CASE TGoodStockQty.JSupClientID WHEN 0 THEN '''' ELSE TSupClient.JSupClientName END,JBarCode,   		TGoodStockQty.JClassName,JSale3Price,JPriceAttID,TGoodStockQty.JNoUse,JDrawingNumber,TGoodStockQty.JPYCode,   		JRetailDiscRate,JMinInPrice,JSale4Price,JWholeSalePrice,JRefCostPrice,jbrandid, 		JSale5Price,JSale6Price,JSale7Price ,JMainProductsMark,JShareUse,JAuthorisationCode, 		" & _
            "JTransRate,TGoodStockQty.JStockID, JColorName from   		(select #b.*,TStock.jid as JStockID from #b,TStock) as TGoodStockQty   		left outer join TSupClient 		ON TGoodStockQty.JSupClientID = TSupClient.JID 		left outer join VGoodsStock   		on TGoodStockQty.JID =JGoodsID and TGoodStockQty.JStockID=VGoodsStock.JStockID 		' + @sVSelectCondition2			EXEC (@Sql)   "
        PRunTransCmd(strSql)

        strSql = "CREATE TABLE TMemberLevel(   JID int IDENTITY(1,1),   JFunctionID int default 0,   JStandardAmt decimal(18,6) default 0,   JCardClassID int default 0,   JMemo VARCHAR(100)  default '',  PRIMARY KEY(JID)) "
        PRunTransCmd(strSql)

        strSql = "CREATE TABLE TSpecialIntegralRule(   JID int,   JParaText varchar(30) DEFAULT '',     JPara INT DEFAULT 0 PRIMARY KEY(JID)) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TSpecialIntegralRule VALUES(1,'',	0)   INSERT INTO TSpecialIntegralRule VALUES(2,'',	0)   INSERT INTO TSpecialIntegralRule VALUES(3,'',	0)   INSERT INTO TSpecialIntegralRule VALUES(4,'',	0)   INSERT INTO TSpecialIntegralRule VALUES(5,'',	0)   INSERT INTO TSpecialIntegralRule VALUES(10,'',	0)   INSERT INTO TSpecialIntegralRule VALUES(13,'',	0)   INSERT INTO TSpecialIntegralRule VALUES(14,'',	0)   INSERT INTO TSpecialIntegralRule VALUES(15,'',	0)   INSERT INTO TSpecialIntegralRule VALUES(100,'',	0) "
        PRunTransCmd(strSql)

        strSql = "CREATE TABLE TPeriodIntegralRule(   JID int IDENTITY(1,1),   JDeptID INT DEFAULT 0,JCardClassID INT DEFAULT 0,   JMultiple DECIMAL(18,6) DEFAULT 0, JBeginDate SMALLDATETIME, JEndDate SMALLDATETIME, JBeginTime SMALLDATETIME, JEndTime SMALLDATETIME, PRIMARY KEY(JID)) "
        PRunTransCmd(strSql)

        strSql = "CREATE TABLE TIntegralToSaveValueBill( JID int IDENTITY(1,1), JBillDate SMALLDATETIME, JDeptID int DEFAULT 0, JBillType int DEFAULT 1906, JBillCode varchar(20) default '', JMemberCardID INT DEFAULT 0, JPreIntegral DECIMAL(18,4) DEFAULT 0, JIntegral DECIMAL(18,4) DEFAULT 0, JSaveValue DECIMAL(18,4) DEFAULT 0, JInputrID INT DEFAULT 0, JMemo varchar(200) default '', JUseID INT DEFAULT 0, PRIMARY KEY(JID))"
        PRunTransCmd(strSql)

        strSql = "CREATE TABLE TMemberCardAcc(   JID int IDENTITY(1,1),   JMemberCardID int default 0,  JYear INT  default 0, JMonth INT  default 0, JYearCustomAmt decimal(18,6) default 0, JCustomAmt decimal(18,6) default 0, JYearInQty decimal(18,6) default 0,JYearOutQty decimal(18,6) default 0, JOpenQty decimal(18,6) default 0, JCurrentInQty decimal(18,6) default 0,   JCurrentOutQty decimal(18,6) default 0,   JEndQty decimal(18,6) default 0,  JConsumeCount decimal(18,6) default 0,   JYearFillAmt decimal(18,6) default 0, JOpenFillAmt decimal(18,6) default 0, JInFillAmt decimal(18,6) default 0,   JOutFillAmt decimal(18,6) default 0,   JEndFillAmt decimal(18,6) default 0,  JOpenTimes decimal(18,6) default 0, JCurrentInTimes decimal(18,6) default 0,   JCurrentOutTimes decimal(18,6) default 0,  JEndTimes decimal(18,6) default 0,  PRIMARY KEY(JID)) "
        PRunTransCmd(strSql)

        strSql = "CREATE TABLE TMemberCardAccHist(   JID int IDENTITY(1,1),   JMemberCardID int default 0,  JYear INT  default 0,JMonth INT  default 0, JYearCustomAmt decimal(18,6) default 0, JCustomAmt decimal(18,6) default 0, JYearInQty decimal(18,6) default 0, JYearOutQty decimal(18,6) default 0, JOpenQty decimal(18,6) default 0, JCurrentInQty decimal(18,6) default 0,   JCurrentOutQty decimal(18,6) default 0,  JEndQty decimal(18,6) default 0,   JConsumeCount decimal(18,6) default 0,  JYearFillAmt decimal(18,6) default 0,JOpenFillAmt decimal(18,6) default 0, JInFillAmt decimal(18,6) default 0,   JOutFillAmt decimal(18,6) default 0,   JEndFillAmt decimal(18,6) default 0,  JOpenTimes decimal(18,6) default 0, JCurrentInTimes decimal(18,6) default 0,   JCurrentOutTimes decimal(18,6) default 0,   JEndTimes decimal(18,6) default 0, PRIMARY KEY(JID)) "
        PRunTransCmd(strSql)

        strSql = "CREATE TABLE TMemberCardClearIntegral ( JID INT IDENTITY(1,1), JBillDate SMALLDATETIME,JMemberCardID INT DEFAULT 0, JEndQty DECIMAL(18,4) DEFAULT 0, JYearQty DECIMAL(18,4) DEFAULT 0,  JYearFillAmt DECIMAL(18,4) DEFAULT 0, JEndFillAmt DECIMAL(18,4) DEFAULT 0,   JEndTimes DECIMAL(18,4) DEFAULT 0,    JInputrID INT DEFAULT 0, PRIMARY KEY (JID)) "
        PRunTransCmd(strSql)

        strSql = "CREATE TABLE TMemberLevelIntegral ( JID INT IDENTITY(1,1), JBillDate SMALLDATETIME, JMemberCardID INT DEFAULT 0, JParentMemCardID INT DEFAULT 0,  JInQty DECIMAL(18,4) DEFAULT 0,  JIntegralRate DECIMAL(18,4) DEFAULT 0, JInputrID INT DEFAULT 0, PRIMARY KEY (JID)) "
        PRunTransCmd(strSql)

        strSql = "ALTER TABLE TPosGridHist ADD JIntegralType INT  "
        PRunTransCmd(strSql)

        strSql = "UPDATE TPosGridHist SET JIntegralType=0 "
        PRunTransCmd(strSql)

        strSql = "ALTER TABLE TPosGridHist ADD JIntegral  DECIMAL(18,4)   "
        PRunTransCmd(strSql)

        strSql = "UPDATE TPosGridHist SET JIntegral=0 "
        PRunTransCmd(strSql)

        strSql = "ALTER TABLE TPosBillHist ADD JIntegralType INT  "
        PRunTransCmd(strSql)

        strSql = "UPDATE TPosBillHist SET JIntegralType=0 "
        PRunTransCmd(strSql)

        strSql = "ALTER TABLE TPosBillHist ADD JIntegral  DECIMAL(18,4)   "
        PRunTransCmd(strSql)

        strSql = "UPDATE TPosBillHist SET JIntegral=0 "
        PRunTransCmd(strSql)

        strSql = "ALTER TABLE TPosGrid ADD JIntegralType INT  "
        PRunTransCmd(strSql)

        strSql = "UPDATE TPosGrid SET JIntegralType=0 "
        PRunTransCmd(strSql)

        strSql = "ALTER TABLE TPosGrid ADD JIntegral  DECIMAL(18,4)   "
        PRunTransCmd(strSql)

        strSql = "UPDATE TPosGrid SET JIntegral=0 "
        PRunTransCmd(strSql)

        strSql = "ALTER TABLE TPosBill ADD JIntegralType INT  "
        PRunTransCmd(strSql)

        strSql = "UPDATE TPosBill SET JIntegralType=0 "
        PRunTransCmd(strSql)

        strSql = "ALTER TABLE TPosBill ADD JIntegral  DECIMAL(18,4)   "
        PRunTransCmd(strSql)

        strSql = "UPDATE TPosBill SET JIntegral=0 "
        PRunTransCmd(strSql)

        strSql = "CREATE VIEW VMemberCardValueIOList AS  SELECT IOList.*,JDeptCode=isnull(d.JClassCode,''),JDeptName=isnull(d.JClassName,''), JCardCode=isnull(m.JEmpCode,''),JCardName=isnull(m.JEmpName,''), JCardClassName=isnull(c.JClassName,''),JEmpCode=ISNULL(e.JEmpCode,''), JEmpName=ISNULL(e.JEmpName,''),JUserCode=ISNULL(u.JUserCode,''),JUserName=ISNULL(u.JUserName,'')	 FROM 	 (	SELECT JID,JBillCode,JBillDate,JDeptID,JBillType,JMemberCardID=JSaveCardID,JCurrentInAmt=JBillAmt,JCurrentOutAmt=0.0, 	JHandleID,JInputrID,JMemo,JSummary ='充值'  	FROM TSaveBill WHERE  JCardType = 2 AND JUseID >=0     UNION ALL  	" & _
            "SELECT b.JID,JBillCode=cast(JSequenceID AS varchar(20)),JBillDate,JDeptID,JBillType=1207,JMemberCardID=JSaveCardID,JCurrentInAmt=0.0, 	JCurrentOutAmt=JCollectAmt,JHandleID,JInputrID,JMemo,JSummary ='消费'  	from TPosCollectGrid g 	LEFT OUTER JOIN TPosBill b ON b.JID=g.JBillID 	LEFT OUTER JOIN TStock  ON b.JStockID=TStock.JID   	WHERE JSettlementID = (SELECT JID FROM TPosSettlement WHERE JMarkID = 5)     UNION ALL  	" & _
            "SELECT JID=b.JBillID,JBillCode=cast(JSequenceID AS varchar(20)),JBillDate,JDeptID,JBillType=1207,JMemberCardID=JSaveCardID,JCurrentInAmt=0.0, 	JCurrentOutAmt=JCollectAmt,JHandleID,JInputrID,JMemo,JSummary ='消费'  	from TPosCollectGridHist g 	LEFT OUTER JOIN TPosBillHist b ON b.JBillID=g.JBillID 	LEFT OUTER JOIN TStock  ON b.JStockID=TStock.JID   	WHERE JSettlementID = (SELECT JID FROM TPosSettlement WHERE JMarkID = 5)     UNION ALL 	" & _
            "SELECT JID,JBillCode='',JBillDate,JDeptID,JBillType,JMemberCardID=JCustomID,JCurrentInAmt=0.0,JCurrentOutAmt=JConsumeAmt, 	JHandleID=0,JInputrID,JMemo,JSummary ='消费'  	FROM TMemberConsumeBill WHERE  JCardType = 0 AND JPayType=0	     UNION ALL 	SELECT JID,JBillCode,JBillDate,JDeptID=0,JBillType=0,JMemberCardID,JCurrentInAmt=JSaveValue,JCurrentOutAmt=0.0, 	JHandleID=0,JInputrID,JMemo,JSummary ='积分转储值额'  	FROM TIntegralToSaveValueBill  ) AS IOList 	 LEFT OUTER JOIN TDepartment d ON IOList.JDeptID=d.JID LEFT OUTER JOIN TMemberCard m ON IOList.JMemberCardID=m.JID LEFT OUTER JOIN TMemberCardClass c ON m.JCardClassID=c.JID LEFT OUTER JOIN TEmployee e ON IOList.JHandleID=e.JID LEFT OUTER JOIN TUser u ON IOList.JInputrID=u.JID "
        PRunTransCmd(strSql)

        strSql = "Create proc CMembercardFillBalance(@BalanceType INT =1,@CardID VARCHAR(8000)='',@iGroupby int=0)            as             SET NOCOUNT ON              DECLARE @Con VARCHAR(1000)            DECLARE @Con2 VARCHAR(50)            DECLARE @Con3 VARCHAR(8000)            DECLARE @Con4 VARCHAR(8000)            DECLARE @sql VARCHAR(8000)            IF  @BalanceType=0             SET @Con2='='            ELSE              set @Con2='>='            IF len(@CardID)=0             BEGIN               SET @Con3=''               SET @Con4=' where 1=1 '             END            ELSE             BEGIN               SET @Con3=' and JMemberCardID in ' + @CardID                SET @Con4=' where JMemberCardID in ' + @CardID              END	            SET @Con=' Where (year(JBillDate)*100+MONTH(JBillDate)) '+@Con2 +'             	((SELECT JPara FROM TSystemPara WHERE JID=41006)*100+ (SELECT JPara FROM TSystemPara WHERE JID=41007)) '   " & _
            "if   @iGroupby=0 begin  set @sql=            'SELECT JMemberCardID,JYearFillAmt=SUM(JYearFillAmt)+SUM(JInFillAmt),SUM(JOpenFillAmt) AS JOpenFillAmt, SUM(JInFillAmt) AS JInFillAmt,                 SUM(JOutFillAmt) AS JOutFillAmt, SUM(JOpenFillAmt) + SUM(JInFillAmt)                 - SUM(JOutFillAmt) AS JEndFillAmt                FROM (                 SELECT JYear=year(JSendOutDate),JMonth=Month(JSendOutDate),JID as JMemberCardID,JYearFillAmt=0.0,JOpenFillAmt, JInFillAmt = 0.0, JOutFillAmt = 0.0,                    JEndFillAmt = 0.0                  FROM TMemberCard  '+replace(@Con4,'JMemberCardID','JID')+ ' and year(JSendOutDate)*100+Month(JSendOutDate) =(SELECT JPara FROM TSystemPara WHERE JID=41006)*100+ (SELECT JPara FROM TSystemPara WHERE JID=41007) and JID not in (Select JMemberCardID from TMemberCardAcc)             UNION ALL                 SELECT JYear,JMonth,JMemberCardID, JYearFillAmt,JOpenFillAmt, JInFillAmt = 0.0, JOutFillAmt = 0.0,                    JEndFillAmt = 0.0                   FROM TMemberCardAcc '+ @Con4+'                UNION ALL                 SELECT JYear=year(JBillDate),JMonth=month(JBillDate),JMemberCardID, JYearFillAmt=0.0,JOpenFillAmt = 0.0,                    JInFillAmt =JCurrentInAmt, JOutFillAmt =JCurrentOutAmt, JEndFillAmt = 0.0                   FROM VMemberCardValueIOList '+@Con+ @Con3 +'                ) as TMemCardAmt                 GROUP BY JMemberCardID'   end " & _
            "else if @iGroupby=1 begin   set @sql=            'SELECT JMemberCardID,JYear,JMonth,JYearFillAmt=SUM(JYearFillAmt)+SUM(JInFillAmt),SUM(JOpenFillAmt) AS JOpenFillAmt, SUM(JInFillAmt) AS JInFillAmt,                 SUM(JOutFillAmt) AS JOutFillAmt, SUM(JOpenFillAmt) + SUM(JInFillAmt)                 - SUM(JOutFillAmt) AS JEndFillAmt                FROM (                 SELECT JYear=year(JSendOutDate),JMonth=Month(JSendOutDate),JID as JMemberCardID,JYearFillAmt=0.0,JOpenFillAmt, JInFillAmt = 0.0, JOutFillAmt = 0.0,                    JEndFillAmt = 0.0                  FROM TMemberCard  '+replace(@Con4,'JMemberCardID','JID')+ ' and year(JSendOutDate)*100+Month(JSendOutDate) =(SELECT JPara FROM TSystemPara WHERE JID=41006)*100+ (SELECT JPara FROM TSystemPara WHERE JID=41007) and JID not in (Select JMemberCardID from TMemberCardAcc)             UNION ALL                 SELECT JYear,JMonth,JMemberCardID, JYearFillAmt,JOpenFillAmt, JInFillAmt = 0.0, JOutFillAmt = 0.0,                    JEndFillAmt = 0.0                   FROM TMemberCardAcc '+ @Con4+'                UNION ALL                 SELECT JYear=year(JBillDate),JMonth=month(JBillDate),JMemberCardID, JYearFillAmt=0.0,JOpenFillAmt = 0.0,                    JInFillAmt =JCurrentInAmt, JOutFillAmt =JCurrentOutAmt, JEndFillAmt = 0.0                   FROM VMemberCardValueIOList '+@Con+ @Con3 +'                ) as TMemCardAmt                 GROUP BY JYear,JMonth,JMemberCardID'   end    EXEC (@sql)   "
        PRunTransCmd(strSql)

        strSql = "CREATE View VMemberCardIntegralIOList AS  SELECT IOList.*,JCardCode=isnull(m.JEmpCode,''),JCardName=isnull(m.JEmpName,''), JClassCode=isnull(c.JClassCode,''),JClassName=isnull(c.JClassName,''), JDeptCode=isnull(d.JClassCode,''),JDeptName=isnull(d.JClassName,'') FROM  ( 	SELECT b.JID,JBillDate,JMemberCardID=JCustomID,c.JDeptID,JBillCode, 	       JIntegralType,JSummary='单笔消费积分',JBillAmt, 	       JCurrentInQty=JIntegral, 	       JCurrentOutQty=0.0,JConsumeCount=0.0 	FROM  	(	SELECT b.JID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JBillAmt,JIntegralType,JIntegral 		FROM TPosBill b  		WHERE b.JCustomID>0 AND b.JIntegralType=1001 		UNION ALL 		SELECT JID=b.JBillID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JBillAmt,JIntegralType,JIntegral 		FROM TPosBillHist b 		WHERE b.JCustomID>0 AND b.JIntegralType=1001 	) as b  	LEFT OUTER JOIN TStock c ON b.JStockID=c.JID 	 	UNION ALL 	" & _
            "SELECT b.JID,JBillDate,JMemberCardID=JCustomID,c.JDeptID,JBillCode, 	       JIntegralType,JSummary='按货品分类积分',b.JGridAmt, 	       JCurrentInQty=JIntegral, 	       JCurrentOutQty=0.0,JConsumeCount=0.0 	FROM  	(	SELECT b.JID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JGoodsID,JGridAmt, 		g.JIntegralType,g.JIntegral 		FROM TPosBill b 		LEFT OUTER JOIN TPosGrid g ON b.JID=g.JBillID  		WHERE b.JCustomID>0 AND g.JIntegralType in (1003,1004) 		UNION ALL 		SELECT JID=b.JBillID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JGoodsID,JGridAmt, 		g.JIntegralType,g.JIntegral 		FROM TPosBillHist b 		LEFT OUTER JOIN TPosGridHist g ON b.JBillID=g.JBillID  		WHERE b.JCustomID>0 AND g.JIntegralType in (1003,1004) 	) as b  	LEFT OUTER JOIN TStock c ON b.JStockID=c.JID 	UNION ALL 	" & _
            "SELECT l.JID,JBillDate,JMemberCardID,JDeptID,JBillCode='', 	       JIntegralType=1005,JSummary='积分分级提成',JGridAmt=0.0, 	       JCurrentInQty=JInQty,  	       JCurrentOutQty=0.0,JConsumeCount=0.0 	FROM TMemberLevelIntegral l 	LEFT OUTER JOIN TMemberCard m  ON l.JMemberCardID=m.JID  	UNION ALL 	SELECT JID,JBillDate,JMemberCardID=JCustomID,JDeptID,JBillCode='', 	       JIntegralType=1006,JSummary='现金消费/卡内余额积分',JGridAmt=JConsumeAmt, 	       JCurrentInQty=JIntegral,  	       JCurrentOutQty=0.0,JConsumeCount=1 	FROM TMemberConsumeBill WHERE JCardType=0 AND JPayType IN (0,1) 	UNION ALL 	SELECT JID,JBillDate,JMemberCardID=JMemCardID,JDeptID,JBillCode='', 	       JIntegralType=0,JSummary='积分兑奖/货品兑奖',JGridAmt=0.0, 	       JCurrentInQty=0.0,  	       JCurrentOutQty=JOutQty,JConsumeCount=0.0 	FROM TIntegralRealizeBill 	UNION ALL 	" & _
            "SELECT JID,JBillDate,JMemberCardID=JCustomID,JDeptID,JBillCode='', 	       JIntegralType=1006,JSummary='卡内积分消费',JGridAmt=0.0, 	       JCurrentInQty=0.0,  	       JCurrentOutQty=JConsumeQty,JConsumeCount=1 	FROM TMemberConsumeBill WHERE JCardType=0 AND JPayType =2 	UNION ALL 	SELECT l.JID,JBillDate,JMemberCardID,JDeptID,JBillCode='', 	       JIntegralType=0,JSummary='积分清零',JGridAmt=0.0, 	       JCurrentInQty=0.0,  	       JCurrentOutQty=l.JEndQty,JConsumeCount=0.0 	FROM TMemberCardClearIntegral l 	LEFT OUTER JOIN TMemberCard m  ON l.JMemberCardID=m.JID 	UNION ALL 	SELECT l.JID,JBillDate,JMemberCardID,l.JDeptID,JBillCode='', 	       JIntegralType=0,JSummary='积分兑换为储值金额',JGridAmt=JSaveValue, 	       JCurrentInQty=0.0,  	       JCurrentOutQty=JIntegral,JConsumeCount=0.0 	FROM TIntegralToSaveValueBill l 	LEFT OUTER JOIN TMemberCard m  ON l.JMemberCardID=m.JID ) AS IOList LEFT OUTER JOIN TMemberCard m ON m.JID =IOList.JMemberCardID LEFT OUTER JOIN TMemberCardClass c ON c.JID=m.JCardClassID LEFT OUTER JOIN TDepartment d ON d.JID=IOList.JDeptID "
        PRunTransCmd(strSql)

        strSql = " Create proc CMembercardIntegralBalance(@BalanceType INT =1,@sFields varchar(8000)=' * ',@CardID VARCHAR(8000)='',@iGroupby int=0)            as             SET NOCOUNT ON              DECLARE @Con VARCHAR(1000)            DECLARE @Con2 VARCHAR(50)            DECLARE @Con3 VARCHAR(8000)            DECLARE @Con4 VARCHAR(8000)            DECLARE @sql VARCHAR(8000)            IF  @BalanceType=0             SET @Con2='='            ELSE              set @Con2='>='            IF len(@CardID)=0             BEGIN               SET @Con3=''               SET @Con4=' where 1=1 '             END            ELSE             BEGIN               SET @Con3=' and JMemberCardID in ' + @CardID                SET @Con4=' where JMemberCardID in ' + @CardID              END            SET @Con=' Where (year(JBillDate)*100+MONTH(JBillDate)) '+@Con2 +'             ((SELECT JPara FROM TSystemPara WHERE JID=41006)*100+ (SELECT JPara FROM TSystemPara WHERE JID=41007)) '   " & _
            "if @iGroupby=0  begin        SET @sql=            'Select '+@sFields+' from             (SELECT JEmpCode,JEmpName,JMemberCardID,JYearCustomAmt=sum(a.JYearCustomAmt)+sum(a.JCustomAmt),            JCustomAmt=sum(a.JCustomAmt),JYearInQty=SUM(a.JYearInQty)+SUM(a.JCurrentInQty),            JYearOutQty=SUM(a.JYearOutQty)+SUM(a.JCurrentOutQty),            SUM(a.JOpenQty) AS JOpenQty,            SUM(a.JCurrentInQty) AS JCurrentInQty, SUM(a.JCurrentOutQty) AS JCurrentOutQty,                 SUM(a.JOpenQty) + SUM(a.JCurrentInQty) - SUM(a.JCurrentOutQty) AS JEndQty,JConsumeCount=sum(a.JConsumeCount)                FROM (                SELECT JYear=year(JSendOutDate),JMonth=Month(JSendOutDate),JID as JMemberCardID,JYearCustomAmt=JYearConsumeAmt,JCustomAmt=0.0,JYearInQty=0.0,JYearOutQty=0.0,JOpenQty, JCurrentInQty = 0.0, JCurrentOutQty = 0.0,                   JEndQty = 0.0,JConsumeCount=0.0                  FROM TMemberCard  '++replace(@Con4,'JMemberCardID','JID')+ + ' and year(JSendOutDate)*100+Month(JSendOutDate) =(SELECT JPara FROM TSystemPara WHERE JID=41006)*100+ (SELECT JPara FROM TSystemPara WHERE JID=41007)              and JID not in (Select JMemberCardID from TMemberCardAcc)             union all              " & _
            "SELECT JYear,JMonth,JMemberCardID,JYearCustomAmt,JCustomAmt=0.0,JYearInQty,JYearOutQty,JOpenQty, JCurrentInQty = 0.0, JCurrentOutQty = 0.0,                   JEndQty = 0.0,JConsumeCount                  FROM TMemberCardAcc '+ @Con4+'                UNION ALL                SELECT JYear=year(JBillDate),JMonth=month(JBillDate),JMemberCardID,JYearCustomAmt=0.0, JCustomAmt=JBillAmt,JYearInQty=0.0,JYearOutQty=0.0,JOpenQty = 0.0,                 JCurrentInQty, JCurrentOutQty, JEndQty = 0.0,JConsumeCount                FROM VMemberCardIntegralIOList '+@Con+ @Con3 +'                ) as a             left outer join TMemberCard m on a.JMemberCardID=m.JID                  GROUP BY JEmpCode,JEmpName,JMemberCardID             ) as b '   end " & _
            "else if @iGroupby=1  begin  SET @sql=            'Select '+@sFields+' from             (SELECT JYear,JMonth,JEmpCode,JEmpName,JMemberCardID,JYearCustomAmt=sum(a.JYearCustomAmt)+sum(a.JCustomAmt),            JCustomAmt=sum(a.JCustomAmt),JYearInQty=SUM(a.JYearInQty)+SUM(a.JCurrentInQty),            JYearOutQty=SUM(a.JYearOutQty)+SUM(a.JCurrentOutQty),            SUM(a.JOpenQty) AS JOpenQty,            SUM(a.JCurrentInQty) AS JCurrentInQty, SUM(a.JCurrentOutQty) AS JCurrentOutQty,                 SUM(a.JOpenQty) + SUM(a.JCurrentInQty) - SUM(a.JCurrentOutQty) AS JEndQty,JConsumeCount=sum(a.JConsumeCount)                FROM (                SELECT JYear=year(JSendOutDate),JMonth=Month(JSendOutDate),JID as JMemberCardID,JYearCustomAmt=JYearConsumeAmt,JCustomAmt=0.0,JYearInQty=0.0,JYearOutQty=0.0,JOpenQty, JCurrentInQty = 0.0, JCurrentOutQty = 0.0,                   JEndQty = 0.0,JConsumeCount=0.0                  FROM TMemberCard  '++replace(@Con4,'JMemberCardID','JID')+ + ' and year(JSendOutDate)*100+Month(JSendOutDate) =(SELECT JPara FROM TSystemPara WHERE JID=41006)*100+ (SELECT JPara FROM TSystemPara WHERE JID=41007)              and JID not in (Select JMemberCardID from TMemberCardAcc)             union all              " & _
            "SELECT JYear,JMonth,JMemberCardID,JYearCustomAmt,JCustomAmt=0.0,JYearInQty,JYearOutQty,JOpenQty, JCurrentInQty = 0.0, JCurrentOutQty = 0.0,                   JEndQty = 0.0,JConsumeCount                  FROM TMemberCardAcc '+ @Con4+'                UNION ALL                SELECT JYear=year(JBillDate),JMonth=month(JBillDate),JMemberCardID,JYearCustomAmt=0.0, JCustomAmt=JBillAmt,JYearInQty=0.0,JYearOutQty=0.0,JOpenQty = 0.0,                 JCurrentInQty, JCurrentOutQty, JEndQty = 0.0,JConsumeCount                FROM VMemberCardIntegralIOList '+@Con+ @Con3 +'                ) as a             left outer join TMemberCard m on a.JMemberCardID=m.JID                  GROUP BY  JYear,JMonth,JEmpCode,JEmpName,JMemberCardID             ) as b '         end     exec (@sql)  "
        PRunTransCmd(strSql)

        strSql = "create PROC CUpDateMemberLevel   as   DECLARE @iRowCout INT    DECLARE @iFunctionID INT   DECLARE @dStandAmt DECIMAL(18,6)   DECLARE @iClassID INT   DECLARE @sFields VARCHAR(50)   SELECT @iRowCout=COUNT(*) FROM TMemberLevel    IF @iRowcout =0   GOTO  EndProc   CREATE TABLE #Level   (JMemberCardID INT,   JYearCustomAmt DECIMAL(18,6),   JYearInQty DECIMAL(18,6)   )   Insert into #Level(JMemberCardID,JYearCustomAmt,JYearInQty)    exec CMembercardIntegralBalance 0,'JMemberCardID,JYearCustomAmt,JYearInQty',''   Declare TLEVEL Cursor for          Select JFunctionID,JStandardAmt,JCardClassID From TMemberLevel ORDER BY JStandardAmt DESC        Open TLEVEL        Fetch Next From TLEVEL              into @iFunctionID, @dStandAmt,@iClassID      While @@Fetch_STATUS=0        begin       IF @iClassID >0       BEGIN        " & _
            "IF @iFunctionID=1          BEGIN      	 UPDATE TMemberCard SET JCardClassID = @iClassID   		 FROM TMemberCard m     		 LEFT OUTER JOIN #Level ON #Level.JMemberCardID =m.JID   		 WHERE #Level.JYearCustomAmt >=@dStandAmt   		 DELETE #Level WHERE #Level.JYearCustomAmt >=@dStandAmt          END      IF @iFunctionID=2        BEGIN      	 UPDATE TMemberCard SET JCardClassID = @iClassID   		 FROM TMemberCard m     		 LEFT OUTER JOIN #Level ON #Level.JMemberCardID =m.JID   		 WHERE #Level.JYearInQty >=@dStandAmt   		 DELETE #Level WHERE #Level.JYearInQty >=@dStandAmt          END       END     Fetch Next From TLEVEL     	 into @iFunctionID, @dStandAmt,@iClassID 	     END           Close TLEVEL        Deallocate TLEVEL      EndProc:  "
        PRunTransCmd(strSql)

        strSql = "create PROC CInsMemberCardToAcc       AS       DECLARE @sql VARCHAR(8000)       DECLARE @Year int        declare @Month INT       SELECT @Year =JPara FROM TSystemPara WHERE JID=41006       SELECT @Month =JPara FROM TSystemPara WHERE JID=41007       INSERT INTO TMemberCardAcc       (JMemberCardID,JYear,JMonth,JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty,       JOpenQty,JCurrentInQty,JCurrentOutQty,JConsumeCount,       JYearFillAmt,JOpenFillAmt,JInFillAmt,JOutFillAmt,       JOpenTimes,	JCurrentInTimes,JCurrentOutTimes,JEndTimes)      " & _
            "SELECT m.JID,@Year,@Month,JYearCustomAmt=m.JCustomAmt+m.JYearConsumeAmt-isnull(a.JBillAmt,0),       JCustomAmt=0.0,       JYearInQty=m.JCurrentInQty-isnull(a.JCurrentInQty,0),     JYearOutQty=m.JCurrentOutQty-isnull(a.JCurrentOutQty,0)-isnull(r.JCurrentOutQty,0),       JOpenQty=-isnull(r.JCurrentOutQty,0),JCurrentInQty=0.0,       JCurrentOutQty=0.0,JConsumeCount=m.JConsumeCount-isnull(a.JConsumeCount,0),        JYearFillAmt=f.JInFillAmt-isnull(b.JCurrentInAmt,0), JOpenFillAmt=f.JOpenFillAmt+(f.JInFillAmt-isnull(b.JCurrentInAmt,0))-(f.JOutFillAmt-isnull(b.JCurrentOutAmt,0)),      JInFillAmt=0.0, JOutFillAmt=0.0,        JOpenTimes=0.0,JCurrentInTimes=0.0,JCurrentOutTimes=0.0,JEndTimes=0.0        FROM TMemberCard m        LEFT OUTER JOIN        " & _
            "	 (select JCustomID as JMemberCardID,SUM(JBillAmt)AS JBillAmt,SUM(JIntegral) AS JCurrentInQty,       	 JCurrentOutQty=0.0,SUM(JConsumeCount) AS JConsumeCount       	 FROM      	   (SELECT JCustomID,JBillAmt,JIntegralType,JIntegral,JConsumeCount=0     		FROM TPosBillHist b     		WHERE b.JCustomID>0 AND b.JIntegralType=1001     		and YEAR (jbilldate)*100+MONTH(jbilldate)     		=(SELECT jPara FROM TSystemPara WHERE JID=41006)*100+(SELECT jPara FROM TSystemPara WHERE JID=41007)     		UNION ALL		     		SELECT JCustomID,JGridAmt,g.JIntegralType,g.JIntegral,JConsumeCount=0     		FROM TPosBillHist b     		LEFT OUTER JOIN TPosGridHist g ON b.JBillID=g.JBillID      		WHERE b.JCustomID>0 AND g.JIntegralType in (1003,1004)     		and YEAR (jbilldate)*100+MONTH(jbilldate)     		=(SELECT jPara FROM TSystemPara WHERE JID=41006)*100+(SELECT jPara FROM TSystemPara WHERE JID=41007)     	   ) dd       	  GROUP BY JCustomID       	 ) a ON m.JID=a.JMemberCardID        " & _
            "LEFT OUTER JOIN     (select jmembercardid,sum(JCurrentOutQty) AS JCurrentOutQty     from VMemberCardIntegralIOList      Where (year(JBillDate)*100+MONTH(JBillDate))=@Year*100+ @Month     GROUP BY jmembercardid) r ON m.JID=r.JMemberCardID 	   LEFT OUTER JOIN VMemberCardFillAmt f ON m.JID=f.JID       LEFT OUTER JOIN        	 (select JMemberCardID,SUM(JCurrentInAmt) AS JCurrentInAmt,       	 SUM(JCurrentOutAmt) AS JCurrentOutAmt       	 FROM VMemberCardValueIOList        	 Where (year(JBillDate)*100+MONTH(JBillDate))=@Year*100+ @Month GROUP BY JMemberCardID       	 ) b ON m.JID=b.JMemberCardID       UPDATE TMemberCardAcc SET JOpenQty=JYearInqty-JyearOutqty,     JEndQty=JYearInqty-JyearOutqty+JCurrentInQty-JCurrentOutQty,       JEndFillAmt=JOpenFillAmt+JInFillAmt-JoutFillAmt   "
        PRunTransCmd(strSql)

        If PSelectDSWithTrans("sysobjects", " where name = 'CBackCarryMonth'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop proc CBackCarryMonth"
            PRunTransCmd(strSql)
        End If

        strSql = "create PROC CBackCarryMonth            AS            DECLARE @sFields VARCHAR(5000)           DECLARE @sPeriod VARCHAR(1000)       DECLARE @sql VARCHAR(8000)             DECLARE @iYear int           DECLARE @iMonth int           SELECT @iYear=JPara FROM TSystemPara WHERE JID=41006           SELECT @iMonth=JPara FROM TSystemPara WHERE JID=41007           IF @iMonth=1            SET @sPeriod=' Where JYear =' +CONVERT(VARchar(10),(@iYear-1)) +' and JMonth =12'            ELSE            SET @sPeriod=' Where JYear =' +CONVERT(VARchar(10),@iYear) +' and JMonth >=' +CONVERT(VARchar(10),(@iMonth-1))           	           " & _
            "BEGIN           	SET @sFields='JGoodsID,	JYear,JMonth,JStockID,JDeptID,JOpenAmt,           	JOpenQty,JCurrentInAmt,JCurrentInQty,JCurrentOutAmt,JCurrentOutQty,JStockAmt,JStockQty,JStockPrice'           	DELETE TStockAcc           	exec('INSERT INTO TStockAcc(' +@sFields +')           	select ' + @sFields+ ' from TStockAccHist ' +@sPeriod )           	exec('delete from TStockAccHist ' +@sPeriod )		            END           " & _
            "BEGIN           	SET @sFields='JGoodsID,JAuxAttID1,JAuxAttID2,JYear,JMonth,JStockID,JDeptID,           	JOpenAmt,JOpenQty,JCurrentInAmt,JCurrentInQty,JCurrentOutAmt,JCurrentOutQty,           	JStockAmt,JStockQty'           	DELETE TStockAuxAcc           	exec('INSERT INTO TStockAuxAcc(' +@sFields +')           	select ' + @sFields+ ' from TStockAuxAccHist ' +@sPeriod )           	exec('delete from TStockAuxAccHist ' +@sPeriod )		            END           " & _
            "BEGIN           	SET @sFields='JDeptID,JSupClientID,JYear,JMonth,JOpenAmt,JCurrentInAmt,           	JCurrentOutAmt,JEndAmt,JDeptAsSupClientID'           	DELETE TPayCollectAcc           	exec('INSERT INTO TPayCollectAcc(' +@sFields +')           	select ' + @sFields+ ' from TPayCollectAccHist ' +@sPeriod )           	exec('delete from TPayCollectAccHist ' +@sPeriod )		            END           " & _
            "BEGIN           	SET @sFields='JBankID,JYear,JMonth,JOpenAmt,JCurrentInAmt,JCurrentOutAmt,JEndAmt'           	DELETE TBankAcc           	exec('INSERT INTO TBankAcc(' +@sFields +')           	select ' + @sFields+ ' from TBankAccHist ' +@sPeriod )           	exec('delete from TBankAccHist ' +@sPeriod )		            END           " & _
            "BEGIN           	SET @sFields='JYear,JMonth,JStockID,JGoodsID,JBatchCode,JExpirationDaten,JOpenQty'           	DELETE TStockBatchAcc           	exec('INSERT INTO TStockBatchAcc(' +@sFields +')           	select ' + @sFields+ ' from TStockBatchAccHist ' +@sPeriod )           	exec('delete from TStockBatchAccHist ' +@sPeriod )		            END           " & _
            "BEGIN           	SET @sFields='JAccID,JYear,JMonth,JOpenAmt,JCurrentInAmt,JCurrentOutAmt,JEndAmt'           	DELETE TInOneAcc           	exec('INSERT INTO TInOneAcc(' +@sFields +')           	select ' + @sFields+ ' from TInOneAccHist ' +@sPeriod )           	exec('delete from TInOneAccHist ' +@sPeriod )		            END           " & _
            "BEGIN           	SET @sFields='JDeptID,JSupClientID,JGoodsID,JYear,JMonth,JOpenAmt,JOpenQty,           	JOpenCostPrice,JCurrentInAmt,JCurrentInQty,JCurrentOutAmt,JCurrentOutQty,           	JStockAmt,JStockQty,JOperType'           	DELETE TLoanConsAcc           	exec('INSERT INTO TLoanConsAcc(' +@sFields +')           	select ' + @sFields+ ' from TLoanConsAccHist ' +@sPeriod )           	exec('delete from TLoanConsAccHist ' +@sPeriod )		            END           " & _
            "BEGIN           	SET @sFields='JYear,JMonth,JStockID,JGoodsID,JOpenPrice,JOpenQty,JOpenAmt,JQueueID'           	DELETE TStockQueueAcc           	exec('INSERT INTO TStockQueueAcc(' +@sFields +')           	select ' + @sFields+ ' from TStockQueueAccHist ' +@sPeriod )           	exec('delete from TStockQueueAccHist ' +@sPeriod )		            END           " & _
            "BEGIN           	DECLARE @iPara INT           	SELECT @iPara=JPara FROM TSystemPara WHERE JID=41013           	IF @iPara=0           	DELETE TProductCodeStock           END          " & _
            "BEGIN           	SET @sFields='JMemberCardID,JYear,JMonth,JYearCustomAmt,JCustomAmt, 		JYearInQty,JYearOutQty,JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty, 		JConsumeCount,JYearFillAmt,JOpenFillAmt,JInFillAmt,JOutFillAmt,JEndFillAmt, 		JOpenTimes,JCurrentInTimes,JCurrentOutTimes,JEndTimes'     		exec('IF EXISTS(SELECT top 1 JID FROM TMemberCardAccHist' +@sPeriod+')       		begin        			DELETE TMemberCardAcc        			INSERT INTO TMemberCardAcc(' +@sFields +')     				select ' + @sFields+ ' from TMemberCardAccHist ' +@sPeriod+ 				' delete from TMemberCardAccHist ' +@sPeriod +'       		end')           END     "
        PRunTransCmd(strSql)

        strSql = "Create PROC CMemberCardAccHist(@MachineCode varchar(100),@BeginYM VARCHAR(20),           @EndYM VARCHAR(20),@CardID VARCHAR(8000)='',@sSelectFields VARCHAR(8000)='*',@bPrintOut INT =1)          AS           DECLARE @TmpName VARCHAR(100)          DECLARE @TmpName2 VARCHAR(100)          DECLARE @sql VARCHAR(8000)          DECLARE @Cardsql VARCHAR(8000)          DECLARE @Fields VARCHAR(8000)          DECLARE @CurrYM VARCHAR(20)          SET @TmpName='#tmp'+ @MachineCode          SET @TmpName2='tempdb.dbo.temp'+ @MachineCode          exec('IF EXISTS(SELECT * FROM tempdb.dbo.sysobjects WHERE NAME =''temp'+@MachineCode+''') drop table ' + @TmpName2 )          " & _
            "SET @Fields=' JMemberCardID,JYear,JMonth,JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty,          	JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JConsumeCount,JYearFillAmt,JOpenFillAmt,JInFillAmt,          	JOutFillAmt,JEndFillAmt,JOpenTimes,JCurrentInTimes,JCurrentOutTimes,JEndTimes '          SET @Cardsql =''          IF @CardID <>''           SET @Cardsql=' and JMemberCardID in '+ @CardID          set @CurrYM=(SELECT JPara FROM TSystemPara  WHERE JID=41006 )*100+(SELECT JPara FROM TSystemPara  WHERE JID=41007)          " & _
            "SET @sql =          'Select top 0 * INTO '+ @TmpName + ' from TMemberCardAcc           if ' +@BeginYM + '>=' +@CurrYM +'           BEGIN              	Insert into '+ @TmpName +'(JMemberCardID,JYear,JMonth,JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty,          	JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JConsumeCount) exec CMembercardIntegralBalance 0,          	''JMemberCardID,JYear,JMonth,JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty,JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JConsumeCount'',          	'''+ @CardID +''',1           	Insert into ' + @TmpName +'(JMemberCardID,JYear,JMonth,JYearFillAmt,JOpenFillAmt,JInFillAmt,          	JOutFillAmt,JEndFillAmt) exec CMembercardFillBalance 0,'''+ @CardID +''' ,1           END            " & _
            "ELSE IF '+@EndYM +'<'+ @CurrYM +'                 Insert into ' + @TmpName + ' Select '+@Fields+' from TMemberCardAccHist Where JYear*100+JMonth >= '+@BeginYM +'and JYear*100+JMonth <= '+@EndYM +@Cardsql +'          else               BEGIN           	Insert into ' + @TmpName +'(JMemberCardID,JYear,JMonth,JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty,          	JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty) exec CMembercardIntegralBalance 0,          	''JMemberCardID,JYear,JMonth,JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty,JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty'',          	'''+ @CardID +''',1                    Insert into ' + @TmpName +'(JMemberCardID,JYear,JMonth,JYearFillAmt,JOpenFillAmt,JInFillAmt,          	JOutFillAmt,JEndFillAmt) exec CMembercardFillBalance 0,'''+ @CardID +''',1                   Insert into ' + @TmpName +' Select '+@Fields+' from TMemberCardAccHist Where JYear*100+JMonth >='+ @BeginYM +' and JYear*100+JMonth <=' + @EndYM +@Cardsql +'		             END           " & _
            "SELECT '+@sSelectFields+' into '+@TmpName2 +' from           (Select JMemberCardID,JCardCode=isnull(m.JEmpCode,''''),JCardName=isnull(m.JEmpName,''''),          JCardClassID,JCardClassName=isnull(c.JClassName,''''),JDeptCode=isnull(d.JClassCode,''''),JDeptName=isnull(d.JClassName,''''),          JYear,JMonth,JYearCustomAmt=isnull(sum(a.JYearCustomAmt),0),JCustomAmt=isnull(sum(a.JCustomAmt),0),          JYearInQty=isnull(sum(a.JYearInQty),0),JYearOutQty=isnull(sum(a.JYearOutQty),0),          JOpenQty=isnull(sum(a.JOpenQty),0),JCurrentInQty=isnull(sum(a.JCurrentInQty),0),JCurrentOutQty=isnull(sum(a.JCurrentOutQty),0),          JEndQty=isnull(sum(a.JEndQty),0),JConsumeCount=isnull(sum(a.JConsumeCount),0),          JYearFillAmt=isnull(sum(a.JYearFillAmt),0),JOpenFillAmt=isnull(sum(a.JOpenFillAmt),0),JInFillAmt=isnull(sum(a.JInFillAmt),0),          JOutFillAmt=isnull(sum(a.JOutFillAmt),0),JEndFillAmt=isnull(sum(a.JEndFillAmt),0),          JOpenTimes=isnull(SUM(a.JOpenTimes),0),          JCurrentInTimes=isnull(SUM(a.JCurrentInTimes),0),JCurrentOutTimes=isnull(SUM(a.JCurrentOutTimes),0),JEndTimes=isnull(SUM(a.JEndTimes),0)           " & _
            "FROM '+@TmpName + ' a           left outer Join TMemberCard m on m.JID =a.JMemberCardID          left outer Join TMemberCardClass c on c.JID =m.JCardClassID          left outer Join TDepartment d on d.JID =m.JDeptID          Group By JMemberCardID,m.JEmpCode,m.JEmpName,JCardClassID,c.JClassName,d.JClassCode,d.JClassName,           JYear,JMonth          ) b  order by JCardCode'          exec (@sql)      if @bPrintOut =1       EXEC('select * from '+@TmpName2)   "
        PRunTransCmd(strSql)

        strSql = "create PROC CMemberCardAccReport(@MachineCode varchar(100),@BeginYM VARCHAR(20),            @EndYM VARCHAR(20),@CardID VARCHAR(8000)='',@sSelectFields VARCHAR(8000)='*')           AS            DECLARE @TmpName2 VARCHAR(100)         DECLARE @sql VARCHAR(8000)         DECLARE @sFields VARCHAR(8000)         SET @sFields='JMemberCardID, JCardCode,JCardName,JCardClassID,JCardClassName,JDeptCode,JDeptName,           JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JOpenFillAmt,JInFillAmt,JOutFillAmt,JEndFillAmt,          JOpenTimes,JCurrentInTimes,JCurrentOutTimes,JEndTimes '         set @TmpName2='tempdb.dbo.temp'+ @MachineCode         exec CMemberCardAccHist  @MachineCode=@MachineCode,@BeginYM=@BeginYM,@EndYM=@EndYM,@CardID=@CardID,@sSelectFields=@sSelectFields,@bPrintOut=0         " & _
            "SET @sql= 'SELECT TOP 0 '+@sFields+' INTO #Group FROM '+ @TmpName2+'                  INSERT INTO #Group('+@sFields+')           SELECT JMemberCardID,JCardCode,JCardName,JCardClassID,JCardClassName,JDeptCode,JDeptName,           JOpenQty=0.0,JCurrentInQty,JCurrentOutQty,JEndQty=0.0,JOpenFillAmt=0.0,JInFillAmt,JOutFillAmt,          JEndFillAmt=0.0,JOpenTimes=0.0,JCurrentInTimes,JCurrentOutTimes,JEndTimes=0.0           FROM '+@TmpName2+'                     INSERT INTO #Group('+@sFields+')           SELECT JMemberCardID,JCardCode,JCardName,JCardClassID,JCardClassName,JDeptCode,JDeptName,           JOpenQty,JCurrentInQty=0.0,JCurrentOutQty=0.0,JEndQty=0.0,JOpenFillAmt,JInFillAmt=0.0,JOutFillAmt=0.0,          JEndFillAmt=0.0,JOpenTimes,JCurrentInTimes=0.0,JCurrentOutTimes=0.0,JEndTimes=0.0           FROM '+@TmpName2+' WHERE (jyear*100+JMonth)=(SELECT MIN(jyear*100+JMonth) FROM '+@TmpName2+')                    " & _
            "SELECT JMemberCardID, JCardCode,JCardName,JCardClassID,JCardClassName,JDeptCode,JDeptName,           JOpenQty=sum(JOpenQty),JCurrentInQty=sum(JCurrentInQty),JCurrentOutQty=sum(JCurrentOutQty),          JEndQty=sum(JOpenQty)+sum(JCurrentInQty)-sum(JCurrentOutQty),          JOpenFillAmt=sum(JOpenFillAmt),JInFillAmt=sum(JInFillAmt),JOutFillAmt=sum(JOutFillAmt),          JEndFillAmt=sum(JOpenFillAmt)+sum(JInFillAmt)-sum(JOutFillAmt),          JOpenTimes=sum(JOpenTimes),JCurrentInTimes=sum(JCurrentInTimes),JCurrentOutTimes=sum(JCurrentOutTimes),          JEndTimes=sum(JOpenTimes)+sum(JCurrentInTimes)-sum(JCurrentOutTimes)          from #Group           GROUP BY  JMemberCardID, JCardCode,JCardName,JCardClassID,JCardClassName,JDeptCode,JDeptName'          EXEC (@sql) "
        PRunTransCmd(strSql)

        strSql = "create proc CCurMemberacc               as                set nocount ON               declare @Sql varchar(8000)               declare @TmpName varchar(100)           declare @Year INT           declare @Month INT           declare @NextYear INT           declare @NextMonth INT           declare @sFields varchar(8000)             select @Year=JPara FROM TSystemPara  WHERE JID=41006            SELECT @Month=JPara FROM TSystemPara  WHERE JID=41007           IF @Month=12            BEGIN            	set @NextYear=@Year+1            	set @NextMonth=1            END           ELSE            BEGIN            	set @NextYear=@Year            	set @NextMonth=@Month+1            END	          SET @TmpName='tempdb.dbo.tempCarryMonth'             " & _
            "SET @Sql='exec CMemberCardAccHist @MachineCode=''CarryMonth'', @BeginYM='+convert(VARCHAR(20),(@Year*100+@Month))+', @EndYM='+convert(VARCHAR(20),(@Year*100+@Month))         EXEC (@sql)         IF EXISTS(SELECT TOP 1 * FROM tempdb.dbo.tempCarryMonth)           BEGIN           	DECLARE @FirstYM INT            	set @FirstYM =(SELECT TOP 1 jyear*100+jmonth FROM TMemberCardAcc)           	IF (@Year*100+@Month)<@FirstYM           	 GOTO EndProc           END         ELSE         	GOTO EndProc         exec('IF EXISTS(SELECT * FROM tempdb.dbo.sysobjects WHERE NAME =''tempCarryMonth'') drop table ' + @TmpName )           " & _
            "SET @sFields='JMemberCardID,JYear,JMonth,JYearCustomAmt,JCustomAmt,            JYearInQty,JYearOutQty,JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,             JConsumeCount,JYearFillAmt,JOpenFillAmt,JInFillAmt,JOutFillAmt,JEndFillAmt,             JOpenTimes,JCurrentInTimes,JCurrentOutTimes,JEndTimes'                SET @Sql='select top 0 * into ' + @TmpName+' from TMemberCardAcc              exec CMemberCardAccHist @MachineCode=''CarryMonth'', @BeginYM='+convert(VARCHAR(20),(@Year*100+@Month))+', @EndYM='+convert(VARCHAR(20),(@Year*100+@Month))+',@sSelectFields='''+@sFields+'''           insert into TMemberCardAccHist ('+@sFields+')            select * from '+@TmpName+'            delete TMemberCardAcc            insert into TMemberCardAcc('+@sFields+')            select JMemberCardID,'+convert(VARCHAR(20),@NextYear)+','+convert(VARCHAR(20),@NextMonth)+',JYearCustomAmt,0,JYearInQty,JYearOutQty,JEndQty,0,0,JEndQty,           JConsumeCount,JYearFillAmt,JEndFillAmt,0,0,JEndFillAmt,JEndTimes,0,0,JEndTimes            from '+@TmpName           EXEC (@Sql)          EndProc: "
        PRunTransCmd(strSql)

        If PSelectDSWithTrans("sysobjects", " where name = 'VCurCostPrice'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop VIEW VCurCostPrice"
            PRunTransCmd(strSql)
        End If

        strSql = "create VIEW VCurCostPrice   		as   SELECT a.*,d.jdeptid FROM  ( 	select VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID, VSeleRecord.JGoodsID,       	JCostPrice=case sum(VSeleRecord.JCostQty) when 0 then 0.0       	else round(sum(VSeleRecord.JCostAmt)/sum(VSeleRecord.JCostQty),6) end       	from       		(select JYear,JMonth,JDeptID,JGoodsID,JOpenQty as JCostQty,JOpenAmt as JCostAmt       		from TStockAcc WHERE JOpenQty <>0 and JOpenAmt<>0       		union all       		" & _
            "select JYear=year(b.JBillDate),JMonth=month(b.JBillDate),       		JDeptID =case b.JBillType when 1216 then JSecondDeptID else b.JDeptID end,     	    g.JGoodsID, JCostQty=case b.JBillType       		when 1401 then 0 else case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end end,       		JCostAmt=round(g.JGridAmt/(1+g.JTaxRate),2)+g.JSharedFeeAmt       		from TStockIOBill b      		left outer join TStockIOGrid g on g.JBillID=b.JID        		where b.JUseID>=0 and b.JPurchSaleMethod not in (4002,5002)    		and (b.JBillType in (1102,1104,1106,1401,1108,1216)        		or (b.JBillType in (1101,1299) and b.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))       		and year(b.JBillDate)*100+month(b.JBillDate)       		=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007)       		union all       	    " & _
            "select JYear=year(b.JBillDate),      		JMonth=month(b.JBillDate), b.JDeptID,b.JGoodsID,       		JCostQty=b.JStrucQty,JCostAmt=b.JBillAmt       		from TConstructionBill b   	    where b.JUseID>=0 and b.JBillType in (1110)        		and year(b.JBillDate)*100+month(b.JBillDate)       		=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007)       	    union all       		" & _
            "select JYear=year(b.JBillDate),JMonth=month(b.JBillDate),       		TStock.JDeptID,g.JGoodsID, JCostQty=g.JGridQty,      		JCostAmt=g.JGridAmt       		from TConstructionGrid g      		left outer join TConstructionBill b on b.JID=g.JBillID       		left outer join TStock on TStock.JID=g.JStockID where b.JUseID>=0       		and b.JBillType in (1210)        		and year(b.JBillDate)*100+month(b.JBillDate)       		=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007)     		union all       		" & _
            "select JYear=year(b.JBillDate),JMonth=month(b.JBillDate),       		b.JDeptID,g.JGoodsID,JCostQty=0.0,JCostAmt=g.JGridAmt       		from TAdjBill b       		left outer join TAdjGrid g on g.JBillID=b.JID       	    where b.JUseID>=0       		and b.JBillType = 1404 and b.JInventType=1 and year(b.JBillDate)*100+month(b.JBillDate)       		=(select JPara from TSystemPara where JID=41006)*100 +(select JPara from TSystemPara where JID=41007)   	)       	as VSeleRecord       	left outer join VDeptRelation on VDeptRelation.JDeptID=VSeleRecord.JDeptID       	group by VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID, VSeleRecord.JGoodsID  ) A LEFT OUTER JOIN VDeptRelation d ON d.JIndieDeptID=a.JindieDeptID "
        PRunTransCmd(strSql)

        strSql = "CREATE VIEW VIntegralToSaveValueBill AS  SELECT t.JID,        JBillDate,        JBillCode,        t.JDeptID,        JDeptCode = CASE t.JDeptID                         WHEN 0 THEN ''                         ELSE TDepartment.JClassCode                    END,        JDeptName = CASE t.JDeptID                         WHEN 0 THEN ''                         ELSE TDepartment.JClassName                    END,        JEmpCode = CASE JMemberCardID                        WHEN 0 THEN ''                        ELSE TMemberCard.JEmpCode                   END,        JEmpName = CASE JMemberCardID                        WHEN 0 THEN ''                        ELSE TMemberCard.JEmpName                   END,        TMemberCard.JCardClassID,                                  JCardClassName = CASE JCardClassID                              WHEN 0 THEN ''                              ELSE TMemberCardClass.JClassName                         END,        JMemberCardID,        JPreIntegral,        JIntegral,        JSaveValue,        " & _
            "JUserCode = CASE t.JInputrID                         WHEN 0 THEN ''                         ELSE TUser.JUserCode                    END,        JUserName = CASE t.JInputrID                         WHEN 0 THEN ''                         ELSE TUser.JUserName                    END,        t.JInputrID,        t.JMemo,        JBillType,        JUseID FROM   TIntegralToSaveValueBill t        LEFT OUTER JOIN TMemberCard             ON  JMemberCardID = TMemberCard.JID        LEFT JOIN TMemberCardClass             ON  TMemberCard.JCardClassID = TMemberCardClass.JID        LEFT OUTER JOIN TUser             ON  t.JInputrID = TUser.JID        LEFT JOIN TDepartment             ON  t.JDeptID = TDepartment.JID "
        PRunTransCmd(strSql)

        strSql = "alter PROC CCostPriceToTable AS DELETE TCurCostPrice INSERT INTO TCurCostPrice SELECT JYear,JMonth,JIndieDeptID,jdeptid,JGoodsID,JCostPrice FROM VCurCostPrice WHERE JCostPrice<>0 "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES(	1,1906,35010) INSERT INTO TUserFunc(JUserID,JFunctionID,JOperationID) VALUES(1,1906,35010) INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES(	1,1906,35020) INSERT INTO TUserFunc(JUserID,JFunctionID,JOperationID) VALUES(1,1906,35020) INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES(	1,1906,35030) INSERT INTO TUserFunc(JUserID,JFunctionID,JOperationID) VALUES(1,1906,35030) INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES(	1,1906,35040) INSERT INTO TUserFunc(JUserID,JFunctionID,JOperationID) VALUES(1,1906,35040) INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES(	1,1906,35050) INSERT INTO TUserFunc(JUserID,JFunctionID,JOperationID) VALUES(1,1906,35050) INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES(	1,1906,35051) INSERT INTO TUserFunc(JUserID,JFunctionID,JOperationID) VALUES(1,1906,35051) INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES(	1,1906,35060) INSERT INTO TUserFunc(JUserID,JFunctionID,JOperationID) VALUES(1,1906,35060) "
        PRunTransCmd(strSql)

        strSql = "delete TPosbill where (select count(*) from TPosBillHist as a where JBillDate=TPosBill.JBillDate  and JStockID=TPosBill.JStockID and JMachineID=TPosBill.JMachineID and JSequenceID=TPosBill.JSequenceID  and JInputrID=TPosBill.JInputrID and JCustomID=TPosBill.JCustomID and JBillAmt=TPosBill.JBillAmt  and JHandleID=TPosBill.JHandleID)>0 ; delete TPosbill where JID<>(select min(JID) from TPosBill as a where JBillDate=TPosBill.JBillDate  and JStockID=TPosBill.JStockID and JMachineID=TPosBill.JMachineID and JSequenceID=TPosBill.JSequenceID  and JInputrID=TPosBill.JInputrID and JCustomID=TPosBill.JCustomID and JBillAmt=TPosBill.JBillAmt  and JHandleID=TPosBill.JHandleID) ;delete TPosGrid where JBillID not in (select JID from TPosBill) delete TPosCollectGrid where JBillID not in (select JID from TPosBill) "
        PRunTransCmd(strSql)

        PUpDatePOSMemberIntegral("TPosBill")
        PUpDatePOSMemberIntegral("TPosBillHist")

        strSql = "exec CInsMemberCardToAcc "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TUserFunc(JUserID,JFunctionID,JOperationID) VALUES(1,1415,35010) INSERT INTO TUserFunc(JUserID,JFunctionID,JOperationID) VALUES(1,1415,35020) INSERT INTO TUserFunc(JUserID,JFunctionID,JOperationID) VALUES(1,1415,35030) INSERT INTO TUserFunc(JUserID,JFunctionID,JOperationID) VALUES(1,1415,35040) INSERT INTO TUserFunc(JUserID,JFunctionID,JOperationID) VALUES(1,1415,35050) INSERT INTO TUserFunc(JUserID,JFunctionID,JOperationID) VALUES(1,1415,35051) INSERT INTO TUserFunc(JUserID,JFunctionID,JOperationID) VALUES(1,1415,35060) "
        PRunTransCmd(strSql)

        strSql = "CREATE TABLE TBusCommissionBill (       JID int IDENTITY(1,1) PRIMARY KEY,        JDeptID INT DEFAULT 0,    JUseDeptID VARCHAR(200) DEFAULT '',     JBillCode varchar(20) DEFAULT 0,     JBillName varchar(40) DEFAULT 0,    JBillDate DATETIME,   JBillType INT DEFAULT 0,    JBeginDate DATETIME,    JEndDate DATETIME,   JHandleID INT DEFAULT 0,   JMemo VARCHAR(200) DEFAULT '',   JPercentType INT DEFAULT 0,    JSetType INT DEFAULT 0,    JCommRate decimal(18,6) default 0,    JChkrID INT DEFAULT 0,    JInputrID INT DEFAULT 0,   JUseID INT DEFAULT 0     ) "
        PRunTransCmd(strSql)

        strSql = "CREATE TABLE TBusCommissionGrid    (       JID int IDENTITY(1,1) PRIMARY KEY,        JBillID INT DEFAULT 0,    JClassGoodsID int default 0,   JCommission decimal(18,6) default 0,   JOrderID INT DEFAULT 0,    JUseID INT DEFAULT 0,     JMemo VARCHAR(500) DEFAULT '',     ) "
        PRunTransCmd(strSql)

        strSql = "alter table TEmployee add JBusCommID int default 0"
        PRunTransCmd(strSql)

        strSql = "update TEmployee set JBusCommID=0"
        PRunTransCmd(strSql)

        strSql = "CREATE VIEW VBusCommissionBillBrow AS SELECT TBusCommissionBill.JID,	        TBusCommissionBill.JBillDate,	             TBusCommissionBill.JBillType,	               TBusCommissionBill.JDeptID,          TBusCommissionBill.JUseDeptID,                                               JDeptName = CASE TBusCommissionBill.JDeptID                         WHEN 0 THEN ''                         ELSE TDepartment.JClassName                    END,        TBusCommissionBill.JBillCode,        TBusCommissionBill.JBillName,        TBusCommissionBill.JSetType,	        JSetTypeName = CASE TBusCommissionBill.JSetType                             WHEN 0 THEN '按货品分类'                            WHEN 1 THEN '按品牌'                            WHEN 2 THEN '按单个货品'                            ELSE ''                       END,        TBusCommissionBill.JPercentType,        JPercentTypeName = CASE TBusCommissionBill.JPercentType                                WHEN 0 THEN '按销售量'                                WHEN 1 THEN '按销售额'                                WHEN 2 THEN '按毛利'                                WHEN 3 THEN '按回款额'                                ELSE ''                           END,        " & _
            "TBusCommissionBill.JChkrID,        JChkrName = CASE TBusCommissionBill.JChkrID                         WHEN 0 THEN ''                         ELSE TUser.JUserName                    END,        TBusCommissionBill.JUseID,	        JUseState = CASE                          WHEN TBusCommissionBill.JChkrID                               > 0 THEN '已审'                         WHEN TBusCommissionBill.JChkrID                               = 0 THEN CASE                                             WHEN TBusCommissionBill.JUseID                                                 =                                                 -                                                 1 THEN '作废'                                            ELSE ''                                       END                    END,        TBusCommissionBill.JInputrID,          JInputrName = CASE                            WHEN TBusCommissionBill.jInputrID > 0 THEN TUserInputr.JUserName                           ELSE ''                      END,	        TBusCommissionBill.JHandleID,	        JHandleName = CASE                            WHEN TBusCommissionBill.JHandleID > 0 THEN TEmployee.JEmpName                           ELSE ''                       END,        TBusCommissionBill.JMemo  " & _
            "FROM   TBusCommissionBill             LEFT OUTER JOIN TDepartment             ON  TBusCommissionBill.JDeptID = TDepartment.JID        LEFT OUTER JOIN TUser             ON  TBusCommissionBill.JChkrID = TUser.JID        LEFT OUTER JOIN TEmployee             ON  TBusCommissionBill.JHandleID = TEmployee.JID        LEFT OUTER JOIN TUser AS TUserInputr             ON  TBusCommissionBill.JInputrID = TUserInputr.JID "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TUserFunc(	JUserID,JFunctionID,JOperationID) VALUES (1,61922,35050) INSERT INTO TUserFunc(	JUserID,JFunctionID,JOperationID) VALUES (1,61922,35051) INSERT INTO TUserFunc(	JUserID,JFunctionID,JOperationID) VALUES (1,61922,35060) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES (1,61922,35050) INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES (1,61922,35051) INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES (1,61922,35060) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61922,10,'JBillDate','开单日期','开单日期',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61922,20,'JBillCode','单据编号','单据编号',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61922,30,'JDeptName','发生机构','发生机构',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61922,40,'JSummary','摘要','摘要',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61922,50,'JCurrentInAmt','本期增加','本期增加',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61922,60,'JCurrentOutAmt','本期减少','本期减少',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61922,70,'JEndAmt','期末余额','期末余额',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TPageSetup(JReportID,JPaperName,JLandscape,JMarginLeft,JMarginRight,JMarginTop,JMarginBottom) VALUES(61922,'A4',0,150,150,200,200) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TUserFunc(	JUserID,JFunctionID,JOperationID) VALUES (1,61923,35050) INSERT INTO TUserFunc(	JUserID,JFunctionID,JOperationID) VALUES (1,61923,35051) INSERT INTO TUserFunc(	JUserID,JFunctionID,JOperationID) VALUES (1,61923,35060) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES (1,61923,35050) INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES (1,61923,35051) INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES (1,61923,35060) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61923,10,'JBillDate','开单日期','开单日期',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61923,20,'JBillCode','单据编号','单据编号',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61923,30,'JDeptName','发生机构','发生机构',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61923,40,'JSummary','摘要','摘要',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61923,50,'JCurrentInAmt','本期增加','本期增加',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61923,60,'JCurrentOutAmt','本期减少','本期减少',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61923,70,'JEndAmt','期末余额','期末余额',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TPageSetup(JReportID,JPaperName,JLandscape,JMarginLeft,JMarginRight,JMarginTop,JMarginBottom) VALUES(61923,'A4',0,150,150,200,200) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TUserFunc(	JUserID,JFunctionID,JOperationID) VALUES (1,61925,35050) INSERT INTO TUserFunc(	JUserID,JFunctionID,JOperationID) VALUES (1,61925,35051) INSERT INTO TUserFunc(	JUserID,JFunctionID,JOperationID) VALUES (1,61925,35060) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES (1,61925,35050) INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES (1,61925,35051) INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES (1,61925,35060) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61925,10,'JDeptCode','机构编码','机构编码',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61925,20,'JDeptName','机构名称','机构名称',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61925,30,'JCardCode','会员编码','会员编码',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61925,40,'JCardName','会员名称','会员名称',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61925,50,'JCardClassName','会员分类','会员分类',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61925,60,'JOpenQty','期初积分','期初积分',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61925,70,'JCurrentInQty','本期增加','本期增加',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61925,80,'JCurrentOutQty','本期减少','本期减少',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61925,90,'JEndQty','期末积分','期末积分',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61925,100,'JOpenFillAmt','期初余额','期初余额',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61925,110,'JInFillAmt','本期增加','本期增加',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61925,120,'JOutFillAmt','本期减少','本期减少',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) VALUES(61925,130,'JEndFillAmt','期末余额','期末余额',20,1,1,0,80) "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TPageSetup(JReportID,JPaperName,JLandscape,JMarginLeft,JMarginRight,JMarginTop,JMarginBottom) VALUES(61925,'A4',0,150,150,200,200) "
        PRunTransCmd(strSql)

        strSql = "alter view VPosBillList2 as            SELECT VPosBill.JID, VPosBill.JBillDate, JBillCode = VPosBill.JSequenceID,                  VPosBill.JDeptID, VPosBill.JDeptCode, VPosBill.JDeptName, VPosBill.JStockID,                  VPosBill.JStockCode, VPosBill.JStockName, VPosBill.JMachineID, TGoods.JClassID,                  JClassCode = isnull(TBasicSort.JClassCode, ''),                  JClassName = isnull(TBasicSort.JClassName, ''),VPosGrid.JGoodsID,JBrandID,          JBrandCode = isnull(TBrand.JClassCode, ''),JBrandName=isnull(TBrand.JClassName, ''),              TGoods.JGoodsCode, TGoods.JGoodsName, TGoods.JModel, VPosGrid.JMultiUnitID,                  JUnit = CASE VPosGrid.JMultiUnitID WHEN 0 THEN TGoods.JUnit ELSE TMultiUnit.JUnit                  END, JAuxAttID1 = isnull(VPosGrid.JAuxAttID1, 0),                  JAuxAttCode1 = isnull(TGoodsAuxAtt1.JClassCode, ''),                  JAuxAttName1 = isnull(TGoodsAuxAtt1.JClassName, ''),                  JAuxAttID2 = isnull(VPosGrid.JAuxAttID2, 0),                  JAuxAttCode2 = isnull(TGoodsAuxAtt2.JClassCode, ''),                  JAuxAttName2 = isnull(TGoodsAuxAtt2.JClassName, ''), VPosGrid.JPointSalePrice,                  VPosGrid.JGridQty,VPosGrid.JProductCode,                 " & _
            "JGridPrice = CASE VPosGrid.JGridQty WHEN 0 THEN 0.0 ELSE round(VPosGrid.JGridAmt                  / VPosGrid.JGridQty, 2) END,                  JGridAmt = CASE VPosGrid.JGridQty WHEN 0 THEN 0.0 ELSE VPosGrid.JGridAmt END,                  VPosBill.JInputrID, VPosBill.JUserCode, VPosBill.JUserName, VPosBill.JCustomID,                  VPosBill.JCustomCode, VPosBill.JCustomName,                  JSaveCardID = isnull(TPosCollectGrid.JSaveCardID, 0),                  JCreditCardNo = isnull(TPosCollectGrid.JCreditCardNo, ''), VPosBill.JHandleID,                  VPosBill.JHandleCode, VPosBill.JHandleName, JSupplierID = TGoods.JSupClientID,                  TGoods.JSupplyType, VPosBill.JTeamCode, VPosBill.JMemo,VPosBill.JSaleType,                  JSupplierCode = CASE TGoods.JSupplyType WHEN 0 THEN isnull(TSupClient.JSupClientCode,                  '') ELSE isnull(TDepartment.JClassCode, '') END,                  JSupplierName = CASE TGoods.JSupplyType WHEN 0 THEN isnull(TSupClient.JSupClientName,                  '') ELSE isnull(TDepartment.JClassName, '') END,            	VPosBill.JSupClientID,           	" & _
            "JSupClientCode = case isnull(VPosBill.JSupClientID,0) when 0 then '' else isnull(TSupClient2.JSupClientCode,'') end,           	JSupClientName = case isnull(VPosBill.JSupClientID,0) when 0 then '' else isnull(TSupClient2.JSupClientName,'') end,           	VPosBill.JGridType,                  JGridTypeName = CASE VPosBill.JGridType WHEN 3001 THEN '收据' WHEN 3002 THEN                  '发票' ELSE '' END, VPosGrid.JCRCID, VPosBill.JBillAmt, VPosBill.JWithdrawID,                  JSaleMethodName = CASE VPosBill.JWithdrawID WHEN 0 THEN '销售' WHEN 1 THEN '退货'                  ELSE '' END ,               VPosGrid.JPriceAttID,VPosGrid.JTransRate            " & _
            "FROM VPosBill LEFT OUTER JOIN                     (SELECT JBillID, JGoodsID, JMultiUnitID, JAuxAttID1, JAuxAttID2, JPointSalePrice,                           JGridQty, JGridAmt, JCRCID ,JPriceAttID,JProductCode,JTransRate                   FROM TPosGrid               UNION ALL                    SELECT JBillID, JGoodsID, JMultiUnitID, JAuxAttID1, JAuxAttID2, JPointSalePrice,                           JGridQty, JGridAmt, JCRCID ,JPriceAttID,JProductCode,JTransRate                    FROM TPosGridHist) AS VPosGrid ON                  VPosGrid.JBillID = VPosBill.JID AND VPosBill.JSaleType = 0 LEFT OUTER JOIN                 TGoods ON VPosGrid.JGoodsID = TGoods.JID LEFT OUTER JOIN                 TMultiUnit ON TMultiUnit.JGoodsID = VPosGrid.JGoodsID AND                  TMultiUnit.JID = VPosGrid.JMultiUnitID LEFT OUTER JOIN                 TSupClient ON TSupClient.JID = TGoods.JSupClientID LEFT OUTER JOIN                 TSupClient as TSupClient2 ON TSupClient2.JID = VPosBill.JSupClientID LEFT OUTER JOIN                 TDepartment ON TDepartment.JID = TGoods.JSupClientID LEFT OUTER JOIN                 TBasicSort ON TGoods.JClassID = TBasicSort.JID LEFT OUTER JOIN             TBrand on TGoods.JBrandID = TBrand.JID LEFT OUTER JOIN             " & _
            "TGoodsAuxAtt AS TGoodsAuxAtt1 ON                  TGoodsAuxAtt1.JID = VPosGrid.JAuxAttID1 LEFT OUTER JOIN                 TGoodsAuxAtt AS TGoodsAuxAtt2 ON                  TGoodsAuxAtt2.JID = VPosGrid.JAuxAttID2 LEFT OUTER JOIN                     (SELECT *                    FROM TPosCollectGrid                    WHERE jid IN                              (SELECT MIN(JID)                             FROM TPosCollectGrid                             GROUP BY JBillID)                    UNION ALL                    SELECT *                    FROM TPosCollectGridHist                    WHERE jid IN                              (SELECT MIN(JID)                             FROM TPosCollectGridHist                             GROUP BY JBillID)) AS TPosCollectGrid ON                  TPosCollectGrid.JBillID = VPosBill.JID AND VPosBill.JSaleType = 0    "
        PRunTransCmd(strSql)

        strSql = "Create view VEmployeeComm as select TEmployee.JID,TEmployee.JDeptID,JEmpCode,JEmpName,JPercentType=isnull(JPercentType,0),JSetType=isnull(JSetType,0), JCommRate=isnull(JCommRate,0), JClassID=case when isnull(JSetType,0)=0 then case when isnull(JClassGoodsID,0)=-1 then 0 else isnull(JClassGoodsID,0) end else -1 end, JBrandID=case when isnull(JSetType,0)=1 then isnull(JClassGoodsID,0) else -1 end, JGoodsID=case when isnull(JSetType,0)=2 then isnull(JClassGoodsID,0) else -1 end, JClassGoodsID=isnull(JClassGoodsID,0),JCommission=isnull(JCommission,0) from TEmployee left outer join TBusCommissionBill on JBusCommID =TBusCommissionBill.JID left outer join TBusCommissionGrid on JBillID=TBusCommissionBill.JID "
        PRunTransCmd(strSql)

        strSql = "insert tuserfunc values(1,61415,35050)      insert tuserfunc values(1,61415,35060)      insert tuserfunc values(1,61415,35051)      insert tusergroupfunc values(1,61415,35050)      insert tusergroupfunc values(1,61415,35060)     insert tusergroupfunc values(1,61415,35051)      insert tbodycol values(61415,10,'JEmpCode','职员编号','',25,1,1,0,25)    insert tbodycol values(61415,20,'JEmpName','职员名称','',20	,1,1,0,20)   insert tbodycol values(61415,30,'JDeptCode','机构编码','',25,1,1,0,25)     insert tbodycol values(61415,40,'JDeptName','机构名称','',40,1,1,0,40)     insert tbodycol values(61415,50,'JGoodsCode','货品编码','',20,1,1,0,20)     insert tbodycol values(61415,60,'JGoodsName','货品名称','',40,1,1,0,15)      insert tbodycol values(61415,70,'JClassCode','货品分类编码','',10,1,1,0,20)     insert tbodycol values(61415,80,'JClassName','货品分类名称','',20,1,1,0,20)   insert tbodycol values(61415,90,'JBrandCode','品牌编码','',10,1,1,0,20)     insert tbodycol values(61415,100,'JBrandName','品牌名称','',20	,1,1,0,20)    insert tbodycol values(61415,110,'JPerExp','计提方式','',20	,1,1,0,20)       insert tpagesetup values(61415,'A4',0,150,150,200,200)      " & _
            "insert tuserfunc values(1,61416,35050)      insert tuserfunc values(1,61416,35060)      insert tuserfunc values(1,61416,35051)      insert tusergroupfunc values(1,61416,35050)      insert tusergroupfunc values(1,61416,35060)     insert tusergroupfunc values(1,61416,35051)      insert tbodycol values(61416,10,'JEmpCode','职员编号','',25,1,1,0,25)    insert tbodycol values(61416,20,'JEmpName','职员名称','',20	,1,1,0,20)   insert tbodycol values(61416,30,'JDeptCode','机构编码','',25,1,1,0,25)     insert tbodycol values(61416,40,'JDeptName','机构名称','',40,1,1,0,40)   insert tpagesetup values(61416,'A4',0,150,150,200,200)     "
        PRunTransCmd(strSql)

        strSql = "Create Proc CBusinessSaleComm(@sMachineCode Varchar(50) ='123',@sDeptID varchar(500)='', @sGoodsID varchar(500)='',@sHandleID varchar(500)='', @sClassID varchar(500)='',@sBrandID varchar(500)='', @iGroupType int=0,@sBeginYM int=0,@sEndYM int=0)  as  DECLARE @sCostPriceTable  varchar(100) DECLARE @sTmpSaleTableName  varchar(100) DECLARE @sTmpSaleTable  varchar(100) DECLARE @sTmpEmpTable  varchar(100) DECLARE @sql  varchar(8000) DECLARE @AddSql  varchar(8000) DECLARE @sDeptCon varchar(500) DECLARE @sCon Varchar(8000)  SET @sTmpSaleTableName='tmp'+ @sMachineCode +'Sale' SET @sTmpSaleTable='tempdb.dbo.'+ @sTmpSaleTableName SET @sCostPriceTable = 'tmp' + @sMachineCode + 'CostPrice' set @sTmpEmpTable='tempdb.dbo.Tmp'+ @sMachineCode+'Handle' set @sDeptCon='' set @sCon='' if @sDeptID<>'' and @sDeptID<>'0'  begin   set @sDeptCon=' where JDeptID in('+ @sDeptID +')' end  if @sDeptCon='' begin   set @sDeptCon=' where 1=1 ' end  " & _
            "if @sGoodsID<>'' and @sGoodsID<>'0' begin   set @sCon=@sCon +' and JGoodsID in('+ @sGoodsID +')' end if @sHandleID<>'' and @sHandleID<>'0' begin   set @sCon=@sCon +' and JHandleID in('+ @sHandleID +')' end if @sClassID<>'' and @sClassID<>'0' begin   set @sCon=@sCon +' and JClassID in('+ @sClassID +')' end if @sBrandID<>'' and @sBrandID<>'0' begin   set @sCon=@sCon +' and JBrandID in('+ @sBrandID +')' end exec('if exists(select * from tempdb.dbo.sysobjects where name =''' + @sTmpSaleTableName +''')               drop table ' + @sTmpSaleTable) exec('if exists(select * from tempdb.dbo.sysobjects where name =''Tmp' + @sMachineCode +'Handle'')               drop table ' + @sTmpEmpTable) " & _
            "set @sql='select * into '+ @sTmpSaleTable +' from ( select JID,JYear=year(JBillDate),JMonth=Month(JBillDate),JHandleID,JDeptID,JDeptCode,JDeptName, JClassID,JClassCode,JCLassName,JGoodsID,JGoodsCode,JGoodsName,JBrandID,JBrandCode,JBrandName, JGridQty=JSaleQty,JGridAmt=JSaleAmt from VSaleStatus where JHandleID>0 and year(JBillDate)*100 + Month(JBillDate) >= '+ convert(varchar(10),@sBeginYM) +'   and year(jbillDate)*100+Month(JBillDate) <= '+convert(varchar(10),@sEndYM) +  @sCon +' union all select JID,JYear=year(JBillDate),JMonth=Month(JBillDate),JHandleID,JDeptID,JDeptCode,JDeptName, JClassID,JClassCode,JCLassName,JGoodsID,JGoodsCode,JGoodsName,JBrandID,JBrandCode,JBrandName, JGridQty=case when JTransRate>1 then JGridQty * JTransRate else JGridQty end,JGridAmt from vPosbilllist2  where JHandleID>0 and year(JBillDate)*100 + Month(JBillDate) >= '+ convert(varchar(10),@sBeginYM) +'   and year(jbillDate)*100+Month(JBillDate) <= '+convert(varchar(10),@sEndYM) + @sCon+ ') a' exec(@sql) print @sql exec CCostPriceForAvg @sMachineCode,'',@sGoodsID,'',@sBeginYM,@sEndYM  " & _
            "set @AddSql='select JHandleID,JEmpCode,JEmpName,JDeptID,JDeptCode,JDeptName,JGoodsID,JGoodsCode,JGoodsName,JClassID,JClassCode,JClassName, JBrandID,JBrandCode,JBrandName,JPercentType,JPerExp,JSetType,JCommission0,JCollectAmt0=sum(JCollectAmt0),JCommission1,JCollectAmt1=sum(JCollectAmt1),JCommission2,JCollectAmt2=sum(JCollectAmt2),JCommRate, JCollectAmt3=sum(JCollectAmt3),JEmpCollAmt0=sum(JEmpCollAmt0),JEmpCollAmt1=sum(JEmpCollAmt1),JEmpCollAmt2=sum(JEmpCollAmt2),JEmpCollAmt3=sum(JEmpCollAmt3),JEmpCollAmt=sum(JEmpCollAmt) into ' + @sTmpEmpTable + '  from ( Select VEmployeeComm.JID as JHandleID,JEmpCode,JEmpName,VEmployeeComm.JDeptID,JDeptCode=tdepartment.JClassCode,JDeptName=tdepartment.JClassName,JGoodsID=0, JGoodsCode='''',JGoodsName='''',JClassID=0,JClassCode='''',JCLassName='''',JBrandID=0,JBrandCode='''',JBrandName='''',JPercentType,JPerExp=''按回款额'',JSetType,JCommRate, JCommission0=0,JCommission1=0,JCommission2=0, JCollectAmt0=0,JCollectAmt1=0,JCollectAmt2=0,JCollectAmt3=isnull(JCollectAmt,0), JEmpCollAmt0=0,JEmpCollAmt1=0,JEmpCollAmt2=0,JEmpCollAmt3=isnull(round(JCollectAmt*JCommRate/100,2),0),JEmpCollAmt=isnull(round(JCollectAmt*JCommRate/100,2),0) from VEmployeeComm  " & _
            "left outer join ( select TPayCollectBill.JID,JYear=year(JBillDate),JMonth=Month(JBillDate),JHandleID,JDeptID,JGoodsID=0,JBillCode,JBillType,                   JGoodsAmt=0.0,JCollectAmt=JBillAmt,JUseID=0, JUseBillType =0                    from TPayCollectBill       where TPayCollectBill.JUseID>=0 and JBillType=1502  and JHandleID>0 and year(JBillDate)*100 + Month(JBillDate) >= '+ convert(varchar(10),@sBeginYM) +'   and year(jbillDate)*100+Month(JBillDate) <= '+convert(varchar(10),@sEndYM)+ ' union all  select torderbill.JID,JYear=year(JBillDate),JMonth=Month(JBillDate),JHandleID,JDeptID,JGoodsID=0,JBillCode,torderbill.JBillType,                        JGoodsAmt=0.0,JCollectAmt=JPreCollectAmt  ,JUseID=0,JUseBillType=0                  from (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect where JBillType =1302 group by                  JBillID,JBillType) as TPreCollect                 left outer join torderbill                  on TOrderBill.JID =TPreCollect.JBillID and TOrderBill.JBillType =TPreCollect.JBillType                  Where JUseID <>-1  and JHandleID>0 and year(JBillDate)*100 + Month(JBillDate) >= '+ convert(varchar(10),@sBeginYM) +'   and year(jbillDate)*100+Month(JBillDate) <= '+convert(varchar(10),@sEndYM)+'     union all            " & _
            "select TStockIOBill.JID,JYear=year(JBillDate),JMonth=Month(JBillDate),JHandleID,JDeptID,JGoodsID=0,JBillCode,TStockIOBill.JBillType,                        JGoodsAmt=0.0,JCollectAmt=JPreCollectAmt ,JUseID=0,JUseBillType=0                   from (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect where JBillType =1201 group by                  JBillID,JBillType) as TPreCollect                 left outer join TStockIOBill                  on TStockIOBill.JID =TPreCollect.JBillID and TStockIOBill.JBillType =TPreCollect.JBillType           Where JUseID >=0  and JHandleID>0 and year(JBillDate)*100 + Month(JBillDate) >= '+ convert(varchar(10),@sBeginYM) +'   and year(jbillDate)*100+Month(JBillDate) <= '+convert(varchar(10),@sEndYM)+') as TemPayCollect  on TemPayCollect.JHandleID=VEmployeeComm.JID left outer join tdepartment  on tdepartment.JID=VEmployeeComm.JDeptID    where VEmployeeComm.JPercentType =3 union all " & _
            "Select b.JID as JHandleID,JEmpCode,JEmpName,b.JDeptID,JDeptCode=tdepartment.JClassCode,JDeptName=tdepartment.JClassName,a.JGoodsID, JGoodsCode,JGoodsName,a.JClassID,a.JClassCode,a.JCLassName,a.JBrandID,JBrandCode,JBrandName,JPercentType,JPerExp=''按数量'',JSetType,JCommRate, JCommission0=JCommission,JCommission1=0,JCommission2=0, JCollectAmt0=isnull(JGridQty,0),JCollectAmt1=0,JCollectAmt2=0,JCollectAmt3=0, JEmpCollAmt0=isnull(round(JGridQty*JCommission/100,2),0),JEmpCollAmt1=0,JEmpCollAmt2=0,JEmpCollAmt3=0,JEmpCollAmt=isnull(round(JGridQty*JCommission/100,2),0)  from VEmployeeComm  as b left outer join '+ @sTmpSaleTable +' as a  on  b.JID=JHandleID and ((b.JClassID=a.JClassID and JSetType=0 ) or ( b.JGoodsID=a.JGoodsID and  JSetType=2)or (a.JBrandID=b.JBrandID and JSetType=1)) left outer join TDepartment on b.JDeptID=TDepartment.JID where b.JPercentType =0 and a.JGoodsID<>0 union all " & _
            "Select b.JID as JHandleID,JEmpCode,JEmpName,b.JDeptID,JDeptCode=tdepartment.JClassCode,JDeptName=tdepartment.JClassName,a.JGoodsID, JGoodsCode,JGoodsName,a.JClassID,a.JClassCode,a.JCLassName,a.JBrandID,JBrandCode,JBrandName,JPercentType,JPerExp=''按金额'',JSetType,JCommRate, JCommission0=0,JCommission1=JCommission,JCommission2=0, JCollectAmt0=0,JCollectAmt1=isnull(JGridAmt,0),JCollectAmt2=0,JCollectAmt3=0, JEmpCollAmt0=0,JEmpCollAmt1=isnull(round(JGridAmt*JCommission/100,2),0),JEmpCollAmt2=0,JEmpCollAmt3=0,JEmpCollAmt=isnull(round(JGridAmt*JCommission/100,2),0) from VEmployeeComm  as b left outer join '+ @sTmpSaleTable +' as a  on  b.JID=JHandleID and ((b.JClassID=a.JClassID and JSetType=0 ) or ( b.JGoodsID=a.JGoodsID and  JSetType=2)or (a.JBrandID=b.JBrandID and JSetType=1)) left outer join TDepartment on b.JDeptID=TDepartment.JID where b.JPercentType =1 and a.JGoodsID<>0 union all " & _
            "Select b.JID as JHandleID,JEmpCode,JEmpName,b.JDeptID,JDeptCode=tdepartment.JClassCode,JDeptName=tdepartment.JClassName,a.JGoodsID, JGoodsCode,JGoodsName,a.JClassID,a.JClassCode,a.JCLassName,a.JBrandID,JBrandCode,JBrandName,JPercentType,JPerExp=''按毛利'',JSetType,JCommRate, JCommission0=0,JCommission1=0,JCommission2=JCommission, JCollectAmt0=0,JCollectAmt1=0,JCollectAmt2=isnull(JProfitAmt,0),JCollectAmt3=0, JEmpCollAmt0=0,JEmpCollAmt1=0,JEmpCollAmt2=isnull(round(JProfitAmt*JCommission/100,2),0),JEmpCollAmt3=0,JEmpCollAmt=isnull(round(JProfitAmt*JCommission/100,2),0) from VEmployeeComm  as b left outer join (select  JHandleID,tsale.JDeptID,tsale.JClassID,JClassCode,JCLassName, tsale.JGoodsID,JGoodsCode,JGoodsName,JBrandID,JBrandCode,JBrandName, JGridQty,JGridAmt,JProfitAmt=(JGridAmt-JCostPrice*JGridQty) from '+ @sTmpSaleTable +' as tsale   left outer join '+@sCostPriceTable+' as tcost  on tcost.JYear=tsale.JYear and tcost.JMonth=tsale.JMonth and tcost.JGoodsID=tsale.JGoodsID and tcost.JDeptID=tsale.JDeptID    ) as a  on  b.JID=JHandleID and ((b.JClassID=a.JClassID and JSetType=0 ) or ( b.JGoodsID=a.JGoodsID and  JSetType=2)or (a.JBrandID=b.JBrandID and JSetType=1)) left outer join TDepartment on b.JDeptID=TDepartment.JID where b.JPercentType =2 and a.JGoodsID<>0 ) as TCommHand '+@sDeptCon + @sCon +' " & _
            "group by JHandleID,JEmpCode,JEmpName,JDeptID,JDeptCode,JDeptName,JGoodsID,JGoodsCode,JGoodsName,JClassID,JClassCode,JClassName, JBrandID,JBrandCode,JBrandName,JPercentType,JPerExp,JSetType,JCommRate,JCommission0,JCommission1,JCommission2' Exec(@AddSql) if @iGroupType=0 begin exec('select * from '+@sTmpEmpTable ) end else if @iGroupType=1  begin exec('select JHandleID,JEmpCode,JEmpName,JDeptID,JDeptCode,JDeptName,JEmpCollAmt0=sum(JEmpCollAmt0),JEmpCollAmt1=sum(JEmpCollAmt1), JEmpCollAmt2=sum(JEmpCollAmt2),JEmpCollAmt3=sum(JEmpCollAmt3),JEmpCollAmt=sum(JEmpCollAmt) from '+@sTmpEmpTable +' group by JHandleID,JEmpCode,JEmpName,JDeptID,JDeptCode,JDeptName') end Exec('drop table '+ @sCostPriceTable ) "
        PRunTransCmd(strSql)

        strSql = "insert  tuserfunc select JUserID,JFunctionID=1720,JOperationID from tuserfunc  where juserid=1 and jfunctionid=1701 and JOperationID not in(35045,35051,35055) insert  tuserGroupfunc select juserGroupid,JFunctionID=1720,JOperationID from tuserGroupfunc  where juserGroupid=1 and jfunctionid=1701 and JOperationID not in(35045,35051,35055) insert into tuserfunc values(1,1720,35051) insert into tuserGroupfunc values(1,1720,35051) insert tbodycol select JFunctionID=1720,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp, JTextAlignID,JCoustomWith from tbodycol where jfunctionid=1701 INSERT INTO TBodyLocation   SELECT 1720, 15, 36, 8, 8, 1, 1, 0, 1, '本页小计', '合计', 0, 0, 1, 1, 0  insert TBottomMemo select JFunctionid=1720,JNameNumber,JText,JXLocation,JyLocation,JWidth,JIsMove,JIsPrint from TBottomMemo where jfunctionid=1701 insert TopBottom select JFunctionid=1720,JNameNumber,JSystemName,JCustomName,JXLocation,JyLocation,JIsMove,JIsPrint,JFieldName from TopBottom where jfunctionid=1701 INSERT INTO TPageSetup  SELECT 1720, 'A4', 0, 150, 150, 200, 200  insert into TaccBillClass values('抵销','抵销凭证',0,0) "
        PRunTransCmd(strSql)

        dsReport = PSelectDSWithTrans("tuserreportbill", "")
        stmResource = Assembly.GetExecutingAssembly().GetManifestResourceStream("DataAccess.AccReport3.xls")
        brReader = New BinaryReader(stmResource)
        bytExcel = brReader.ReadBytes(CInt(stmResource.Length))
        stmResource.Close()
        brReader.Close()
        drBalanceSheet = dsReport.Tables(0).NewRow()
        drBalanceSheet("JDeptID") = 0
        drBalanceSheet("JReportName") = "合并资产负债表"
        drBalanceSheet("JMemo") = "Excel样式(预置)"
        drBalanceSheet("JCode") = "C1"
        drBalanceSheet("JExcel") = bytExcel
        drBalanceSheet("JReportType") = 2
        dsReport.Tables(0).Rows.Add(drBalanceSheet)
        bytExcel = Nothing
        brReader = Nothing
        stmResource = Nothing
        stmResource = Assembly.GetExecutingAssembly().GetManifestResourceStream("DataAccess.AccReport4.xls")
        brReader = New BinaryReader(stmResource)
        bytExcel = brReader.ReadBytes(CInt(stmResource.Length))
        stmResource.Close()
        brReader.Close()
        drIncome = dsReport.Tables(0).NewRow()
        drIncome("JDeptID") = 0
        drIncome("JReportName") = "合并损益表"
        drIncome("JMemo") = "Excel样式(预置)"
        drIncome("JCode") = "C2"
        drIncome("JExcel") = bytExcel
        drIncome("JReportType") = 2
        dsReport.Tables(0).Rows.Add(drIncome)
        PUpDateTableByTrans(dsReport, "tuserreportbill", "*", "")

        strSql = "CREATE TABLE TAccGroupBill(         JID int IDENTITY(1,1),         JBillType int DEFAULT 0,        JBillDate smalldatetime not null,         JDeptID int DEFAULT 0,          JBillCode int DEFAULT 0,         JClipPages int DEFAULT 0,        JMakerID int DEFAULT 0,         JChkrID int DEFAULT 0,         JInputrID int DEFAULT 0,         JCashierID int DEFAULT 0,         JUseID int DEFAULT 0,       JAutoBillID int default 0,       PRIMARY KEY(JID))   "
        PRunTransCmd(strSql)

        strSql = "CREATE TABLE TAccGroupGrid(         JID int IDENTITY(1,1),         JMemo varchar(80) DEFAULT '',          JBillID int  REFERENCES TAccBill(JID) ON DELETE CASCADE,        JAccID int DEFAULT 0,         JDebitAmt decimal(18,4) DEFAULT 0,         JDebitQty decimal(18,6) DEFAULT 0,         JCreditAmt decimal(18,4) DEFAULT 0,         JCreditQty decimal(18,6) DEFAULT 0,         JSettlementID int DEFAULT 0,         JSheetNumber varchar(50) DEFAULT '',         JSettlementDate smalldatetime,         JAuxDeptID int DEFAULT 0,         JAuxPersonID int DEFAULT 0,       JAuxSupClientID int DEFAULT 0, 	 JAuxStockID int default 0, 	 JAuxGoodsID int default 0 , 	 JAux1 int default 0 , 	 JAux2 int default 0 , 	 JAux3 int default 0 , 	 JAux4 int default 0 , 	 JAux5 int default 0 ,      JUseID int default 0,       PRIMARY KEY(JID))   "
        PRunTransCmd(strSql)

        strSql = " Create View VAccGroupBill            as select             TAccGroupBill.JID,            TAccGroupBill.JBillType,            JBillClassCode=case TAccGroupBill.JBillType when 0 then '' else TAccBillClass.JClassCode end,            JBillClassName=case TAccGroupBill.JBillType when 0 then '' else TAccBillClass.JClassName end,            TAccGroupBill.JBillDate,            TAccGroupBill.JDeptID,            JDeptName=case TAccGroupBill.JDeptID when 0 then '' else TDepartment.JClassName end,            TAccGroupBill.JBillCode,            TAccGroupBill.JClipPages,            TAccGroupBill.JMakerID,            JMakerName=case TAccGroupBill.JMakerID when 0 then '' else TUserMakerID.JUserName end,            TAccGroupBill.JChkrID,            JChkrName=case TAccGroupBill.JChkrID when 0 then '' else TUserChkrID.JUserName end,            TAccGroupBill.JInputrID,            JInputrName=case TAccGroupBill.JInputrID when 0 then '' else TUserInputrID.JUserName end,            TAccGroupBill.JCashierID,            JCashierName=case TAccGroupBill.JCashierID when 0 then '' else TUserCashierID.JUserName end,            TAccGroupBill.JUseID,            TAccGroupBill.JAutoBillID            " & _
            "From TAccGroupBill             left outer join TAccBillClass on TAccGroupBill.JBillType=TAccBillClass.JID            left outer join TDepartment on TAccGroupBill.JDeptID=TDepartMent.JID             left outer join  TUser as TUserMakerID on TAccGroupBill.JMakerID=TUserMakerID.JID            left outer join TUser as TUserChkrID on TAccGroupBill.JChkrID=TUserChkrID.JID            left outer join TUser as TUserInputrID on TAccGroupBill.JInputrID=TUserInputrID.JID            left outer join TUser as TUserCashierID on TAccGroupBill.JCashierID=TUserCashierID.JID  "
        PRunTransCmd(strSql)

        strSql = "create View VAccGroupGrid   as             select  TAccGroupGrid.JID, TAccGroupGrid.JBillID, TAccGroupGrid.JMemo, TAccGroupGrid.JAccID,             	JAccName=case TAccGroupGrid.JAccID when 0 then '' else TAccount.JAccName end,                    JAuxMarkID=0,               	TAccGroupGrid.JDebitAmt, TAccGroupGrid.JDebitQty, TAccGroupGrid.JCreditAmt,               	TAccGroupGrid.JCreditQty, TAccGroupGrid.JSettlementID,               	JSettlementName =case TAccGroupGrid.JSettlementID when 0 then '' else TSettlement.JClassName end,               	TAccGroupGrid.JSheetNumber, TAccGroupGrid.JSettlementDate, TAccGroupGrid.JAuxDeptID,               	JAuxDeptName =case TAccGroupGrid.JAuxDeptID when 0 then '' else TDepartment.JClassName end,               	TAccGroupGrid.JAuxPersonID,               	JAuxPersonName =case TAccGroupGrid.JAuxPersonID when 0 then '' else TEmployee.JEmpName end,               	TAccGroupGrid.JAuxSupClientID,               	JAuxSupClientName =case TAccGroupGrid.JAuxSupClientID when 0 then '' else TSupClient.JSupClientName end,              	TAccGroupGrid.JUseID ,              	TAccGroupGrid.JAuxStockID,              	" & _
            "JAuxStockName=case TAccGroupGrid.JAuxStockID when 0 then '' else TStock.JClassName end,              	TAccGroupGrid.JAuxGoodsID,              	JAuxGoodsName=case TAccGroupGrid.JAuxGoodsID when 0 then '' else TGoods.JGoodsName end,                      JAux1Name=case TAccGroupGrid.JAux1 when 0 then '' else TAccItem.JClassName end,           	TAccGroupGrid.JAux1,             JAux2Name=case  TAccGroupGrid.JAux2 when 0 then '' else TInnerSupClient.JClassName end,         	TAccGroupGrid.JAux2,              	TAccGroupGrid.JAux3,              	TAccGroupGrid.JAux4,              	TAccGroupGrid.JAux5														       from 	TAccGroupGrid                left outer join TAccount on TAccGroupGrid.JaccID=TAccount.JID               left outer join TSettlement on TAccGroupGrid.JSettlementID=TSettlement.JID               left outer join TDepartment on TAccGroupGrid.JAuxDeptID=TDepartment.JID               left outer join TEmployee on TAccGroupGrid.JAuxPersonID=TEmployee.JID               left outer join TSupClient on TAccGroupGrid.JAuxSupClientID=TSupClient.JID              left outer join TGoods on TAccGroupGrid.JAuxGoodsID=TGoods.JID              left outer join TStock on TAccGroupGrid.JAuxStockID=TStock.JID            left outer join TAccItem on TAccItem.JID=TAccGroupGrid.JAux1           left outer join TDepartment as TInnerSupClient on TInnerSupClient.JID=TAccGroupGrid.JAux2   "
        PRunTransCmd(strSql)

        strSql = "   create View VAccGroupBillDetailBrowse                                  as                       select	TAccGroupBill.JID,                         	TAccGroupBill.JDeptID,                           	JDeptName =case TAccGroupBill.JDeptID when 0 then '' else TDepartment.JClassName end,                            	TAccGroupBill.JBillDate,                         	TAccGroupBill.JBillType,                          	JBillClassCode= case TAccGroupBill.JBillType when 0 then '' else TAccBillClass.JClassCode end,                         	TAccGroupBill.JBillCode,                          	TAccGroupGrid.JMemo,                          	TAccGroupGrid.JAccID,                          	JAccName=case TAccGroupGrid.JAccID when 0 then '' else TAccount.JAccName end,                      	JAuxName=substring(isnull(case  when JAuxDeptID>0  then '\'+Tmp.JClassName end ,'')+                      		isnull(case when  JAuxPersonID>0  then '\'+TEmployee.JEmpName end,'') +                      		isnull(case when JAuxSupClientID>0 then '\'+TSupClient.JSupClientName end,'')+                             isnull(case when  JAux1>0  then '\'+TAccItem.JClassName end,'')+                           isnull(case when  JAux2>0  then '\'+TInnerSupClient.JClassName end,'')   ,2,100),                              " & _
            "TAccount.JDCID,                             TAccGroupGrid.JDebitAmt,                          	TAccGroupGrid.JCreditAmt,                                 TAccGroupGrid.JDebitQty,                          	TAccGroupGrid.JCreditQty,                       	JChkrChooseID=case TAccGroupBill.JChkrID when 0 then 0 else 1 end,                        	JMakerChooseID=case TAccGroupBill.JMakerID when 0 then 0 else 1 end,                         	TAccGroupBill.JInputrID,                           	JInputrName=TUser.JUserName,                           	TAccGroupBill.JChkrID,                         	JChkrName = case TAccGroupBill.JChkrID When 0 then '' else TUserChkrID.JUserName end,                        	TAccGroupBill.JMakerID,                           	JMakerName = case TAccGroupBill.JMakerID When 0 then '' else TUserMakerID.JUserName end,                        	TAccGroupBill.JCashierID,                          	JCashierName=case TAccGroupBill.JCashierID when 0 then '' else TUserCashierID.JUserName end,                        	TAccGroupBill.JUseID,                        	TAccGroupBill.JAutoBillID,                        	JUseName=case TAccGroupBill.JUseID when 0 then '' else '作废' end                         " & _
            "From 	TAccGroupBill                       	LEFT OUTER JOIN TDepartment on TAccGroupBill.JDeptID = TDepartment.JID                           	LEFT OUTER JOIN TUser on TAccGroupBill.JInputrID = TUser.JID                          	LEFT OUTER JOIN TUser as TUserChkrID on TAccGroupBill.JChkrID = TUserChkrID.JID                          	LEFT OUTER JOIN TUser as TUserMakerID on TAccGroupBill.JMakerID = TUserMakerID.JID                          	LEFT OUTER JOIN TUser as TUserCashierID on TAccGroupBill.JCashierID = TUserCashierID.JID                          	LEFT OUTER JOIN TAccGroupGrid on TAccGroupBill.JID = TAccGroupGrid.JBillID                         	LEFT OUTER JOIN TAccount on TAccount.JID = TAccGroupGrid.JAccID                        	LEFT OUTER JOIN TAccBillClass on TAccBillClass.JID = TAccGroupBill.JBillType		                      	left outer join TSupClient on TAccGroupGrid.JAuxSupClientID=TSupClient.JID                      	left outer join TEmployee on TAccGroupGrid.JAuxPersonID=TEmployee.JID                      	left outer join TDepartment Tmp on TAccGroupGrid.JAuxDeptID = Tmp.JID                        left outer join TAccItem   on TAccItem.JID = TAccGroupGrid.JAux1                      left outer join TDepartment as TInnerSupClient on TInnerSupClient.JID=TAccGroupGrid.JAux2   "
        PRunTransCmd(strSql)

        strSql = "alter proc CAccAccountGather       (@sMainQueryCon varchar(300)='',@sCurentMonthCon varchar(300)='',@iGroupID int =0)      as      declare @sRunCmd varchar(8000)     declare @sSelTex varchar(5000)     if @iGroupID=0         set @sSelTex=''    else 	begin 		set @sSelTex='          union all          		select JYear=year(JBillDate),JMonth=month(JBillDate),JDeptID,JAccID,     		JAuxDeptID,JAuxPersonID,JAuxSupClientID,     		JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5,          		JAuxiliatyID=0,JYearOpenQty=0.0,JYearOpenAmt=0.0,JYearDebitQty=JDebitQty,     		JYearDebitAmt=JDebitAmt,JYearCreditQty=JCreditQty,JYearCreditAmt=JCreditAmt,     		JOpenQty=0.0,JOpenAmt=0.0,JDebitQty,JDebitAmt,JCreditQty,JCreditAmt,          		JEndQty=case JDCID when 1 then JDebitQty-JCreditQty when -1 then JCreditQty-JDebitQty end,     		JEndAmt=case JDCID when 1 then JDebitAmt-JCreditAmt when -1 then JCreditAmt-JDebitAmt end          		" & _
            "from 	   		(select TAccGroupBill.JDeptID,JBillDate,TAccGroupGrid.*,TAccount.JDCID  from TAccGroupBill        		left outer join TAccGroupGrid on TAccGroupGrid.JBillID=TAccGroupBill.JID          		left outer join TAccount on TAccGroupGrid.JAccID=TAccount.JID     		where 	year(TAccGroupBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  and      		month(TAccGroupBill.JBillDate)=(select JPara from TFinancePara where JID=41010) and      		TAccGroupBill.JUseID>=0 '+ @sCurentMonthCon +')  as b ' 	end    " & _
            "set @sRunCmd='select VGather.JYear,VGather.JMonth,VGather.JDeptID,             	TAccount.JClassID,VGather.JAccID,TAccount.JAccCode,TAccount.JAccName,             	TAccount.JDCID,JDCName=case TAccount.JDCID when 1 then ''借'' when -1 then ''贷'' end,            	JAuxDeptID,JAuxPersonID,JAuxSupClientID,            	JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5,             	JYearOpenQty=sum(VGather.JYearOpenQty),              JYearOpenAmt=sum(VGather.JYearOpenAmt),             	JYearDebitQty=sum(VGather.JYearDebitQty),            	JYearDebitAmt=sum(VGather.JYearDebitAmt),             	JYearCreditQty=sum(VGather.JYearCreditQty),            	JYearCreditAmt=sum(VGather.JYearCreditAmt),             	JOpenQty=sum(VGather.JOpenQty),            	JOpenAmt=sum(VGather.JOpenAmt),             	JDebitQty=sum(VGather.JDebitQty),            	JDebitAmt=sum(VGather.JDebitAmt),             	JCreditQty=sum(VGather.JCreditQty),            	JCreditAmt=sum(VGather.JCreditAmt),             	JEndQty=sum(VGather.JEndQty),            	JEndAmt=sum(VGather.JEndAmt),              " & _
            "JOpenDCID=case JDCID when 1 then                            case when sum(VGather.JOpenAmt)>0 then 1 when  sum(VGather.JOpenAmt)<0 then -1 else 0 end                         when -1 then                             case when sum(VGather.JOpenAmt)>0 then -1 when  sum(VGather.JOpenAmt)<0 then 1 else 0 end                         end,              JEndDCID=case JDCID when 1 then                            case when sum(VGather.JEndAmt)>0 then 1 when  sum(VGather.JEndAmt)<0 then -1 else 0 end                         when -1 then                             case when sum(VGather.JEndAmt)>0 then -1 when  sum(VGather.JEndAmt)<0 then 1 else 0 end                         end         " & _
            "from       (        select JYear,JMonth,JDeptID,             	JAccID,          	JAuxDeptID,JAuxPersonID,JAuxSupClientID,            	JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5, JAuxiliatyID,            	JYearOpenQty,JYearOpenAmt,JYearDebitQty,JYearDebitAmt,JYearCreditQty,            	JYearCreditAmt,JOpenQty,JOpenAmt,JDebitQty,JDebitAmt,JCreditQty,            	JCreditAmt,JEndQty,JEndAmt          from 	TAccountAccHist         union all         select JYear,JMonth,JDeptID,JAccID,JAuxDeptID,JAuxPersonID,JAuxSupClientID,        	JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5,        	JAuxiliatyID,JYearOpenQty,JYearOpenAmt,JYearDebitQty,JYearDebitAmt,        	JYearCreditQty,JYearCreditAmt,JOpenQty,JOpenAmt,             	JDebitQty=0.0,JDebitAmt=0.0,JCreditQty=0.0,JCreditAmt=0.0,        	JEndQty=JOpenQty,JEndAmt=JOpenAmt              from 	TAccountAcc            union all              " & _
            "select JYear=year(JBillDate),JMonth=month(JBillDate),JDeptID,JAccID,        	JAuxDeptID,JAuxPersonID,JAuxSupClientID,        	JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5,             	JAuxiliatyID=0,JYearOpenQty=0.0,JYearOpenAmt=0.0,JYearDebitQty=JDebitQty,        	JYearDebitAmt=JDebitAmt,JYearCreditQty=JCreditQty,JYearCreditAmt=JCreditAmt,        	JOpenQty=0.0,JOpenAmt=0.0,JDebitQty,JDebitAmt,JCreditQty,JCreditAmt,             	JEndQty=case JDCID when 1 then JDebitQty-JCreditQty when -1 then JCreditQty-JDebitQty end,        	JEndAmt=case JDCID when 1 then JDebitAmt-JCreditAmt when -1 then JCreditAmt-JDebitAmt end              from 	             (select TAccBill.JDeptID,JBillDate,TAccGrid.*,TAccount.JDCID  from TAccBill                   left outer join TAccGrid on TAccGrid.JBillID=TAccBill.JID                     left outer join TAccount on TAccGrid.JAccID=TAccount.JID                where 	year(TAccBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  and                     	month(TAccBill.JBillDate)=(select JPara from TFinancePara where JID=41010) and                     	TAccBill.JUseID>=0'+ @sCurentMonthCon +')   as aa             '+ @sSelTex +'       ) as VGather      " & _
            "left outer join TAccount on TAccount.JID=VGather.JAccID         '+ @sMainQueryCon+ '      group by VGather.JYear,VGather.JMonth,VGather.JDeptID,        TAccount.JClassID, VGather.JAccID,TAccount.JAccCode,        TAccount.JAccName,TAccount.JDCID,        JAuxDeptID,JAuxPersonID,JAuxSupClientID,        JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5       order by jyear,jmonth,VGather.jdeptid,jacccode'     exec(@sRunCmd)   "
        PRunTransCmd(strSql)
    End Sub
End Class
