Imports System
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Math
Imports SystemShare

Partial Public Class AccountSet

    '2010.4.20新增
    Private Sub PAfterCreate2010_4_20100405()

        '2010.4.2发布
        Dim sSql As String = ""

        '初始化单据打印报表格式表
        sSql = " if not exists(select * from TFillValuePrintFormat where jid =1) insert TFillValuePrintFormat values(1,'') "
        PRunTransCmd(sSql)

        sSql = "INSERT INTO TUserGroupFunc(JUserGroupID,JFunctionID,JOperationID) VALUES(1,80134,35010)"
        PRunTransCmd(sSql)
        '第一卷
        sSql = "alter view VAccGridForInnerSale                      as                 select JID=0,JMemo='',JBillID=TStockIOBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," & _
        "                        JDebitAmt=TStockIOBill.JBillAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0," & _
        "                        JSettlementID=0,JSheetNumber='',JSettlementDate=null," & _
        "                      JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty                " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0)                " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "   when 0 then 0 else TStockIOBill.JDeptID end,                      JAuxPersonID=0,                      " & _
        "JAuxSupClientID=0,           " & vbTab & vbTab & "   JAux2=case isnull((select top 1 JID from TAccountAuxiliaty                " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "  where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID =8),0)             " & vbTab & "               " & vbTab & vbTab & vbTab & _
        "  when 0 then 0 else TStockIOBill.JSecondDeptID end,                       JDCID=1" & _
        "                        from TStockIOBill                        left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID                        left outer join" & _
        "                          (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=120601)                        as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID" & _
        "                         where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)                        and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)                        and TStockIOBill.JBillType=1206 and TStockIOBill.JUseID>=0" & _
        "                      union all" & _
        "                        select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),                        JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2),                        JCreditQty=0.0,JSettlementID=0,JSheetNumber='',                        JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JAux2=0,JDCID=-1                        from TStockIOBill                        left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID                        left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID                        left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID                        left outer join                           (select JDeptID,JItemID,JAccID=JAccID4 from TAccForBillTrans where JFunctionID=306001)                        as TmpAccForBillTrans                         on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID                        left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)                        where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)                        and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)                        and TStockIOBill.JBillType=1206  and TStockIOBill.JUseID>=0                      union all                        select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),                        JDebitAmt=0.0,JDebitQty=0.0,                        JCreditAmt=TStockIOGrid.JGridAmt-round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2),                        JCreditQty=0.0,JSettlementID=0,JSheetNumber='',JSettlementDate=null,                        JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JAux2=0,JDCID=-1                        from TStockIOBill                        left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID                        left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID                        left outer join                          (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=217103)                        as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID                         where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)                        and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)                        and TStockIOBill.JBillType=1206  and TStockIOBill.JUseID>=0                        and TStockIOGrid.JTaxRate<>0   "
        PRunTransCmd(sSql)

        sSql = "alter view VAccBillForInnerSale     as select TStockIOBill.JID,JBillType=0,TStockIOBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID,     JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1     from TStockIOBill     left outer join VDeptRelation on VDeptRelation.JDeptID=TStockIOBill.JDeptID     where TStockIOBill.JBillType =1206 and TStockIOBill.JUseID>=0  "
        PRunTransCmd(sSql)

        sSql = "alter PROCEDURE CSaleStatus             (       @sMachineCode varchar(100)='1',              @iGroupID int =1,                     @sFields varchar(8000),                  @sCon varchar(8000)=' where JStockID=1',                @sOrderCon varchar(8000)='',              @iNeedCost int =1,                 @iCostMethod int =0,              @sDeptID varchar(8000)='',              @sGoodsID varchar(8000)='',              @sBeginYM int,                               @sEndYM int )               AS" & vbTab & _
        "             SET NOCOUNT ON             if @iCostMethod=0          " & vbTab & "   if @iNeedCost=0      " & vbTab & vbTab & " begin      " & vbTab & vbTab & vbTab & _
        "  select *  into #SaleStatus from           " & vbTab & vbTab & vbTab & _
        "  (select VSaleStatus.*,TAuxMultiUnit.JMultiUnit from  VSaleStatus          " & vbTab & vbTab & vbTab & _
        "  left outer join TAuxMultiUnit on  TAuxMultiUnit.JGoodsID=VSaleStatus.JGoodsID          " & vbTab & vbTab & vbTab & _
        "   ) as a           " & vbTab & vbTab & vbTab & _
        "  exec('select ' + @sFields + '  from #SaleStatus  ' + @sCon + @sOrderCon)          " & vbTab & vbTab & " end       " & vbTab & "   else      " & vbTab & vbTab & _
        "  begin                    declare @sGoodsGroup varchar(8000) " & vbTab & vbTab & vbTab & _
        "  declare @sAuxField varchar(8000)    " & vbTab & vbTab & vbTab & _
        "  declare @sAuxTable varchar(8000)                set @sGoodsGroup=''   " & vbTab & vbTab & vbTab & _
        "  set @sAuxField=''    " & vbTab & vbTab & vbTab & "  set @sAuxTable=''    " & vbTab & vbTab & vbTab & _
        "  declare @sql varchar(8000)      " & vbTab & vbTab & vbTab & "  declare @sCostPriceTable varchar(100)      " & vbTab & vbTab & _
        "      set @sCostPriceTable='tmp' + @sMachineCode+ 'CostPrice'         " & vbTab & vbTab & _
        "      exec CCostPriceForAvg @sMachineCode=@sMachineCode,@sDeptID=@sDeptID,@sGoodsID=@sGoodsID,@sBeginYM=@sBeginYM,@sEndYM=@sEndYM      " & vbTab & vbTab & vbTab & _
        "  if @iGroupID=6    " & vbTab & vbTab & vbTab & vbTab & "begin       " & vbTab & vbTab & vbTab & vbTab & _
        " set @sAuxField='JAuxQty=isnull(JAuxQty,JSaleQty),    " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " JAuxSaleAmt=(case s.JSaleQty when 0 then 0 else s.JSaleAmt/s.JSaleQty end)* isnull(JAuxQty,JSaleQty) ,    " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " JAuxGridAmt=isnull(JAuxQty,JSaleQty)*s.JSalePrice,     " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " JAuxTaxAmt=(case s.JSaleQty when 0 then 0 else s.JSaleTax/s.JSaleQty end)*isnull(JAuxQty,JSaleQty),     " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " JAuxCostAmt=round(case s.JPurchSaleMethod when 5002 then s.JCostPrice             " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " else isnull('+@sCostPriceTable+'.JCostPrice,0.0) end * isnull(JAuxQty,JSaleQty),2),       " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " JAuxGPAmt=(case s.JSaleQty when 0 then 0 else s.JSaleAmt/s.JSaleQty end)* isnull(JAuxQty,JSaleQty)    " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " -round(case s.JPurchSaleMethod when 5002             " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "   then s.JCostPrice else isnull('+@sCostPriceTable+'.JCostPrice,0.0)          " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "   end * isnull(JAuxQty,JSaleQty),2),          " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " JAuxAttID1=isnull(JAuxAttID1,0),    " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " JAuxAttID2=isnull(JAuxAttID2,0),JClassName1=isnull(JClassName1,''''),JClassName2=isnull(JClassName2,''''),    " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " JClassCode1=isnull(JClassCode1,''''),JClassCode2=isnull(JClassCode2,''''), '    " & vbTab & vbTab & vbTab & vbTab & _
        " set @sAuxTable=' left outer join vstockiogridaux on vstockiogridaux.jbillid=s.jid     " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "  and vstockiogridaux.jgoodsid=s.jgoodsid '     " & vbTab & vbTab & vbTab & vbTab & _
        "end                 if @iGroupID=1                    begin                     set @sGoodsGroup=' into TmpGoodsGroup' + @sMachineCode                     exec('if exists(select * from sysobjects where name =''TmpGoodsGroup'+ @sMachineCode+''')                                         drop table  TmpGoodsGroup' + @sMachineCode )                     end       " & vbTab & _
        "  set @sql='select ' + @sFields +@sGoodsGroup+ ' from        " & vbTab & vbTab & vbTab & vbTab & _
        "( select s.JID,s.JBillDate,s.JBillCode,s.JGridID,JPurchSaleMethod,JByRefBillID,JInOutMethodID,JByRefGridID,            " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JBillType, s.JRedkey,s.JDeptID,            " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JStockID, s.JStockCode,  s.JStockName,           " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JDeptCode, s.JDeptName, s.JSecondDeptID,            " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JSecondDeptCode,s.JSecondDeptName,            " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JHandleID,s.JHandleCode,s.JHandleName,            " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JAreaID, s.JAreaCode,s.JAreaName,            " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JSupClientClassID,s.JSupClientID,              " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JSupClientCode,s.JSupClientName,            " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JSecondDeptType, s.JMemo,            " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JClassID,s.JClassCode,s.JClassName,             " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JGoodsID,s.JGoodsCode,s.JGoodsName,            " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JModel, s.JUnit,s.JSeasonID,            " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JBrandID,s.JBrandCode,s.JBrandName,s.JSex, s.JPlace, ' + @sAuxField + '         " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JSaleQty,JSaleQuantityPercent=0.0,          " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JSaleAmt,           " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JSaleTax,            " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "JSaleAmountPercent=0.0,          " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JGridAmt,          " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JClrAmt,             " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "JCostPrice=case s.JPurchSaleMethod when 5002  then s.JCostPrice            " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "   else isnull('+@sCostPriceTable+'.JCostPrice,0.0) end,             " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "JCostAmt=round(case s.JPurchSaleMethod when 5002 then s.JCostPrice             " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " else isnull('+@sCostPriceTable+'.JCostPrice,0.0) end * s.JSaleQty,2),             " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "JGPAmt=s.JSaleAmt-round(case s.JPurchSaleMethod when 5002             " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "   then s.JCostPrice else isnull('+@sCostPriceTable+'.JCostPrice,0.0)          " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "   end * s.JSaleQty,2),             " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "JGPPercent=0.0,JSingleGPPercent=0.0,s.JSupplierID,s.JSupplyType,             " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "s.JSupplierCode,s.JSupplierName,s.JGridType,JMultiUnit           " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "from  VSaleStatus s         " & vbTab & vbTab & vbTab & _
        "    left outer join TAuxMultiUnit on  TAuxMultiUnit.JGoodsID=s.JGoodsID          " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "left outer join '+@sCostPriceTable+' on year(s.JBillDate) ='+ @sCostPriceTable+'.JYear and       " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " month(s.JBillDate) ='+ @sCostPriceTable+'.JMonth and s.jdeptid ='+ @sCostPriceTable+'.jdeptid and s.jgoodsid ='+      " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " @sCostPriceTable+'.jgoodsid      " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "' + @sAuxTable +'     " & vbTab & vbTab & vbTab & _
        "   ) as a '      " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "+ @sCon + @sOrderCon      " & vbTab & vbTab & _
        "       exec(@sql)                    if @iGroupID=1                  begin " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "set @sFields=replace(@sFields,'JID','TmpGoodsGroup'+@sMachineCode+'.JID') " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "set @sFields=replace(@sFields,'JGoodsID','TmpGoodsGroup'+@sMachineCode+'.JGoodsID') " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "set @sFields=replace(@sFields,'JSaleTax as JTaxAmt','JTaxAmt')  " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " declare @sColorSizeField varchar(8000)        " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " set @sColorSizeField='' " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " declare @sCmd nvarchar(4000)   " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "  set @sCmd='  " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "set @sColorSizeSql='''' " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "select @sColorSizeSql=@sColorSizeSql+'',JAtt_''+convert(varchar(10),JAuxAttID2)+''Qty=SUM(case isnull(JAuxAttID2,0) when ''+ convert(varchar(10),JAuxAttID2) +'' then JAuxQty else 0 end)'' " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "from vstockiogridaux  " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "where jbillid in (select jid from TmpGoodsGroup'+@sMachineCode+' where JBillType in(1201,1199)) " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "group by jauxattid2,JAttOrderID " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "order by JAttOrderID '     " & vbTab & vbTab & "    " & vbTab & vbTab & _
        "   exec sp_executesql @sCmd,N'@sColorSizeSql varchar(8000) output',@sColorSizeField output    " & vbTab & "                         " & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " exec('select ' +@sFields+',JAuxAttID1=isnull(JAuxAttID1,0),JClassName1=isnull(JClassName1,'''')'+@sColorSizeField  " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "+ ' from TmpGoodsGroup'+@sMachineCode " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "+ '  left outer join  vstockiogridaux on vstockiogridaux.jbillid=TmpGoodsGroup'+@sMachineCode+'.jid  " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " and vstockiogridaux.jgoodsid=TmpGoodsGroup'+@sMachineCode+'.jgoodsid " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        " and TmpGoodsGroup'+@sMachineCode+'.JBillType in(1201,1199)   " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
        "   group by ' + @sFields+',JAuxAttID1,JClassName1' )                  end " & vbTab & vbTab & " end" & vbTab & "      else          " & vbTab & _
        "begin           " & vbTab & vbTab & _
        "select *  into #VSaleStatus from           " & vbTab & vbTab & _
        "(select VSaleStatus.*,TAuxMultiUnit.JMultiUnit from  VSaleStatus          " & vbTab & vbTab & _
        "left outer join TAuxMultiUnit on  TAuxMultiUnit.JGoodsID=VSaleStatus.JGoodsID          " & vbTab & vbTab & _
        ") as a           " & vbTab & vbTab & _
        "exec('select ' + @sFields + '  from #VSaleStatus  ' + @sCon + @sOrderCon)          " & vbTab & _
        "end         "
        PRunTransCmd(sSql)

        If PSelectDSWithTrans("sysobjects", " where name = 'CCostPriceForAvg'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop proc CCostPriceForAvg"
            PRunTransCmd(sSql)
        End If

        sSql = " create  proc CCostPriceForAvg (@sMachineCode varchar(100)='',@sDeptID varchar(8000)=''," & _
                    "                                             @sGoodsID varchar(8000)='',@sFields varchar(5000)=''," & _
                    "                                             @sBeginYM int=0,@sEndYM int=0)" & _
                    "                       as" & _
                    "                   SET NOCOUNT ON" & _
                    "                    declare @sSeleCon varchar(8000)" & _
                    "                  declare @sSeleCon2 varchar(8000)" & _
                    "                  declare @sSql varchar(8000)" & _
                    "                  declare @sBuildTable varchar(100)" & _
                    "                  set @sSeleCon=''" & _
                    "                  set @sSeleCon2=''" & _
                    "                  if @sDeptID<>'' and @sDeptID<>'0'" & _
                    "                      begin   " & vbTab & vbTab & vbTab & _
                    "declare @sSql1 nvarchar(4000) " & vbTab & vbTab & vbTab & _
                    "declare @sTmpDeptID varchar(8000) " & vbTab & vbTab & vbTab & _
                    "set @sTmpDeptID='' " & vbTab & vbTab & vbTab & _
                    "set @sSql1=' " & vbTab & vbTab & vbTab & _
                    "set @sTmp=''''   " & vbTab & vbTab & vbTab & _
                    "select @sTmp=@sTmp +convert(varchar(100), JID)+'','' from  tdepartment where JIndieDeptID in   " & vbTab & vbTab & vbTab & _
                    "(  select JIndieDeptID from tdepartment where jid in ('+ @sDeptID+'))' " & vbTab & vbTab & vbTab & _
                    "exec sp_executesql @sSql1,N'@sTmp varchar(8000) output',@sTmpDeptID output " & vbTab & vbTab & vbTab & _
                    "if len(@sTmpDeptID)>0   " & vbTab & vbTab & vbTab & _
                    "begin   " & vbTab & vbTab & vbTab & _
                    "  set @sTmpDeptID=substring(@sTmpDeptID,1,len(@sTmpDeptID)-1)                             set @sDeptID=@sTmpDeptID   " & vbTab & vbTab & vbTab & _
                    "end                           set @sSeleCon=' and JDeptID in ('+@sDeptID+')'                      end" & _
                    "                 if @sGoodsID<>'' and @sGoodsID<>'0'" & _
                    "                   set @sSeleCon=@sSeleCon+' and JGoodsID in (' +@sGoodsID +')'" & _
                    "                  if @sSeleCon<>''" & _
                    "                   set @sSeleCon2 =' Where ' + right(@sSeleCon,len(@sSeleCon)-4)" & _
                    "                  if @sMachineCode<>''" & _
                    "                   begin" & _
                    "                     set @sBuildTable='tmp' + @sMachineCode+ 'CostPrice'" & _
                    "                        exec('if exists(select * from sysobjects where name =''' + @sBuildTable +''')" & _
                    "                             drop table ' + @sBuildTable)" & _
                    "                  end" & _
                    "                  exec('select JYear=0,JMonth=0,JIndieDeptID=0,JDeptID=0,JGoodsID=0,JCostPrice=convert(decimal(18,6),0.0 )" & _
                    "                  into '+ @sBuildTable +'" & _
                    "                   from tstockacchist where jid=-1')" & _
                    "                  if @sFields=''" & _
                    "                  set @sFields='JYear=isnull(TmpIndieDeptCost.JYear,@iYear)," & _
                    "                             JMonth=isnull(TmpIndieDeptCost.JMonth,@iMonth)," & _
                    "                             TmpDeptGoods.JIndieDeptID,TmpDeptGoods.JDeptID,TmpDeptGoods.JGoodsID," & _
                    "                             JCostPrice=case when TmpIndieDeptCost.JCostPrice is null" & _
                    "                              then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice)" & _
                    "                             when TmpIndieDeptCost.JCostPrice=0 then isnull(TStockAcc.JStockPrice,TmpDeptGoods.JRefCostPrice)" & _
                    "                              else TmpIndieDeptCost.JCostPrice end'" & _
                    "                  declare @iCurYear int" & _
                    "                  declare @iCurMonth int" & _
                    "                  select @iCuryear=jpara from tsystempara where jid=41006" & _
                    "                  select @iCurmonth=jpara from tsystempara where jid=41007" & _
                    "                  if ((@iCuryear*100+@iCurmonth)>=@sBeginYM and (@iCuryear*100+@iCurmonth)<=@sEndYM) or @sEndYM='0'" & _
                    "                  begin" & _
                    "                    set @sSql= '                   " & vbTab & _
                    "declare @iYear int                  " & vbTab & _
                    "declare @iMonth int                  " & vbTab & _
                    "select @iyear=jpara from tsystempara where jid=41006                  " & vbTab & _
                    "select @imonth=jpara from tsystempara where jid=41007" & _
                    "                           insert into ' + @sBuildTable+ '                   " & vbTab & _
                    " select                     " & vbTab & _
                    "       '+@sFields+'                     " & vbTab & _
                    " from                      " & vbTab & _
                    "  (select VDeptRelation.JIndieDeptID,VDeptRelation.JDeptID,                    " & vbTab & _
                    "  JGoodsID=TGoods.JID,TGoods.JRefCostPrice                     " & vbTab & _
                    "  from TGoods,VDeptRelation '+replace(@sSeleCon2,'JGoodsID','JID')+ ' )                     " & vbTab & _
                    "  as TmpDeptGoods" & _
                    "                               left outer join" & _
                    "                                   (select VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID," & _
                    "                                   JCostPrice=case sum(VSeleRecord.JCostQty) when 0 then 0.0" & _
                    "                                   else sum(VSeleRecord.JCostAmt)/sum(VSeleRecord.JCostQty) end                             " & vbTab & _
                    "from                             " & vbTab & _
                    "   (select JYear,JMonth,JDeptID,JGoodsID,JOpenQty as JCostQty,JOpenAmt as JCostAmt                             " & vbTab & vbTab & _
                    "from TStockAcc where JYear*100+JMonth =@iyear *100+@imonth '+@sSeleCon  +'" & _
                    "                                       union all                             " & vbTab & vbTab & _
                    "select JYear=year(b.JBillDate),JMonth=month(b.JBillDate),                             " & vbTab & vbTab & _
                    "JDeptID =case b.JBillType when 1216 then JSecondDeptID else b.JDeptID end," & _
                    "                                           g.JGoodsID, JCostQty=case b.JBillType                             " & vbTab & vbTab & _
                    "                     when 1401 then 0 else case JMultiUnitID when 0 then JGridQty else  JGridQty*JTransRate end end,                             " & vbTab & vbTab & _
                    "JCostAmt=round(g.JGridAmt/(1+g.JTaxRate),2)+g.JSharedFeeAmt                             " & vbTab & vbTab & _
                    "from TStockIOBill b                            " & vbTab & vbTab & _
                    "left outer join TStockIOGrid g on g.JBillID=b.JID                               " & vbTab & vbTab & _
                    "where b.JUseID>=0 and (b.JBillType in (1102,1104,1106,1401,1108,1216)or (b.JBillType in (1101,1299)                             " & vbTab & vbTab & _
                    "and b.JDeptID in  (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))                            " & vbTab & vbTab & _
                    "and year(b.JBillDate)*100+month(b.JBillDate)=(@iyear *100+@imonth)                              " & vbTab & vbTab & _
                    "and b.JPurchSaleMethod not in (4002,5002) ' +@sSeleCon + '" & _
                    "                                       union all" & _
                    "                                             select JYear=year(b.JBillDate),                            " & vbTab & vbTab & _
                    "JMonth=month(b.JBillDate), b.JDeptID,b.JGoodsID,                             " & vbTab & vbTab & _
                    "JCostQty=b.JStrucQty,JCostAmt=b.JBillAmt                             " & vbTab & vbTab & _
                    "from TConstructionBill b" & _
                    "                                          where b.JUseID>=0 and b.JBillType in (1110)                              " & vbTab & vbTab & _
                    "and year(b.JBillDate)*100+month(b.JBillDate)                             " & vbTab & vbTab & _
                    "=@iyear *100+@imonth ' +@sSeleCon  +'                          " & vbTab & _
                    "    union all                             " & vbTab & vbTab & _
                    "select JYear=year(b.JBillDate),JMonth=month(b.JBillDate),                             " & vbTab & vbTab & _
                    "TStock.JDeptID,g.JGoodsID, JCostQty=g.JGridQty,                            " & vbTab & vbTab & _
                    "JCostAmt=g.JGridAmt                             " & vbTab & vbTab & _
                    "from TConstructionGrid g                            " & vbTab & vbTab & _
                    "left outer join TConstructionBill b on b.JID=g.JBillID                             " & vbTab & vbTab & _
                    "left outer join TStock on TStock.JID=g.JStockID where b.JUseID>=0                             " & vbTab & vbTab & _
                    "and b.JBillType in (1210)                              " & vbTab & vbTab & _
                    "and year(b.JBillDate)*100+month(b.JBillDate)                             " & vbTab & vbTab & _
                    "=@iyear *100+@imonth  ' +replace(replace(@sSeleCon,'JDeptID','TStock.JDeptID'),'JGoodsID','g.JGoodsID')  +'                          " & vbTab & _
                    "    union all                             " & vbTab & vbTab & _
                    "select JYear=year(b.JBillDate),JMonth=month(b.JBillDate),                             " & vbTab & vbTab & _
                    "b.JDeptID,g.JGoodsID,JCostQty=0.0,JCostAmt=g.JGridAmt                             " & vbTab & vbTab & _
                    "from TAdjBill b                            " & vbTab & vbTab & _
                    "left outer join TAdjGrid g on g.JBillID=b.JID" & _
                    "                                             where b.JUseID>=0                             " & vbTab & vbTab & _
                    "and b.JBillType = 1404 and b.JInventType=1 and year(b.JBillDate)*100+month(b.JBillDate)                             " & vbTab & vbTab & _
                    "=@iyear *100+@imonth '+ @sSeleCon  +'" & _
                    "                                  )                             " & vbTab & _
                    "as VSeleRecord                             " & vbTab & _
                    "left outer join VDeptRelation on VDeptRelation.JDeptID=VSeleRecord.JDeptID                             " & vbTab & _
                    "group by VSeleRecord.JYear,VSeleRecord.JMonth,VDeptRelation.JIndieDeptID,VSeleRecord.JGoodsID)                             " & vbTab & _
                    "as TmpIndieDeptCost                     " & vbTab & _
                    "        on TmpIndieDeptCost.JIndieDeptID=TmpDeptGoods.JIndieDeptID                     " & vbTab & _
                    "        and TmpIndieDeptCost.JGoodsID=TmpDeptGoods.JGoodsID                     " & vbTab & _
                    "        left outer join                      " & vbTab & "        " & vbTab & _
                    "(select JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID,                    " & vbTab & "        " & vbTab & _
                    "JStockPrice=round(avg(JStockPrice),4)  from TStockAcc                     " & vbTab & "        " & vbTab & _
                    "left outer join VDeptRelation on VDeptRelation.JDeptID=TStockAcc.JDeptID                     " & vbTab & "        " & vbTab & _
                    "group by JYear,JMonth,VDeptRelation.JIndieDeptID,JGoodsID)                     " & vbTab & _
                    "        as TStockAcc                      " & vbTab & _
                    "        on TStockAcc.JYear=TmpIndieDeptCost.JYear and TStockAcc.JMonth=TmpIndieDeptCost.JMonth                     " & vbTab & _
                    "        and TStockAcc.JIndieDeptID=TmpDeptGoods.JIndieDeptID and TStockAcc.JGoodsID=TmpDeptGoods.JGoodsID '" & _
                    "                exec(@sSql)" & _
                    "                  end" & _
                    "                   if @sBeginYM<>0 and @sEndYM <>0 and @sBeginYM<(@iCuryear*100+@iCurmonth)" & _
                    "                  begin" & _
                    "                    if len(@sSeleCon2)=0" & _
                    "                     begin" & _
                    "                         set @sSeleCon2=' where (JYear *100+JMonth) >= '+ convert(varchar(6),@sBeginYM) +' and (JYear *100+JMonth) <='+ convert(varchar(6),@sEndYM)" & _
                    "                     end" & _
                    "                       else" & _
                    "                     begin" & _
                    "                         set @sSeleCon2=replace(@sSeleCon2,'JDeptID','TStockAccHist.JDeptID') +" & _
                    "                          ' and (JYear *100+JMonth) >= '+ convert(varchar(6),@sBeginYM) +' and (JYear *100+JMonth) <='+ convert(varchar(6),@sEndYM)" & _
                    "                     end" & _
                    "                                         set @sSql=' insert into ' +@sBuildTable +'" & _
                    "                              select distinct TStockAccHist.JYear,TStockAccHist.JMonth,VDeptRelation.JIndieDeptID,TStockAccHist.JDeptID,TStockAccHist.JGoodsID," & _
                    "                                JCostPrice=TStockAccHist.JStockPrice" & _
                    "                              from TStockAccHist" & _
                    "                              left outer join VDeptRelation on VDeptRelation.JDeptID=TStockAccHist.JDeptID" & _
                    "                              '+ @sSeleCon2" & _
                    "                       exec (@sSql)" & _
                    "                  end   "


        PRunTransCmd(sSql)


        '第二卷:第六章,第八章,第十章,第十二章
        sSql = "alter  View VSaleAccCompare                    " & vbTab & _
                    "as select                    " & vbTab & _
                    "TSaleAccCompare.JID,TSaleAccCompare.JBillType,TSaleAccCompare.JDeptID,                    " & vbTab & _
                    "TSaleAccCompare.JSupClientID,TSaleAccCompare.JBillDate,TSaleAccCompare.JBillCode,                    " & vbTab & _
                    "JMemo=TSaleAccCompare.JMemo,                    " & vbTab & _
                    "JSummary='['+TBillInfo.JName+']'+case TSaleAccCompare.JHandleID when 0 then ''                " & vbTab & _
                    "   else '['+TEmployee.JEmpName+']' end+TSaleAccCompare.JMemo,                   " & vbTab & _
                    "TSaleAccCompare.JGoodsID,JGoodsCode=case TSaleAccCompare.JGoodsID when 0 then '' else TGoods.JGoodsCode end,                    " & vbTab & _
                    "JGoodsName=case TSaleAccCompare.JGoodsID when 0 then '' else TGoods.JGoodsName end,                    " & vbTab & _
                    "JModel=case TSaleAccCompare.JGoodsID when 0 then '' else TGoods.JModel end,                    " & vbTab & _
                    "JUnit=case TSaleAccCompare.JGoodsID when 0 then '' else TGoods.JUnit end,                   " & vbTab & _
                    "TSaleAccCompare.JGoodsQty,TSaleAccCompare.JPreDescPrice,TSaleAccCompare.JGoodsPrice,                   " & vbTab & _
                    "TSaleAccCompare.JGoodsAmt,TSaleAccCompare.JCollectAmt,JBalanceAmt=0.0 ,JUseID,JUseBillType" & _
                    "                              from                             " & vbTab & _
                    "(                 select TStockIOBill.JID,TStockIOBill.JDeptID,TStockIOBill.JSupClientID,                             " & vbTab & _
                    "  TStockIOBill.JHandleID,TStockIOBill.JMemo,TStockIOGrid.JGoodsID,TStockIOBill.JBillDate,                           " & vbTab & _
                    "  TStockIOBill.JBillCode,TStockIOBill.JBillType,JGoodsQty=TStockIOGrid.JGridQty,                            " & vbTab & _
                    "  JGoodsPrice=TStockIOGrid.JGridPrice*TStockIOGrid.JDiscRate,                        JPreDescPrice=TStockIOGrid.JGridPrice,                        JGoodsAmt=TStockIOGrid.JGridAmt,JCollectAmt=0.0 ,JUseID=0,JUseBillType=0                          " & vbTab & _
                    "  from TStockIOBill                              " & vbTab & _
                    "  left outer join  TStockIOGrid on TStockIOBill.JID=TStockIOGrid.JBillID                             " & vbTab & _
                    "  where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1201,1199)                 " & vbTab & _
                    " union all                              select JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,JBillType,JGoodsQty=0.0,                            " & vbTab & _
                    "  JGoodsPrice=0.0,JPreDescPrice=0.0,JGoodsAmt=JBillAmt,JCollectAmt=0.0  ,JUseID=0,JUseBillType=0                              " & vbTab & _
                    "  from TAdjBill where TAdjBill.JUseID>=0 and TAdjBill.JBillType=1402                     union all                " & vbTab & _
                    " select TPayCollectBill.JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,JBillType,JGoodsQty=0.0,                              " & vbTab & _
                    " JGoodsPrice=0.0,JPreDescPrice=0.0,JGoodsAmt=0.0,JCollectAmt=JBillAmt,              isnull(TPayCollectGrid.JUseID,0) as JUseID,isnull(TPayCollectGrid.JUseBillType ,0)as JUseBillType                            " & vbTab & _
                    " from TPayCollectBill               Left outer join TPayCollectGrid on  JBillID=TPayCollectBill.JID            " & vbTab & _
                    "  where TPayCollectBill.JUseID>=0 and JBillType=1502                              union all                   " & vbTab & _
                    "select TPosBill.JID,JDeptID=TStock.JDeptID,                          " & vbTab & _
                    "JSupClientID,JHandleID,JMemo,JGoodsID,JBillDate,                          " & vbTab & _
                    "JBillCode,JBillType,JGoodsQty,                          " & vbTab & _
                    "JGoodsPrice,JPreDescPrice=JGoodsPrice,JGoodsAmt,JCollectAmt=0.0 ,JUseID,JUseBillType                           " & vbTab & _
                    " from                           " & vbTab & _
                    "(select TPosBill.JID,JBillType=1207,JStockID,TPosBill.JSupClientID,TPosBill.JHandleID,JBillDate,                          " & vbTab & _
                    "JBillCode=CONVERT(varchar(20),JSequenceID),                            " & vbTab & _
                    "JMemo,TPosGrid.JGoodsID,JGoodsQty=TPosGrid.JGridQty,JGoodsPrice=TPosGrid.JPointSalePrice,                          " & vbTab & _
                    "JGoodsAmt=TPosGrid.JGridAmt,JUseID=0,JUseBillType=0                                " & vbTab & _
                    " from TPosBill                             " & vbTab & _
                    "left outer join TPosGrid on TPosGrid.JBillID=TPosBill.JID                          " & vbTab & _
                    "where TPosBill.JSupClientID >0                          " & vbTab & _
                    "union all                             " & vbTab & _
                    "select TPosBillHist.JBillID,JBillType=1207,JStockID,TPosBillHist.JSupClientID,TPosBillHist.JHandleID,JBillDate,                          " & vbTab & _
                    "JBillCode=CONVERT(varchar(20),JSequenceID),                            " & vbTab & _
                    "JMemo,TPosGridHist.JGoodsID,JGoodsQty=TPosGridHist.JGridQty,JGoodsPrice=TPosGridHist.JPointSalePrice,                          " & vbTab & _
                    "JGoodsAmt=TPosGridHist.JGridAmt ,JUseID=0,JUseBillType=0                               " & vbTab & _
                    " from TPosBillHist                             " & vbTab & _
                    "left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID                          " & vbTab & _
                    "where TPosBillHist.JSupClientID >0                          " & vbTab & _
                    ") as TPosBill                            " & vbTab & _
                    "left outer join TStock on TStock.JID=TPosBill.JStockID                  union all                  select torderbill.JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,torderbill.JBillType," & _
                    "                                JGoodsQty=0.0,JPreDescPrice=0.0,JGoodsPrice=0.0,JGoodsAmt=0.0,                             " & vbTab & _
                    "JCollectAmt=JPreCollectAmt  ,JUseID=0,JUseBillType=0                  " & vbTab & _
                    "from (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect where JBillType =1302 group by                               JBillID,JBillType) as TPreCollect                 " & vbTab & _
                    "left outer join torderbill                  " & vbTab & _
                    "on TOrderBill.JID =TPreCollect.JBillID and TOrderBill.JBillType =TPreCollect.JBillType                          Where JUseID <>-1        " & vbTab & _
                    " union all                    select TStockIOBill.JID,JDeptID,TStockIOBill.JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,TStockIOBill.JBillType," & _
                    "                                JGoodsQty=0.0,JPreDescPrice=0.0,JGoodsPrice=0.0,JGoodsAmt=0.0,                             " & vbTab & _
                    "JCollectAmt=JPreCollectAmt ,JUseID=0,JUseBillType=0                   " & vbTab & _
                    "from (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect where JBillType =1201 group by                               JBillID,JBillType) as TPreCollect                 " & vbTab & _
                    "left outer join TStockIOBill                  " & vbTab & _
                    "on TStockIOBill.JID =TPreCollect.JBillID and TStockIOBill.JBillType =TPreCollect.JBillType                          Where JUseID >=0             " & vbTab & _
                    "union all                         select TStockIOBill.JID,JDeptID,TStockIOBill.JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,TStockIOBill.JBillType," & _
                    "                                JGoodsQty=0.0,JGoodsPrice=0.0,JPreDescPrice=0.0,JGoodsAmt=0.0,                             " & vbTab & _
                    "JCollectAmt=JEscrowAmt  ,JUseID=0,JUseBillType=0                  " & vbTab & _
                    "from TStockIOBill                         Where JTransportID >0 and JUseID >=0          " & vbTab & _
                    " union all                  select TStockIOBill.JID,JDeptID,TStockIOBill.JTransportID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,TStockIOBill.JBillType," & _
                    "                                JGoodsQty=0.0,JGoodsPrice=0.0,JPreDescPrice=0.0,JGoodsAmt=JEscrowAmt,                             " & vbTab & _
                    "JCollectAmt=0.0 ,JUseID=0,JUseBillType=0                  " & vbTab & _
                    "from TStockIOBill                         Where JTransportID >0 and JUseID >=0                   " & vbTab & _
                    ") as TSaleAccCompare                              left outer join TGoods on TSaleAccCompare.JGoodsID=TGoods.JID" & _
                    "                                        left outer join TBillInfo on TSaleAccCompare.JBillType=TBillInfo.JID" & _
                    "                               left outer join TEmployee on TEmployee.JID=TSaleAccCompare.JHandleID  "
        PRunTransCmd(sSql)

        '第三卷
        sSql = " alter View VPurchaseAccCompare            as select TPurchaseAccCompare.JID,TPurchaseAccCompare.JBillType,TPurchaseAccCompare.JDeptID," & _
                 "             TPurchaseAccCompare.JSupClientID,TPurchaseAccCompare.JBillDate,TPurchaseAccCompare.JBillCode," & _
                 "            TPurchaseAccCompare.JMemo," & _
                 "            JSummary='['+TBillInfo.JName+']'+case TPurchaseAccCompare.JHandleID when 0 then ''" & _
                 "             else '['+TEmployee.JEmpName+']' end+TPurchaseAccCompare.JMemo," & _
                 "            TPurchaseAccCompare.JGoodsID,JGoodsCode=case TPurchaseAccCompare.JGoodsID when 0 then '' else TGoods.JGoodsCode end," & _
                 "            JGoodsName=case TPurchaseAccCompare.JGoodsID when 0 then '' else TGoods.JGoodsName end," & _
                 "            JModel=case TPurchaseAccCompare.JGoodsID when 0 then '' else TGoods.JModel end," & _
                 "            JUnit=case TPurchaseAccCompare.JGoodsID when 0 then '' else TGoods.JUnit end," & _
                 "            TPurchaseAccCompare.JGoodsQty,TPurchaseAccCompare.JGoodsPrice," & _
                 "            TPurchaseAccCompare.JGoodsAmt,TPurchaseAccCompare.JPayAmt,JBalanceAmt=0.0,JUseID,JUseBillType" & _
                 "            from                (select TStockIOBill.JID,TStockIOBill.JDeptID,TStockIOBill.JSupClientID,TStockIOBill.JHandleID," & _
                 "                TStockIOBill.JMemo,TStockIOGrid.JGoodsID,TStockIOBill.JBillDate,TStockIOBill.JBillCode," & _
                 "                TStockIOBill.JBillType,JGoodsQty=TStockIOGrid.JGridQty,JGoodsPrice=TStockIOGrid.JGridPrice" & _
                 "                *TStockIOGrid.JDiscRate,JGoodsAmt=TStockIOGrid.JGridAmt,JPayAmt=0.0,JUseID=0,JUseBillType=0" & _
                 "                from TStockIOBill                left outer join TStockIOGrid on TStockIOBill.JID=TStockIOGrid.JBillID" & _
                 "                where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1101,1299)              union all              select TStockIOBill.JID,TStockIOBill.JDeptID,TStockIOBill.JTransportID,TStockIOBill.JHandleID," & _
                 "                TStockIOBill.JMemo,JGoodsID=0,TStockIOBill.JBillDate,TStockIOBill.JBillCode," & _
                 "                TStockIOBill.JBillType,JGoodsQty=0.0,JGoodsPrice=0.0,JGoodsAmt=JExpensesAmt,JPayAmt=0.0,JUseID=0,JUseBillType=0" & _
                 "                  from TStockIOBill                where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1101,1299)and JTransportID >0" & _
                 "              union all                select JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode," & _
                 "                JBillType,JGoodsQty=0.0,JGoodsPrice=0.0,JGoodsAmt=JBillAmt,JPayAmt=0.0 ,JUseID=0,JUseBillType=0" & _
                 "                 from TAdjBill where JUseID>=0 and JBillType=1404              union all                select TPayCollectBill.JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,JBillType,JGoodsQty=0.0," & _
                 "                JGoodsPrice=0.0,JGoodsAmt=0.0,JPayAmt=JBillAmt ,isnull(TPayCollectGrid.JUseID,0) as JUseID,isnull(JUseBillType,0) as JUseBillType" & _
                 "              from TPayCollectBill left outer join             TPayCollectGrid on TPayCollectBill.JID=TPayCollectGrid.JBillID" & _
                 "             where TPayCollectBill.JUseID>=0 and JBillType=1501)            as TPurchaseAccCompare" & _
                 "                left outer join TGoods on TPurchaseAccCompare.JGoodsID=TGoods.JID" & _
                 "                            left outer join TBillInfo on TPurchaseAccCompare.JBillType=TBillInfo.JID" & _
                 "                left outer join TEmployee on TEmployee.JID=TPurchaseAccCompare.JHandleID   "
        PRunTransCmd(sSql)

    End Sub


End Class
