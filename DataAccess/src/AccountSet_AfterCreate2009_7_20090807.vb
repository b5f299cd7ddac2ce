Imports System.DateTime
Imports System.Data.SqlClient
Imports System.Math


Partial Public Class AccountSet


    Private Sub PAfterCreate2009_7_20090807()
        Dim sCreateSp As String = ""
        If Me.PSelectDSWithTrans("sysobjects", " where name = 'CMoveCountBy12031103'").Tables(0).Rows.Count > 0 Then
            sCreateSp = " Drop proc CMoveCountBy12031103"
            Me.PRunTransCmd(sCreateSp)
        End If

        sCreateSp = "create proc CMoveCountBy12031103    (@sMachineCode varchar(100)='1',@sDeptID varchar(1000),   " & _
            "@sStockID varchar(1000)='',@sGoodsID varchar(1000)='', @sGroupFields varchar(2000),@sBeginDate varchar(10),@sEndDate varchar(10))   as    " & _
            "declare @sql varchar(8000)   " & _
            "declare @OpenFields varchar(1000)   " & _
            "declare @MoveInsql varchar(8000)   " & _
            "declare @Move1199sql varchar(8000)   " & _
            "declare @Move1102sql varchar(8000)   " & _
            "declare @Move1103sql varchar(8000)   " & _
            "declare @Move1104sql varchar(8000)   " & _
            "declare @Move1204sql varchar(8000)   " & _
            "declare @Move1202sql varchar(8000)   " & _
            "declare @MoveOutsql varchar(8000)   " & _
            "declare @Salesql varchar(8000)   " & _
            "declare @sBillCon varchar(2000)   " & _
            "declare @sBuildTable varchar(30)   " & _
            "declare @sDeptCon varchar(200)   " & _
            "declare @sDeptCon2 varchar(200)   " & _
            "declare @sInSum varchar(2000)   " & _
            "declare @sOutSum varchar(2000)   " & _
            "declare @sStockQty varchar(2000)   " & _
            "declare @TmpTable varchar(30)  " & _
            "declare @sIntostr varchar(100) " & _
            "set @TmpTable='tmpMoveResult'+ @sMachineCode  " & _
            "if exists(select * from sysobjects where name=@TmpTable)        " & _
            "exec('Drop Table ' + @TmpTable) " & _
            "set @sBuildTable='tmpMove'+ @sMachineCode   " & _
            "if exists(select * from sysobjects where name=@sBuildTable)        " & _
            "exec('Drop Table ' + @sBuildTable)     " & _
            "set @sBillCon=''   " & _
            "if  @sDeptID<>'0' and len(@sDeptID) <>''    " & _
            "set @sBillCon=@sBillCon+' Where (JDeptID in ('  +@sDeptID + ') and JBillType in  (1201,1199,1205,1102,1103,1203,1202,1216,1104,1204)         " & _
            "or jbilltype in (1205,1216) and jseconddeptid in ('  +@sDeptID + ')) and b.JUseID >= 0 and JPurchSaleMethod not in (4002,5002) '   " & _
            "else   " & _
            "set @sBillCon=@sBillCon+' Where JBillType in (1201,1199,1205,1102,1103,1203,1202,1216,1104,1204) and b.JUseID >= 0 and JPurchSaleMethod not in (4002,5002) '   " & _
            "if  @sStockID<>'0' and len(@sStockID) <>''    " & _
            "set @sBillCon=@sBillCon+' and JStockID in ('  +@sStockID + ')'   " & _
            "if  @sGoodsID<>'0' and len(@sGoodsID) <>''    " & _
            "set @sBillCon=@sBillCon+' and JGoodsID in ('  +@sGoodsID + ')'   " & _
            "declare @iCurYear int  " & _
            "declare @iCurMonth int  " & _
            "declare @sOpenDate varchar(11) " & _
            "declare @sStockAccTable varchar(50)  " & _
            "declare @sOpenAccCon varchar(2000)   " & _
            "select @iCurYear=JPara from TSystemPara Where JID=41006 " & _
            "select @iCurMonth=JPara from TSystemPara Where JID=41007 " & _
            "set @sOpenAccCon=' Where JYear ='+left(@sBeginDate,4)+ ' and JMonth =' +substring(@sBeginDate,5,2)    " & _
            "if  @sDeptID<>'0' and len(@sDeptID) <>''    " & _
            "set @sOpenAccCon=@sOpenAccCon+' and JDeptID in ('  +@sDeptID + ') '   " & _
            "if  @sStockID<>'0' and len(@sStockID) <>''    " & _
            "set @sOpenAccCon=@sOpenAccCon+' and JStockID in ('  +@sStockID + ')'   " & _
            "if  @sGoodsID<>'0' and len(@sGoodsID) <>''    " & _
            "set @sOpenAccCon=@sOpenAccCon+' and JGoodsID in ('  +@sGoodsID + ')'  " & _
            "if left(@sBeginDate,6)>=@iCurYear*100+@iCurMonth   " & _
            "set @sStockAccTable='TStockAcc' " & _
            "else   " & _
            "set @sStockAccTable='TStockAccHist' " & _
            "set @sOpenDate=left(@sBeginDate,4)*10000+substring(@sBeginDate,5,2)*100+1 " & _
            "set @sql='select JID=0,JBillType=0,JBillDate=convert(datetime,'''+substring(@sBeginDate,5,2)+'/'+right (@sBeginDate,2)+'/'+left(@sBeginDate,4)+'''),JDeptID,JStockID,JSecondDeptID=0, " & _
            "JMoveInStockID=0,JOperType=0,JPurchSaleMethod=0,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit," & _
            "convert (decimal(18,4),sum(JOpenQty)) as JOpenQty," & _
            " JOpenAmt=convert(decimal(18,4),sum(JOpenQty*JWholeSaleprice)),JInQty=convert(decimal (18,4),0)," & _
            "JInAmt=convert(decimal(18,4),0),JOutQty=convert(decimal(18,4),0),JOutAmt=convert(decimal (18,4),0) " & _
            " into '+ @sBuildTable +' " & _
            " from  (select JDeptID,JStockID,JGoodsID,JOpenQty from '  +@sStockAccTable + @sOpenAccCon  +" & _
            "' union all " & _
            "    select JDeptID,JStockID,JGoodsID, " & _
            "   JOpenQty =sum(case when JBilltype in (1102,1103,1104) then JGridQty else -JGridQty end) " & _
            "   from TStockIOBill b  " & _
            "   left outer join TStockIOGrid g on b.JID =g.JBillID   " & _
            "   '+@sBillCon+' and year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate) >='  " & _
            "   + @sOpenDate +' and year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate) <'+@sBeginDate +'  " & _
            "  group by JDeptID,JStockID,JGoodsID  ) as a" & _
            " left outer join TGoods on TGoods.JID =a.JGoodsID" & _
            " where TGoods.JNoUse=0  group by JDeptID,JStockID,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit '" & _
            " exec(@sql)" & _
            " set @sql='insert into '+ @sBuildTable +' select " & _
            "b.JID,JBillType,JBillDate=convert(varchar (10),JBillDate,101),JDeptID,JStockID,JSecondDeptID,JMoveInStockID,JOperType,JPurchSaleMethod,           " & _
            "JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JOpenQty=0,JOpenAmt=0,           " & _
            "JInQty=case when JBillType in (1205,1216,1103,1199,1102,1104) then case JTransRate " & _
            "when 0 then  JGridQty else JGridQty*JTransRate end else 0 end,           " & _
            "JInAmt= case when JBillType in (1205,1216,1103,1199,1102,1104) then case JTransRate " & _
            "when 0 then  JGridQty*JWholeSaleprice else JGridQty*JTransRate*JWholeSaleprice end else 0 end,            " & _
            "JOutQty=case when JBillType in (1201,1205,1216,1203,1202,1204) then case JTransRate " & _
            "when 0 then  JGridQty else JGridQty*JTransRate end else 0 end,           " & _
            "JOutAmt= case when JBillType in (1201,1205,1216,1203,1202,1204) then case JTransRate " & _
            "when 0 then  JGridQty*JWholeSaleprice else JGridQty*JTransRate*JWholeSaleprice end else 0 end    " & _
            "from TStockIOBill b    " & _
            "left outer join TStockIOGrid g on b.JID=g.JBillID    " & _
            "left outer join TGoods on TGoods.JID =g.JGoodsID     " & _
            "'+@sBillCon+ ' and  year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate) >='  + @sBeginDate    " & _
            "+' and year(JBillDate)*10000+month(JBillDate)*100+day(JBillDate) <='+@sEndDate +' and TGoods.JNoUse=0 ' " & _
            "exec(@sql)   " & _
            "if  @sDeptID<>'0' and len(@sDeptID) <>''       " & _
            "set @sDeptCon=' and JSecondDeptID in (' + @sDeptID +')'     " & _
            "else       " & _
            "set @sDeptCon=''     " & _
            "if  @sDeptID<>'0' and len(@sDeptID) <>''       " & _
            "set @sDeptCon2=' and JDeptID in (' + @sDeptID +')'     " & _
            "else       " & _
            "set @sDeptCon2=''     " & _
            "declare  @aa nvarchar(4000)    " & _
            "set @aa='   " & vbTab & "select @mySql=''''   " & vbTab & "select @mySql=@mySql+''           " & _
            ",[JInQty''+convert(varchar(20),JSecondDeptID)+'']=isnull(sum(case when JSecondDeptID = ''+convert (varchar(10),JSecondDeptID)+'' and JBillType in (1205,1216) then JInQty end),0)           " & _
            ",[JInAmt''+convert(varchar(20),JSecondDeptID)+'']=isnull(sum(case when JSecondDeptID = ''+convert (varchar(10),JSecondDeptID)+'' and JBillType in (1205,1216) then JInAmt end),0)''   " & vbTab & _
            "from '+@sBuildTable +' where JBillType in (1205,1216) ' + @sDeptCon + ' group by JSecondDeptID'     " & _
            "exec sp_executesql @aa,N'@mySql varchar(8000) output',@MoveInsql output      " & _
            "declare  @aa_2 nvarchar(4000)     " & _
            "set @aa_2='   " & vbTab & "select @mySql=''''   " & vbTab & "select @mySql=@mySql+''           " & _
            ",[J1103Qty''+convert(varchar(20),JDeptID)+'']=isnull(sum(case when JDeptID = ''+convert(varchar (10),JDeptID)+'' and JBillType in (1103) then JInQty end),0)           " & _
            ",[J1103Amt''+convert(varchar(20),JDeptID)+'']=isnull(sum(case when JDeptID = ''+convert(varchar (10),JDeptID)+'' and JBillType in (1103) then JInAmt end),0)''   " & vbTab & _
            "from '+@sBuildTable +' where JBillType in (1103) '+@sDeptCon2 +' group by JDeptID'     " & _
            "exec sp_executesql @aa_2,N'@mySql varchar(8000) output',@Move1103sql output      " & _
            "declare  @bb nvarchar(4000)     " & _
            "set @bb='   " & vbTab & "select @mySql=''''   " & vbTab & "select @mySql=@mySql+''           " & _
            ",[J1199Qty]=isnull(sum(case when JBillType in (1199) then -JInQty end),0)           " & _
            ",[J1199Amt]=isnull(sum(case when JBillType in (1199) then -JInAmt end),0)''   " & vbTab & _
            "from '+@sBuildTable +' where JBillType in (1199) ' + @sDeptCon2 +' group by JBillType '     " & _
            "exec sp_executesql @bb,N'@mySql varchar(8000) output',@Move1199sql output    " & _
            "declare  @cc nvarchar(4000)     " & _
            "set @cc='   " & vbTab & "select @mySql=''''   " & vbTab & "select @mySql=@mySql+''           " & _
            ",[J1102Qty''+convert(varchar(20),JOperType)+'']=isnull(sum(case when JOperType = ''+convert (varchar(10),JOperType)+'' and JBillType in (1102) then JInQty end),0)           " & _
            ",[J1102Amt''+convert(varchar(20),JOperType)+'']=isnull(sum(case when JOperType = ''+convert (varchar(10),JOperType)+'' and JBillType in (1102) then JInAmt end),0)''   " & vbTab & _
            "from '+@sBuildTable +' where JBillType in (1102) ' + @sDeptCon2 +' group by JOperType '    " & _
            "exec sp_executesql @cc,N'@mySql varchar(8000) output',@Move1102sql output   " & _
            "declare  @dd nvarchar(4000)     " & _
            "set @dd='   " & vbTab & "select @mySql=''''   " & vbTab & "select @mySql=@mySql+''           " & _
            ",[J1104Qty]=isnull(sum(case when JBillType in (1104) then JInQty end),0)           " & _
            ",[J1104Amt]=isnull(sum(case when JBillType in (1104) then JInAmt end),0)''   " & vbTab & _
            "from '+@sBuildTable +' where JBillType in (1104) ' + @sDeptCon2 +' Group by JBillType'     " & _
            "exec sp_executesql @dd,N'@mySql varchar(8000) output',@Move1104sql output   " & _
            "set @sInSum =',JSumInQty=isnull(sum(case when JBillType in (1205,1216) '+ @sDeptCon + ' then JInQty  end),0)               " & _
            "+isnull(sum(case when JBillType in (1103) '+ @sDeptCon2 + ' then JInQty end),0)               " & _
            "+isnull(sum(case when JBillType in (1199) '+ @sDeptCon2 + ' then -JInQty end),0)               " & _
            "+isnull(sum(case when JBillType in (1102,1104) '+ @sDeptCon2 + ' then JInQty end),0),                 " & _
            "JSumInAmt=isnull(sum(case when JBillType in (1205,1216) '+ @sDeptCon + ' then JInAmt end),0)               " & _
            "+isnull(sum(case when JBillType in (1103) '+ @sDeptCon2 + ' then JInAmt end),0)               " & _
            "+isnull(sum(case when JBillType in (1199) '+ @sDeptCon2 + ' then -JInAmt end),0)               " & _
            "+isnull(sum(case when JBillType in (1102,1104) '+ @sDeptCon2 + ' then JInAmt end),0)'    " & _
            "declare  @ee nvarchar(4000)     " & _
            "set @ee='   " & vbTab & "select @mySql=''''   " & vbTab & "select @mySql=@mySql+''           " & _
            ",[JOutQty''+convert(varchar(20),JSecondDeptID)+'']=isnull(sum(case when JSecondDeptID =  ''+convert(varchar(10),JSecondDeptID)+'' and JBillType in (1205,1216,1203) then JOutQty end),0)           " & _
            ",[JOutAmt''+convert(varchar(20),JSecondDeptID)+'']=isnull(sum(case when JSecondDeptID =  ''+convert(varchar(10),JSecondDeptID)+'' and JBillType in (1205,1216,1203) then JOutAmt end),0)''   " & vbTab & _
            "from '+@sBuildTable +' where JBillType in (1205,1216,1203) ' + @sDeptCon2 + ' group by  JSecondDeptID'     " & _
            "exec sp_executesql @ee,N'@mySql varchar(8000) output',@MoveOutsql output  " & _
            "declare  @ff nvarchar(4000)     " & _
            "set @ff='   " & vbTab & "select @mySql=''''   " & vbTab & "select @mySql=@mySql+''           " & _
            ",[J1201Qty]=isnull(sum(case when JBillType in (1201) then JOutQty end),0)           " & _
            ",[J1201Amt]=isnull(sum(case when JBillType in (1201) then JOutAmt end),0)''   " & vbTab & _
            "from '+@sBuildTable +' where JBillType in (1201) ' + @sDeptCon2 +' Group by JBillType'     " & _
            "exec sp_executesql @ff,N'@mySql varchar(8000) output',@Salesql output   " & _
            "declare  @gg nvarchar(4000)     " & _
            "set @gg='   " & vbTab & "select @mySql=''''   " & vbTab & "select @mySql=@mySql+''           " & _
            ",[J1202Qty''+convert(varchar(20),JOperType)+'']=isnull(sum(case when JOperType = ''+convert (varchar(10),JOperType)+'' and JBillType in (1202) then JOutQty end),0)           " & _
            ",[J1202Amt''+convert(varchar(20),JOperType)+'']=isnull(sum(case when JOperType = ''+convert (varchar(10),JOperType)+'' and JBillType in (1202) then JOutAmt end),0)''   " & vbTab & _
            "from '+@sBuildTable +' where JBillType in (1202) ' + @sDeptCon2 +' group by JOperType '      " & _
            "exec sp_executesql @gg,N'@mySql varchar(8000) output',@Move1202sql output   " & _
            "declare  @hh nvarchar(4000)     " & _
            "set @hh='   " & vbTab & "select @mySql=''''   " & vbTab & "select @mySql=@mySql+''           " & _
            ",[J1204Qty]=isnull(sum(case when JBillType in (1204) then JOutQty end),0)           " & _
            ",[J1204Amt]=isnull(sum(case when JBillType in (1204) then JOutAmt end),0)''   " & vbTab & _
            "from '+@sBuildTable +' where JBillType in (1204) ' + @sDeptCon2+' Group by JBillType'       " & _
            "exec sp_executesql @hh,N'@mySql varchar(8000) output',@Move1204sql output  " & _
            "set @sOutSum =',JSplit='''',JSumOutQty=isnull(sum(case when JBillType in (1205,1216,1203) ' + @sDeptCon2 +  ' then JOutQty end),0)+isnull(sum(case when JBillType in (1201,1202,1204)  ' + @sDeptCon2 + ' then  JOutQty end),0),JSumOutAmt=isnull(sum(case when JBillType in (1205,1216,1203) ' + @sDeptCon2 + ' then JOutAmt end),0)+isnull(sum(case when JBillType in (1201,1202,1204)  ' + @sDeptCon2 + ' then  JOutAmt end),0)' " & _
            "set @sStockQty  =',JStockQty=convert(dec(18,4),0.0),JStockAmt=convert(dec(18,4),0.0)'   " & _
            "set @sql='select '+@sGroupFields+',JOpenQty=convert(dec(18,4),sum(JOpenQty)),JOpenAmt=convert(dec(18,4),sum(JOpenAmt))'  " & _
            "+@MoveInsql+@Move1199sql+@Move1102sql+@Move1103sql+@Move1104sql+@sInSum+@MoveOutsql+@Salesql+@Move1202sql+ @Move1204sql+@sOutSum+@sStockQty+   " & _
            "' into '+ @TmpTable +' from '+@sBuildTable +' group by '+@sGroupFields+' order by ' +@sGroupFields " & _
            "exec (@sql)  " & _
            "if @sGroupFields='JBillDate' begin " & vbTab & "exec( " & vbTab & "' " & _
            vbTab & "declare @JOpenQty dec(18,4) " & _
            vbTab & "declare @JOpenAmt dec(18,4) " & _
            vbTab & "declare @JSumInQty dec(18,4) " & _
            vbTab & "declare @JSumInAmt dec(18,4) " & _
            vbTab & "declare @JSumOutQty dec(18,4) " & _
            vbTab & "declare @JSumOutAmt dec(18,4) " & _
            vbTab & "declare @JStockQty dec(18,4) " & _
            vbTab & "declare @JStockAmt dec(18,4) " & _
            vbTab & "declare @JTempOpenQty dec(18,4) " & _
            vbTab & "declare @JTempOpenAmt dec(18,4) " & _
            vbTab & "declare @bFirstIn int " & _
            vbTab & "set @bFirstIn=0 " & _
            vbTab & "declare cur cursor " & _
            vbTab & "for " & _
            vbTab & "select JOpenQty,JOpenAmt,JSumInQty,JSumInAmt,JSumOutQty,JSumOutAmt,JStockQty,JStockAmt " & _
            vbTab & "from '+ @TmpTable +'    " & _
            vbTab & "for update of JOpenQty,JOpenAmt,JStockQty,JStockAmt " & _
            vbTab & "open cur " & _
            vbTab & "fetch from cur " & _
            vbTab & "into @JOpenQty,@JOpenAmt,@JSumInQty,@JSumInAmt,@JSumOutQty,@JSumOutAmt,@JStockQty,@JStockAmt " & _
            vbTab & "while  @@FETCH_STATUS = 0 " & _
            vbTab & "  begin " & _
            vbTab & vbTab & "if @bFirstIn=0 " & _
            vbTab & vbTab & "   begin " & _
            vbTab & vbTab & vbTab & " set @bFirstIn=1 " & _
            vbTab & vbTab & vbTab & " set @JTempOpenQty=@JOpenQty+@JSumInQty-@JSumOutQty " & _
            vbTab & vbTab & vbTab & " set @JTempOpenAmt=  @JOpenAmt+@JSumInAmt-@JSumOutAmt " & _
            vbTab & vbTab & vbTab & " set @JStockQty=@JTempOpenQty " & _
            vbTab & vbTab & vbTab & " set @JStockAmt= @JOpenAmt+@JSumInAmt-@JSumOutAmt " & _
            vbTab & vbTab & vbTab & " update  '+@TmpTable+' set JStockQty= convert(dec(18,4), @JOpenQty+@JSumInQty- @JSumOutQty), JStockAmt=convert(dec(18,4),@JOpenAmt+@JSumInAmt-@JSumOutAmt) " & _
            vbTab & vbTab & vbTab & " where current of cur " & _
            vbTab & vbTab & vbTab & "end " & _
            vbTab & vbTab & "else " & _
            vbTab & vbTab & "   begin " & _
            vbTab & vbTab & vbTab & " update  '+@TmpTable+' set  JOpenQty=@JTempOpenQty,JOpenAmt=@JTempOpenAmt, " & _
            vbTab & vbTab & vbTab & " JStockQty=convert(dec(18,4),@JTempOpenQty+@JSumInQty-@JSumOutQty),  JStockAmt=convert(dec(18,4), @JTempOpenAmt+@JSumInAmt-@JSumOutAmt) " & _
            vbTab & vbTab & vbTab & " where current of cur " & _
            vbTab & vbTab & vbTab & " set @JTempOpenQty=@JTempOpenQty+@JSumInQty-@JSumOutQty " & _
            vbTab & vbTab & vbTab & " set @JTempOpenAmt= @JTempOpenAmt+@JSumInAmt-@JSumOutAmt " & _
            vbTab & vbTab & "   end " & _
            vbTab & "   fetch from cur " & _
            vbTab & "   into @JOpenQty,@JOpenAmt,@JSumInQty,@JSumInAmt,@JSumOutQty,@JSumOutAmt,@JStockQty,@JStockAmt " & _
            vbTab & "  end " & _
            vbTab & "close cur " & _
            vbTab & "deallocate cur') " & _
            vbTab & "exec('select * from ' +@TmpTable ) " & _
            "end " & _
            "else " & _
            "begin " & _
            " exec('update ' +@TmpTable +' set JStockQty=JOpenQty+JSumInQty-JSumOutQty' ) " & _
            " exec('update ' +@TmpTable +' set JStockAmt=JOpenAmt+JSumInAmt-JSumOutAmt' ) " & _
            " exec('select * from ' +@TmpTable ) " & _
            "end "

        Me.PRunTransCmd(sCreateSp)
    End Sub


End Class
