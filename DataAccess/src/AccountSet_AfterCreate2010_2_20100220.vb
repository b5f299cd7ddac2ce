Partial Public Class AccountSet

    Private Sub PAfterCreate2010_2_20100220()
        Dim sSql As String = ""

        sSql = "alter table TCompanyInfo add JImagesUpload bit default 0"
        PRunTransCmd(sSql)
        sSql = "update TCompanyInfo set JImagesUpload=0"
        PRunTransCmd(sSql)

        sSql = "alter table TCompanyInfo add JImagesPath varchar(300)  DEFAULT ''  "
        PRunTransCmd(sSql)

        sSql = "update TCompanyInfo set JImagesPath=''"
        PRunTransCmd(sSql)

        sSql = " alter proc CPayRecListForCG(@iYear int,@iMonth int ,@sSupClietCondition varchar(8000)='',@sDeptCondition varchar(8000)='')   " & _
               "  		as    " & _
               "  		declare @iBeginAccYM int   " & _
               "  		if  exists(select top 1 JID from TPayCollectAcchist )   " & _
               "  			begin   " & _
               "  			      select @iBeginAccYM =min(JYear*100+JMonth) from TPayCollectAcchist   " & _
               "  			end   " & _
               "  		else   " & _
               "  			begin   " & _
               "  			      select @iBeginAccYM =min(JYear*100+JMonth) from TPayCollectAcc   " & _
               "  			end   " & _
               "  		declare @sLeftOuterTables varchar(8000)   " & _
               "  		declare @sFields varchar(8000)   " & _
               "  		declare @sOpenFields varchar(8000)   " & _
               "  		declare @sEndFileds  varchar(8000)   " & _
               "  		declare @sTmpFields  varchar(8000)   " & _
               "  		set @sLeftOuterTables=''   " & _
               "  		set @sFields=''   " & _
               "  		set @sOpenFields=''   " & _
               "  		set @sEndFileds=''   " & _
               "  		set @sTmpFields=''   " & _
               "  		declare @iTmpYear int   " & _
               "  		declare @iTmpMonth int   " & _
               "  		set @iTmpYear=@iYear   " & _
               "  		set @iTmpMonth=@iMonth   " & _
               "  		declare @iLoop int   " & _
               "  		set @iLoop =1   " & _
               "  		while @iLoop<7   " & _
               "  		begin       " & _
               "  		     if @iBeginAccYM>@iTmpYear*100+@iTmpMonth   " & _
               "  		        break  " & _
               "  				  if @iLoop=1   " & _
               "  	                 begin " & _
               "  					   set @sLeftOuterTables= ' left outer join    " & _
               "  					" & _
               "  							   (select JSupClientID,J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'InAmt=sum(JCurrentInAmt),J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'OutAmt=sum(JCurrentOutAmt)-sum(isnull(JOutMissAmt,0))    " & _
               "  					" & _
               "  										   ,JMissAmt=sum(isnull(JMissAmt,0)) from VAccPayRecList   " & _
               "  										  left outer join (select jid,JMissAmt=JDiscAmt+JExpensesAmt,JOutMissAmt=JDiscAmt+JExpensesAmt, " & _
               "  										   jbilltype from tpaycollectbill) as tpaycollectbill  " & _
               "  										   on tpaycollectbill.jid=VAccPayRecList.jid and tpaycollectbill.jbilltype=1502 " & _
               "  					" & _
               "  										  where year(jbilldate)=' +convert(varchar(10),@iTmpYear)+ ' and month(jbilldate)='+ convert(varchar(10),@iTmpMonth)+ @sDeptCondition +'   " & _
               "  					" & _
               "  										  group by JSupClientID   " & _
               "  					" & _
               "  										  ) as LT'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ ' on LT'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ '.JSupClientID=tsupclient.JID '    " & _
               "  					" & _
               "  										  + @sLeftOuterTables                        end " & _
               "  				  else  " & _
               "  	                 begin " & _
               "  					   set @sLeftOuterTables= ' left outer join    " & _
               "  					" & _
               "  							   (select JSupClientID,J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'InAmt=sum(JCurrentInAmt),J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'OutAmt=sum(JCurrentOutAmt)   " & _
               "  					" & _
               "  										  from VAccPayRecList   " & _
               "  					" & _
               "  										  where year(jbilldate)=' +convert(varchar(10),@iTmpYear)+ ' and month(jbilldate)='+ convert(varchar(10),@iTmpMonth)+ @sDeptCondition +'   " & _
               "  					" & _
               "  										  group by JSupClientID   " & _
               "  					" & _
               "  										  ) as LT'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ ' on LT'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ '.JSupClientID=tsupclient.JID '    " & _
               "  					" & _
               "  										  + @sLeftOuterTables                        end " & _
               "  		         " & _
               "  		         if @iLoop=1   " & _
               "  		            begin   " & _
               "  		               set @sFields=@sFields+   'J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'InAmt=' + 'isnull(J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'InAmt,0)'    " & _
               "  		                    +',J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'OutAmt=isnull(J'+   convert(varchar(10),@iTmpYear*100+@iTmpMonth)   +'OutAmt,0),JMissAmt=isnull(JMissAmt,0)'     " & _
               "  		               set @sEndFileds=@sEndFileds+'isnull(J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'InAmt,0)-' +'isnull(J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'OutAmt,0)+'   " & _
               "  		             end   " & _
               "  		         else   " & _
               "  		           begin   " & _
               "  		             set @sFields='J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'InAmt=isnull(J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'InAmt,0),' + @sFields   " & _
               "  		             set @sOpenFields = @sOpenFields +'-isnull(J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'OutAmt,0)'   " & _
               "  		             set @sEndFileds=@sEndFileds+'isnull(J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'InAmt,0)+'    " & _
               "  		           end     " & _
               "  		        if (@iBeginAccYM=@iTmpYear*100+@iTmpMonth) or @iLoop=6   " & _
               "  		           begin   " & _
               "  					 declare @sOpenTable varchar(20)   " & _
               "  					 if  exists(select top 1 JID from TPayCollectAcchist where JYear=@iTmpYear and JMonth=@iTmpMonth )   " & _
               "  					 	set @sOpenTable='TPayCollectAcchist'   " & _
               "  					  else   " & _
               "  					 	set @sOpenTable='TPayCollectAcc'     " & _
               "  					 set @sLeftOuterTables= ' left outer join    " & _
               "  					" & _
               "  						(   " & _
               "  					" & _
               "  				      select JSupClientID,JOpenAmt=sum(JOpenAmt) from  ' + @sOpenTable +'    " & _
               "  					" & _
               "  						where JYear=' +convert(varchar(10),@iTmpYear)+ ' and JMonth='+ convert(varchar(10),@iTmpMonth)+ @sDeptCondition +'    " & _
               "  					" & _
               "  						 group by JSupClientID   " & _
               "  					" & _
               "  						) as TOpenTable on TOpenTable.JSupClientID=tsupclient.JID '   " & _
               "  		                      + @sLeftOuterTables   " & _
               "  		                set @sEndFileds='JEndAmt=isnull(JOpenAmt,0)'+ @sOpenFields+'+'+@sEndFileds+'-isnull(JMissAmt,0)'   " & _
               "  		                set @sOpenFields='JOpenAmt=isnull(JOpenAmt,0)'+ @sOpenFields   " & _
               "  		             end   " & _
               "  				 if @iTmpMonth=1   " & _
               "  				   begin    " & _
               "  				         set @iTmpYear=@iTmpYear-1   " & _
               "  				         set @iTmpMonth=12   " & _
               "  				       end   " & _
               "  				 else   " & _
               "  				   begin   " & _
               "  				         set @iTmpYear=@iTmpYear   " & _
               "  				         set @iTmpMonth=@iTmpMonth-1   " & _
               "  				       end   " & _
               "  				 set @iLoop=@iLoop+1   " & _
               "  		 end   " & _
               "  		 declare @sSqlText varchar(8000)   " & _
               "  		 if len(@sOpenFields)=0   " & _
               "  		  set @sOpenFields='JOpenAmt=0'   " & _
               "  		 if len(@sFields)=0   " & _
               "  		  set @sFields='JMissAmt=0'   " & _
               "  		 if len(@sEndFileds)=0   " & _
               "  		  set @sEndFileds='JEndAmt=0'   " & _
               "  		 set @sSupClietCondition=' where jfunctionid=30700 and  JNoUse>=0  and jid in (select jsupplyid from tsupplydept where jid>0 ' + @sDeptCondition + ') '   " & _
               "  		                        + @sSupClietCondition   " & _
               "  		 set @sSqlText='select tsupclient.JID,JSupClientCode,JSupClientName,' + @sOpenFields + ',' + @sFields+ ','+ @sEndFileds + ' from tsupclient '    " & _
               "  		           + @sLeftOuterTables+' ' + @sSupClietCondition   " & _
               "  		 exec(@sSqlText)   "
        PRunTransCmd(sSql)

        sSql = "if not exists(select * from tuserfunc where jfunctionid=61845 ) " & _
               "begin " & _
               "insert tuserfunc values(1,61845,35050) " & _
               "insert tuserfunc values(1,61845,35060) " & _
               "insert tuserfunc values(1,61845,35051) " & _
               "end "
        PRunTransCmd(sSql)

        sSql = "if not exists(select * from tusergroupfunc where jfunctionid=61845 ) " & _
               "begin " & _
               "insert tusergroupfunc values(1,61845,35050) " & _
               "insert tusergroupfunc values(1,61845,35060) " & _
               "insert tusergroupfunc values(1,61845,35051) " & _
               "end "
        PRunTransCmd(sSql)

        sSql = "if not exists(select * from tpagesetup where jreportid=61845 ) " & _
               "begin " & _
               "insert tpagesetup values(61845,'A4',0,150,150,200,200) " & _
               "end "
        PRunTransCmd(sSql)

        sSql = "if not exists(select * from tbodycol where jfunctionid=61845 ) " & _
               "begin " & _
               "insert tbodycol values(61845,10,'JGoodsCode','货品编码','',22,1,1,0,22) " & _
               "insert tbodycol values(61845,20,'JGoodsName','货品名称','',15,1,1,0,15) " & _
               "insert tbodycol values(61845,30,'JClassName','分类名称','',15,1,1,0,15) " & _
               "insert tbodycol values(61845,40,'JUnit','单位','',15,1,1,0,15) " & _
               "end "
        PRunTransCmd(sSql)
        Dim oDSTmp As DataSet
        Dim bExist As Boolean

        oDSTmp = PSelectDSWithTrans("sysobjects", " where name = 'CSaleGoodsStockInnerClient'")
        bExist = oDSTmp.Tables(0).Rows.Count > 0
        If bExist = True Then
            sSql = " Drop proc CSaleGoodsStockInnerClient"
            PRunTransCmd(sSql)
        End If
        sSql = "create proc CSaleGoodsStockInnerClient(@sDeptID varchar(8000),@sCondtion varchar(8000)='',@sClientID varchar(8000)='',  @iBeginDate varchar(20) ,@iEndDate varchar(20) )   as set nocount on   select top 0  JSecondDeptID=0,JGoodsID=0,JAuxAttID1=0,JAuxAttID2=0,   " & _
               "         JGoodsCode=convert(varchar(500),''),JGoodsName=convert(varchar(500),''),   " & _
               "         JClassName=convert(varchar(500),''),JUnit=convert(varchar(500),''),JAuxAttName1=convert(varchar(500),''),   " & _
               "         JAuxAttName2=convert(varchar(500),''),JGridQty=convert(dec(18,6),0) ,JGridAmt=convert(dec(18,6),0)	" & _
               "        into #TSoure	" & _
               "insert #TSoure exec( '	" & _
               " select  	" & _
               " JSecondDeptID,JGoodsID,TSaleGrid.JAuxAttID1,TSaleGrid.JAuxAttID2,   	" & _
               " JGoodsCode,JGoodsName,   	" & _
               " JClassName=isnull(TBasicSort.JClassName,''''),JUnit,JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''''),    	" & _
               " JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''''),JGridQty ,JGridAmt from (	" & _
               "         select  JDeptID,JSecondDeptID,tstockiogrid.JGoodsID,   	" & _
               "                 	JGridQty=sum( 	" & _
               "                     case when JMultiUnitID>0 then 	" & _
               "                          isnull(JAuxQty,JGridQty)*JTransRate	" & _
               "                      else	" & _
               "                          isnull(JAuxQty,JGridQty)	" & _
               "                      end),	" & _
               "                 	JGridAmt=sum(	" & _
               "                      case JGridQty	" & _
               "                       when 0 then 0	" & _
               "                     else	" & _
               "                          (JGridAmt/JGridQty)*isnull(JAuxQty,JGridQty)	" & _
               "                     end	" & _
               "                        ),	" & _
               "                 	JAuxAttID1=isnull(JAuxAttID1,0),JAuxAttID2=isnull(JAuxAttID2,0)   	" & _
               "                 	from tstockiogrid   	" & _
               "                 	left outer join tstockiobill on tstockiobill.jid=tstockiogrid.jbillid   	" & _
               "                  	left outer join tstockiogridaux on tstockiogridaux.jbillid=tstockiogrid.jbillid   	" & _
               " 					and  tstockiogridaux.jgoodsid=tstockiogrid.jgoodsid	" & _
               "                     	where tstockiobill.juseid>=0 and jbilltype in (1206) and JPurchSaleMethod=5001   	" & _
               "                       and  year(JBillDate)*10000 +month(jbilldate)*100+ 	" & _
               " 					day(jbilldate) between " & _
               " 					' +@iBeginDate+' and '+@iEndDate+' " & _
               "  and JDeptID in ('+@sDeptID+')	" & _
               "                 group by JDeptID,JSecondDeptID,tstockiogrid.JGoodsID,JAuxAttID1,JAuxAttID2  	" & _
               " ) as TSaleGrid	" & _
               " left outer join tgoods on tgoods.jid=TSaleGrid.jgoodsid     	" & _
               " left outer join tbasicsort on tbasicsort.jid=tgoods.jclassid    	" & _
               " LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1 ON TGoodsAuxAtt1.JID = TSaleGrid.JAuxAttID1     	" & _
               "     LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = TSaleGrid.JAuxAttID2     	" & _
               " ' + @sCondtion  ) " & _
               " declare @sField1 varchar(8000) " & _
               " declare @sField2 varchar(8000) " & _
               " declare @sField3 varchar(8000) " & _
               " declare @sField4 varchar(8000) " & _
               " declare @sField5 varchar(8000) " & _
               " declare @sField6 varchar(8000) " & _
               " declare @sField7 varchar(8000) " & _
               " declare @sField8 varchar(8000) " & _
               " set @sField1='' " & _
               " set @sField2='' " & _
               " set @sField3='' " & _
               " set @sField4='' " & _
               " set @sField5='' " & _
               " set @sField6='' " & _
               " set @sField7='' " & _
               " set @sField8='' " & _
               " select top 0 JID=0 into #tdepartment " & _
               " declare @sDeptCondition varchar(100) " & _
               " declare @sJDeptType varchar(10) " & _
               " select @sJDeptType=JDeptType from tdepartment where jid = @sDeptID " & _
               " if @sJDeptType='30' " & _
               "   set @sDeptCondition=' Where JDeptType =1  and JID<>' + @sDeptID  " & _
               " else  " & _
               "   set @sDeptCondition='  Where (JDeptType =1 or  JDeptType =20 ) and JID <> '+ @sDeptID " & _
               " if len(@sClientID)=0 set @sClientID=@sDeptCondition " & _
               " insert #tdepartment exec('select jid from tdepartment '+@sClientID) " & _
               " declare @sJID varchar(100) " & _
               " declare cur cursor for  " & _
               " select jid from #tdepartment  " & _
               " open cur " & _
               " fetch from cur into @sJID " & _
               " while @@fetch_status=0  " & _
               " begin " & _
               "         if len(@sField1)<7000  " & _
               "          begin " & _
               "            set @sField1=@sField1+   " & _
               "              '" + "," + "J'+@sJID+'" + "Qty=sum(case JSecondDeptID when '+@sJID+' then JGridQty else 0 end), " & vbTab & vbTab & _
               "       J'+@sJID+'" + "Amt=sum(case JSecondDeptID when '+@sJID+' then JGridAmt else 0 end)'   " & _
               "         end " & _
               " 	else if len(@sField2)<7000  " & _
               "          begin " & _
               "            set @sField2=@sField2+   " & _
               "              '" + "," + "J'+@sJID+'" + "Qty=sum(case JSecondDeptID when '+@sJID+' then JGridQty else 0 end), " & vbTab & vbTab & _
               "       J'+@sJID+'" + "Amt=sum(case JSecondDeptID when '+@sJID+' then JGridAmt else 0 end)'   " & _
               "         end " & _
               " 	else if len(@sField3)<7000  " & _
               "          begin " & _
               "            set @sField3=@sField3+   " & _
               "              '" + "," + "J'+@sJID+'" + "Qty=sum(case JSecondDeptID when '+@sJID+' then JGridQty else 0 end), " & vbTab & vbTab & _
               "       J'+@sJID+'" + "Amt=sum(case JSecondDeptID when '+@sJID+' then JGridAmt else 0 end)'   " & _
               "         end " & _
               " 	else if len(@sField4)<7000  " & _
               "          begin " & _
               "            set @sField4=@sField4+   " & _
               "              '" + "," + "J'+@sJID+'" + "Qty=sum(case JSecondDeptID when '+@sJID+' then JGridQty else 0 end), " & vbTab & vbTab & _
               "       J'+@sJID+'" + "Amt=sum(case JSecondDeptID when '+@sJID+' then JGridAmt else 0 end)'   " & _
               "         end " & _
               " 	else if len(@sField5)<7000  " & _
               "          begin " & _
               "            set @sField5=@sField5+   " & _
               "              '" + "," + "J'+@sJID+'" + "Qty=sum(case JSecondDeptID when '+@sJID+' then JGridQty else 0 end), " & vbTab & vbTab & _
               "       J'+@sJID+'" + "Amt=sum(case JSecondDeptID when '+@sJID+' then JGridAmt else 0 end)'   " & _
               "         end " & _
               " 	else if len(@sField6)<7000  " & _
               "          begin " & _
               "            set @sField6=@sField6+   " & _
               "              '" + "," + "J'+@sJID+'" + "Qty=sum(case JSecondDeptID when '+@sJID+' then JGridQty else 0 end), " & vbTab & vbTab & _
               "       J'+@sJID+'" + "Amt=sum(case JSecondDeptID when '+@sJID+' then JGridAmt else 0 end)'   " & _
               "         end " & _
               " 	else if len(@sField7)<7000  " & _
               "          begin " & _
               "            set @sField7=@sField7+   " & _
               "              '" + "," + "J'+@sJID+'" + "Qty=sum(case JSecondDeptID when '+@sJID+' then JGridQty else 0 end), " & vbTab & vbTab & _
               "       J'+@sJID+'" + "Amt=sum(case JSecondDeptID when '+@sJID+' then JGridAmt else 0 end)'   " & _
               "         end " & _
               " 	else  " & _
               "       begin " & _
               "            set @sField8=@sField8+   " & _
               "              '" + "," + "J'+@sJID+'" + "Qty=sum(case JSecondDeptID when '+@sJID+' then JGridQty else 0 end), " & vbTab & vbTab & _
               "       J'+@sJID+'" + "Amt=sum(case JSecondDeptID when '+@sJID+' then JGridAmt else 0 end)'   " & _
               "         end " & _
               "    fetch from cur  " & _
               "    into @sJID  " & _
               " end " & _
               " close cur " & _
               " deallocate cur  " & _
               " exec( '" & _
               " select JGoodsCode,JGoodsName,JClassName,JUnit,JAuxAttName1,JAuxAttName2'+  " & _
               " @sField1+@sField2+@sField3+@sField4+@sField5+@sField6+@sField7+@sField8+' from #TSoure  " & _
               " group by  JGoodsID,JAuxAttID1,JAuxAttID2,JGoodsCode,JGoodsName,JClassName,JUnit,JAuxAttName1,JAuxAttName2 " & _
               " ') "
        PRunTransCmd(sSql)

        oDSTmp = PSelectDSWithTrans("sysobjects", " where name = 'CCoreGoodsStockCost'")
        bExist = oDSTmp.Tables(0).Rows.Count > 0
        If bExist = True Then
            sSql = " Drop proc CCoreGoodsStockCost"
            PRunTransCmd(sSql)
        End If
        sSql = "Create  proc CCoreGoodsStockCost  " & _
               " 	(@sMachineCode varchar(100)='1',@sDeptID varchar(20)='',@sStockID varchar(20)='',  " & _
               " 	@sGoodsID varchar(500)='',@sBuildTable varchar(50)='',@NeedCost int=1)        " & _
               " 	as " & _
               "  " & _
               " 	set nocount on " & _
               "  " & _
               " 	declare @sBuildTableStr varchar(50)    " & _
               " 	declare @sCostPriceTable varchar(50)   " & _
               " 	declare @sSeleCon varchar(8000)    " & _
               " 	declare @sSQL varchar(8000)    " & _
               "  " & _
               " 	if @sBuildTable<>''  " & _
               " 	begin  " & _
               " 	  set @sSQL='if exists(select * from sysobjects where name =''' + @sBuildTable +''')  " & _
               " 	           drop table ' + @sBuildTable  " & _
               " 	  exec (@sSQL)  " & _
               " 	end  " & _
               "  " & _
               " 	if @sBuildTable<>''  " & _
               " 	  set @sBuildTableStr=' into ' +@sBuildTable  " & _
               " 	else  " & _
               " 	  set @sBuildTableStr=''  " & _
               "  " & _
               " 	set  @sSeleCon =''  " & _
               " 	if @sDeptID<>'' and @sDeptID<>'0'  " & _
               " 	set  @sSeleCon =' and JDeptID in (' +@sDeptID +')'  " & _
               "  " & _
               " 	if @sStockID<>'' and @sStockID<>'0'  " & _
               " 	set  @sSeleCon =@sSeleCon + ' and JStockID in (' +@sStockID +')'  " & _
               "  " & _
               " 	if @sGoodsID<>'' and @sGoodsID<>'0'  " & _
               " 	begin  " & _
               " 	 set  @sSeleCon =@sSeleCon + ' and JGoodsID in (' +@sGoodsID +')'  " & _
               " 	end  " & _
               "  " & _
               " 	if @sSeleCon<>''  " & _
               " 	 begin  " & _
               " 	   set @sSeleCon=' Where ' +right(@sSeleCon,len(@sSeleCon)-4)  " & _
               " 	 end  " & _
               "  " & _
               " 	if @NeedCost=1  " & _
               " 	 begin   " & _
               " 	   set @sCostPriceTable='tmp' + @sMachineCode+ 'CostPrice'     " & _
               " 	   exec CCurCostPrice @sMachineCode,@sDeptID,@sGoodsID  " & _
               " 	 end  " & _
               "  " & _
               " 	set @sSQL ='declare @iyear int   " & _
               " 	            declare @imonth int   " & _
               " 	            select @iyear=jpara from tsystempara where jid=41006  " & _
               " 	            select @imonth=jpara from tsystempara where jid=41007  " & _
               " 	            select isnull(JDeptID,0) as JDeptID,JStockID,JGoodsID,JStockQty=sum(JStockQty)        " & _
               " 	            into #aa      " & _
               " 				from (  " & _
               " 				        select JDeptID,JStockID,JGoodsID,JStockQty=JOpenQty  " & _
               " 				         from TStockAcc    " & _
               " 				       union all        " & _
               " 				         select JDeptID,JStockID,JGoodsID,        " & _
               " 				          JStockQty= " & _
               " 										  case when JMultiUnitID>0 then  " & _
               "                                          case when JBillType in (1101,1102,1103,1104,1299,1106,1108)  " & _
               "                                             then JGridQty*JTransRate else -JGridQty*JTransRate end " & _
               "                                       else  " & _
               "                                          case when JBillType in (1101,1102,1103,1104,1299,1106,1108)      " & _
               " 			                                             then JGridQty else -JGridQty end " & _
               "                                       end " & _
               " 										  from TStockIOBill b         " & _
               " 										  left outer join     " & _
               " 										  TStockIOGrid g on g.JBillID=b.JID       " & _
               " 										  where b.JUseID>=0 and (b.JBillType in " & _
               " 										  (1102,1103,1104,1106,1108,1202,1203,1204,1205,1216,1206,1208)         " & _
               " 										  or (b.JBillType in (1101,1199,1201,1299) and b.JDeptID         " & _
               " 										  in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))        " & _
               " 										  and year(JBillDate)*100+month(JBillDate) in (@iYear*100 +@iMonth)     " & _
               " 										  and b.JPurchSaleMethod not in (4002,5002)     " & _
               " 				       union all        " & _
               " 				          select JDeptID=b.JSecondDeptID,JStockID=b.JMoveInStockID,        " & _
               " 				          g.JGoodsID,    " & _
               " 				          JStockQty= case when JMultiUnitID >0 then JGridQty*JTransRate else JGridQty end  " & _
               " 				          from TStockIOBill b        " & _
               " 				          left outer join   " & _
               " 				          TStockIOGrid g on g.JBillID=b.JID        " & _
               " 				          where b.JBillType in (1205,1216) and b.JUseID>=0        " & _
               " 				          and year(JBillDate)*100+month(JBillDate) in (@iYear*100 +@iMonth)   " & _
               " 				       union all        " & _
               " 				          select b.JDeptID,b.JStockID,b.JGoodsID,        " & _
               " 				          JStockQty=case when b.JBillType in (1110) then b.JStrucQty         " & _
               " 							          else -b.JStrucQty end        " & _
               " 				          from TConstructionBill b        " & _
               " 				          where b.JUseID>=0 and b.JBillType in (1110,1210)         " & _
               " 				         and year(JBillDate)*100+month(JBillDate) in (@iYear*100 +@iMonth)    " & _
               " 				      union all        " & _
               " 				          select TStock.JDeptID,g.JStockID,g.JGoodsID,        " & _
               " 				          JStockQty= case when b.JBillType in (1210) then g.JGridQty         " & _
               " 							          else -g.JGridQty end   " & _
               " 				          from TConstructionGrid g       " & _
               " 				          left outer join TConstructionBill b on b.JID=g.JBillID        " & _
               " 				          left outer join TStock on TStock.JID=g.JStockID        " & _
               " 				          where b.JUseID>=0 and b.JBillType in (1110,1210)         " & _
               " 				          and year(JBillDate)*100+month(JBillDate) in (@iYear*100 +@iMonth)        " & _
               " 				       union all     " & _
               " 				          select TStock.JDeptID,b.JStockID,g.JGoodsID,        " & _
               " 				          JStockQty=sum(	case g.JMultiUnitID when 0 then -g.JGridQty         " & _
               " 							          else -g.JGridQty*JTransRate end )       " & _
               " 				          from TPosBill b       " & _
               " 				          left outer join TPosGrid g on g.JBillID=b.JID        " & _
               " 				          left outer join TStock on b.JStockID=TStock.JID        " & _
               " 				          where year(JBillDate)*100+month(JBillDate) in (@iYear*100 +@iMonth)   " & _
               " 				          group by TStock.JDeptID,b.JStockID,g.JGoodsID  " & _
               " 				       union all        " & _
               " 				          select TStock.JDeptID,b.JStockID,g.JGoodsID,        " & _
               " 				          JStockQty=sum(	case g.JMultiUnitID when 0 then -g.JGridQty         " & _
               " 							          else -g.JGridQty*JTransRate end )       " & _
               " 				          from TPosBillHist b       " & _
               " 				          left outer join TPosGridHist g on g.JBillID=b.JBillID        " & _
               " 				          left outer join TStock on b.JStockID=TStock.JID              " & _
               " 				          where year(JBillDate)*100+month(JBillDate) in (@iYear*100 +@iMonth)   " & _
               " 				          group by TStock.JDeptID,b.JStockID,g.JGoodsID  " & _
               " 				)  as TGoodsStock '+@sSeleCon +'  " & _
               " 	        group by JDeptID,JStockID,JGoodsID'     " & _
               " 	if @NeedCost=1   " & _
               " 	  begin   " & _
               " 	     set @sSQL=@sSQL+' select #aa.*,isnull(jcostprice,0) as jcostprice,jcostamt=isnull(#aa.jstockqty*jcostprice,0) '+ @sBuildTableStr +'  " & _
               " 	           from #aa  " & _
               " 	           left outer join '+@sCostPriceTable+' on #aa.jdeptid ='+ @sCostPriceTable+'.jdeptid and #aa.jgoodsid ='+@sCostPriceTable+'.jgoodsid '  " & _
               " 	  end  " & _
               " 	else  " & _
               " 	  set @sSQL=@sSQL+' select * '+ @sBuildTableStr +' from #aa'  " & _
               "  " & _
               " 	exec(@sSQL)   "
        PRunTransCmd(sSql)

        sSql = "alter view VInventCompare as   " & _
               " 	            SELECT ISNULL(TBookBill.JID, TFirmBill.JUseID) AS JBillID, ISNULL(TBookBill.JGoodsID,  " & _
               " 	                     TFirmBill.JGoodsID) AS JGoodsID, TGoods.JGoodsCode,  " & _
               " 	                     TGoods.JGoodsName, TGoods.JModel,  " & _
               " 	                   JUnit= TGoods.JUnit,  " & _
               " 	                    JBrandName =isnull(TBrand.JClassName,''), " & _
               " 	                  JMultiUnitID=case when isnull(TBookBill.JMultiUnitID,0)=0 then case when isnull(JFirmMulID,0)=0 then 0 else isnull(JFirmMulID,0)end  " & _
               " 	                               else isnull(TBookBill.JMultiUnitID,0) end, " & _
               " 	                 JTransRate=case when isnull(TBookBill.JTransRate,1)=1 then case when isnull(JFirmTransRate,1)=1 then 1 else isnull(JFirmTransRate,1)end  " & _
               " 	                               else isnull(TBookBill.JTransRate,1) end, " & _
               "         JMultiUnitText=isnull(JMultiUnitText,''),JBookMulText=isnull(JMultiUnitText,''), JFirmMulText=isnull(JFirmMulText,''),  " & _
               "                      TGoods.JBarCode, ISNULL(TBookBill.JAuxAttID1, TFirmBill.JAuxAttID1)  " & _
               "                     AS JAuxAttID1, ISNULL(TGoodsAuxAtt1.JClassCode, '') AS JAuxAttCode1,  " & _
               "                     ISNULL(TGoodsAuxAtt1.JClassName, '') AS JAuxAttName1,  " & _
               "                     ISNULL(TGoodsAuxAtt2.JClassCode, '') AS JAuxAttCode2,  " & _
               "                     ISNULL(TGoodsAuxAtt2.JClassName, '') AS JAuxAttName2,  " & _
               "                     ISNULL(TBookBill.JAuxAttID2, TFirmBill.JAuxAttID2) AS JAuxAttID2, " & _
               "                  JStockQty=isnull(JStockQty,0),JGridQty=isnull(JGridQty,0), JOverOrShortQty=isnull(JGridQty,0)-isnull(JStockQty,0), " & _
               "               isnull(TBookBill.JPointSalePrice,TFirmBill.JPointSalePrice) as JPointSalePrice, " & _
               "                JPointSaleAmt=isnull(TBookBill.JPointSalePrice,TFirmBill.JPointSalePrice)* " & _
               "                  (ISNULL(TFirmBill.JGridQty, 0) - ISNULL(TBookBill.JStockQty, 0))  " & _
               "                  FROM (            " & _
               "							SELECT TInventTableBill.JID, TInventTableGrid.JGoodsID,JMultiUnitID=0, " & _
               "                             JTransRate=1,JMultiUnitText, " & _
               "                				   TInventTableGrid.JAuxAttID1, TInventTableGrid.JAuxAttID2, " & _
               "               				   JStockQty=case when JTransRate=0 then JStockQty else JStockQty * JTransRate end, " & _
               "                           TInventTableGrid.JPointSalePrice              " & _
               "							FROM TInventTableBill LEFT OUTER JOIN              " & _
               "               				  TInventTableGrid ON TInventTableGrid.JBillID = TInventTableBill.JID             " & _
               "							WHERE TInventTableBill.JBillType = 1403 AND TInventTableBill.JUseID >= 0                       )              " & _
               "         	   TBookBill                   " & _
               "                   FULL OUTER JOIN                         (                        " & _
               "                       SELECT TInventTableBill.JUseID, TInventTableGrid.JGoodsID,JFirmMulID=0,   " & _
               "                               JFirmTransRate=1,JFirmMulText='',  " & _
               "                               TInventTableGrid.JAuxAttID1, TInventTableGrid.JAuxAttID2,    " & _
               "           	                    JGridQty = SUM(case when JTransRate=0 then JGridQty else JGridQty * JTransRate end), " & _
               "                            max(TInventTableGrid.JPointSalePrice) as JPointSalePrice                        " & _
               "                        FROM TInventTableBill                         " & _
               "                    LEFT OUTER JOIN TInventTableGrid ON TInventTableGrid.JBillID = TInventTableBill.JID                          " & _
               "                       WHERE TInventTableBill.JBillType = 1407 AND                               TInventTableBill.JUseID > 0                       " & _
               "                   GROUP BY TInventTableBill.JUseID, TInventTableGrid.JGoodsID,                   " & _
               "                            TInventTableGrid.JAuxAttID1, TInventTableGrid.JAuxAttID2                   " & _
               "                 )                    " & _
               "                   TFirmBill ON  TFirmBill.JUseID = TBookBill.JID AND TFirmBill.JGoodsID = TBookBill.JGoodsID AND                      " & _
               "                    TFirmBill.JAuxAttID1 = TBookBill.JAuxAttID1 AND                     " & _
               "                      TFirmBill.JAuxAttID2 = TBookBill.JAuxAttID2               " & _
               " 	             LEFT OUTER JOIN TGoods ON TGoods.JID = ISNULL(TBookBill.JGoodsID, TFirmBill.JGoodsID)               " & _
               " 	              LEFT OUTER JOIN TGoodsAuxAtt TGoodsAuxAtt1 ON TGoodsAuxAtt1.JID = ISNULL(TBookBill.JAuxAttID1, TFirmBill.JAuxAttID1)        " & _
               "       LEFT OUTER JOIN TGoodsAuxAtt TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = ISNULL(TBookBill.JAuxAttID2, TFirmBill.JAuxAttID2)              " & _
               " 	       LEFT OUTER JOIN TBrand ON TGoods.JBrandID = TBrand.JID  "
        PRunTransCmd(sSql)

        sSql = "alter View VGoodsStockStatus " & _
               "            as select VCurrentStockAcc.JDeptID,VCurrentStockAcc.JStockID, " & _
               "         JStockCode=TStock.JClassCode,JStockName=TStock.JClassName,TGoods.JClassID, " & _
               "           JClassCode=isnull(TBasicSort.JClassCode,''), " & _
               "         JClassName=isnull(TBasicSort.JClassName,''), " & _
               "         JMaxClassID=case when TBasicSort.JParentID<>0 then  " & _
               "          TBasicSort.JParentID else TBasicSort.JID end,  " & _
               "          JMaxClassCode=isnull(TBasicSort2.JClassCode,isnull(TBasicSort.JClassCode,'')), " & _
               "         JMaxClassName=isnull(TBasicSort2.JClassName,isnull(TBasicSort.JClassName,'')),  " & _
               "         VCurrentStockAcc.JGoodsID,TGoods.JGoodsCode,TGoods.JBarCode,TGoods.JGoodsName,TGoods.JModel,    " & _
               "          TGoods.JUnit,TGoods.JNoUse,JSupplierID=TGoods.JSupClientID,TGoods.JSupplyType,TGoods.JSeasonID,    " & _
               "          TGoods.JBrandID,TGoods.JSex,TGoods.JPlace,TGoods.JAuxClassID1,TGoods.JAuxClassID2,TGoods.JUseAuxID,    " & _
               "          JStockQty=sum(VCurrentStockAcc.JStockQty),JStockPrice=isnull(VCurCostPrice.JCostPrice,0),    " & _
               "          JStockAmt=round(sum(VCurrentStockAcc.JStockQty*isnull(VCurCostPrice.JCostPrice,0)),2),    " & _
               "          TGoods.JPointSalePrice,JPointSaleAmt=round(sum(VCurrentStockAcc.JStockQty*TGoods.JPointSalePrice),2)    " & _
               "          from   " & _
               " 	        (select JBillType=0,JDeptID,JStockID,JGoodsID,JStockQty=JOpenQty,JStockAmt=0.0   " & _
               " 			from TStockAcc                     " & _
               "          union all     " & _
               " 			select JBillType,JDeptID,JStockID,JGoodsID,     " & _
               " 			JStockQty=JCurrentInQty-JCurrentOutQty,JStockAmt=0.0     " & _
               " 			from VGoodsIOSList     " & _
               " 			where (year(JBillDate)=(select JPara from TSystemPara where JID=41006)     " & _
               " 			and month(JBillDate)=(select JPara from TSystemPara where JID=41007))                  " & _
               "          or (year(JBillDate)*12+month(JBillDate)=(select JPara from TSystemPara where JID=41006)*12     " & _
               " 			+(select JPara from TSystemPara where JID=41007)+1)     " & _
               "           union all  " & _
               " 			select JBillType,JDeptID,JStockID,JGoodsID,JStockQty,JStockAmt  " & _
               " 			from   " & _
               " 				(select JBillDate,JBillType=1207,TStock.JDeptID,TPosBill.JStockID,  " & _
               " 				JGoodsID=isnull(TServiceProductRelation.JGoodsID,0),  " & _
               " 				JStockQty=case when isnull(TGoods.JTotalUseQty,0)=0 then 0.0   " & _
               " 				else  -JGridQty*(TServiceProductRelation.JUseQty/isnull(TGoods.JTotalUseQty,0.0)) end ,  " & _
               " 				JStockAmt=0.0   " & _
               " 				from TPosBill  " & _
               " 				left outer join TPosGrid on TPosGrid.JBillID=TPosBill.JID  " & _
               " 				left outer join TStock on TStock.JID=TPosBill.JStockID  " & _
               " 				left outer join TServiceProductRelation   " & _
               " 				on TServiceProductRelation.JServiceItemID=TPosGrid.JGoodsID  " & _
               " 				left outer join TGoods on TGoods.JID=TServiceProductRelation.JGoodsID  " & _
               " 				where TPosBill.JSaleType=1  " & _
               " 				union all  " & _
               " 				select JBillDate,JBillType=1207,TStock.JDeptID,TPosBillHist.JStockID,  " & _
               " 				JGoodsID=isnull(TServiceProductRelation.JGoodsID,0),  " & _
               " 				JStockQty=case when isnull(TGoods.JTotalUseQty,0)=0 then 0.0   " & _
               " 				else  -JGridQty*(TServiceProductRelation.JUseQty/isnull(TGoods.JTotalUseQty,0.0)) end ,  " & _
               " 				JStockAmt=0.0   " & _
               " 				from TPosBillHist  " & _
               " 				left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID  " & _
               " 				left outer join TStock on TStock.JID=TPosBillHist.JStockID  " & _
               " 				left outer join TServiceProductRelation   " & _
               " 				on TServiceProductRelation.JServiceItemID=TPosGridHist.JGoodsID  " & _
               " 				left outer join TGoods on TGoods.JID=TServiceProductRelation.JGoodsID  " & _
               " 				where TPosBillHist.JSaleType=1)  " & _
               " 				as TServiceSaleGrid  " & _
               " 		where((year(JBillDate)=(select JPara from TSystemPara where JID=41006)     " & _
               " 		and month(JBillDate)=(select JPara from TSystemPara where JID=41007))   " & _
               " 		or (year(JBillDate)*12+month(JBillDate)=(select JPara from TSystemPara where JID=41006)*12     " & _
               " 		+(select JPara from TSystemPara where JID=41007)+1))                  " & _
               " 		and TServiceSaleGrid.JGoodsID<>0                   )     " & _
               "        as VCurrentStockAcc                  " & _
               " 	left outer join TGoods on TGoods.JID=VCurrentStockAcc.JGoodsID     " & _
               " 	left outer join TStock on TStock.JID=VCurrentStockAcc.JStockID     " & _
               " 	left outer join VCurCostPrice on VCurCostPrice.JDeptID=VCurrentStockAcc.JDeptID    " & _
               "    and VCurCostPrice.JGoodsID=VCurrentStockAcc.JGoodsID     " & _
               " 	left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID       " & _
               "         and TBasicSort.JFunctionID=30600      " & _
               " 	left outer join TBasicSort as TBasicSort2 on TBasicSort2.JID=TBasicSort.JParentID       " & _
               "       and TBasicSort2.JFunctionID=30600      " & _
               " 	where VCurrentStockAcc.JStockID <> 0    " & _
               "          group by VCurrentStockAcc.JDeptID,VCurrentStockAcc.JStockID,TStock.JClassCode,TStock.JClassName,     " & _
               "          VCurrentStockAcc.JGoodsID,TGoods.JGoodsCode,TGoods.JBarCode,TGoods.JGoodsName,     " & _
               " 	    TGoods.JModel,TGoods.JUnit,TGoods.JNoUse,TGoods.JSupClientID,TGoods.JSupplyType,TGoods.JSeasonID,     " & _
               " 	     TGoods.JBrandID,TGoods.JSex,TGoods.JPlace,TGoods.JAuxClassID1,TGoods.JAuxClassID2,TGoods.JUseAuxID,     " & _
               " 	    TGoods.JClassID,isnull(VCurCostPrice.JCostPrice,0),TGoods.JPointSalePrice,  " & _
               "         TStock.JClassCode,TStock.JClassName,TGoods.JClassID,isnull(TBasicSort.JClassCode,''),  " & _
               "         isnull(TBasicSort.JClassName,''),case when TBasicSort.JParentID<>0 then  " & _
               "          TBasicSort.JParentID else TBasicSort.JID end,  " & _
               "          isnull(TBasicSort2.JClassCode,isnull(TBasicSort.JClassCode,'')),  " & _
               "         isnull(TBasicSort2.JClassName,isnull(TBasicSort.JClassName,''))  "
        PRunTransCmd(sSql)

        sSql = "alter proc CPosBillListCount (@sMachineCode varchar(100)='a1',@Fields varchar(8000)=' * ', " & _
                                "                @GroupFields varchar(5000)='', " & _
                                "                @Con varchar(8000)='',@OrderByCon varchar(500)='',@DateCon varchar(5000)='', " & _
                                "                @iNeedCost int=0,@sDeptID varchar(800)=''," & _
                                "                 @sGoodsID varchar(8000)='',@iDispColor int =0,@sBeginYM int, " & _
                                "                   @sEndYM int)    " & _
                               "    as     " & _
                               "     set nocount on     " & _
                               "     declare @sql varchar(8000)    " & _
                               "     declare @sIntoTable varchar(100)    " & _
                                "     declare @sCorePosTable varchar(100)      " & _
                               "    declare @sExtandFields varchar(1000)    " & _
                               "     declare @sColorFields varchar(1000)   " & _
                               "     declare @sLeftOuterStr varchar(1000)   " & _
                               "     declare @sCostTableName varchar(200)   " & _
                               "      declare @AddSql varchar(5000)   " & _
                               "      set @AddSql=''  " & _
                               "     set @sIntoTable ='tmp'+@sMachineCode+'PosBillCount'    " & _
                               "     exec('if exists(select * from sysobjects where name =''' + @sIntoTable +''')  " & _
                               "                drop table ' + @sIntoTable)  " & _
                                "     set @sCorePosTable ='tmp'+@sMachineCode+'CorePosBill'    " & _
                                "     exec('if exists(select * from sysobjects where name =''' + @sCorePosTable +''')  " & _
                                "                drop table ' + @sCorePosTable)  " & _
                               "     if @iNeedCost=0     " & _
                               "      begin   " & _
                               "       set @sExtandFields=''   " & _
                               "       set @sLeftOuterStr=''   " & _
                               "      end   " & _
                               "     else    " & _
                               "      begin     " & _
                               "          set @sCostTableName ='tmp' + @sMachineCode+ 'CostPrice'   " & _
                               "        set @sExtandFields='JCostPrice=isnull(' + @sCostTableName+ '.JCostPrice,0),  " & _
                               "                 	JCostAmt=isnull(round(' + @sCostTableName+ '.JCostPrice*a.JGridQty2,2),0),    " & _
                               "                 	JGPAmt=round(case a.JGridQty when 0 then 0.0   " & _
                               "                  else a.JGridAmt end/(1+a.JTaxRate),2)-    " & _
                               "                            isnull(round(' + @sCostTableName+ '.JCostPrice*a.JGridQty2,2),0),JSingleGPPercent=0.0,'   " & _
                               "            set @sLeftOuterStr=' left outer join ' + @sCostTableName+ ' on TStock.JDeptID ='+@sCostTableName+'.JDeptID  " & _
                               "                           and year(a.jbilldate) =' + @sCostTableName+ '.Jyear and month(a.jbilldate) =' + @sCostTableName+ '.JMonth and   " & _
                               "                              a.JGoodsID =' + @sCostTableName+ '.JGoodsID '   " & _
                               "          exec CCostPriceForAvg @sMachineCode=@sMachineCode,@sDeptID=@sDeptID,@sGoodsID=@sGoodsID,@sBeginYM=@sBeginYM,@sEndYM=@sEndYM   " & _
                               "         end     " & _
                               "     exec('select * into ' +@sCorePosTable +' from  " & _
                               "      	(SELECT b.JID,JMachineID,JStockID,JInputrID,JSequenceID,JBillDate,JCustomID,JBillAmt,case " & _
                               "     	when g.JHandleID > 0 then " & _
                               "     		g.JHandleID " & _
                               "     	else " & _
                               "     		b.JHandleID " & _
                               "     end as JHandleID,     " & _
                               "     	       JMemo,JGridType,JTeamCode,JCommissionRate,b.JSupClientID,JWithdrawID,JClientName,JClientAddress,JTakeMethod,     " & _
                               "     	       JAccBillID,JSaleType,JWeather,JHighestTemp,JLowestTemp,JGoodsID,JGridQty, " & _
                               "     	       JGridQty2 = case g.JMultiUnitID when 0 then g.JGridQty            " & _
                               " 		                   else g.JGridQty*g.JTransRate end,      " & _
                               "     	       JGridAmt,JPointSalePrice, " & _
                               "            JPointSaleAmt=round(JGridQty*JPointSalePrice,2), " & _
                               "     	       JAuxAttID1,JAuxAttID2,JMultiUnitID, " & _
                               "     	       JTaxRate,JCRCID,JProductCode,JSettlementID,JSaveCardID,JCreditCardNO,     " & _
                               "     	       JPriceAttID,JTransRate,g.JSupClientID as JGridSupClientID  " & _
                               "     	from TPosBill b      " & _
                               "     	left outer join TPosGrid g on b.JID=g.JBillID ' +@DateCon +'      " & _
                               "     	union all " & _
                               "     	SELECT b.JBillID as JID,JMachineID,JStockID,JInputrID,JSequenceID,JBillDate,JCustomID,JBillAmt,case " & _
                               "     	when g.JHandleID > 0 then " & _
                               "     		g.JHandleID " & _
                               "     	else " & _
                               "     		b.JHandleID " & _
                               "     end as JHandleID,     " & _
                               "     	       JMemo,JGridType,JTeamCode,JCommissionRate,b.JSupClientID,JWithdrawID,JClientName,JClientAddress,JTakeMethod,     " & _
                               "     	       JAccBillID,JSaleType,JWeather,JHighestTemp,JLowestTemp,JGoodsID,JGridQty, " & _
                               "     	       JGridQty2 = case g.JMultiUnitID when 0 then g.JGridQty            " & _
                               " 		                   else g.JGridQty*g.JTransRate end,      " & _
                               "     	       JGridAmt,JPointSalePrice, " & _
                               "            JPointSaleAmt=round(JGridQty*JPointSalePrice,2), " & _
                               "     	       JAuxAttID1,JAuxAttID2,JMultiUnitID, " & _
                               "     	       JTaxRate,JCRCID,JProductCode,JSettlementID,JSaveCardID,JCreditCardNO,     " & _
                               "     	       JPriceAttID,JTransRate,g.JSupClientID as JGridSupClientID  " & _
                               "     	from TPosBillHist b      " & _
                               "     	left outer join TPosGridHist g on b.JBillID=g.JBillID' +@DateCon+') as a' )       " & _
                               "     set @sql=     " & _
                               "      " & _
                               "     'select a.JID,JBillDate,JBillCode = JSequenceID,TStock.JDeptID,JDeptCode=TDepartment.JClassCode,  " & _
                               "       JDeptName=TDepartment.JClassName,JStockID,JStockCode=TStock.JClassCode,JStockName=TStock.JClassName,   " & _
                               "       JMachineID, g.JClassID,  " & _
                               "              JClassCode = isnull(TBasicSort.JClassCode, ''''), " & _
                               "              JClassName = isnull(TBasicSort.JClassName, ''''),    " & _
                               "     a.JGoodsID,g.JGoodsCode, g.JGoodsName, g.JModel,  " & _
                               "      g.JUnit,  " & _
                               "       g.JSeasonID, " & _
                               "      g.JBrandID, " & _
                               "      g.JSex, " & _
                               "      g.JPlace, " & _
                               "      JAuxAttID1 = isnull(JAuxAttID1, 0),   " & _
                               "           JAuxAttCode1=case JAuxAttID1 when 0 then '''' else TGoodsAuxAtt1.JClassCode end,    " & _
                               "           jAuxAttName1=case JAuxAttID1 when 0 then '''' else TGoodsAuxAtt1.JClassName end, " & _
                               " 			JAuxAttID2=isnull(a.JAuxAttID2,0),     " & _
                               " 			 JAuxAttCode2=case JAuxAttID2 when 0 then '''' else TGoodsAuxAtt2.JClassCode end,   " & _
                               "           jAuxAttName2=case JAuxAttID2 when 0 then '''' else TGoodsAuxAtt2.JClassName end,   " & _
                               "           JPointSalePrice=case a.JTransRate when 0 then a.JPointSalePrice  " & _
                               "                                            else a.JPointSalePrice/a.JTransRate end, " & _
                               "           JGridQty=case a.JTransRate when 0 then a.JGridQty " & _
                               "                      else a.JGridQty*a.JTransRate end,   " & _
                               "       JGridPrice = case case a.JTransRate when 0 then a.JGridQty   " & _
                               "                         else a.JGridQty*a.JTransRate end  " & _
                               "                                       when 0 then 0.0 else round(a.JGridAmt/case   " & _
                               "                         a.JTransRate when 0 then a.JGridQty   " & _
                               "                                       else a.JGridQty*a.JTransRate end,2) end, " & _
                               "       a.JTaxRate,   " & _
                               "          JNoTaxAmt=round(case a.JGridQty when 0 then 0.0    " & _
                               "                       else a.JGridAmt end/(1+a.JTaxRate),2), " & _
                               "                         " & _
                               "          JTaxAmt=case a.JGridQty when 0 then 0.0 else a.JGridAmt end-   " & _
                               "                                 round(case a.JGridQty when 0 then 0.0  " & _
                               "                      else a.JGridAmt end/(1+a.JTaxRate),2),   " & _
                               "                        " & _
                               "         JGridAmt=case a.JGridQty when 0 then 0.0 else a.JGridAmt end, " & _
                               "         JPointSaleAmt, " & _
                               " " & _
                               "                  JPosDescAmt=0.0,       " & _
                               " '+@sExtandFields+'  " & _
                               "                    a.JInputrID, JUserCode, JUserName, a.JCustomID,   " & _
                               "              JCustomCode= ISNULL(TMemberCard.JEmpCode, ''''),     " & _
                               "   JCustomName= ISNULL(TMemberCard.JEmpName, ''''),   " & _
                               "        a.JHandleID,   " & _
                               "            JHandleCode=ISNULL(TEmployee.JEmpCode, ''''),     " & _
                               "   JHandleName=ISNULL(TEmployee.JEmpName, ''''),     " & _
                               "   JTeamCode,a.JMemo,JSaleType,   " & _
                               "         a.JGridSupClientID as JSupClientID, " & _
                               "      JSupClientCode = isnull(TSupClient2.JSupClientCode,''''),     " & _
                               "   JSupClientName = isnull(TSupClient2.JSupClientName,''''),     " & _
                               "   g.JSupplyType,     " & _
                               "   JSupplierID=g.JSupClientID,       " & _
                               "  JSupplierCode=case g.JSupplyType when 0 then                  " & _
                               "      isnull(TSupClient.JSupClientCode,'''') else isnull(TmpSupplier.JClassCode,'''') end,    " & _
                               "                         JSupplierName=case g.JSupplyType when 0 then                  " & _
                               "      isnull(TSupClient.JSupClientName,'''') else isnull(TmpSupplier.JClassName,'''') end,     " & _
                               "      JWithdrawID,        " & _
                               "    a.JPriceAttID     " & _
                               "         into ' + @sIntoTable + '      " & _
                               "  from     " & _
                               "      '+@sCorePosTable +'      " & _
                               "   as a     " & _
                               "   left outer join TStock on a.JStockID =TStock.JID    " & _
                               "  left outer join TDepartment on TDepartment.JID =TStock.JDeptID    " & _
                               "  left outer join TGoods g on g.JID=a.JGoodsID    " & _
                               "   left outer join TBasicSort on TBasicSort.JID=g.JClassID    " & _
                               "   left outer join TUser on TUser.JID=a.JInputrID    " & _
                               "  left outer join TMemberCard on TMemberCard.JID=a.JCustomID    " & _
                               "   left outer join TEmployee on TEmployee.JID=a.JHandleID    " & _
                               "   LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1 ON TGoodsAuxAtt1.JID = a.JAuxAttID1      " & _
                               "  LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = a.JAuxAttID2       " & _
                               "  left outer join TSupClient on TSupClient.JID=g.JSupClientID         " & _
                               "        left outer join TSupClient as TSupClient2 on TSupClient2.JID=a.JGridSupClientID       " & _
                               "        left outer join TDepartment as TmpSupplier on TmpSupplier.JID=g.JSupClientID  ' +      " & _
                               "       @sLeftOuterStr       " & _
                               " exec(@sql)  " & _
                               " if @iDispColor=1  " & _
                               "  begin    " & _
                               "         declare  @cc nvarchar(4000)     " & _
                               "     set @cc='declare @sTable varchar(50)   " & _
                               "     	set @sTable='''+@sCorePosTable+'''   " & _
                               "     	select @mySql=''''   " & _
                               "     	select @mySql=@mySql+''   " & _
                               "             ,[JGridQty''+convert(varchar(10),Jauxattid2)+'']=isnull(sum(case when JAuxAttID2 = ''+convert(varchar(10),JAuxAttID2)+'' then JGridQty end),0)'' " & _
                               "     	from   " & _
                               "                  (select JAuxAttID2,jattorderid,sum(JGridQty) as JGridQty from '+@sCorePosTable+'  " & _
                               "                  left outer join TGoodsAuxAtt on TGoodsAuxAtt.JID = '+ @sCorePosTable +'.JAuxAttID2   " & _
                               "                  Where JAuxAttid2<>0   " & _
                               "                 group by JAuxAttID2,jattorderid)  " & _
                               "                  as a   " & _
                               "     	group by JAuxattID2,jattorderid order by JAttOrderID '   " & _
                               " exec sp_executesql @cc,N'@mySql varchar(4000) output',@AddSql output  " & _
                               "      " & _
                               "   end    " & _
                               "  if CHARINDEX('jdeptcode',@GroupFields)>0 and @iNeedCost>0 " & _
                               " begin     " & _
                               "     declare @sDepartPosTable varchar(200)     " & _
                               "     set @sDepartPosTable ='tmp'+@sMachineCode+'DepartPosBill'         " & _
                               "     set @sql=' if exists(select * from sysobjects where name =''' + @sDepartPosTable +''') drop table ' + @sDepartPosTable        " & _
                               "     exec (@sql)     " & _
                               "     exec('Select ' + @Fields+',JDeptID,JCollectDiscAmt=convert(decimal(18,4),0),JCollectDiscGPAmt=convert(decimal(18,4),0),JCollectDiscGPPercent=convert(decimal(18,4),0) ' +@AddSql  +' into '+ @sDepartPosTable +' from ' +@sIntoTable + ' '+ @Con +' '+ @GroupFields +',JDeptID '+@OrderByCon)         " & _
                               "  " & _
                               "         set @sql='update ' +@sDepartPosTable +' set JCollectDiscAmt=isnull(b.JCollectDiscAmt,0),JCollectDiscGPAmt=JGPAmt-isnull(b.JCollectDiscAmt,0) " & _
                               "                   from ' +@sDepartPosTable +'  " & _
                               "                   left outer join (select JDeptID,sum(JCollectDiscAmt) as JCollectDiscAmt from  " & _
                               "   	(select b.JID,JStockID,JCollectAmt,JCollectDiscAmt=convert(decimal(18,4),JCollectAmt*JFillDisc)   " & _
                               "  		 from TPosCollectGrid g   " & _
                               "  		 left outer join TPosBill b on b.JID=g.JBillID   " & _
                               "  		 where JFillDisc <>0 and b.JID in (select JID from '+@sIntoTable +')   " & _
                               "  		 union all   " & _
                               "  		 select b.JBillID as JID,JStockID,JCollectAmt,JCollectDiscAmt=convert(decimal(18,4),JCollectAmt*JFillDisc)   " & _
                               "  		 from TPosCollectGridHist g   " & _
                               "  		 left outer join TPosBillHist b on b.JBillID=g.JBillID   " & _
                               "  		 where JFillDisc <>0 and b.JBillID in (select JID from '+@sIntoTable +')   " & _
                               "  		 ) as a    " & _
                               "   	left outer join TStock on a.JStockID =TStock.JID   " & _
                               "   	group by JDeptID) as b  " & _
                               "                 on '+@sDepartPosTable+'.JDeptID = b.JDeptID'      " & _
                               " exec (@sql)      " & _
                               " set @sql='select * from '+ @sDepartPosTable    " & _
                               "   end   " & _
                               "   else   " & _
                               "   set @sql='Select ' + @Fields +@AddSql  +' from ' +@sIntoTable + ' '+ @Con +' '+ @GroupFields +' '+@OrderByCon       " & _
                               "  set @sql=@sql+' if exists(select * from sysobjects where name =''' + @sCorePosTable +''')      drop table ' + @sCorePosTable      " & _
                               "  set @sql=@sql+' if exists(select * from sysobjects where name =''' + @sIntoTable +''')      drop table ' + @sIntoTable " & _
                               "  exec(@sql)   " & _
                               " "
        PRunTransCmd(sSql)

        sSql = "alter view VPosBill as " & _
                "SELECT TPosBillGather.JID, TPosBillGather.JBillDate, TPosBillGather.JSequenceID, " & _
                "		TDepartment.JID AS JDeptID, TDepartment.JClassCode AS JDeptCode, " & _
                "		TDepartment.JClassName AS JDeptName, TPosBillGather.JStockID, " & _
                "		TStock.JClassCode AS JStockCode, TStock.JClassName AS JStockName, " & _
                "		TPosBillGather.JMachineID, TPosBillGather.JInputrID, TUser.JUserCode, " & _
                "		TUser.JUserName, TPosBillGather.JCustomID, " & _
                "		ISNULL(TMemberCard.JEmpCode, '') AS JCustomCode, " & _
                "		ISNULL(TMemberCard.JEmpName, '') AS JCustomName, " & _
                "		TPosBillGather.JHandleID, ISNULL(TEmployee.JEmpCode, '') AS JHandleCode, " & _
                "		ISNULL(TEmployee.JEmpName, '') AS JHandleName, TPosBillGather.JTeamCode, " & _
                "		TPosBillGather.JMemo, TPosBillGather.JBillAmt, " & _
                "		ROUND(TPosBillGather.JBillAmt * TPosBillGather.JCommissionRate, 2) AS JCommissionAmt, " & _
                "		TPosBillGather.JSupclientID,TPosBillGather.JSaleType, " & _
                " 		case TPosBillGather.JSaleType " & _
                " 			when 0 then " & _
                " 				'售货' " & _
                " 			when 1 then " & _
                " 				'售卡' " & _
                " 			when 2 then " & _
                " 				'充值' " & _
                " 			else " & _
                " 				'' " & _
                " 		end as JSaleName, " & _
                "		TPosBillGather.JBillAmt - ROUND(TPosBillGather.JBillAmt * TPosBillGather.JCommissionRate, 2) AS JActualAmt, " & _
                "		TPosBillGather.JGridType, TPosBillGather.JWithdrawID " & _
                "	FROM (SELECT b.JID, JBillDate, convert(varchar(20),JSequenceID) as JSequenceID, JStockID, JMachineID, JInputrID, JCustomID, " & _
                "					case  " & _
                "						when b.JHandleID > 0 then " & _
                "							b.JHandleID " & _
                "						else " & _
                "							g.JHandleID " & _
                "					end as JHandleID, JTeamCode, JCommissionRate, JMemo,  " & _
                "					case " & _
                "						when b.JHandleID > 0 then " & _
                "							JBillAmt " & _
                "						else " & _
                "							sum(g.JGridAmt) " & _
                "					end as JBillAmt, JGridType, " & _
                "					JWithdrawID, b.JSupclientID ,JSaleType=0   " & _
                "				FROM TPosBill b " & _
                "					left outer join tposgrid g on b.JID = g.JBillID group by g.JHandleID, b.JID, b.JBillDate, " & _
                "						b.JSequenceID, b.JStockID, b.JMachineID, b.JInputrID, b.JCustomID, b.JHandleID, b.JTeamCode, b.JCommissionRate, " & _
                "						b.JMemo, b.JBillAmt, b.JGridType, b.JWithdrawID,b.JSupClientID " & _
                "			UNION ALL " & _
                "			SELECT JID = b.JBillID, JBillDate, convert(varchar(20),JSequenceID) as JSequenceID, JStockID, JMachineID, JInputrID, JCustomID, " & _
                "					case  " & _
                "						when b.JHandleID > 0 then " & _
                "							b.JHandleID " & _
                "						else " & _
                "							g.JHandleID " & _
                "					end as JHandleID, JTeamCode, JCommissionRate, JMemo, " & _
                "					case " & _
                "						when b.JHandleID > 0 then " & _
                "							JBillAmt " & _
                "						else " & _
                "							sum(g.JGridAmt) " & _
                "					end as JBillAmt, " & _
                "					JGridType, JWithdrawID, b.JSupclientID ,JSaleType=0   " & _
                "				FROM TPosBillHist b " & _
                "					left outer join TPosGridHist g on b.JBillID = g.JBillID group by g.JHandleID, b.JBillID, b.JBillDate, " & _
                "						b.JSequenceID, b.JStockID, b.JMachineID, b.JInputrID, b.JCustomID, b.JHandleID, b.JTeamCode, b.JCommissionRate, " & _
                "						b.JMemo, b.JBillAmt, b.JGridType, b.JWithdrawID,b.JSupClientID " & _
                "			UNion ALL " & _
                "			select TSaveCardSaleBill.JID,JBillDate,JSequenceID=JBillCode,TStock.JID as JStockID,JMachineID =0 ,JInputrID, " & _
                "					JCustomID = 0,JHandleID,JTeamCode = '',1-(JDiscRate /100) as JCommissionRate ,JMemo,JBillAmt,  " & _
                "					JGridType =0,JWithdrawID=0,JSupclientID = 0,JSaleType=1 " & _
                "				from TSaveCardSaleBill " & _
                "					Left Outer Join TStock ON TStock.JID=(select max(S.JID) from TStock as S where S.JDeptID=TSaveCardSaleBill.JDeptID)  " & _
                "			UNION ALL   " & _
                "			Select TSaveBill.JID,JBIllDate, JSequenceID=JBillCode,TStock.JID as JStockID,JMachineID=0,JInputrID,  " & _
                "					JCustomID=0,JHandleID,JTeamCode='',(1-JDiscRate) as JCommissionRate,Jmemo,JBillAmt,JGridType=0,  " & _
                "					JWithdrawID=0,JSupclientID = 0,JSaleType=2 " & _
                "				from TSaveBill   " & _
                "					Left Outer Join TStock ON TStock.JID=(select max(S.JID) from TStock as S where S.JDeptID=TSaveBill.JDeptID)) TPosBillGather " & _
                "	LEFT OUTER JOIN TStock ON TPosBillGather.JStockID = TStock.JID " & _
                "	LEFT OUTER JOIN TDepartment ON TStock.JDeptID = TDepartment.JID " & _
                "	LEFT OUTER JOIN TUser ON TPosBillGather.JInputrID = TUser.JID " & _
                "	LEFT OUTER JOIN TMemberCard ON TPosBillGather.JCustomID = TMemberCard.JID " & _
                "	LEFT OUTER JOIN TEmployee ON TEmployee.JID = TPosBillGather.JHandleID "
        PRunTransCmd(sSql)

        oDSTmp = PSelectDSWithTrans("sysobjects", " where name = 'VLocalTranStockList'")
        bExist = oDSTmp.Tables(0).Rows.Count > 0
        If bExist = True Then
            sSql = " Drop View VLocalTranStockList"
            PRunTransCmd(sSql)
        End If
        sSql = " create  VIEW VLocalTranStockList  " & _
               "  " & _
               " as  " & _
               "  " & _
               " select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode,TStockIOBill.JBillType,  " & _
               "             TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JSecondDeptID,JMoveInStockID, TGoods.JClassID, " & _
               "  TStockIOGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel, TGoods.JUnit, " & _
               "  TStockIOGrid.JGridQty,JGridAmt=round(TStockIOGrid.JGridQty*isnull(VSaleCostPrice.JCostPrice,0),2), " & _
               " TStockIOBill.JHandleID,  JHandleName=ISNULL(TEmployee.JEmpName,''), " & _
               " JMemo=TStockIOBill.JMemo + space(1) +  TStockIOGrid.JMemo " & _
               " from TStockIOBill  " & _
               " left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
               " left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)  " & _
               "     and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate) and VSaleCostPrice.JDeptID=TStockIOBill.JDeptID   " & _
               "     and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID  " & _
               " left outer join TEmployee on TEmployee.JID=TStockIOBill.JHandleID " & _
               " left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID" & _
               " where TStockIOBill.JBillType in (1205) and TStockIOBill.JUseID <>-1 "
        PRunTransCmd(sSql)


        sSql = "alter PROCEDURE CSaleStatus " & _
                "(	@sMachineCode varchar(100)='1', " & _
                 " @iGroupID int =1, " & _
                 " @sFields varchar(8000), " & _
                 " @sCon varchar(8000)=' where JStockID=1', " & _
                 " @sOrderCon varchar(8000)='', " & _
                 " @iNeedCost int =1, " & _
                 " @iCostMethod int =0, " & _
                 " @sDeptID varchar(8000)='', " & _
                 " @sGoodsID varchar(8000)='', " & _
                 " @sBeginYM int,  " & _
                 " @sEndYM int)  " & _
                  " AS	" & _
                " SET NOCOUNT ON  " & _
                " if @iCostMethod=0 " & _
                " if @iNeedCost=0 " & _
                " begin " & _
                "  select *  into #SaleStatus from   " & _
                "       (select VSaleStatus.*,TAuxMultiUnit.JMultiUnit from  VSaleStatus  " & _
                "       left outer join TAuxMultiUnit on  TAuxMultiUnit.JGoodsID=VSaleStatus.JGoodsID   " & _
                "       ) as a   " & _
                "       exec('select ' + @sFields + '  from #SaleStatus  ' + @sCon + @sOrderCon)      " & _
                " end " & _
                "else   " & _
                "begin  " & _
                "declare @sAuxField varchar(8000) " & _
                "declare @sAuxTable varchar(8000) " & _
                "set @sAuxField='' " & _
                "set @sAuxTable='' " & _
                "declare @sql varchar(8000)   " & _
                "declare @sCostPriceTable varchar(100)	" & _
                "set @sCostPriceTable='tmp' + @sMachineCode+ 'CostPrice'   	" & _
                "exec CCostPriceForAvg @sMachineCode=@sMachineCode,@sDeptID=@sDeptID,@sGoodsID=@sGoodsID,@sBeginYM=@sBeginYM,@sEndYM=@sEndYM   " & _
                "if @iGroupID=6  " & _
                "begin  " & _
                "    set @sAuxField='JAuxQty=isnull(JAuxQty,JSaleQty),  " & _
                " 				 JAuxSaleAmt=(case s.JSaleQty when 0 then 0 else s.JSaleAmt/s.JSaleQty end)* isnull(JAuxQty,JSaleQty), " & _
                " 				 JAuxGridAmt=isnull(JAuxQty,JSaleQty)*s.JSalePrice, " & _
                " 				  JAuxTaxAmt=(case s.JSaleQty when 0 then 0 else s.JSaleTax/s.JSaleQty end)*isnull(JAuxQty,JSaleQty),  " & _
                " 				  JAuxCostAmt=round(case s.JPurchSaleMethod when 5002 then s.JCostPrice    " & _
                " 				                                       else isnull('+@sCostPriceTable+'.JCostPrice,0.0) end * isnull(JAuxQty,JSaleQty),2),  " & _
                " 				    JAuxGPAmt=(case s.JSaleQty when 0 then 0 else s.JSaleAmt/s.JSaleQty end)* isnull(JAuxQty,JSaleQty)  " & _
                " 				             -round(case s.JPurchSaleMethod when 5002  " & _
                " 				                                            then s.JCostPrice else isnull('+@sCostPriceTable+'.JCostPrice,0.0)  " & _
                " 				                                               end * isnull(JAuxQty,JSaleQty),2),     " & _
                " 				   JAuxAttID1=isnull(JAuxAttID1,0), " & _
                " 				 JAuxAttID2=isnull(JAuxAttID2,0),JClassName1=isnull(JClassName1,''''),JClassName2=isnull(JClassName2,''''), " & _
                " 				 JClassCode1=isnull(JClassCode1,''''),JClassCode2=isnull(JClassCode2,''''), '   " & _
                " 				set @sAuxTable=' left outer join vstockiogridaux on vstockiogridaux.jbillid=s.jid  " & _
                " 				  				  and vstockiogridaux.jgoodsid=s.jgoodsid '   " & _
                " end   " & _
                "set @sql='select ' + @sFields + ' from  	" & _
                "       ( select s.JID,s.JBillDate,s.JBillCode,s.JGridID,JPurchSaleMethod,JByRefBillID,JInOutMethodID,JByRefGridID,   " & _
                " 		                  s.JBillType, s.JRedkey,s.JDeptID,   " & _
                " 		                  s.JStockID, s.JStockCode,  s.JStockName,   " & _
                " 		                  s.JDeptCode, s.JDeptName, s.JSecondDeptID,   " & _
                " 		                  s.JSecondDeptCode,s.JSecondDeptName,   " & _
                " 		                  s.JHandleID,s.JHandleCode,s.JHandleName,   " & _
                " 		                  s.JAreaID, s.JAreaCode,s.JAreaName,   " & _
                " 		                  s.JSupClientClassID,s.JSupClientID,     " & _
                " 		                  s.JSupClientCode,s.JSupClientName,   " & _
                " 		                  s.JSecondDeptType, s.JMemo,   " & _
                " 		                  s.JClassID,s.JClassCode,s.JClassName,   " & _
                " 		                   s.JGoodsID,s.JGoodsCode,s.JGoodsName,   " & _
                " 		                  s.JModel, s.JUnit,s.JSeasonID,   " & _
                " 		                  s.JBrandID,s.JBrandCode,s.JBrandName,s.JSex, s.JPlace, ' + @sAuxField + '   " & _
                "                     s.JSaleQty,JSaleQuantityPercent=0.0,     " & _
                "                      s.JSaleAmt, " & _
                "                       s.JSaleTax,   " & _
                "                       JSaleAmountPercent=0.0, " & _
                "                      s.JGridAmt, " & _
                "                      s.JClrAmt,    " & _
                "                       JCostPrice=case s.JPurchSaleMethod when 5002  then s.JCostPrice  " & _
                "                                  else isnull('+@sCostPriceTable+'.JCostPrice,0.0) end,   " & _
                "                       JCostAmt=round(case s.JPurchSaleMethod when 5002 then s.JCostPrice  " & _
                "                                 else isnull('+@sCostPriceTable+'.JCostPrice,0.0) end * s.JSaleQty,2),   " & _
                "                       JGPAmt=s.JSaleAmt-round(case s.JPurchSaleMethod when 5002  " & _
                "                               then s.JCostPrice else isnull('+@sCostPriceTable+'.JCostPrice,0.0)   " & _
                "                            end * s.JSaleQty,2),   " & _
                "                       JGPPercent=0.0,JSingleGPPercent=0.0,s.JSupplierID,s.JSupplyType,   " & _
                "                       s.JSupplierCode,s.JSupplierName,s.JGridType,JMultiUnit " & _
                "                     from  VSaleStatus s       	" & _
                " 		        left outer join TAuxMultiUnit on  TAuxMultiUnit.JGoodsID=s.JGoodsID " & _
                "                    left outer join '+@sCostPriceTable+' on year(s.JBillDate) ='+ @sCostPriceTable+'.JYear and  " & _
                "                  month(s.JBillDate) ='+ @sCostPriceTable+'.JMonth and s.jdeptid ='+ @sCostPriceTable+'.jdeptid and s.jgoodsid ='+  " & _
                "                 @sCostPriceTable+'.jgoodsid '  " & _
                "                + @sAuxTable +'   	" & _
                " 	  ) as a '   " & _
                "       + @sCon + @sOrderCon	  " & _
                " 	  exec(@sql)     " & _
                "  end " & _
                "	 " & _
                "else 	" & _
                "	begin   	  " & _
                "	    select *  into #VSaleStatus from   	  " & _
                "	    (select VSaleStatus.*,TAuxMultiUnit.JMultiUnit from  VSaleStatus 	  " & _
                "	    left outer join TAuxMultiUnit on  TAuxMultiUnit.JGoodsID=VSaleStatus.JGoodsID 	  " & _
                "	    ) as a   	  " & _
                "	    exec('select ' + @sFields + '  from #VSaleStatus  ' + @sCon + @sOrderCon) 	" & _
                "	end       "
        PRunTransCmd(sSql)

        sSql = " alter proc CSaleDayReport(@iBillDate int,@iDeptID int,@iStockID int,@sGoodsClass varchar(8000),@iGoodsID int) " & _
                "                         as " & _
                "                         set nocount on " & _
                "      	                  declare @iBeginPreBillDate int  " & _
                "      	                  declare @iEndPreBillDate int  " & _
                "      	                  set @iBeginPreBillDate=0  " & _
                "      	                  set @iEndPreBillDate =0  " & _
                "      	                  if day(convert(varchar(10),@iBillDate))<>1  " & _
                "      	                  begin  " & _
                "      	                  set @iBeginPreBillDate= Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1  " & _
                "      	                  set @iEndPreBillDate=year(dateadd(day,-1,convert(varchar(10),@iBillDate)))*10000 + month(dateadd(day,-1,convert(varchar(10),@iBillDate)))*100 +day(dateadd(day,-1,convert(varchar(10),@iBillDate)))     " & _
                "       	                  end   " & _
                "                         if exists(select * from sysobjects where name='tmpTStock')   " & _
                "                             begin   " & _
                "                              drop table tmpTStock   " & _
                "                             end   " & _
                "                         if (@iStockID=0)    " & _
                "                           begin   " & _
                "                              select JID into tmpTStock from tstock where JDeptID=@iDeptID   " & _
                "                           end     " & _
                "                         else   " & _
                "                           begin   " & _
                "                            select JID into tmpTStock from tstock where JID=@iStockID   " & _
                "                           end   " & _
                "                         if exists(select * from sysobjects where name='tmpCurStockQty')   " & _
                "                             begin   " & _
                "                              drop table tmpCurStockQty   " & _
                "                             end   " & _
                "      	                  if exists(select * from sysobjects where name='tmpTGoods')   " & _
                "                             begin   " & _
                "                              drop table tmpTGoods   " & _
                "                             end   " & _
                "                         if exists(select * from sysobjects where name='tmpTBasicSort')   " & _
                "                             begin   " & _
                "                              drop table tmpTBasicSort   " & _
                "                             end   " & _
                "      	                 if (@sGoodsClass='0')   " & _
                "                           begin   " & _
                "                             select JID into tmpTBasicSort  " & _
                "      	                  from  " & _
                "      	                  (  " & _
                "                         select 0 as JID  " & _
                "                         union all  " & _
                "                         select JID from TBasicSort  " & _
                "                            where jfunctionid=30600  " & _
                "                         ) as cc  " & _
                "                           end   " & _
                "                         else   " & _
                "                           begin   " & _
                "                           exec(' select JID into tmpTBasicSort from TBasicSort  ' + @sGoodsClass ) " & _
                "                            end   " & _
                "                         if (@iGoodsID=0)    " & _
                "                           begin   " & _
                "                              select JID into tmpTGoods from TGoods where JNoUse=0 and JClassID in (select JID from tmpTBasicSort )  " & _
                "                           end     " & _
                "                         else   " & _
                "                           begin   " & _
                "                            select JID into tmpTGoods from TGoods where JID=@iGoodsID and JClassID in (select JID from tmpTBasicSort )  " & _
                "                           end   " & _
                "                         declare @iCurYear int      " & _
                "                         declare @iCurMonth int      " & _
                "                         select @iCurYear=JPara from tsystempara where JID=41006      " & _
                "                         select @iCurMonth=JPara from tsystempara where JID=41007      " & _
                "                         if (year(convert(varchar(10),@iBillDate))=@iCurYear and month(convert(varchar(10),@iBillDate))=@iCurMonth)     " & _
                "                            begin   " & _
                "                           select JGoodsID,JOpenQty=sum(JOpenQty) into tmpCurStockQty from tstockacc where JDeptID=@iDeptID and JStockID in (select JID from tmpTStock)   " & _
                "                           group by JGoodsID  " & _
                "                          end   " & _
                "                         else  " & _
                "                          begin   " & _
                "                           select JGoodsID,JOpenQty=sum(JOpenQty) into tmpCurStockQty from tstockacchist where JDeptID=@iDeptID and JStockID in (select JID from tmpTStock)   " & _
                "                           group by JGoodsID  " & _
                "                          end   " & _
                "                         select JGoodsID,JHappenQty=Sum(JOpenQty) into #TCurStockQty  " & _
                "                         from   " & _
                "                         (  " & _
                "                         select JGoodsID,  " & _
                "                         JOpenQty=sum(JCurrentInQty)-sum(JCurrentOutQty)  " & _
                "                         from VGoodsIOSList   " & _
                "                         where JDeptID=@iDeptID and JStockID in (select JID from tmpTStock)   " & _
                "                         	and   Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)    " & _
                "                         	             between  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+1   " & _
                "                                               and  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate)) " & _
                "                         group by JGoodsID  " & _
                "                         union all  " & _
                "                         select JGoodsID, JOpenQty from tmpCurStockQty  " & _
                "                         ) as aa group by JGoodsID  " & _
                "                         select JGoodsID,JHappenQty=Sum(JOpenQty) into #TPreStockQty  " & _
                "                         from   " & _
                "                         (  " & _
                "                         select JGoodsID,  " & _
                "                         JOpenQty=-(sum(JCurrentInQty)-sum(JCurrentOutQty))  " & _
                "                         from VGoodsIOSList   " & _
                "                         where JDeptID=@iDeptID and JStockID in (select JID from tmpTStock)   " & _
                "                         and   Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)    " & _
                "                                            between  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate)) " & _
                "                                             and  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate)) " & _
                "                         group by JGoodsID  " & _
                "                         union all  " & _
                "                         select JGoodsID,JHappenQty from #TCurStockQty  " & _
                "                         ) as bb  group by JGoodsID  " & _
                "                         select tgoods.JID,tbasicsort.JID as JClassID,tbasicsort.JClassName as JGoodsClass,JGoodsCode,JGoodsName, " & _
                "                         JPreStockQty=isnull(l.JHappenQty,0), " & _
                "                         JInCostQty=isnull(a.JGridQty,0),JInCostAmt=isnull(a.JGridAmt,0),JChangeAmt=isnull(a.JSharedfeeAmt,0), " & _
                "                         JChangePrice=isnull(a.JChangePrice,0),JSaleQty=isnull(b.JGridQty,0), " & _
                "                         JSaleAmt=isnull(b.JGridAmt,0),JSalePrice=isnull(b.JGridPrice,0), JDayQty=isnull(c.JGridQty,0),JMonthQty =isnull(d.JGridQty,0), " & _
                "                         JPandLQty=isnull(e.JGridQty,0),JPandLTotalQty=isnull(f.JGridQty,0), " & _
                "                         JCurStockQty=isnull(k.JHappenQty,0), " & _
                "                         JPandLAmt=isnull(m.JGridAmt,0)-isnull(a.JGridAmt,0)-isnull(a.JSharedfeeAmt,0), " & _
                "                         JPrePandLAmt=isnull(h.JGridAmt,0)-isnull(g.JGridAmt,0)-isnull(g.JSharedfeeAmt,0), " & _
                "                         JMonthPandLAmt=isnull(j.JGridAmt,0)-isnull(i.JGridAmt,0)-isnull(i.JSharedfeeAmt,0) " & _
                "                         from tgoods " & _
                "                         left outer join tbasicsort on tbasicsort.JID=tgoods.JClassID " & _
                "                         left outer join  " & _
                "                         ( " & _
                "                         select JGoodsID,JGridQty=isnull(sum(JGridQty),0),JGridAmt=isnull(sum(JGridAmt),0),JSharedfeeAmt=isnull(sum(JSharedfeeAmt),0), " & _
                "                         JChangePrice=case isnull(sum(JGridQty),0) when 0 then 0 else (isnull(sum(JGridAmt),0)+isnull(sum(JSharedfeeAmt),0))/isnull(sum(JGridQty),0) end " & _
                "                         from tstockiogrid  " & _
                "                         where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType in (1101,1299)   " & _
                "                                               and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate and JDeptID=@iDeptID   " & _
                "                                               and JStockID in (select JID from tmpTStock) ) " & _
                " group by JGoodsID " & _
                "                         ) as a on a.JGoodsID=tgoods.JID " & _
                "                         left outer join  " & _
                "                         ( " & _
                "                         select JGoodsID,JGridQty=isnull(sum(JGridQty),0),JGridAmt=isnull(sum(JGridAmt),0), " & _
                "                         JGridPrice=case isnull(sum(JGridQty),0) when 0 then 0 else isnull(sum(JGridAmt),0)/isnull(sum(JGridQty),0) end " & _
                "                         from tstockiogrid  " & _
                "                         where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType in (1201,1199)   " & _
                "                                              and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate  and JDeptID=@iDeptID   " & _
                "                                               and JStockID in (select JID from tmpTStock)) " & _
                "                                            group by JGoodsID " & _
                "                         ) as b on b.JGoodsID=tgoods.JID " & _
                "                         left outer join  " & _
                "                         ( " & _
                "                         select JGoodsID,JGridQty=isnull(sum(JGridQty),0) " & _
                "                         from tstockiogrid  " & _
                "                         where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1202   " & _
                "                                              and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate  and JDeptID=@iDeptID   " & _
                "                                               and JStockID in (select JID from tmpTStock)) " & _
                "                         group by JGoodsID  " & _
                "                         ) as c on c.JGoodsID=tgoods.JID " & _
                "                         left outer join " & _
                "                         ( " & _
                "                         select JGoodsID,JGridQty=isnull(sum(JGridQty),0) " & _
                "                         from tstockiogrid  " & _
                "                         where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1202   " & _
                "                                            and Year(JBillDate)*10000 +Month(JBillDate)*100 +Day(JBillDate) between Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1   and @iBillDate " & _
                "                                            and JDeptID=@iDeptID " & _
                "                                              and JStockID in (select JID from tmpTStock)) " & _
                "                         group by JGoodsID  " & _
                "                         ) as d on d.JGoodsID=tgoods.JID " & _
                "                         left outer join  " & _
                "                         ( " & _
                "                         select JGoodsID,JGridQty=isnull(sum(case JBillType when 1104 then JGridQty else -JGridQty end),0) " & _
                "                         from tstockiogrid  " & _
                "                         left outer join tstockiobill on tstockiobill.JID=tstockiogrid.JBillID " & _
                "                         where tstockiobill.JUseID>=0 and JBillType in(1104,1204)  " & _
                "                                                 and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate  and JDeptID=@iDeptID  " & _
                "                                                  and JStockID in (select JID from tmpTStock) " & _
                "                         group by JGoodsID  " & _
                "                         ) as e on e.JGoodsID=tgoods.JID " & _
                "                         left outer join  " & _
                "                         ( " & _
                "                         select JGoodsID,JGridQty=isnull(sum(case JBillType when 1104 then JGridQty else -JGridQty end),0) " & _
                "                         from tstockiogrid  " & _
                "                         left outer join tstockiobill on tstockiobill.JID=tstockiogrid.JBillID " & _
                "                         where tstockiobill.JUseID>=0 and JBillType in(1104,1204)  " & _
                "                                               and  Year(JBillDate)*10000 +Month(JBillDate)*100 +Day(JBillDate) between Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1   and @iBillDate " & _
                "                                               and JDeptID=@iDeptID  " & _
                "                                               and JStockID in (select JID from tmpTStock) " & _
                "                         group by JGoodsID  " & _
                "                         ) as f on f.JGoodsID=tgoods.JID " & _
                "                         left outer join " & _
                "                         ( " & _
                "                         select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0),JSharedfeeAmt=isnull(sum(JSharedfeeAmt),0) " & _
                "                         from tstockiogrid  " & _
                "                         where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType in (1101,1299)   " & _
                "                                               and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate) between @iBeginPreBillDate and @iEndPreBillDate " & _
                "                                               and JDeptID=@iDeptID  " & _
                "                                             and JStockID in (select JID from tmpTStock))  " & _
                "                         group by JGoodsID " & _
                "                         ) as g on g.JGoodsID=tgoods.JID " & _
                "                         left outer join " & _
                "                         ( " & _
                "                         select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0) " & _
                "                         from tstockiogrid  " & _
                "                         where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1201   " & _
                "                                             and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate) between @iBeginPreBillDate and @iEndPreBillDate " & _
                "                                               and JDeptID=@iDeptID  " & _
                "                                             and JStockID in (select JID from tmpTStock)) " & _
                "                         group by JGoodsID  " & _
                "                         ) as h on h.JGoodsID=tgoods.JID " & _
                "                         left outer join " & _
                "                         ( " & _
                "                         select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0),JSharedfeeAmt=isnull(sum(JSharedfeeAmt),0) " & _
                "                         from tstockiogrid  " & _
                "                         where JBillID in " & _
                " 								(select JID from tstockiobill where JUseID>=0 and JBillType in (1101,1299)   " & _
                "                                           and Year(JBillDate)*10000 +Month(JBillDate)*100 +Day(JBillDate) between Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1   and @iBillDate  " & _
                "                                           and JDeptID=@iDeptID  " & _
                "                                              and JStockID in (select JID from tmpTStock) ) " & _
                "                         group by JGoodsID " & _
                "                         ) as i on i.JGoodsID=tgoods.JID " & _
                "                         left outer join " & _
                "                         ( " & _
                "                         select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0) " & _
                "                         from tstockiogrid  " & _
                "                         where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1201   " & _
                "                                            and  Year(JBillDate)*10000 +Month(JBillDate)*100 +Day(JBillDate) between Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate)) * 100 + 1   and @iBillDate  " & _
                "                                            and JDeptID=@iDeptID  " & _
                "                                            and JStockID in (select JID from tmpTStock)) " & _
                "                         group by JGoodsID  " & _
                "                         ) as j on j.JGoodsID=tgoods.JID " & _
                "                         left outer join  " & _
                "                         ( " & _
                "                         select JGoodsID,JGridQty=isnull(sum(JGridQty),0),JGridAmt=isnull(sum(JGridAmt),0), " & _
                "                         JGridPrice=case isnull(sum(JGridQty),0) when 0 then 0 else isnull(sum(JGridAmt),0)/isnull(sum(JGridQty),0) end " & _
                "                         from tstockiogrid  " & _
                "                         where JBillID in (select JID from tstockiobill where JUseID>=0 and JBillType =1201   " & _
                "                                              and  Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate  and JDeptID=@iDeptID   " & _
                "                                               and JStockID in (select JID from tmpTStock))  " & _
                "                                                 group by JGoodsID " & _
                "                         ) as m on m.JGoodsID=tgoods.JID " & _
                "                         left outer join  " & _
                "                          #TCurStockQty as k on k.JGoodsID=tgoods.JID " & _
                "                         left outer join  " & _
                "                          #TPreStockQty as l on l.JGoodsID=tgoods.JID " & _
                "                         where tgoods.JID in ( select JID from tmpTGoods)  " & _
                "       and (isnull(a.JGridQty,0) <>0  " & _
                "       or isnull(b.JGridQty,0)<>0  " & _
                "       or isnull(k.JHappenQty,0)<>0  " & _
                "       or isnull(m.JGridAmt,0)-isnull(a.JGridAmt,0)-isnull(a.JSharedfeeAmt,0)<>0  " & _
                "       or isnull(h.JGridAmt,0)-isnull(g.JGridAmt,0)-isnull(g.JSharedfeeAmt,0)<>0  " & _
                "       or isnull(j.JGridAmt,0)-isnull(i.JGridAmt,0)-isnull(i.JSharedfeeAmt,0)<>0 " & _
                "      )  " & _
                "                          " & _
                "                         order by tgoods.JClassID,tgoods.JGoodsCode"
        PRunTransCmd(sSql)

        sSql = " alter proc CSalePAL(@iBillDate int,@iDeptID int,@iUserID int) " & _
               "                     as " & _
                "                      " & _
               "                       set nocount on  " & _
               "                       if exists(select * from sysobjects where name='tmpDept') " & _
               "                       begin " & _
               "                       drop table tmpDept " & _
               "                       end " & _
               "                       if(@iDeptID=0) " & _
               "                       begin " & _
               "                        select JDeptID into tmpDept from TUserDeptFunc where JUserID=@iUserID " & _
               "                       end " & _
               "                       else " & _
               "                       begin " & _
               "                        select JDeptID into tmpDept from TUserDeptFunc where JUserID=@iUserID and JDeptID=@iDeptID " & _
               "                       end " & _
               "                       select JAccItem='营业收入', JMonthAmt=sum(case when JAmtType=1 then JBillAmt else 0 end), " & _
               "                               JYearAmt=sum(case when JAmtType=2 then JBillAmt else 0 end) into #tmpA  " & _
               "                        from ( " & _
               "                       select JAmtType=1, JBillAmt=isnull(sum(JBillAmt),0) from tstockiobill " & _
               "                       where JDeptID in (select JDeptID from tmpDept) and JBillType in (1201,1299) and JUseID>=0" & _
               "                                  and  Year(JBillDate)*100 +Month(JBillDate) =@iBillDate " & _
               "                       union all " & _
               "                       select JAmtType=2,JBillAmt=isnull(sum(JBillAmt),0)  from tstockiobill " & _
               "                       where JDeptID in (select JDeptID from tmpDept)  and JBillType in (1201,1299) and JUseID>=0" & _
               "                                  and  Year(JBillDate)*100 +Month(JBillDate)  between convert(int,substring(convert(varchar(10),@iBillDate),1,4))*100+1 and @iBillDate   " & _
               "                         ) as a " & _
               "                       select JAmtType=1,tbasicsort.JID,JClassName,JGridAmt=isnull(sum(JGridAmt),0),JSharedFeeAmt= isnull(sum(JSharedFeeAmt),0)  into #tmpTB    " & _
               "                           from ( " & _
               "                                 select JID,JClassName,jfunctionid from tbasicsort " & _
               "                                  union all   " & _
                "                                 select JID=0,JClassName='无分类',jfunctionid=30600 " & _
               "                                ) as tbasicsort  " & _
               "                        left outer join TGoods on TGoods.JClassID =tbasicsort.JID  " & _
               "                        left outer join  " & _
               "                        ( " & _
               "                       select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0) ,JSharedFeeAmt= isnull(sum(JSharedFeeAmt),0) from TStockIOGrid " & _
               "                       where JBillID in (select JID from TStockIOBill where  JDeptID in (select JDeptID from tmpDept)  and   JUseID>=0 and JBillType in (1101,1299)  " & _
               "                                          and  Year(JBillDate)*100 +Month(JBillDate) =@iBillDate) " & _
               "                       group by JGoodsID " & _
               "                       ) as b on b.JGoodsID=TGoods.JID " & _
               "                       where tbasicsort.jfunctionid=30600 " & _
               "                       group by tbasicsort.JID,JClassName " & _
               "                       union all " & _
               "                       select JAmtType=2,tbasicsort.JID,JClassName,JGridAmt=isnull(sum(JGridAmt),0),JSharedFeeAmt= isnull(sum(JSharedFeeAmt),0) " & _
               "                       from (" & _
               "                                 select JID,JClassName,jfunctionid from tbasicsort " & _
               "                                  union all   " & _
                "                                 select JID=0,JClassName='无分类',jfunctionid=30600 " & _
               "                                ) as tbasicsort  " & _
               "                        left outer join TGoods on TGoods.JClassID =tbasicsort.JID  " & _
               "                        left outer join  " & _
               "                        ( " & _
               "                       select JGoodsID,JGridAmt=isnull(sum(JGridAmt),0)  ,JSharedFeeAmt= isnull(sum(JSharedFeeAmt),0) from TStockIOGrid " & _
               "                       where JBillID in (select JID from TStockIOBill where  JDeptID in (select JDeptID from tmpDept)  and  JUseID>=0 and JBillType in (1101,1299)  " & _
               "                                          and  Year(JBillDate)*100 +Month(JBillDate)  between convert(int,substring(convert(varchar(10),@iBillDate),1,4))*100+1 and @iBillDate  ) " & _
               "                       group by JGoodsID " & _
               "                       ) as b on b.JGoodsID=TGoods.JID " & _
               "                       where tbasicsort.jfunctionid=30600 " & _
               "                       group by tbasicsort.JID,JClassName " & _
               "             	select JAmtType,JID,JClassName,JGridAmt into #tmpCost from #tmpTB where JAmtType=1   " & _
               "               union all   " & _
               "               select JAmtType,JID=-1000,JClassName='运费',JGridAmt=isnull(sum(JSharedFeeAmt) ,0) from #tmpTB   " & _
               "               where JAmtType=1   " & _
               "               group by JAmtType   " & _
               "               union all   " & _
               "               select JAmtType,JID,JClassName,JGridAmt from #tmpTB where JAmtType=2   " & _
               "               union all   " & _
               "               select JAmtType,JID=-1000,JClassName='运费',JGridAmt=isnull(sum(JSharedFeeAmt) ,0) from #tmpTB   " & _
               "               where JAmtType=2   " & _
               "               group by JAmtType   " & _
               "                       select JAccItem='营业成本', JMonthAmt=sum(case when JAmtType=1 then JGridAmt else 0 end), " & _
               "                               JYearAmt=sum(case when JAmtType=2 then JGridAmt else 0 end) into #tmpB " & _
               "                       from #tmpCost " & _
               "                       select JAccItem='    营业成本-' + JClassName, JMonthAmt=sum(case when JAmtType=1 then JGridAmt else 0 end), " & _
               "                               JYearAmt=sum(case when JAmtType=2 then JGridAmt else 0 end) into #tmpC " & _
               "                       from #tmpCost " & _
               "                       group by #tmpCost.JID,JClassName " & _
               "                       select JAccItem='营业毛利',JMonthAmt=isnull(sum(JMonthAmt),0),JYearAmt=isnull(sum(JYearAmt),0) into #tmpD " & _
               "                       from " & _
               "                       ( " & _
               "                       select JMonthAmt,JYearAmt from #tmpA " & _
               "                       union all " & _
               "                       select -JMonthAmt,-JYearAmt from #tmpB " & _
               "                       ) as a " & _
               "                       select JAmtType=1, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) into #tmpExpenses from  TIncomeExpenses  " & _
               "                       left outer join  " & _
               "                       ( " & _
               "                       select JClassID,JGridAmt from TIncomeExpensesGrid  " & _
               "                       where JBillID in (select JID from TIncomeExpensesBill where JBillType=1503 and JUseID>=0  " & _
               "                                        and JDeptID in (select JDeptID from tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate)=@iBillDate ) " & _
               "                       ) as a on a.JClassID=TIncomeExpenses.JID " & _
               "                       where JItemType=21 " & _
               "                       group by JID, JClassName " & _
               "                       union all  " & _
               "                       select JAmtType=2, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) from  TIncomeExpenses  " & _
               "                       left outer join  " & _
               "                       ( " & _
               "                       select JClassID,JGridAmt from TIncomeExpensesGrid  " & _
               "                       where JBillID in (select JID from TIncomeExpensesBill where JBillType=1503 and JUseID>=0  " & _
               "                                        and JDeptID in (select JDeptID from tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate) between convert(int,substring(convert(varchar(10),@iBillDate),1,4))*100+1 and @iBillDate   ) " & _
               "                       ) as a on a.JClassID=TIncomeExpenses.JID " & _
               "                       where JItemType=21 " & _
               "                       group by JID, JClassName " & _
               "                       select JAccItem='营业费用',JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end), " & _
               "                                     JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpE " & _
               "                       from #tmpExpenses " & _
               "                       select JAccItem='    营业费用-'+ JClassName,JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end), " & _
               "                                     JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpF " & _
               "                       from #tmpExpenses " & _
               "                       group by JID, JClassName " & _
               "                       select JAmtType=1, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) into #tmpExpenses1 from  TIncomeExpenses  " & _
               "                       left outer join  " & _
               "                       ( " & _
               "                       select JClassID,JGridAmt from TIncomeExpensesGrid  " & _
               "                       where JBillID in (select JID from TIncomeExpensesBill where JBillType=1504 and JUseID>=0  " & _
               "                                        and JDeptID in (select JDeptID from tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate)=@iBillDate ) " & _
               "                       ) as a on a.JClassID=TIncomeExpenses.JID " & _
               "                       where JItemType=12 " & _
               "                       group by JID, JClassName " & _
               "                       union all  " & _
               "                       select JAmtType=2, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) from  TIncomeExpenses  " & _
               "                       left outer join  " & _
               "                       ( " & _
               "                       select JClassID,JGridAmt from TIncomeExpensesGrid  " & _
               "                       where JBillID in (select JID from TIncomeExpensesBill where JBillType=1504 and JUseID>=0  " & _
               "                                        and JDeptID in (select JDeptID from tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate) between convert(int,substring(convert(varchar(10),@iBillDate),1,4))*100+1 and @iBillDate   ) " & _
               "                       ) as a on a.JClassID=TIncomeExpenses.JID " & _
               "                       where JItemType=12 " & _
               "                       group by JID, JClassName " & _
               "                       select JAccItem='营业外收入',JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end), " & _
               "                                     JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpG " & _
               "                       from #tmpExpenses1 " & _
               "                       select JAccItem='    营业外收入-'+ JClassName,JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end), " & _
               "                                     JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpH " & _
               "                       from #tmpExpenses1 " & _
               "                       group by JID, JClassName " & _
               "                       select JAmtType=1, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) into #tmpExpenses2  " & _
               "                       from  TIncomeExpenses  " & _
               "                       left outer join  " & _
               "                       ( " & _
               "                       select JClassID,JGridAmt from TIncomeExpensesGrid  " & _
               "                       where JBillID in (select JID from TIncomeExpensesBill where JBillType=1503 and JUseID>=0  " & _
               "                                        and JDeptID in (select JDeptID from tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate)=@iBillDate ) " & _
               "                       ) as a on a.JClassID=TIncomeExpenses.JID " & _
               "                       where JItemType=25 " & _
               "                       group by JID, JClassName " & _
               "                       union all  " & _
               "                       select JAmtType=2, JID, JClassName,JGridAmt=isnull(sum(JGridAmt),0) from  TIncomeExpenses  " & _
               "                       left outer join  " & _
               "                       ( " & _
               "                       select JClassID,JGridAmt from TIncomeExpensesGrid  " & _
               "                       where JBillID in (select JID from TIncomeExpensesBill where JBillType=1503 and JUseID>=0  " & _
               "                                        and JDeptID in (select JDeptID from tmpDept)   and  Year(JBillDate)*100 +Month(JBillDate) between convert(int,substring(convert(varchar(10),@iBillDate),1,4))*100+1 and @iBillDate   ) " & _
               "                       ) as a on a.JClassID=TIncomeExpenses.JID " & _
               "                       where JItemType=25 " & _
               "                       group by JID, JClassName " & _
               "                       select JAccItem='营业外支出',JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end), " & _
               "                                     JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpI " & _
               "                       from #tmpExpenses2 " & _
               "                       select JAccItem='    营业外支出-'+ JClassName,JMonthAmt=sum(case JAmtType when 1 then JGridAmt else 0 end), " & _
               "                                     JYearAmt=sum(case JAmtType when 2 then JGridAmt else 0 end) into #tmpJ " & _
               "                       from #tmpExpenses2 " & _
               "                       group by JID, JClassName " & _
               "                       select JAccItem='本月损益',JMonthAmt=isnull(sum(JMonthAmt),0),JYearAmt=0 into #tmpK " & _
               "                       from " & _
               "                       ( " & _
               "                       select JMonthAmt,JYearAmt=0 from #tmpA " & _
               "                       union all " & _
               "                       select -JMonthAmt,JYearAmt=0 from #tmpB " & _
               "                       union all " & _
               "                       select -JMonthAmt,JYearAmt=0 from #tmpE " & _
               "                       union all " & _
               "                       select JMonthAmt,JYearAmt=0 from #tmpG " & _
               "                       union all " & _
               "                       select -JMonthAmt,JYearAmt=0 from #tmpI " & _
               "                       ) as a " & _
               "                       select JAccItem, JMonthAmt,JYearAmt from #tmpA " & _
               "                       union all " & _
               "                       select JAccItem, JMonthAmt,JYearAmt from #tmpB " & _
               "                       union all " & _
               "                       select JAccItem, JMonthAmt,JYearAmt from #tmpC " & _
               "                       union all " & _
               "                       select JAccItem, JMonthAmt,JYearAmt from #tmpD " & _
               "                       union all " & _
               "                       select JAccItem, JMonthAmt,JYearAmt from #tmpE " & _
               "                       union all " & _
               "                       select JAccItem, JMonthAmt,JYearAmt from #tmpF " & _
               "                       union all " & _
               "                       select JAccItem, JMonthAmt,JYearAmt from #tmpG " & _
               "                       union all " & _
               "                       select JAccItem, JMonthAmt,JYearAmt from #tmpH " & _
               "                       union all " & _
               "                       select JAccItem, JMonthAmt,JYearAmt from #tmpI " & _
               "                       union all " & _
               "                       select JAccItem, JMonthAmt,JYearAmt from #tmpJ " & _
               "                       union all " & _
               "                       select JAccItem, JMonthAmt,JYearAmt from #tmpK "
        PRunTransCmd(sSql)
        sSql = "  alter proc CDayDealInGather(@iBillDate int,@iDeptID int)  " & _
                "                  as  " & _
                "                   set nocount on  " & _
                "                  select JSupClientName, JBillAmt=isnull(sum(JBillAmt),0),JPreCollectAmt=isnull(sum(JPreCollectAmt),0),JReceivables=sum(isnull(JBillAmt,0)-isnull(JPreCollectAmt,0))  " & _
                "                  into #TB1 from tstockiobill  " & _
                "                  left outer join TPreCollect on TPreCollect.JBillID=tstockiobill.JID  " & _
                "                  left outer join TSupClient on TSupClient.JID=tstockiobill.JSupClientID  " & _
                "                  where tstockiobill.JDeptID=@iDeptID and tstockiobill.JBillType in (1201,1199)  and  JUseID>=0   " & _
                "                  and Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate   " & _
                "                  group by TSupClient.JID,JSupClientName  " & _
                "                  select TSupClient1.JID,TSupClient1.JSupClientName,JSaleCost=isnull(sum(JBillAmt),0)+isnull(sum(JExpensesAmt),0),  " & _
                "                  JBillAmt=isnull(sum(JBillAmt),0),JExpensesAmt=isnull(sum(JExpensesAmt),0), JTransportID=isnull(TSupClient2.JID,0),  " & _
                "                  JExpensesName=isnull(TSupClient2.JSupClientName,'无货运公司')  " & _
                "                  into #TB2   " & _
                "                  from tstockiobill  " & _
                "                  left outer join TSupClient as TSupClient1 on TSupClient1.JID=tstockiobill.JSupClientID  " & _
                "                  left outer join TSupClient as TSupClient2 on TSupClient2.JID=tstockiobill.JTransportID  " & _
                "                  where tstockiobill.JDeptID=@iDeptID and tstockiobill.JBillType in (1101,1299)  and  JUseID>=0   " & _
                "                  and Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate   " & _
                "                  group by TSupClient1.JID,TSupClient1.JSupClientName,TSupClient2.JID,TSupClient2.JSupClientName  " & _
                "                  select JBillType,JBillAmt,JExpensesAmt,JBillDate into #TB3 from tstockiobill   " & _
                "                  where JDeptID=@iDeptID and tstockiobill.JBillType in(1201,1199,1101,1299) and  JUseID>=0   " & _
                "                  and   Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)  " & _
                "                       between  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+1  " & _
                "                       and  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate)) " & _
                "                   select JItemName='一、销售收入',JItemAmt=isnull(sum(JBillAmt),0) from #TB1  " & _
                "                  union all  " & _
                "                  select JItemName='  1、营业收现',JItemAmt=isnull(sum(JPreCollectAmt),0) from #TB1  " & _
                "                  union all  " & _
                "                  select JItemName='  2、应收账款',JItemAmt=isnull(sum(isnull(JBillAmt,0)-isnull(JPreCollectAmt,0)),0) from #TB1   " & _
                "                  union all  " & _
                "                  select JItemName='      '+JSupClientName,JItemAmt=isnull(JReceivables,0) from #TB1 where isnull(JReceivables,0)<>0  " & _
                "                  union all  " & _
                "                  select JItemName='本月累计应收款',JItemAmt=isnull(sum(JBillAmt-isnull(JPreCollectAmt,0)-isnull(JCurClrAmt,0)),0) from tstockiobill  " & _
                "                  left outer join TPreCollect on TPreCollect.JBillID=tstockiobill.JID  " & _
                "                  left outer join   " & _
                "                   (  " & _
                "                  select TPayCollectgrid.JUseID,JCurClrAmt=sum(JCurClrAmt) from TPayCollectgrid  " & _
                "                  left outer join  TPayCollectBill on TPayCollectBill.JID=TPayCollectgrid.JBillID  " & _
                "                  where JDeptID= @iDeptID  " & _
                "                  and   Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)     " & _
                "                         between  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+1  " & _
                "                         and  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate))  " & _
                "                      group by TPayCollectgrid.JUseID  " & _
                "                  )as TPayCollectgrid on TPayCollectgrid.JUseID=tstockiobill.JID  " & _
                "                  where JDeptID=@iDeptID and tstockiobill.JBillType in (1201,1199)   " & _
                "                  and   Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)  " & _
                "                       between  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+1   " & _
                "                      and  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate))  " & _
                "                 union all  " & _
                "                 select JItemName='二、销售成本',JItemAmt=isnull(sum(JSaleCost),0) from #TB2  " & _
                "                  union all  " & _
                "                 select JItemName='  1、商品成本',JItemAmt=isnull(sum(JBillAmt),0) from #TB2  " & _
                "                  union all  " & _
                "                  select JItemName='      '+JSupClientName,JItemAmt=isnull(sum(JBillAmt),0) from #TB2 where isnull(JBillAmt,0)<>0  group by JID,JSupClientName   " & _
                "                  union all  " & _
                "                  select JItemName='  2、运输费用',JItemAmt=isnull(sum(JExpensesAmt),0) from #TB2  " & _
                "                  union all  " & _
                "                  select JItemName='      '+JExpensesName,JItemAmt=isnull(sum(JExpensesAmt),0) from #TB2 group by JTransportID,JExpensesName   " & _
                "                  union all  " & _
                "                  select JItemName='本月累计应付款',JItemAmt=isnull(sum(JBillAmt+ JExpensesAmt -isnull(JCurClrAmt,0)),0) from tstockiobill   " & _
                "                  left outer join TPreCollect on TPreCollect.JBillID=tstockiobill.JID  " & _
                "                  left outer join   " & _
                "                   (  " & _
                "                  select TPayCollectgrid.JUseID,JCurClrAmt=sum(JCurClrAmt) from TPayCollectgrid  " & _
                "                  left outer join  TPayCollectBill on TPayCollectBill.JID=TPayCollectgrid.JBillID  " & _
                "                  where JDeptID= @iDeptID  " & _
                "                  and   Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)     " & _
                "                         between  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+1  " & _
                "                         and  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate))  " & _
                "                      group by TPayCollectgrid.JUseID  " & _
                "                  )as TPayCollectgrid on TPayCollectgrid.JUseID=tstockiobill.JID  " & _
                "                  where JDeptID=@iDeptID and tstockiobill.JBillType in (1101,1299)  " & _
                "                  and   Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)  " & _
                "                       between  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+1  " & _
                "                       and  Year(convert(varchar(10),@iBillDate))*10000 +Month(convert(varchar(10),@iBillDate))*100+Day(convert(varchar(10),@iBillDate))  " & _
                "                  union all  " & _
                "                  select JItemName='三、至本日经营分析',JItemAmt=null  " & _
                "                  union all  " & _
                "                  select JItemName='  1、本日损益',  " & _
                "                  JItemAmt=isnull(sum(case JBillType when 1201 then JBillAmt when 1199 then JBillAmt when 1101 then -JBillAmt when 1299 then  -JBillAmt else 0 end ),0)-isnull(sum(JExpensesAmt),0)   " & _
                "                  from #TB3  " & _
                "                  where Year(JBillDate)*10000 +Month(JBillDate)*100+Day(JBillDate)=@iBillDate   " & _
                "                  union all  " & _
                "                  select JItemName='  2、本月累计总收入',  " & _
                "                  JItemAmt=isnull(sum(case JBillType when 1201 then JBillAmt when 1199 then  JBillAmt else 0 end ),0)  " & _
                "                  from #TB3  " & _
                "                  union all  " & _
                "                  select JItemName='  3、本月累计总成本',  " & _
                "                  JItemAmt=isnull(sum(case JBillType when 1101 then JBillAmt when 1299 then  JBillAmt else 0 end ),0) +isnull(sum(JExpensesAmt),0)    " & _
                "                   from #TB3  " & _
                "                  union all  " & _
                "                  select JItemName='  4、本月损益',  " & _
                "                  JItemAmt=isnull(sum(case JBillType when 1201 then JBillAmt when 1199 then JBillAmt when 1101 then -JBillAmt when 1299 then  -JBillAmt else 0 end ),0)-isnull(sum(JExpensesAmt),0)   " & _
                "                  from #TB3 "
        PRunTransCmd(sSql)

        sSql = "   alter proc CPayCollectAccGather(@sMachineCode varchar(100)='1',   " & _
                  "                                                        @sDeptID varchar(200)='',   " & _
                  "                                                        @sSupClientID varchar(500)='',   " & _
                  "                                                        @sReportID varchar(30)='',   " & _
                  "                                                        @sBeginDate datetime,   " & _
                  "                                                        @sEndDate datetime,   " & _
                  "                                                        @sFields varchar(1000)=' * ',   " & _
                  "                                                        @sSelectCon varchar(1000)='')    " & _
                  "          as     " & _
                  "          declare @iCurYear int    " & _
                  "          declare @iCurMonth int    " & _
                  "          declare @iMinYear int    " & _
                  "          declare @iMinMonth int    " & _
                  "          declare @sDate varchar(12)    " & _
                  "          declare @sBeginTable varchar(50)     " & _
                  "          declare @sFirstDay varchar(50)     " & _
                  "          declare @dNextMonth datetime    " & _
                  "          declare @sParameterCon varchar(1000)     " & _
                  "          declare @sParameterCon2 varchar(1000)     " & _
                  "          declare @sFirstCon varchar(500)     " & _
                  "          declare @sPeriodCon varchar(500)    " & _
                  "          declare @sSupClientOrDept varchar(30)    " & _
                  "          declare @sBillType varchar(100)    " & _
                  "          declare @sIntoTable varchar(500)     " & _
                  "          declare @sFirstsql varchar(5000)     " & _
                  "          declare @sql varchar(8000)     " & _
                  "          if @sMachineCode<>''     " & _
                  "          begin " & _
                  "            set @sIntoTable='tmp' + @sMachineCode+ 'PayColGather'  " & _
                  "               exec('if exists(select * from sysobjects where name =''' + @sIntoTable +''') " & _
                  "                        drop table ' + @sIntoTable)  " & _
                  "         end      " & _
                  "        select @iCurYear=JPara from tsystempara where JID=41006    " & _
                  "          select @iCurMonth=JPara from tsystempara where JID=41007    " & _
                  "             select @iMinYear=min(JYear) from TPayCollectAccHist   " & _
                  "          select @iMinMonth=right(min(JYear*100+JMonth),2) from TPayCollectAccHist    " & _
                  "          if year(@sBeginDate)*100+month(@sBeginDate)>=@iCurYear*100+@iCurMonth     " & _
                  "             set @sBeginTable='TPayCollectAcc'  " & _
                  "          else    " & _
                  "            set @sBeginTable='TPayCollectAccHist'    " & _
                  "         " & _
                  "          if @sReportID in (61507,61609,61601) " & _
                  "          begin " & _
                  "            set @sSupClientOrDept='JSupClientID' " & _
                  "            set @sBillType =' and JBillType in (1101,1299,1109,1404,1501)' " & _
                  "          end " & _
                  "          else if @sReportID in (61517,61509,61602) " & _
                  "          begin " & _
                  "            set @sSupClientOrDept='JSupClientID' " & _
                  "            set @sBillType =' and JBillType in (1201,1199,1209,1207,1402,1502,1302)' " & _
                  "          end " & _
                  "          else if @sReportID in (61518,61519) " & _
                  "          begin " & _
                  "            set @sSupClientOrDept='JSecondDeptID' " & _
                  "            set @sBillType =' and JBillType in (1206,1508)' " & _
                  "          end " & _
                  "          else if @sReportID in (61520,61521) " & _
                  "          begin  " & _
                  "            set @sSupClientOrDept='JSecondDeptID' " & _
                  "            set @sBillType =' and JBillType in (1106,1507)' " & _
                  "          end " & _
                  "          else if @sReportID in (61406) " & _
                  "          begin " & _
                  "            set @sSupClientOrDept='JSupClientID' " & _
                  "            set @sBillType ='' " & _
                  "          end " & _
                  "          else if @sReportID ='' " & _
                  "          begin " & _
                  "            set @sSupClientOrDept='' " & _
                  "            set @sBillType ='' " & _
                  "          end " & _
                  "         " & _
                  "          set @sParameterCon ='' " & _
                  "          if @sSupClientID<>'0' and len(@sSupClientID) <>'' " & _
                  "            set @sParameterCon =' and '+@sSupClientOrDept+' in (' +@sSupClientID + ')' " & _
                  "          if @sDeptID<>'0' and len(@sDeptID)<>''  " & _
                  "           set @sParameterCon =@sParameterCon+ ' and JDeptID in (' +@sDeptID + ')' " & _
                  "          set @sParameterCon2=@sParameterCon " & _
                  "          if @sSupClientOrDept='JSecondDeptID'  " & _
                  "           set @sParameterCon2=replace(@sParameterCon2,'JSecondDeptID','JDeptAsSupClientID') " & _
                  "          if (year(@sBeginDate)*100+month(@sBeginDate))>=(@iCurYear*100+@iCurMonth)     " & _
                  "             set @sFirstCon =@sParameterCon2 + ' and JYear=' + convert(varchar(4),@iCurYear) +' and JMonth =' + convert(varchar(2),@iCurMonth)   " & _
                  "           " & _
                  "          else if (year(@sBeginDate)*100+month(@sBeginDate))=(@iMinYear*100+@iMinMonth)    " & _
                  "             set @sFirstCon =@sParameterCon2 + ' and JYear=' + convert(varchar(4),@iMinYear) +' and JMonth =' + convert(varchar(2),@iMinMonth)   " & _
                  "          else  " & _
                  "            set @sFirstCon =@sParameterCon2 + ' and JYear=' + convert(varchar(4),year(@sBeginDate)) +' and JMonth =' + convert(varchar(2),month(@sBeginDate))   " & _
                  "          if left(ltrim(@sFirstCon),3)='and'    " & _
                  "            set @sFirstCon=' Where ' +substring(@sFirstCon,5,len(@sFirstCon))    " & _
                  "          set @sql='   " & _
                  "                   select JDeptID,JSupClientID,JDeptAsSupClientID as JSecondDeptID,JPeriodOpenAmt=JOpenAmt,JPeriodOutAmt=convert(decimal(18,4),0.0),JOpenAmt=convert(decimal(18,4),0.0),   " & _
                  "                       JCurrentInAmt=convert(decimal(18,4),0.0),JCurrentOutAmt=convert(decimal(18,4),0.0),JEndAmt=convert(decimal(18,4),0.0),   " & _
                  "                       JPeriodEndAmt=convert(decimal(18,4),0.0)   " & _
                  "                  into  ' + @sIntoTable +'  " & _
                  "                  from '   " & _
                  "            + @sBeginTable + @sFirstCon  " & _
                  "      exec(@sql)   " & _
                  "          if (year(@sBeginDate)*100+month(@sBeginDate))<(@iMinYear*100+@iMinMonth)   " & _
                  "           begin  " & _
                  "            set @sDate=convert(varchar(4),@iMinYear) +'-'+convert(varchar(4),@iMinMonth)+'-01'   " & _
                  "            set @sBeginDate = convert(datetime,convert(varchar(12),@sDate,101))   " & _
                  "           end    " & _
                  "        begin  " & _
                  "      if (year(@sBeginDate)*100+month(@sBeginDate))>(@iCurYear*100+@iCurMonth)   " & _
                  "       set @sFirstDay = convert(varchar(4),@iCurYear) +'-'+convert(varchar(4),@iCurMonth)+'-01'  " & _
                  "      else   " & _
                  "       set @sFirstDay = convert(varchar(4),year(@sBeginDate)) + '-' + convert(varchar(2),month(@sBeginDate)) +'-01'  " & _
                  "      set @sPeriodCon =@sParameterCon +' and JBillDate >=''' + convert(varchar(20),@sFirstDay,101)   " & _
                  "                        +''' and JBillDate <''' + convert(varchar(20),@sBeginDate,101)  +'''' +@sBillType   " & _
                  "      if left(@sPeriodCon,4)=' and'   " & _
                  "       set @sPeriodCon=' Where ' +substring(@sPeriodCon,5,len(@sPeriodCon))  " & _
                  "      set @sFirstsql=' union all      " & _
                  "                  select JDeptID,JSupClientID,JSecondDeptID,JOpenAmt=0.0,JPeriodOutAmt=0.0,sum(JCurrentInAmt) as JCurrentInAmt,   " & _
                  "                             sum(JCurrentOutAmt) as JCurrentOutAmt   " & _
                  "                   from VAccPayRecList '+ @sPeriodCon + ' Group by JDeptID,JSupClientID,JSecondDeptID'   " & _
                  "             end    " & _
                  "        if year(@sBeginDate)*100+month(@sBeginDate)>=@iCurYear*100+@iCurMonth     " & _
                  "           set @sFirstCon =@sParameterCon2+' and JYear=' + convert(varchar(4),@iCurYear) +' and JMonth =' + convert(varchar(2),@iCurMonth)   " & _
                  "           else     " & _
                  "           set @sFirstCon =@sParameterCon2+' and JYear=' + convert(varchar(4),year(@sBeginDate)) +' and JMonth =' + convert(varchar(2),month(@sBeginDate))    " & _
                  "      if left(ltrim(@sFirstCon),3)='and'    " & _
                  "            set @sFirstCon=' Where ' +substring(@sFirstCon,5,len(@sFirstCon))    " & _
                  "            set @sql='    " & _
                  "                 insert into  ' + @sIntoTable +'   " & _
                  "                  select JDeptID,JSupClientID,JSecondDeptID,JPeriodOpenAmt=convert(decimal(18,4),0.0),JPeriodOutAmt=convert(decimal(18,4),0.0),     " & _
                  "                        JOpenAmt = convert(decimal(18,4),JOpenAmt+JCurrentInAmt-JCurrentOutAmt), " & _
                  "                        JCurrentInAmt=convert(decimal(18,4),0.0),JCurrentOutAmt=convert(decimal(18,4),0.0),   " & _
                  "                        JEndAmt=convert(decimal(18,4),0.0),JPeriodEndAmt=convert(decimal(18,4),0.0)   " & _
                  "                 from                    " & _
                  "                 (select JDeptID,JSupClientID,JDeptAsSupClientID as JSecondDeptID,  " & _
                  "                          JOpenAmt=convert(decimal(18,4),JOpenAmt),JPeriodOutAmt=convert(decimal(18,4),0.0),JCurrentInAmt=convert(decimal(18,4),0.0),JCurrentOutAmt=convert(decimal(18,4),0.0)   " & _
                  "                   from ' + @sBeginTable +   " & _
                  "                   @sFirstCon+ @sFirstsql +') as a    " & _
                  "          exec(@sql)   " & _
                  "             print(@sql)  " & _
                  "            set @sFirstCon =@sParameterCon + ' and JBillDate >=''' + convert(varchar(20),@sBeginDate,101)   " & _
                  "                   +''' and JBillDate <''' + convert(varchar(20),dateadd(day,1,@sEndDate),101) +'''' +@sBillType   " & _
                  "            if left(ltrim(@sFirstCon),3)='and'    " & _
                  "            set @sFirstCon=' Where ' +substring(@sFirstCon,5,len(@sFirstCon))    " & _
                  "          set @sql='    " & _
                  "                 insert into ' + @sIntoTable +'   " & _
                  "                  select JDeptID,JSupClientID,JSecondDeptID,JPeriodOpenAmt=convert(decimal(18,4),0.0),JPeriodOutAmt=convert(decimal(18,4),0.0), JOpenAmt=convert(decimal(18,4),0.0),   " & _
                  "                       JCurrentInAmt,JCurrentOutAmt,JEndAmt=convert(decimal(18,4),0.0),JPeriodEndAmt=convert(decimal(18,4),0.0)   " & _
                  "                 from VAccPayRecList '+ @sFirstCon    " & _
                  "               exec(@sql) " & _
                "            declare @sLastPeriodDate varchar(20)" & _
                "           set @sLastPeriodDate=convert(varchar(4),year(@sBeginDate))+'-'+convert(varchar(2),Month(@sBeginDate)) +'-01' " & _
                "           set @sFirstCon =@sParameterCon + ' and JBillDate >=''' + convert(varchar(20),@sLastPeriodDate,101)   " & _
                "                   +''' and JBillDate <''' + convert(varchar(20),dateadd(day,1,@sEndDate),101) +'''' +@sBillType   " & _
                "            if left(ltrim(@sFirstCon),3)='and'    " & _
                "            set @sFirstCon=' Where ' +substring(@sFirstCon,5,len(@sFirstCon))    " & _
                "           set @sql='   " & _
                "                   insert into ' +@sIntoTable + '   " & _
                "                    select JDeptID,JSupClientID,JSecondDeptID,JPeriodOpenAmt=convert(decimal(18,4),0.0),JPeriodOutAmt=convert(decimal(18,4),0.0),JOpenAmt=convert(decimal(18,4),0.0),   " & _
                "                        JCurrentInAmt=convert(decimal(18,4),0.0),JCurrentOutAmt=convert(decimal(18,4),0.0),JEndAmt=convert(decimal(18,4),0.0),   " & _
                "                        JPeriodEndAmt=sum(JCurrentInAmt-JCurrentOutAmt)  " & _
                "                     from VAccPayRecList '+ @sFirstCon +  " & _
                "                     ' group by  JDeptID,JSupClientID,JSecondDeptID'   " & _
                "             exec(@sql)  " & _
                "            set @sLastPeriodDate=convert(varchar(4),year(@sBeginDate))+'-'+convert(varchar(2),Month(@sBeginDate)) +'-01' " & _
                "           set @sFirstCon =@sParameterCon + ' and JBillDate >=''' + convert(varchar(20),@sLastPeriodDate,101)   " & _
                "                   +''' and JBillDate <''' + convert(varchar(20),dateadd(day,1,@sEndDate),101) +'''' +@sBillType   " & _
                "            if left(ltrim(@sFirstCon),3)='and'    " & _
                "            set @sFirstCon=' Where ' +substring(@sFirstCon,5,len(@sFirstCon))    " & _
                "           set @sql='   " & _
                "                   insert into ' +@sIntoTable + '   " & _
                "                    select JDeptID,JSupClientID,JSecondDeptID,JPeriodOpenAmt=convert(decimal(18,4),0.0),JPeriodOutAmt=sum(JCurrentOutAmt) ,JOpenAmt=convert(decimal(18,4),0.0),   " & _
                "                        JCurrentInAmt=convert(decimal(18,4),0.0),JCurrentOutAmt=convert(decimal(18,4),0.0),JEndAmt=convert(decimal(18,4),0.0),   " & _
                "                        JPeriodEndAmt=convert(decimal(18,4),0.0)   " & _
                "                     from VAccPayRecList '+ @sFirstCon +  " & _
                "                     ' group by  JDeptID,JSupClientID,JSecondDeptID'   " & _
                "               exec(@sql)   " & _
                "            set @sql='   " & _
                "                 select '+@sFields+' " & _
                "                 from   " & _
                "                    (select a.JDeptID,   " & _
                "                       JDeptCode=isnull(TDepartment.JClassCode,''''),   " & _
                "                       JDeptName=isnull(TDepartment.JClassName,''''),   " & _
                "                       JClassID=isnull(TSupClient.JClassID,0),   " & _
                "                       JClassCode=isnull(TBasicSort.JClassCode,''''),   " & _
                "                       JClassName=isnull(TBasicSort.JClassName,''''),   " & _
                "                       JSecondDeptID,   " & _
                "                       JSecondDeptCode=isnull(TSecondDept.JClassCode,''''),   " & _
                "                       JSecondDeptName=isnull(TSecondDept.JClassName,''''),   " & _
                "                       JSupClientID,   " & _
                "                       JFunctionID=isnull(TSupClient.JFunctionID,0),   " & _
                "                       JSupClientCode=isnull(TSupClient.JSupClientCode,''''),   " & _
                "                       JSupClientName=isnull(TSupClient.JSupClientName,''''),   " & _
                "                       JPropertiesID=isnull(JPropertiesID,0),   " & _
                "                       JPeriodOpenAmt,   " & _
                "                       JOpenAmt,   " & _
                "                       JCurrentInAmt,   " & _
                "                       JCurrentOutAmt,   " & _
                "                       JEndAmt,   " & _
                "                       JPeriodEndAmt   " & _
                "                    from   " & _
                "                       (   " & _
                "                       select JDeptID,JSupClientID,JSecondDeptID,JPeriodOpenAmt=case when sum(JPeriodOpenAmt-JPeriodOutAmt)<0 then 0 else sum(JPeriodOpenAmt-JPeriodOutAmt) end ,sum(JOpenAmt) as JOpenAmt,   " & _
                "                             sum(JCurrentInAmt) as JCurrentInAmt,   " & _
                "                             sum(JCurrentOutAmt) as JCurrentOutAmt,JEndAmt=sum(JOpenAmt+JCurrentInAmt-JCurrentOutAmt),    " & _
                "                              JPeriodEndAmt=case when sum(JPeriodOpenAmt-JPeriodOutAmt)<0 then isnull(sum( JOpenAmt+JCurrentInAmt-JCurrentOutAmt),0.0)   " & _
                "                                        else isnull(sum(JOpenAmt+JCurrentInAmt-JCurrentOutAmt-JPeriodOpenAmt+JPeriodOutAmt ),0.0) end   " & _
                "                     from   " & _
                "                       ' + @sIntoTable +'   " & _
                "                       group by JDeptID,JSupClientID,JSecondDeptID   " & _
                "                     ) as a   " & _
                "                   left outer join TDepartment on TDepartment.JID=a.JDeptID    " & _
                "                    left outer join TSupClient on TSupClient.JID=a.JSupClientID    " & _
                "                    left outer join TDepartment as TSecondDept on TSecondDept.JID=a.JSecondDeptID    " & _
                "                    left outer join TBasicSort on TBasicSort.JID=TSupClient.JClassID   " & _
                "                       )as b    " & _
                "                 ' + @sSelectCon  " & _
                "             exec(@sql)   " & _
                "          exec('if exists(select * from sysobjects where name =''' + @sIntoTable +''')  " & _
                "                        drop table ' + @sIntoTable)   "
        PRunTransCmd(sSql)

    End Sub

End Class
