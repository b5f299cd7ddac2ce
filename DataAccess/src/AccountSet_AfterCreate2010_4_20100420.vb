Partial Public Class AccountSet
    Private Sub PAfterCreate2010_4_20100420()
        'SQL01226  2009-11-24
        Dim sSQL As String = ""
        sSQL = " alter PROCEDURE CSaleStatus                        (       @sMachineCode varchar(100)='1'," & _
                "                         @iGroupID int =1," & _
                "                                @sFields varchar(8000)," & _
                "                             @sCon varchar(8000)=' where JStockID=1'," & _
                "                           @sOrderCon varchar(8000)=''," & _
                "                         @iNeedCost int =1," & _
                "                            @iCostMethod int =0," & _
                "                         @sDeptID varchar(8000)=''," & _
                "                         @sGoodsID varchar(8000)=''," & _
                "                         @sBeginYM int," & _
                "                                          @sEndYM int            )" & _
                "                          AS" & vbTab & "                        SET NOCOUNT ON" & _
                "                        if @iCostMethod=0                     " & vbTab & "   if @iNeedCost=0                 " & vbTab & vbTab & " begin                 " & _
                vbTab & vbTab & vbTab & "  select *  into #SaleStatus from                      " & _
                vbTab & vbTab & vbTab & "  (select VSaleStatus.*,TAuxMultiUnit.JMultiUnit from  VSaleStatus                     " & _
                vbTab & vbTab & vbTab & "  left outer join TAuxMultiUnit on  TAuxMultiUnit.JGoodsID=VSaleStatus.JGoodsID                     " & _
                vbTab & vbTab & vbTab & "   ) as a                      " & _
                vbTab & vbTab & vbTab & "  exec('select ' + @sFields + '  from #SaleStatus  ' + @sCon + @sOrderCon)                     " & _
                vbTab & vbTab & " end                  " & vbTab & "   else                 " & vbTab & vbTab & "  begin" & _
                "                              declare @iVer int" & _
                "                       select @iVer=jpara from tsystempara where jid =41018" & _
                "                       declare @sGoodsGroup varchar(8000)            " & _
                vbTab & vbTab & vbTab & "  declare @sAuxField varchar(8000)               " & _
                vbTab & vbTab & vbTab & "  declare @sAuxTable varchar(8000)" & _
                "                           set @sGoodsGroup=''              " & _
                vbTab & vbTab & vbTab & "  set @sAuxField=''               " & _
                vbTab & vbTab & vbTab & "  set @sAuxTable=''               " & _
                vbTab & vbTab & vbTab & "  declare @sql varchar(8000)                 " & _
                vbTab & vbTab & vbTab & "  declare @sCostPriceTable varchar(100)                 " & _
                vbTab & vbTab & "      set @sCostPriceTable='tmp' + @sMachineCode+ 'CostPrice'                    " & _
                vbTab & vbTab & "      exec CCostPriceForAvg @sMachineCode=@sMachineCode,@sDeptID=@sDeptID,@sGoodsID=@sGoodsID,@sBeginYM=@sBeginYM,@sEndYM=@sEndYM                 " & _
                vbTab & vbTab & vbTab & "  if @iGroupID=6               " & _
                vbTab & vbTab & vbTab & vbTab & "begin                  " & _
                vbTab & vbTab & vbTab & vbTab & " set @sAuxField='JAuxQty=isnull(JAuxQty,JSaleQty),               " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " JAuxSaleAmt=(case s.JSaleQty when 0 then 0 else s.JSaleAmt/s.JSaleQty end)* isnull(JAuxQty,JSaleQty) ,               " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " JAuxGridAmt=isnull(JAuxQty,JSaleQty)*s.JSalePrice,                " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " JAuxTaxAmt=(case s.JSaleQty when 0 then 0 else s.JSaleTax/s.JSaleQty end)*isnull(JAuxQty,JSaleQty),                " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " JAuxCostAmt=round(case s.JPurchSaleMethod when 5002 then s.JCostPrice                        " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " else isnull('+@sCostPriceTable+'.JCostPrice,0.0) end * isnull(JAuxQty,JSaleQty),2),                  " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " JAuxGPAmt=(case s.JSaleQty when 0 then 0 else s.JSaleAmt/s.JSaleQty end)* isnull(JAuxQty,JSaleQty)               " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " -round(case s.JPurchSaleMethod when 5002                        " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   then s.JCostPrice else isnull('+@sCostPriceTable+'.JCostPrice,0.0)                     " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   end * isnull(JAuxQty,JSaleQty),2),                     " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " JAuxAttID1=isnull(JAuxAttID1,0),               " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " JAuxAttID2=isnull(JAuxAttID2,0),JClassName1=isnull(JClassName1,''''),JClassName2=isnull(JClassName2,''''),               " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " JClassCode1=isnull(JClassCode1,''''),JClassCode2=isnull(JClassCode2,''''), '               " & _
                vbTab & vbTab & vbTab & vbTab & " set @sAuxTable=' left outer join vstockiogridaux on vstockiogridaux.jbillid=s.jid                " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  and vstockiogridaux.jgoodsid=s.jgoodsid '                " & _
                vbTab & vbTab & vbTab & vbTab & "end" & _
                "                            if @iGroupID=1 and @iVer=60" & _
                "                              begin" & _
                "                                set @sGoodsGroup=' into TmpGoodsGroup' + @sMachineCode" & _
                "                                exec('if exists(select * from sysobjects where name =''TmpGoodsGroup'+ @sMachineCode+''')" & _
                "                                                    drop table  TmpGoodsGroup' + @sMachineCode )" & _
                "                                end                  " & _
                vbTab & "  set @sql='select ' + @sFields +@sGoodsGroup+ ' from                   " & _
                vbTab & vbTab & vbTab & vbTab & "( select s.JID,s.JBillDate,s.JBillCode,s.JGridID,JPurchSaleMethod,JByRefBillID,JInOutMethodID,JByRefGridID,                       " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JBillType, s.JRedkey,s.JDeptID,                       " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JStockID, s.JStockCode,  s.JStockName,                      " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JDeptCode, s.JDeptName, s.JSecondDeptID,                       " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JSecondDeptCode,s.JSecondDeptName,                       " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JHandleID,s.JHandleCode,s.JHandleName,                       " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JAreaID, s.JAreaCode,s.JAreaName,                       " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JSupClientClassID,s.JSupClientID,                         " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JSupClientCode,s.JSupClientName,                       " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JSecondDeptType, s.JMemo,                       " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JClassID,s.JClassCode,s.JClassName,                        " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JGoodsID,s.JGoodsCode,s.JGoodsName,                       " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JModel, s.JUnit,s.JSeasonID,                       " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JBrandID,s.JBrandCode,s.JBrandName,s.JSex, s.JPlace, ' + @sAuxField + '                    " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JSaleQty,JSaleQuantityPercent=0.0,                     " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JSaleAmt,                      " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JSaleTax,                       " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "JSaleAmountPercent=0.0,                     " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JGridAmt,                     " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JClrAmt,                        " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "JCostPrice=case s.JPurchSaleMethod when 5002  then s.JCostPrice                       " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   else isnull('+@sCostPriceTable+'.JCostPrice,0.0) end,                        " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "JCostAmt=round(case s.JPurchSaleMethod when 5002 then s.JCostPrice                        " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " else isnull('+@sCostPriceTable+'.JCostPrice,0.0) end * s.JSaleQty,2),                        " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "JGPAmt=s.JSaleAmt-round(case s.JPurchSaleMethod when 5002                        " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   then s.JCostPrice else isnull('+@sCostPriceTable+'.JCostPrice,0.0)                     " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   end * s.JSaleQty,2),                        " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "JGPPercent=0.0,JSingleGPPercent=0.0,s.JSupplierID,s.JSupplyType,                        " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "s.JSupplierCode,s.JSupplierName,s.JGridType,JMultiUnit                      " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "from  VSaleStatus s                    " & _
                vbTab & vbTab & vbTab & "    left outer join TAuxMultiUnit on  TAuxMultiUnit.JGoodsID=s.JGoodsID                     " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "left outer join '+@sCostPriceTable+' on year(s.JBillDate) ='+ @sCostPriceTable+'.JYear and                  " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & " month(s.JBillDate) ='+ @sCostPriceTable+'.JMonth and s.jdeptid ='+ @sCostPriceTable+'.jdeptid and s.jgoodsid ='+                 " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & " @sCostPriceTable+'.jgoodsid                 " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "' + @sAuxTable +'                " & _
                vbTab & vbTab & vbTab & "   ) as a '                 " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "+ @sCon + @sOrderCon                 " & _
                vbTab & vbTab & "       exec(@sql)" & _
                "                            if @iGroupID=1  and @iVer=60" & _
                "                            begin            " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "set @sFields=replace(@sFields,'JID','TmpGoodsGroup'+@sMachineCode+'.JID')            " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "set @sFields=replace(@sFields,'JGoodsID','TmpGoodsGroup'+@sMachineCode+'.JGoodsID')            " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "set @sFields=replace(@sFields,'JSaleTax as JTaxAmt','JTaxAmt')" & _
                "                              set @sFields=replace(@sFields,'=''''','')            " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & " declare @sColorSizeField varchar(8000)                   " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & " set @sColorSizeField=''            " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & " declare @sCmd nvarchar(4000)              " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  set @sCmd='             " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "set @sColorSizeSql=''''            " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "select @sColorSizeSql=@sColorSizeSql+'',JAtt_''+convert(varchar(10),JAuxAttID2)+''Qty=SUM(case isnull(JAuxAttID2,0) when ''+ convert(varchar(10),JAuxAttID2) +'' then JAuxQty else 0 end)''            " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "from vstockiogridaux             " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "where jbillid in (select jid from TmpGoodsGroup'+@sMachineCode+' where JBillType in(1201,1199))            " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "group by jauxattid2,JAttOrderID            " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "order by JAttOrderID '                " & _
                vbTab & vbTab & "    " & vbTab & vbTab & "   exec sp_executesql @sCmd,N'@sColorSizeSql varchar(8000) output',@sColorSizeField output               " & _
                vbTab & "                                    " & vbTab & vbTab & vbTab & vbTab & vbTab & "exec( 'select ' +@sFields+',JAuxAttID1=isnull(JAuxAttID1,0),JClassName1=isnull(JClassName1,'''')'+@sColorSizeField             " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "+ ' from TmpGoodsGroup'+@sMachineCode            " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "+ '  left outer join  vstockiogridaux on vstockiogridaux.jbillid=TmpGoodsGroup'+@sMachineCode+'.jid             " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " and vstockiogridaux.jgoodsid=TmpGoodsGroup'+@sMachineCode+'.jgoodsid            " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " and TmpGoodsGroup'+@sMachineCode+'.JBillType in(1201,1199)              " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   group by ' + @sFields+',JAuxAttID1,JClassName1' )" & _
                "                           end            " & _
                vbTab & vbTab & " end" & vbTab & "                 else                     " & _
                vbTab & "begin                      " & _
                vbTab & vbTab & "select *  into #VSaleStatus from                      " & _
                vbTab & vbTab & "(select VSaleStatus.*,TAuxMultiUnit.JMultiUnit from  VSaleStatus                     " & _
                vbTab & vbTab & "left outer join TAuxMultiUnit on  TAuxMultiUnit.JGoodsID=VSaleStatus.JGoodsID                     " & _
                vbTab & vbTab & ") as a                      " & _
                vbTab & vbTab & "exec('select ' + @sFields + '  from #VSaleStatus  ' + @sCon + @sOrderCon)                     " & _
                vbTab & "end           "
        PRunTransCmd(sSQL)

        '销售统计
        sSQL = "   alter proc CSalePAL(@iBillDate int,@iDeptID int,@iUserID int) " & _
                                "                                as " & _
                                "                                 set nocount on " & _
                                "                                if exists(select * from sysobjects where name='tmpDept') " & _
                                "                                begin " & _
                                "                                drop table tmpDept " & _
                                "                                end " & _
                                "                                if(@iDeptID=0) " & _
                                "                                begin " & _
                                "                                 select JDeptID into tmpDept from TUserDeptFunc where JUserID=@iUserID " & _
                                "                                end " & _
                                "                                else " & _
                                "                                begin " & _
                                "                                 select JDeptID into tmpDept from TUserDeptFunc where JUserID=@iUserID and JDeptID=@iDeptID " & _
                                "                                end " & _
                                "                                select JAccItem='营业收入', JMonthAmt=sum(case when JAmtType=1 then JBillAmt else 0 end), " & _
                                "                                        JYearAmt=sum(case when JAmtType=2 then JBillAmt else 0 end) into #tmpA " & _
                                "                                 from ( " & _
                                "                                select JAmtType=1, JBillAmt=isnull(sum(JBillAmt),0) from tstockiobill " & _
                                "                                where JDeptID in (select JDeptID from tmpDept) and JBillType in (1201,1299) and JUseID>=0 " & _
                                "                                           and  Year(JBillDate)*100 +Month(JBillDate) =@iBillDate " & _
                                "                                union all " & _
                                "                                select JAmtType=2,JBillAmt=isnull(sum(JBillAmt),0)  from tstockiobill " & _
                                "                                where JDeptID in (select JDeptID from tmpDept)  and JBillType in (1201,1299) and JUseID>=0 " & _
                                "                                           and  Year(JBillDate)*100 +Month(JBillDate)  between convert(int,substring(convert(varchar(10),@iBillDate),1,4))*100+1 and @iBillDate   " & _
                                "                                  ) as a " & _
                                "                                select JAmtType=1,tbasicsort.JID,JClassName,JGridAmt=isnull(sum(JGridAmt),0),JSharedFeeAmt= isnull(sum(JSharedFeeAmt),0)  into #tmpTB " & _
                                "                                    from ( " & _
                                "                                          select JID,JClassName,jfunctionid from tbasicsort " & _
                                "                                           union all " & _
                                "                                             select JID=0,JClassName='无分类',jfunctionid=30600 " & _
                                "                                         ) as tbasicsort " & _
                                "                                 left outer join TGoods on TGoods.JClassID =tbasicsort.JID " & _
                                "                                 left outer join " & _
                                "                                 ( " & _
                                "                                select JGoodsID,JGridAmt=isnull(sum(round(JGridAmt,2)),0) ,JSharedFeeAmt= isnull(sum(JSharedFeeAmt),0) from             " & _
                                "                                 TStockIOGrid " & _
                                "                                where JBillID in (select JID from TStockIOBill where  JDeptID in (select JDeptID from tmpDept)  and   JUseID>=0 and JBillType in (1101,1299) " & _
                                "                                                   and  Year(JBillDate)*100 +Month(JBillDate) =@iBillDate) " & _
                                "                                group by JGoodsID " & _
                                "                                ) as b on b.JGoodsID=TGoods.JID " & _
                                "                                where tbasicsort.jfunctionid=30600 " & _
                                "                                group by tbasicsort.JID,JClassName " & _
                                "                               union all " & _
                                "                                select JAmtType=2,tbasicsort.JID,JClassName,JGridAmt=isnull(sum(round(JGridAmt,2)),0),JSharedFeeAmt= isnull(sum(JSharedFeeAmt),0) " & _
                                "                                from ( " & _
                                "                                          select JID,JClassName,jfunctionid from tbasicsort " & _
                                "                                           union all " & _
                                "                                             select JID=0,JClassName='无分类',jfunctionid=30600 " & _
                                "                                         ) as tbasicsort " & _
                                "                                 left outer join TGoods on TGoods.JClassID =tbasicsort.JID " & _
                                "                                 left outer join " & _
                                "                                 ( " & _
                                "                                select JGoodsID,JGridAmt=round(isnull(sum(JGridAmt),0),2)  ,JSharedFeeAmt= isnull(sum(JSharedFeeAmt),0) from TStockIOGrid " & _
                                "                                where JBillID in (select JID from TStockIOBill where  JDeptID in (select JDeptID from tmpDept)  and  JUseID>=0 and JBillType in (1101,1299) " & _
                                "                                                   and  Year(JBillDate)*100 +Month(JBillDate)  between convert(int,substring(convert(varchar(10),@iBillDate),1,4))*100+1 and @iBillDate  ) " & _
                                "                                group by JGoodsID " & _
                                "                                ) as b on b.JGoodsID=TGoods.JID " & _
                                "                                where tbasicsort.jfunctionid=30600 " & _
                                "                                group by tbasicsort.JID,JClassName " & _
                                "                         " & vbTab & "select JAmtType,JID,JClassName,JGridAmt into #tmpCost from #tmpTB where JAmtType=1 " & _
                                "                      " & vbTab & "union all " & _
                                "                      " & vbTab & "select JAmtType,JID=-1000,JClassName='运费',JGridAmt=isnull(sum(JSharedFeeAmt) ,0) from #tmpTB  " & _
                                "                      " & vbTab & "where JAmtType=1 " & _
                                "                      " & vbTab & "group by JAmtType " & _
                                "                      " & vbTab & "union all " & _
                                "                      " & vbTab & "select JAmtType,JID,JClassName,JGridAmt from #tmpTB where JAmtType=2 " & _
                                "                      " & vbTab & "union all " & _
                                "                      " & vbTab & "select JAmtType,JID=-1000,JClassName='运费',JGridAmt=isnull(sum(JSharedFeeAmt) ,0) from #tmpTB  " & _
                                "                      " & vbTab & "where JAmtType=2 " & _
                                "                      " & vbTab & "group by JAmtType " & _
                                "                              " & _
                                "                                select JAccItem='营业成本', JMonthAmt=sum(case when JAmtType=1 then JGridAmt else 0 end), " & _
                                "                                        JYearAmt=sum(case when JAmtType=2 then JGridAmt else 0 end) into #tmpB " & _
                                "                                from #tmpCost " & _
                                "                                select JAccItem='    营业成本-' + JClassName, JMonthAmt=sum(case when JAmtType=1 then JGridAmt else 0 end), " & _
                                "                                        JYearAmt=sum(case when JAmtType=2 then JGridAmt else 0 end) into #tmpC " & _
                                "                                from #tmpCost " & _
                                "                                group by #tmpCost.JID,JClassName " & _
                                "                                select JAccItem='营业毛利',JMonthAmt=isnull(sum(JMonthAmt),0),JYearAmt=isnull(sum(JYearAmt),0) into #tmpD " & _
                                "                                from " & _
                                "                                ( " & _
                                "                                select JMonthAmt,JYearAmt from #tmpA " & _
                                "                                union all " & _
                                "                                select -JMonthAmt,-JYearAmt from #tmpB " & _
                                "                                ) as a " & _
                                "                                select JAmtType=1, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) into #tmpExpenses from  TIncomeExpenses  " & _
                                "                                left outer join  " & _
                                "                                ( " & _
                                "                                select JClassID,JGridAmt from TIncomeExpensesGrid  " & _
                                "                                where JBillID in (select JID from TIncomeExpensesBill where JBillType=1503 and JUseID>=0  " & _
                                "                                                  and JDeptID in (select JDeptID from tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate)=@iBillDate ) " & _
                                "                                ) as a on a.JClassID=TIncomeExpenses.JID " & _
                                "                                where JItemType=21 " & _
                                "                                group by JID, JClassName " & _
                                "                                union all  " & _
                                "                                select JAmtType=2, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) from  TIncomeExpenses  " & _
                                "                                left outer join  " & _
                                "                                ( " & _
                                "                                select JClassID,JGridAmt from TIncomeExpensesGrid  " & _
                                "                                where JBillID in (select JID from TIncomeExpensesBill where JBillType=1503 and JUseID>=0  " & _
                                "                                                  and JDeptID in (select JDeptID from tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate) between convert(int,substring(convert(varchar(10),@iBillDate),1,4))*100+1 and @iBillDate   )" & _
                                "                                ) as a on a.JClassID=TIncomeExpenses.JID " & _
                                "                                where JItemType=21 " & _
                                "                                group by JID, JClassName " & _
                                "                                select JAccItem='营业费用',JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end), " & _
                                "                                              JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpE " & _
                                "                                from #tmpExpenses " & _
                                "                                select JAccItem='    营业费用-'+ JClassName,JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end), " & _
                                "                                              JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpF " & _
                                "                                from #tmpExpenses " & _
                                "                                group by JID, JClassName " & _
                                "                                select JAmtType=1, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) into #tmpExpenses1 from  TIncomeExpenses  " & _
                                "                                left outer join  " & _
                                "                                ( " & _
                                "                                select JClassID,JGridAmt from TIncomeExpensesGrid  " & _
                                "                                where JBillID in (select JID from TIncomeExpensesBill where JBillType=1504 and JUseID>=0  " & _
                                "                                                  and JDeptID in (select JDeptID from tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate)=@iBillDate )" & _
                                "                                ) as a on a.JClassID=TIncomeExpenses.JID " & _
                                "                                where JItemType=12 " & _
                                "                                group by JID, JClassName " & _
                                "                                union all  " & _
                                "                                select JAmtType=2, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) from  TIncomeExpenses  " & _
                                "                                left outer join  " & _
                                "                                ( " & _
                                "                                select JClassID,JGridAmt from TIncomeExpensesGrid  " & _
                                "                                where JBillID in (select JID from TIncomeExpensesBill where JBillType=1504 and JUseID>=0  " & _
                                "                                                  and JDeptID in (select JDeptID from tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate) between convert(int,substring(convert(varchar(10),@iBillDate),1,4))*100+1 and @iBillDate   )" & _
                                "                                ) as a on a.JClassID=TIncomeExpenses.JID " & _
                                "                                where JItemType=12 " & _
                                "                                group by JID, JClassName " & _
                                "                                select JAccItem='营业外收入',JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end), " & _
                                "                                              JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpG " & _
                                "                                from #tmpExpenses1 " & _
                                "                                select JAccItem='    营业外收入-'+ JClassName,JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end), " & _
                                "                                              JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpH " & _
                                "                                from #tmpExpenses1 " & _
                                "                                group by JID, JClassName " & _
                                "                                select JAmtType=1, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) into #tmpExpenses2 " & _
                                "                                 from  TIncomeExpenses  " & _
                                "                                left outer join  " & _
                                "                                ( " & _
                                "                                select JClassID,JGridAmt from TIncomeExpensesGrid  " & _
                                "                                where JBillID in (select JID from TIncomeExpensesBill where JBillType=1503 and JUseID>=0  " & _
                                "                                                  and JDeptID in (select JDeptID from tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate)=@iBillDate )" & _
                                "                                ) as a on a.JClassID=TIncomeExpenses.JID " & _
                                "                                where JItemType=25 " & _
                                "                                group by JID, JClassName " & _
                                "                                union all  " & _
                                "                                select JAmtType=2, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) from  TIncomeExpenses  " & _
                                "                                left outer join  " & _
                                "                                ( " & _
                                "                                select JClassID,JGridAmt from TIncomeExpensesGrid  " & _
                                "                                where JBillID in (select JID from TIncomeExpensesBill where JBillType=1503 and JUseID>=0  " & _
                                "                                                  and JDeptID in (select JDeptID from tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate) between convert(int,substring(convert(varchar(10),@iBillDate),1,4))*100+1 and @iBillDate   )" & _
                                "                                ) as a on a.JClassID=TIncomeExpenses.JID " & _
                                "                                where JItemType=25 " & _
                                "                                group by JID, JClassName " & _
                                "                                select JAccItem='营业外支出',JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end), " & _
                                "                                              JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpI " & _
                                "                                from #tmpExpenses2 " & _
                                "                                select JAccItem='    营业外支出-'+ JClassName,JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end), " & _
                                "                                              JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpJ " & _
                                "                                from #tmpExpenses2 " & _
                                "                                group by JID, JClassName " & _
                                "                                select JAccItem='本月损益',JMonthAmt=isnull(sum(JMonthAmt),0),JYearAmt=0 into #tmpK " & _
                                "                                from " & _
                                "                                ( " & _
                                "                                select JMonthAmt,JYearAmt=0 from #tmpA " & _
                                "                                union all " & _
                                "                                select -JMonthAmt,JYearAmt=0 from #tmpB " & _
                                "                                union all " & _
                                "                                select -JMonthAmt,JYearAmt=0 from #tmpE " & _
                                "                                union all " & _
                                "                                select JMonthAmt,JYearAmt=0 from #tmpG " & _
                                "                                union all " & _
                                "                                select -JMonthAmt,JYearAmt=0 from #tmpI " & _
                                "                                ) as a " & _
                                "                                select JAccItem, JMonthAmt,JYearAmt from #tmpA " & _
                                "                                union all " & _
                                "                                select JAccItem, JMonthAmt,JYearAmt from #tmpB " & _
                                "                                union all " & _
                                "                                select JAccItem, JMonthAmt,JYearAmt from #tmpC " & _
                                "                                union all " & _
                                "                                select JAccItem, JMonthAmt,JYearAmt from #tmpD " & _
                                "                                union all " & _
                                "                                select JAccItem, JMonthAmt,JYearAmt from #tmpE " & _
                                "                                union all " & _
                                "                                select JAccItem, JMonthAmt,JYearAmt from #tmpF " & _
                                "                                union all " & _
                                "                                select JAccItem, JMonthAmt,JYearAmt from #tmpG " & _
                                "                                union all " & _
                                "                                select JAccItem, JMonthAmt,JYearAmt from #tmpH " & _
                                "                                union all " & _
                                "                                select JAccItem, JMonthAmt,JYearAmt from #tmpI " & _
                                "                                union all " & _
                                "                                select JAccItem, JMonthAmt,JYearAmt from #tmpJ " & _
                                "                                union all " & _
                                "                                select JAccItem, JMonthAmt,JYearAmt from #tmpK      "

        PRunTransCmd(sSQL)

        '库存对比表-2010.01.13
        sSQL = "alter view VInventCompare as                 SELECT ISNULL(TBookBill.JID, TFirmBill.JUseID) AS JBillID, ISNULL(TBookBill.JGoodsID, " & _
                "                     TFirmBill.JGoodsID) AS JGoodsID, TGoods.JGoodsCode, " & _
                "                     TGoods.JGoodsName, TGoods.JModel, " & _
                "                   JUnit= TGoods.JUnit, " & _
                "                    JBrandName =isnull(TBrand.JClassName,''), " & _
                "                  JMultiUnitID=case when isnull(TBookBill.JMultiUnitID,0)=0 then case when isnull(JFirmMulID,0)=0 then 0 else isnull(JFirmMulID,0)end " & _
                "                               else isnull(TBookBill.JMultiUnitID,0) end, " & _
                "                 JTransRate=case when isnull(TBookBill.JTransRate,1)=1 then case when isnull(JFirmTransRate,1)=1 then 1 else isnull(JFirmTransRate,1)end " & _
                "                               else isnull(TBookBill.JTransRate,1) end, " & _
                "                 JMultiUnitText=isnull(JMultiUnitText,''),JBookMulText=isnull(JMultiUnitText,''), JFirmMulText=isnull(JFirmMulText,''), " & _
                "                             TGoods.JBarCode, ISNULL(TBookBill.JAuxAttID1, TFirmBill.JAuxAttID1) " & _
                "                     AS JAuxAttID1, ISNULL(TGoodsAuxAtt1.JClassCode, '') AS JAuxAttCode1, " & _
                "                     ISNULL(TGoodsAuxAtt1.JClassName, '') AS JAuxAttName1, " & _
                "                     ISNULL(TGoodsAuxAtt2.JClassCode, '') AS JAuxAttCode2, " & _
                "                     ISNULL(TGoodsAuxAtt2.JClassName, '') AS JAuxAttName2, " & _
                "                     ISNULL(TBookBill.JAuxAttID2, TFirmBill.JAuxAttID2) AS JAuxAttID2, " & _
                "                   JStockQty=isnull(JStockQty,0),JGridQty=isnull(JGridQty,0), JOverOrShortQty=isnull(JGridQty,0)-isnull(JStockQty,0), " & _
                "               isnull(TBookBill.JPointSalePrice,TFirmBill.JPointSalePrice) as JPointSalePrice, " & _
                "                JPointSaleAmt=isnull(TBookBill.JPointSalePrice,TFirmBill.JPointSalePrice)* " & _
                "                  (ISNULL(TFirmBill.JGridQty, 0) - ISNULL(TBookBill.JStockQty, 0)) " & _
                "                  FROM (            " & _
                vbTab & vbTab & vbTab & "SELECT TInventTableBill.JID, TInventTableGrid.JGoodsID,JMultiUnitID=0, " & _
                "                              JTransRate=1,JMultiUnitText,                 " & _
                vbTab & vbTab & vbTab & vbTab & "   TInventTableGrid.JAuxAttID1, TInventTableGrid.JAuxAttID2,                " & _
                vbTab & vbTab & vbTab & vbTab & "   JStockQty=case when JTransRate=0 then JStockQty else JStockQty * JTransRate end, " & _
                "                           TInventTableGrid.JPointSalePrice               " & _
                vbTab & vbTab & vbTab & "FROM TInventTableBill LEFT OUTER JOIN               " & _
                vbTab & vbTab & vbTab & vbTab & "  TInventTableGrid ON TInventTableGrid.JBillID = TInventTableBill.JID              " & _
                vbTab & vbTab & vbTab & "WHERE TInventTableBill.JBillType = 1403 AND TInventTableBill.JUseID >= 0                       " & _
                ")               " & vbTab & "   TBookBill  " & _
                "                 FULL OUTER JOIN  " & _
                "                       ( " & _
                "                       SELECT TInventTableBill.JUseID, TInventTableGrid.JGoodsID,JFirmMulID=0, " & _
                "                          JFirmTransRate=1,JFirmMulText='', " & _
                "                          TInventTableGrid.JAuxAttID1, TInventTableGrid.JAuxAttID2, " & _
                "                              JGridQty = SUM(case when JTransRate=0 then JGridQty else JGridQty * JTransRate end), " & _
                "                           max(TInventTableGrid.JPointSalePrice) as JPointSalePrice " & _
                "                       FROM TInventTableBill  " & _
                "                       LEFT OUTER JOIN TInventTableGrid ON TInventTableGrid.JBillID = TInventTableBill.JID  " & _
                "                        WHERE TInventTableBill.JBillType = 1407 AND  " & _
                "                             TInventTableBill.JUseID > 0 " & _
                "                      GROUP BY TInventTableBill.JUseID, TInventTableGrid.JGoodsID, " & _
                "                          TInventTableGrid.JAuxAttID1, TInventTableGrid.JAuxAttID2  " & _
                "                  )   " & _
                "                 TFirmBill ON  TFirmBill.JUseID = TBookBill.JID AND TFirmBill.JGoodsID = TBookBill.JGoodsID AND  " & _
                "                    TFirmBill.JAuxAttID1 = TBookBill.JAuxAttID1 AND  " & _
                "                    TFirmBill.JAuxAttID2 = TBookBill.JAuxAttID2 " & _
                "               LEFT OUTER JOIN TGoods ON TGoods.JID = ISNULL(TBookBill.JGoodsID, TFirmBill.JGoodsID)   " & _
                "             LEFT OUTER JOIN TGoodsAuxAtt TGoodsAuxAtt1 ON TGoodsAuxAtt1.JID = ISNULL(TBookBill.JAuxAttID1, TFirmBill.JAuxAttID1)  " & _
                "             LEFT OUTER JOIN TGoodsAuxAtt TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = ISNULL(TBookBill.JAuxAttID2, TFirmBill.JAuxAttID2) " & _
                "            LEFT OUTER JOIN TBrand ON TGoods.JBrandID = TBrand.JID  "

        PRunTransCmd(sSQL)
        'SQL00590  2009-10-13
        sSQL = "  alter  View VPurchaseStatus   " & _
                "                       as " & _
                "              select " & _
                "                         TPurchaseStatus.JID, " & _
                "                        TPurchaseStatus.JBillDate, " & _
                "                        TPurchaseStatus.JBillCode,  " & _
                "                        TPurchaseStatus.JBillType, " & _
                "                        TPurchaseStatus.JGridType, " & _
                "                        TPurchaseStatus.JRedkey, " & _
                "                        TPurchaseStatus.JDeptID,                  " & _
                "TGoods.JBarCode,isnull(TGoods.JPointSalePrice,0) as JPointSalePrice ,               " & _
                "isnull(TGoodsPrice.JPointSalePrice ,0) as JDeptPrice, " & _
                "                      JDeptCode=case TPurchaseStatus.JDeptID when 0 then '' else TDepartment.JClassCode end,   " & _
                "                       JDeptName=case TPurchaseStatus.JDeptID when 0 then '' else TDepartment.JClassName end,                        TPurchaseStatus.JSecondDeptID,    " & _
                "                      JSecondDeptCode=case TPurchaseStatus.JSecondDeptID when 0 then '' else TSecondDepartment.JClassCode end,    " & _
                "                      JSecondDeptName=case TPurchaseStatus.JSecondDeptID when 0 then ''  else TSecondDepartment.JClassName end,    " & _
                "                      JHandleID=isnull(TPurchaseStatus.JHandleID,0),   " & _
                "                      JHandleCode=case isnull(TPurchaseStatus.JHandleID,0) when 0 then ''  else TEmployee.JEmpCode end,   " & _
                "                      JHandleName=case isnull(TPurchaseStatus.JHandleID,0) when 0 then ''  else TEmployee.JEmpName end,   " & _
                "                      JAreaID=isnull(TSupClient.JAreaID,0),   " & _
                "                      JAreaCode=case isnull(TSupClient.JAreaID,0) when 0 then '' else TBasicSort.JClassCode end,   " & _
                "                      JAreaName=case isnull(TSupClient.JAreaID,0) when 0 then '' else TBasicSort.JClassName end,   " & _
                "                      JSupClientClassID=isnull(TSupClient.JClassID,0),   " & _
                "                      JSupClientID=isnull(TPurchaseStatus.JSupClientID,0),   " & _
                "                      JSupClientCode=case isnull(TPurchaseStatus.JSupClientID,0) when 0 then ''  else TSupClient.JSupClientCode end,   " & _
                "                      JSupClientName=case isnull(TPurchaseStatus.JSupClientID,0) when 0 then ''  else TSupClient.JSupClientName end,   " & _
                "                      JClassID=isnull(TGoods.JClassID,0),   " & _
                "                      JGoodsID=isnull(TPurchaseStatus.JGoodsID,0),   " & _
                "                      JGoodsCode=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JGoodsCode end,   " & _
                "                      JGoodsName=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JGoodsName end,   " & _
                "                      JModel=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JModel end,   " & _
                "                      JUnit=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JUnit end,   " & _
                "                      JSupplierID=isnull(TGoods.JSupClientID,0),  " & _
                "                      JSupplierCode=case isnull(TGoods.JSupClientID,0) when 0 then ''  else TSupClient2.JSupClientCode end,   " & _
                "                      JSupplierName=case isnull(TGoods.JSupClientID,0) when 0 then ''  else TSupClient2.JSupClientName end, " & _
                "                       JBrandID=case isnull(TPurchaseStatus.JGoodsID,0) when 0 then '' else TGoods.JBrandID end,  " & _
                "                       JPurchaseQty=isnull(TPurchaseStatus.JGridQty,0), " & _
                "             JPurchasePrice=case JGridQty when 0.0 then 0.0 else JPurchaseAmt/JGridQty end, " & _
                "             TPurchaseStatus.JMultiQty, " & _
                "             JMultiPrice=case JMultiQty when 0 then 0 else JPurchaseAmt/JMultiQty end,  " & _
                "                       JPurchaseAmt=isnull(TPurchaseStatus.JPurchaseAmt,0),   " & _
                "                       JTaxAmt=isnull(TPurchaseStatus.JPurchaseTax,0),   " & _
                "              JGridAmt=isnull(TPurchaseStatus.JGridAmt,0)  ,JPurchaseTax,TPurchaseStatus.JMemo,JStockID   " & _
                "                  from                               " & _
                vbTab & "(select  TStockIOBill.JID,TStockIOBill.JBillDate,                         " & _
                vbTab & "TStockIOBill.JBillCode,TStockIOBill.JBillType,JGridType,                              " & _
                vbTab & "TStockIOBill.JRedkey,TStockIOBill.JDeptID,TStockIOBill.JSecondDeptID,TStockIOBill.JHandleID,                              " & _
                vbTab & "TStockIOBill.JSupClientID,TStockIOGrid.JGoodsID,                   " & _
                vbTab & "JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end,JMultiQty=JGridQty,TStockIOGrid.JMultiUnitText, " & vbTab & "                               " & _
                vbTab & "JGridAmt=TStockIOGrid.JGridAmt+TStockIOGrid.JSharedFeeAmt,                     " & _
                vbTab & "JPurchaseAmt=round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+TStockIOGrid.JSharedFeeAmt,                           " & _
                vbTab & "JPurchaseTax=TStockIOGrid.JGridAmt-round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2),TStockIOGrid.JMemo,             TStockIOBill.JStockID                         " & _
                vbTab & "from TStockIOBill                              " & _
                vbTab & "left outer join  TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID                            " & _
                vbTab & "where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1101,1299,1106,1109)                         " & _
                vbTab & "union all                              " & _
                vbTab & "select TAdjBill.JID,TAdjBill.JBillDate,TAdjBill.JBillCode,TAdjBill.JBillType,JGridType=0,JRedkey=0,                              " & _
                vbTab & "TAdjBill.JDeptID,JSecondDeptID=0,TAdjBill.JHandleID,TAdjBill.JSupClientID,TAdjGrid.JGoodsID,                              " & _
                vbTab & "JGridQty=0.0,JMultiQty=0.0,TAdjGrid.JMultiUnitText,JGridAmt,JGridAmt as JPurchaseAmt,JPurchaseTax=0.0,JMemo='',              TAdjBill.JStockID                              " & _
                vbTab & "from TAdjBill                              " & _
                vbTab & "left outer join TAdjGrid  on TAdjGrid.JBillID=TAdjBill.JID                               " & _
                vbTab & "where TAdjBill.JUseID>=0 and TAdjBill.JBillType=1404)                      as TPurchaseStatus  " & _
                "                            left outer join TDepartment on TPurchaseStatus.JDeptID=TDepartment.JID      " & _
                "                        left outer join TDepartment as TSecondDepartment on TPurchaseStatus.JSecondDeptID=TSecondDepartment.JID   " & _
                "                        left outer join TGoods on TPurchaseStatus.JGoodsID=TGoods.JID              " & _
                "                            left outer join TSupClient on TPurchaseStatus.JSupClientID=TSupClient.JID       " & _
                "                   left outer join TSupClient  as TSupClient2 on TGoods.JSupClientID=TSupClient2.JID       " & _
                "                      left outer join TEmployee on TPurchaseStatus.JHandleID=TEmployee.JID  " & _
                "                                  left outer join TBasicSort on TSupClient.JAreaID=TBasicSort.JID   " & _
                "              left outer join TGoodsPrice on (TPurchaseStatus.JGoodsID = TGoodsPrice.JGoodsID           " & _
                "     and TPurchaseStatus.JDeptID = TGoodsPrice.JDeptID)     "

        PRunTransCmd(sSQL)


        sSQL = "    alter proc CSalePAL(@iBillDate int,@iDeptID int,@iUserID int)  " & _
                        "                                          as " & _
                        "                                            set nocount on " & _
                        "                                           if object_id('tempdb..#tmpDept') is not null " & _
                        "                                           begin " & _
                        "                                           drop table #tmpDept " & _
                        "                                           end " & _
                        "                                           select JDeptID into #tmpDept from TUserDeptFunc where 1=0 " & _
                        "                                           if(@iDeptID=0) " & _
                        "                                           begin " & _
                        "                                            insert into #tmpDept select JDeptID from TUserDeptFunc where JUserID=@iUserID " & _
                        "                                           end " & _
                        "                                           else " & _
                        "                                           begin " & _
                        "                                            insert into #tmpDept select JDeptID from TUserDeptFunc where JUserID=@iUserID and JDeptID=@iDeptID " & _
                        "                                           end " & _
                        "                                           select JAccItem='营业收入', JMonthAmt=sum(case when JAmtType=1 then JBillAmt else 0 end), " & _
                        "                                                   JYearAmt=sum(case when JAmtType=2 then JBillAmt else 0 end) into #tmpA " & _
                        "                                            from ( " & _
                        "                                           select JAmtType=1, JBillAmt=isnull(sum(JBillAmt),0) from tstockiobill " & _
                        "                                           where JDeptID in (select JDeptID from #tmpDept) and JBillType in (1201,1299) and JUseID>=0 " & _
                        "                                                      and  Year(JBillDate)*100 +Month(JBillDate) =@iBillDate " & _
                        "                                           union all " & _
                        "                                           select JAmtType=2,JBillAmt=isnull(sum(JBillAmt),0)  from tstockiobill " & _
                        "                                           where JDeptID in (select JDeptID from #tmpDept)  and JBillType in (1201,1299) and JUseID>=0 " & _
                        "                                                      and  Year(JBillDate)*100 +Month(JBillDate)  between convert(int,substring(convert(varchar(10),@iBillDate),1,4))*100+1 and @iBillDate   " & _
                        "                                             ) as a " & _
                        "                                           select JAmtType=1,tbasicsort.JID,JClassName,JGridAmt=isnull(sum(JGridAmt),0),JSharedFeeAmt= isnull(sum(JSharedFeeAmt),0)  into #tmpTB " & _
                        "                                               from ( " & _
                        "                                                     select JID,JClassName,jfunctionid from tbasicsort " & _
                        "                                                      union all " & _
                        "                                                        select JID=0,JClassName='无分类',jfunctionid=30600 " & _
                        "                                                    ) as tbasicsort " & _
                        "                                            left outer join TGoods on TGoods.JClassID =tbasicsort.JID " & _
                        "                                            left outer join " & _
                        "                                            ( " & _
                        "                                           select JGoodsID,JGridAmt=isnull(sum(round(JGridAmt,2)),0) ,JSharedFeeAmt= isnull(sum(JSharedFeeAmt),0) from             " & _
                        "                             TStockIOGrid " & _
                        "                                           where JBillID in (select JID from TStockIOBill where  JDeptID in (select JDeptID from #tmpDept)  and   JUseID>=0 and JBillType in (1101,1299) " & _
                        "                                                              and  Year(JBillDate)*100 +Month(JBillDate) =@iBillDate) " & _
                        "                                           group by JGoodsID " & _
                        "                                           ) as b on b.JGoodsID=TGoods.JID " & _
                        "                                           where tbasicsort.jfunctionid=30600 " & _
                        "                                           group by tbasicsort.JID,JClassName " & _
                        "                                          union all " & _
                        "                                           select JAmtType=2,tbasicsort.JID,JClassName,JGridAmt=isnull(sum(round(JGridAmt,2)),0),JSharedFeeAmt= isnull(sum(JSharedFeeAmt),0) " & _
                        "                                           from ( " & _
                        "                                                     select JID,JClassName,jfunctionid from tbasicsort " & _
                        "                                                      union all " & _
                        "                                                        select JID=0,JClassName='无分类',jfunctionid=30600 " & _
                        "                                                    ) as tbasicsort " & _
                        "                                            left outer join TGoods on TGoods.JClassID =tbasicsort.JID " & _
                        "                                            left outer join " & _
                        "                                            ( " & _
                        "                                           select JGoodsID,JGridAmt=round(isnull(sum(JGridAmt),0),2)  ,JSharedFeeAmt= isnull(sum(JSharedFeeAmt),0) from TStockIOGrid " & _
                        "                                           where JBillID in (select JID from TStockIOBill where  JDeptID in (select JDeptID from #tmpDept)  and  JUseID>=0 and JBillType in (1101,1299) " & _
                        "                                                              and  Year(JBillDate)*100 +Month(JBillDate)  between convert(int,substring(convert(varchar(10),@iBillDate),1,4))*100+1 and @iBillDate  ) " & _
                        "                                           group by JGoodsID " & _
                        "                                           ) as b on b.JGoodsID=TGoods.JID " & _
                        "                                           where tbasicsort.jfunctionid=30600 " & _
                        "                                           group by tbasicsort.JID,JClassName " & _
                        "                              " & vbTab & "select JAmtType,JID,JClassName,JGridAmt into #tmpCost from #tmpTB where JAmtType=1 " & _
                        "                                 " & vbTab & "union all " & _
                        "                                 " & vbTab & "select JAmtType,JID=-1000,JClassName='运费',JGridAmt=isnull(sum(JSharedFeeAmt) ,0) from #tmpTB  " & _
                        "                                 " & vbTab & "where JAmtType=1 " & _
                        "                                 " & vbTab & "group by JAmtType " & _
                        "                                 " & vbTab & "union all " & _
                        "                                 " & vbTab & "select JAmtType,JID,JClassName,JGridAmt from #tmpTB where JAmtType=2 " & _
                        "                                 " & vbTab & "union all " & _
                        "                                 " & vbTab & "select JAmtType,JID=-1000,JClassName='运费',JGridAmt=isnull(sum(JSharedFeeAmt) ,0) from #tmpTB  " & _
                        "                                 " & vbTab & "where JAmtType=2 " & _
                        "                                 " & vbTab & "group by JAmtType " & _
                        "                                         " & _
                        "                                           select JAccItem='营业成本', JMonthAmt=sum(case when JAmtType=1 then JGridAmt else 0 end), " & _
                        "                                                   JYearAmt=sum(case when JAmtType=2 then JGridAmt else 0 end) into #tmpB " & _
                        "                                           from #tmpCost " & _
                        "                                           select JAccItem='    营业成本-' + JClassName, JMonthAmt=sum(case when JAmtType=1 then JGridAmt else 0 end), " & _
                        "                                                   JYearAmt=sum(case when JAmtType=2 then JGridAmt else 0 end) into #tmpC " & _
                        "                                           from #tmpCost " & _
                        "                                           group by #tmpCost.JID,JClassName " & _
                        "                                           select JAccItem='营业毛利',JMonthAmt=isnull(sum(JMonthAmt),0),JYearAmt=isnull(sum(JYearAmt),0) into #tmpD " & _
                        "                                           from " & _
                        "                                           ( " & _
                        "                                           select JMonthAmt,JYearAmt from #tmpA " & _
                        "                                           union all " & _
                        "                                           select -JMonthAmt,-JYearAmt from #tmpB " & _
                        "                                           ) as a " & _
                        "                                           select JAmtType=1, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) into #tmpExpenses from  TIncomeExpenses  " & _
                        "                                           left outer join  " & _
                        "                                           ( " & _
                        "                                           select JClassID,JGridAmt from TIncomeExpensesGrid  " & _
                        "                                           where JBillID in (select JID from TIncomeExpensesBill where JBillType=1503 and JUseID>=0  " & _
                        "                                                             and JDeptID in (select JDeptID from #tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate)=@iBillDate ) " & _
                        "                                           ) as a on a.JClassID=TIncomeExpenses.JID " & _
                        "                                           where JItemType=21 " & _
                        "                                           group by JID, JClassName " & _
                        "                                           union all  " & _
                        "                                           select JAmtType=2, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) from  TIncomeExpenses  " & _
                        "                                           left outer join  " & _
                        "                                           ( " & _
                        "                                           select JClassID,JGridAmt from TIncomeExpensesGrid  " & _
                        "                                           where JBillID in (select JID from TIncomeExpensesBill where JBillType=1503 and JUseID>=0  " & _
                        "                                                             and JDeptID in (select JDeptID from #tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate) between convert(int,substring(convert(varchar(10),@iBillDate),1,4))*100+1 and @iBillDate   )" & _
                        "                                           ) as a on a.JClassID=TIncomeExpenses.JID " & _
                        "                                           where JItemType=21 " & _
                        "                                           group by JID, JClassName " & _
                        "                                           select JAccItem='营业费用',JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end), " & _
                        "                                                         JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpE " & _
                        "                                           from #tmpExpenses " & _
                        "                                           select JAccItem='    营业费用-'+ JClassName,JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end), " & _
                        "                                                         JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end),JInExID=JID into #tmpF " & _
                        "                                           from #tmpExpenses " & _
                        "                                           group by JID, JClassName " & _
                        "                                           select JAmtType=1, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) into #tmpExpenses1 from  TIncomeExpenses  " & _
                        "                                           left outer join  " & _
                        "                                           ( " & _
                        "                                           select JClassID,JGridAmt from TIncomeExpensesGrid  " & _
                        "                                           where JBillID in (select JID from TIncomeExpensesBill where JBillType=1504 and JUseID>=0  " & _
                        "                                                             and JDeptID in (select JDeptID from #tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate)=@iBillDate )" & _
                        "                                           ) as a on a.JClassID=TIncomeExpenses.JID " & _
                        "                                           where JItemType=12 " & _
                        "                                           group by JID, JClassName " & _
                        "                                           union all  " & _
                        "                                           select JAmtType=2, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) from  TIncomeExpenses  " & _
                        "                                           left outer join  " & _
                        "                                           ( " & _
                        "                                           select JClassID,JGridAmt from TIncomeExpensesGrid  " & _
                        "                                           where JBillID in (select JID from TIncomeExpensesBill where JBillType=1504 and JUseID>=0  " & _
                        "                                                             and JDeptID in (select JDeptID from #tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate) between convert(int,substring(convert(varchar(10),@iBillDate),1,4))*100+1 and @iBillDate   )" & _
                        "                                           ) as a on a.JClassID=TIncomeExpenses.JID " & _
                        "                                           where JItemType=12 " & _
                        "                                           group by JID, JClassName " & _
                        "                                           select JAccItem='营业外收入',JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end), " & _
                        "                                                         JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpG " & _
                        "                                           from #tmpExpenses1 " & _
                        "                                           select JAccItem='    营业外收入-'+ JClassName,JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end), " & _
                        "                                                         JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpH " & _
                        "                                           from #tmpExpenses1 " & _
                        "                                           group by JID, JClassName " & _
                        "                                           select JAmtType=1, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) into #tmpExpenses2 " & _
                        "                                            from  TIncomeExpenses  " & _
                        "                                           left outer join  " & _
                        "                                           ( " & _
                        "                                           select JClassID,JGridAmt from TIncomeExpensesGrid  " & _
                        "                                           where JBillID in (select JID from TIncomeExpensesBill where JBillType=1503 and JUseID>=0  " & _
                        "                                                             and JDeptID in (select JDeptID from #tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate)=@iBillDate )" & _
                        "                                           ) as a on a.JClassID=TIncomeExpenses.JID " & _
                        "                                           where JItemType=25 " & _
                        "                                           group by JID, JClassName " & _
                        "                                           union all  " & _
                        "                                           select JAmtType=2, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) from  TIncomeExpenses  " & _
                        "                                           left outer join  " & _
                        "                                           ( " & _
                        "                                           select JClassID,JGridAmt from TIncomeExpensesGrid  " & _
                        "                                           where JBillID in (select JID from TIncomeExpensesBill where JBillType=1503 and JUseID>=0  " & _
                        "                                                             and JDeptID in (select JDeptID from #tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate) between convert(int,substring(convert(varchar(10),@iBillDate),1,4))*100+1 and @iBillDate   )" & _
                        "                                           ) as a on a.JClassID=TIncomeExpenses.JID " & _
                        "                                           where JItemType=25 " & _
                        "                                           group by JID, JClassName " & _
                        "                                           select JAccItem='营业外支出',JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end), " & _
                        "                                                         JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpI " & _
                        "                                           from #tmpExpenses2 " & _
                        "                                           select JAccItem='    营业外支出-'+ JClassName,JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end), " & _
                        "                                                         JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpJ " & _
                        "                                           from #tmpExpenses2 " & _
                        "                                           group by JID, JClassName " & _
                        "                                           select JAccItem='本月损益',JMonthAmt=isnull(sum(JMonthAmt),0),JYearAmt=0 into #tmpK " & _
                        "                                           from " & _
                        "                                           ( " & _
                        "                                           select JMonthAmt,JYearAmt=0 from #tmpA " & _
                        "                                           union all " & _
                        "                                           select -JMonthAmt,JYearAmt=0 from #tmpB " & _
                        "                                           union all " & _
                        "                                           select -JMonthAmt,JYearAmt=0 from #tmpE " & _
                        "                                           union all " & _
                        "                                           select JMonthAmt,JYearAmt=0 from #tmpG " & _
                        "                                           union all " & _
                        "                                           select -JMonthAmt,JYearAmt=0 from #tmpI " & _
                        "                                           ) as a " & _
                        "                                           select JAccItem, JMonthAmt,JYearAmt,JInExID=0 from #tmpA " & _
                        "                                           union all " & _
                        "                                           select JAccItem, JMonthAmt,JYearAmt,JInExID=0 from #tmpB " & _
                        "                                           union all " & _
                        "                                           select JAccItem, JMonthAmt,JYearAmt,JInExID=0 from #tmpC " & _
                        "                                           union all " & _
                        "                                           select JAccItem, JMonthAmt,JYearAmt,JInExID=0 from #tmpD " & _
                        "                                           union all " & _
                        "                                           select JAccItem, JMonthAmt,JYearAmt,JInExID=0 from #tmpE " & _
                        "                                           union all " & _
                        "                                           select JAccItem, JMonthAmt,JYearAmt,JInExID from #tmpF " & _
                        "                                           union all " & _
                        "                                           select JAccItem, JMonthAmt,JYearAmt,JInExID=0 from #tmpG " & _
                        "                                           union all " & _
                        "                                           select JAccItem, JMonthAmt,JYearAmt,JInExID=0 from #tmpH " & _
                        "                                           union all " & _
                        "                                           select JAccItem, JMonthAmt,JYearAmt,JInExID=0 from #tmpI " & _
                        "                                           union all " & _
                        "                                           select JAccItem, JMonthAmt,JYearAmt,JInExID=0 from #tmpJ " & _
                        "                                           union all " & _
                        "                                           select JAccItem, JMonthAmt,JYearAmt,JInExID=0 from #tmpK        "

        PRunTransCmd(sSQL)
    End Sub
End Class
