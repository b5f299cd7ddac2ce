Imports System
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Math
Imports System.String
Imports RTools_NTField
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Partial Public Class AccountSet
    Private Sub PAfterCreate2009_11_20091121()
        Dim sql As String = ""
        Dim bExists As Boolean

        bExists = PSelectDSWithTrans("sysobjects", " where name = 'CPayCollectAccGather'").Tables(0).Rows.Count > 0
        If bExists Then
            sql = " Drop proc CPayCollectAccGather"
            PRunTransCmd(sql)
        End If

        sql = " create proc CPayCollectAccGather(@sMachineCode varchar(100)='1', " & _
              "                                                @sDeptID varchar(200)='', " & _
              "                                                @sSupClientID varchar(500)='', " & _
              "                                                @sReportID varchar(30)='', " & _
              "                                                @sBeginDate datetime, " & _
              "                                                @sEndDate datetime, " & _
              "                                                @sFields varchar(1000)=' * ', " & _
              "                                                @sSelectCon varchar(1000)='')  " & _
              "   as   " & _
              "   declare @iCurYear int   " & _
              "  declare @iCurMonth int  " & _
              "   declare @iMinYear int   " & _
              "  declare @iMinMonth int   " & _
              "  declare @sDate varchar(12)   " & _
              "  declare @sBeginTable varchar(50)    " & _
              "  declare @sFirstDay varchar(50)    " & _
              "  declare @dNextMonth datetime   " & _
              "  declare @sParameterCon varchar(1000)    " & _
              "  declare @sParameterCon2 varchar(1000)    " & _
              "  declare @sFirstCon varchar(500)    " & _
              "  declare @sPeriodCon varchar(500)   " & _
              "  declare @sSupClientOrDept varchar(30)   " & _
              "  declare @sBillType varchar(100)   " & _
              "  declare @sIntoTable varchar(500)    " & _
              "  declare @sFirstsql varchar(5000)    " & _
              "  declare @sql varchar(8000)  " & _
              "    if @sMachineCode<>''  " & _
              "    begin  " & _
              "      set @sIntoTable='tmp' + @sMachineCode+ 'PayColGather'   " & _
              "        exec('if exists(select * from sysobjects where name =''' + @sIntoTable +''')  " & _
              "              drop table ' + @sIntoTable)  " & _
              "   end   " & _
              "  select @iCurYear=JPara from tsystempara where JID=41006   " & _
              "  select @iCurMonth=JPara from tsystempara where JID=41007   " & _
              "  select @iMinYear=min(JYear) from TPayCollectAccHist   " & _
              "  select @iMinMonth=right(min(JYear*100+JMonth),2) from TPayCollectAccHist   " & _
              "  if year(@sBeginDate)*100+month(@sBeginDate)>=@iCurYear*100+@iCurMonth   " & _
              "     set @sBeginTable='TPayCollectAcc'   " & _
              "  else   " & _
              "    set @sBeginTable='TPayCollectAccHist'    " & _
              "       if @sReportID in (61507,61609,61601)   " & _
              "   begin   " & _
              "    set @sSupClientOrDept='JSupClientID'   " & _
              "    set @sBillType =' and JBillType in (1101,1299,1109,1404,1501)'   " & _
              "    end   " & _
              "   else if @sReportID in (61517,61509,61602)   " & _
              "   begin   " & _
              "    set @sSupClientOrDept='JSupClientID'   " & _
              "    set @sBillType =' and JBillType in (1201,1199,1209,1207,1402,1502,1302)'   " & _
              "    end   " & _
              "   else if @sReportID in (61518,61519)   " & _
              "   begin   " & _
              "    set @sSupClientOrDept='JSecondDeptID'   " & _
              "    set @sBillType =' and JBillType in (1206,1508)'   " & _
              "    end   " & _
              "   else if @sReportID in (61520,61521)   " & _
              "   begin   " & _
              "    set @sSupClientOrDept='JSecondDeptID'   " & _
              "    set @sBillType =' and JBillType in (1106,1507)'   " & _
              "    end   " & _
              "   else if @sReportID in (61406)   " & _
              "   begin   " & _
              "    set @sSupClientOrDept='JSupClientID'   " & _
              "    set @sBillType =''   " & _
              "    end   " & _
              "   else if @sReportID =''   " & _
              "   begin   " & _
              "    set @sSupClientOrDept=''   " & _
              "    set @sBillType =''   " & _
              "    end   " & _
              "  set @sParameterCon =''   " & _
              "  if @sSupClientID<>'0' and len(@sSupClientID) <>''   " & _
              "    set @sParameterCon =' and '+@sSupClientOrDept+' in (' +@sSupClientID + ')'   " & _
              "  if @sDeptID<>'0' and len(@sDeptID)<>''   " & _
              "   set @sParameterCon =@sParameterCon+ ' and JDeptID in (' +@sDeptID + ')'   " & _
              "  set @sParameterCon2=@sParameterCon   " & _
              "  if @sSupClientOrDept='JSecondDeptID'   " & _
              "   set @sParameterCon2=replace(@sParameterCon2,'JSecondDeptID','JDeptAsSupClientID')   " & _
              "  if (year(@sBeginDate)*100+month(@sBeginDate))>=(@iCurYear*100+@iCurMonth)   " & _
              "     set @sFirstCon =@sParameterCon2 + ' and JYear=' + convert(varchar(4),@iCurYear) +' and JMonth =' + convert(varchar(2),@iCurMonth)   " & _
              "  else if (year(@sBeginDate)*100+month(@sBeginDate))=(@iMinYear*100+@iMinMonth)   " & _
              "    set @sFirstCon =@sParameterCon2 + ' and JYear=' + convert(varchar(4),@iMinYear) +' and JMonth =' + convert(varchar(2),@iMinMonth)   " & _
              "  else   " & _
              "    set @sFirstCon =@sParameterCon2 + ' and JYear=' + convert(varchar(4),year(@sBeginDate)) +' and JMonth =' + convert(varchar(2),month(@sBeginDate))   " & _
              "  if left(ltrim(@sFirstCon),3)='and'   " & _
              "    set @sFirstCon=' Where ' +substring(@sFirstCon,5,len(@sFirstCon))   " & _
              "  set @sql='   " & _
              "       select JDeptID,JSupClientID,JDeptAsSupClientID as JSecondDeptID,JPeriodOpenAmt=JOpenAmt,JPeriodOutAmt=convert(decimal(18,4),0.0),JOpenAmt=convert(decimal(18,4),0.0),   " & _
              "              JCurrentInAmt=convert(decimal(18,4),0.0),JCurrentOutAmt=convert(decimal(18,4),0.0),JEndAmt=convert(decimal(18,4),0.0),   " & _
              "              JPeriodEndAmt=convert(decimal(18,4),0.0)   " & _
              "        into  ' + @sIntoTable +'   " & _
              "       from '            + @sBeginTable + @sFirstCon   " & _
              "  exec(@sql)   " & _
              "   if (year(@sBeginDate)*100+month(@sBeginDate))<(@iMinYear*100+@iMinMonth)   " & _
              "   begin   " & _
              "    set @sDate=convert(varchar(4),@iMinYear) +'-'+convert(varchar(4),@iMinMonth)+'-01'   " & _
              "    set @sBeginDate = convert(datetime,convert(varchar(12),@sDate,101))   " & _
              "   end   " & _
              "  begin   " & _
              "  if (year(@sBeginDate)*100+month(@sBeginDate))>(@iCurYear*100+@iCurMonth)   " & _
              "   set @sFirstDay = convert(varchar(4),@iCurYear) +'-'+convert(varchar(4),@iCurMonth)+'-01'   " & _
              "  else   " & _
              "   set @sFirstDay = convert(varchar(4),year(@sBeginDate)) + '-' + convert(varchar(2),month(@sBeginDate)) +'-01'   " & _
              "  set @sPeriodCon =@sParameterCon +' and JBillDate >=''' + convert(varchar(20),@sFirstDay,101)   " & _
              "               +''' and JBillDate <''' + convert(varchar(20),@sBeginDate,101)  +'''' +@sBillType   " & _
              "  if left(@sPeriodCon,4)=' and'   " & _
              "   set @sPeriodCon=' Where ' +substring(@sPeriodCon,5,len(@sPeriodCon))   " & _
              "  set @sFirstsql=' union all   " & _
              "              select JDeptID,JSupClientID,JSecondDeptID,JOpenAmt=0.0,JPeriodOutAmt=0.0,sum(JCurrentInAmt) as JCurrentInAmt,   " & _
              "                    sum(JCurrentOutAmt) as JCurrentOutAmt   " & _
              "              from VAccPayRecList '+ @sPeriodCon + ' Group by JDeptID,JSupClientID,JSecondDeptID'   " & _
              "  end   " & _
              "  if year(@sBeginDate)*100+month(@sBeginDate)>=@iCurYear*100+@iCurMonth   " & _
              "   set @sFirstCon =@sParameterCon2+' and JYear=' + convert(varchar(4),@iCurYear) +' and JMonth =' + convert(varchar(2),@iCurMonth)   " & _
              "   else   " & _
              "   set @sFirstCon =@sParameterCon2+' and JYear=' + convert(varchar(4),year(@sBeginDate)) +' and JMonth =' + convert(varchar(2),month(@sBeginDate))   " & _
              "  if left(ltrim(@sFirstCon),3)='and'   " & _
              "    set @sFirstCon=' Where ' +substring(@sFirstCon,5,len(@sFirstCon))   " & _
              "  set @sql='   " & _
              "     insert into  ' + @sIntoTable +'   " & _
              "      select JDeptID,JSupClientID,JSecondDeptID,JPeriodOpenAmt=convert(decimal(18,4),0.0),JPeriodOutAmt=convert(decimal(18,4),0.0),   " & _
              "            JOpenAmt = convert(decimal(18,4),JOpenAmt+JCurrentInAmt-JCurrentOutAmt),   " & _
              "            JCurrentInAmt=convert(decimal(18,4),0.0),JCurrentOutAmt=convert(decimal(18,4),0.0),   " & _
              "            JEndAmt=convert(decimal(18,4),0.0),JPeriodEndAmt=convert(decimal(18,4),0.0)   " & _
              "     from   " & _
              "       (select JDeptID,JSupClientID,JDeptAsSupClientID as JSecondDeptID,   " & _
              "              JOpenAmt=convert(decimal(18,4),JOpenAmt),JPeriodOutAmt=convert(decimal(18,4),0.0),JCurrentInAmt=convert(decimal(18,4),0.0),JCurrentOutAmt=convert(decimal(18,4),0.0)   " & _
              "       from ' + @sBeginTable +   " & _
              "        @sFirstCon+ @sFirstsql +') as a '   " & _
              "  exec(@sql)   " & _
              "  print(@sql)   " & _
              " set @sFirstCon =@sParameterCon + ' and JBillDate >=''' + convert(varchar(20),@sBeginDate,101)   " & _
              "        +''' and JBillDate <''' + convert(varchar(20),dateadd(day,1,@sEndDate),101) +'''' +@sBillType   " & _
              "  if left(ltrim(@sFirstCon),3)='and'   " & _
              "    set @sFirstCon=' Where ' +substring(@sFirstCon,5,len(@sFirstCon))   " & _
              "  set @sql='   " & _
              "     insert into ' + @sIntoTable +'   " & _
              "      select JDeptID,JSupClientID,JSecondDeptID,JPeriodOpenAmt=convert(decimal(18,4),0.0),JPeriodOutAmt=convert(decimal(18,4),0.0), JOpenAmt=convert(decimal(18,4),0.0),   " & _
              "            JCurrentInAmt,JCurrentOutAmt,JEndAmt=convert(decimal(18,4),0.0),JPeriodEndAmt=convert(decimal(18,4),0.0)   " & _
              "     from VAccPayRecList '+ @sFirstCon   " & _
              "   exec(@sql)   " & _
              " declare @sLastPeriodDate varchar(20)   " & _
              "set @sLastPeriodDate=convert(varchar(4),year(@sBeginDate))+'-'+convert(varchar(2),Month(@sBeginDate)) +'-01'  " & _
              "set @sFirstCon =@sParameterCon + ' and JBillDate >=''' + convert(varchar(20),@sLastPeriodDate,101)   " & _
              "        +''' and JBillDate <''' + convert(varchar(20),dateadd(day,1,@sEndDate),101) +'''' +@sBillType   " & _
              "  if left(ltrim(@sFirstCon),3)='and'   " & _
              "    set @sFirstCon=' Where ' +substring(@sFirstCon,5,len(@sFirstCon))  " & _
              "set @sql='   " & _
              "       insert into ' +@sIntoTable + '   " & _
              "        select JDeptID,JSupClientID,JSecondDeptID,JPeriodOpenAmt=convert(decimal(18,4),0.0),JPeriodOutAmt=convert(decimal(18,4),0.0),JOpenAmt=convert(decimal(18,4),0.0),   " & _
              "            JCurrentInAmt=convert(decimal(18,4),0.0),JCurrentOutAmt=convert(decimal(18,4),0.0),JEndAmt=convert(decimal(18,4),0.0),   " & _
              "            JPeriodEndAmt=sum(JCurrentInAmt-JCurrentOutAmt)   " & _
              "           from VAccPayRecList '+ @sFirstCon +   " & _
              "          ' group by  JDeptID,JSupClientID,JSecondDeptID'   " & _
              "  exec(@sql)   " & _
              "set @sLastPeriodDate=convert(varchar(4),year(@sBeginDate))+'-'+convert(varchar(2),Month(@sBeginDate)) +'-01'  " & _
              "set @sFirstCon =@sParameterCon + ' and JBillDate >=''' + convert(varchar(20),@sLastPeriodDate,101)   " & _
              "        +''' and JBillDate <''' + convert(varchar(20),dateadd(day,1,@sEndDate),101) +'''' +@sBillType   " & _
              "  if left(ltrim(@sFirstCon),3)='and'   " & _
              "    set @sFirstCon=' Where ' +substring(@sFirstCon,5,len(@sFirstCon))  " & _
              "set @sql='   " & _
              "       insert into ' +@sIntoTable + '   " & _
              "        select JDeptID,JSupClientID,JSecondDeptID,JPeriodOpenAmt=convert(decimal(18,4),0.0),JPeriodOutAmt=sum(JCurrentOutAmt) ,JOpenAmt=convert(decimal(18,4),0.0),   " & _
              "            JCurrentInAmt=convert(decimal(18,4),0.0),JCurrentOutAmt=convert(decimal(18,4),0.0),JEndAmt=convert(decimal(18,4),0.0),   " & _
              "            JPeriodEndAmt=convert(decimal(18,4),0.0)   " & _
              "         from VAccPayRecList '+ @sFirstCon +   " & _
              "          ' group by  JDeptID,JSupClientID,JSecondDeptID'   " & _
              "   exec(@sql)   " & _
              " set @sql='   " & _
              "     select '+@sFields+'   " & _
              "     from   " & _
              "        (select a.JDeptID,   " & _
              "           JDeptCode=isnull(TDepartment.JClassCode,''''),   " & _
              "           JDeptName=isnull(TDepartment.JClassName,''''),   " & _
              "           JClassID=isnull(TSupClient.JClassID,0),   " & _
              "           JClassCode=isnull(TBasicSort.JClassCode,''''),   " & _
              "           JClassName=isnull(TBasicSort.JClassName,''''),   " & _
              "           JSecondDeptID,   " & _
              "           JSecondDeptCode=isnull(TSecondDept.JClassCode,''''),   " & _
              "           JSecondDeptName=isnull(TSecondDept.JClassName,''''),   " & _
              "           JSupClientID,   " & _
              "           JFunctionID=isnull(TSupClient.JFunctionID,0),   " & _
              "           JSupClientCode=isnull(TSupClient.JSupClientCode,''''),   " & _
              "           JSupClientName=isnull(TSupClient.JSupClientName,''''),   " & _
              "           JPropertiesID=isnull(JPropertiesID,0),   " & _
              "           JPeriodOpenAmt,   " & _
              "           JOpenAmt,   " & _
              "           JCurrentInAmt,   " & _
              "           JCurrentOutAmt,   " & _
              "           JEndAmt,   " & _
              "           JPeriodEndAmt   " & _
              "        from   " & _
              "           (   " & _
              "           select JDeptID,JSupClientID,JSecondDeptID,JPeriodOpenAmt=case when sum(JPeriodOpenAmt-JPeriodOutAmt)<0 then 0 else sum(JPeriodOpenAmt-JPeriodOutAmt) end ,sum(JOpenAmt) as JOpenAmt,   " & _
              "                  sum(JCurrentInAmt) as JCurrentInAmt,   " & _
              "                  sum(JCurrentOutAmt) as JCurrentOutAmt,JEndAmt=sum(JOpenAmt+JCurrentInAmt-JCurrentOutAmt),   " & _
              "                   JPeriodEndAmt=case when sum(JPeriodOpenAmt-JPeriodOutAmt)<0 then isnull(sum( JOpenAmt+JCurrentInAmt-JCurrentOutAmt),0.0)   " & _
              "                             else isnull(sum(JOpenAmt+JCurrentInAmt-JCurrentOutAmt-JPeriodOpenAmt+JPeriodOutAmt ),0.0) end   " & _
              "          from   " & _
              "            ' + @sIntoTable +'   " & _
              "            group by JDeptID,JSupClientID,JSecondDeptID   " & _
              "          ) as a   " & _
              "        left outer join TDepartment on TDepartment.JID=a.JDeptID   " & _
              "         left outer join TSupClient on TSupClient.JID=a.JSupClientID   " & _
              "         left outer join TDepartment as TSecondDept on TSecondDept.JID=a.JSecondDeptID   " & _
              "         left outer join TBasicSort on TBasicSort.JID=TSupClient.JClassID   " & _
              "            )as b   " & _
              "      ' + @sSelectCon   " & _
              "  exec(@sql)   " & _
              "   exec('if exists(select * from sysobjects where name =''' + @sIntoTable +''')   " & _
              "             drop table ' + @sIntoTable)   "
        PRunTransCmd(sql)

        bExists = PSelectDSWithTrans("sysobjects", " where name = 'CExecGoodsAndMultiUnit'").Tables(0).Rows.Count > 0
        If bExists Then
            sql = " Drop proc CExecGoodsAndMultiUnit"
            PRunTransCmd(sql)
        End If

        sql = " create PROCEDURE CExecGoodsAndMultiUnit( @iJGoodsID int =0)   " & _
              "    AS   " & _
              "    SET NOCOUNT on   " & _
              "   declare @JGoodsID varchar(60)   " & _
              "       declare @JUnit varchar(60)   " & _
              "     declare @JTransRate decimal(18,6)   " & _
              "     declare @TransStr varchar(20)   " & _
              "     declare @MaxTransRate decimal(18,6)   " & _
              "   declare @TmpTransRate decimal(18,6)   " & _
              "   if @iJGoodsID =0   " & vbTab & "begin   " & _
              "      " & vbTab & "        if exists(select * from sysobjects where id=object_id('TAuxMultiUnit'))   " & _
              "     " & vbTab & "        delete  TAuxMultiUnit   " & _
              "  " & vbTab & "        insert into TAuxMultiUnit(JGoodsID,JTransRate,JMultiUnit)   " & _
              " " & vbTab & "        select JID as JGoodsID, JTransRate=1,('1' + JUnit) as JMultUnit from TGoods where JID not in(select JGoodsID from TMultiUnit where jtransrate>0)   " & _
              " " & vbTab & vbTab & "Declare TMultiUnit_Cursor Cursor for   " & _
              "           " & vbTab & "        select JGoodsID,JUnit,JTransRate from VGoodsMultiUnit where jtransrate>0 and JGoodsID in(select JGoodsID from TMultiUnit where JTransRate>0 ) order by JGoodsID,JTransRate desc   " & _
              "     " & vbTab & "        Open TMultiUnit_Cursor   " & _
              "         " & vbTab & "        Fetch Next From TMultiUnit_Cursor into @JGoodsID,@JUnit,@JTransRate   " & _
              "     " & vbTab & "        While @@Fetch_STATUS=0   " & _
              "     " & vbTab & "        begin   " & _
              "   " & vbTab & "        if exists(select * from TAuxMultiUnit where JGoodsID=@JGoodsID)   " & _
              "     " & vbTab & "        " & vbTab & "begin   " & _
              "      " & vbTab & "                Set @TransStr=ltrim(str(@MaxTransRate/@JTransRate,len(@MaxTransRate/@JTransRate),5))   " & _
              "     " & vbTab & "                  begin   " & _
              "                         while right(@TransStr,1)='0'   " & _
              "                                 Set @TransStr=left(@TransStr,len(@TransStr)-1)   " & _
              "                         if right(@TransStr,1)='.'   " & _
              "                                 Set @TransStr=left(@TransStr,len(@TransStr)-1)   " & _
              "                          end " & vbTab & "             " & vbTab & "update TAuxMultiUnit   " & _
              "      " & vbTab & "                  set JMultiUnit=JMultiUnit + '=' + @TransStr + @JUnit   " & _
              "     " & vbTab & "                   where JGoodsID=@JGoodsID   " & _
              "     " & vbTab & "        " & vbTab & "end   " & _
              "      " & vbTab & "        else   " & _
              "     " & vbTab & "        " & vbTab & "begin   " & _
              "      " & vbTab & "                Set @MaxTransRate=@JTransRate   " & _
              "     " & vbTab & "        " & vbTab & "insert into  TAuxMultiUnit  values( @JGoodsID,@JTransRate,'1' + @JUnit)   " & _
              "     " & vbTab & "        " & vbTab & "end   " & _
              "      " & vbTab & "        Fetch Next From TMultiUnit_Cursor into @JGoodsID,@JUnit,@JTransRate   " & _
              "      " & vbTab & "        end   " & _
              "  " & vbTab & "        Close TMultiUnit_Cursor   " & _
              "          " & vbTab & "        Deallocate TMultiUnit_Cursor   " & _
              " " & vbTab & "end   " & _
              "        else   " & _
              "     begin   " & _
              "        delete from TAuxMultiUnit where jGoodsID=@iJGoodsID   " & vbTab & vbTab & "Declare TMultiUnit_Cursor Cursor for   " & _
              "                   select JGoodsID,JUnit,JTransRate from VGoodsMultiUnit where jtransrate>0 and JGoodsID =@iJGoodsID order by JGoodsID,JTransRate desc   " & _
              "             Open TMultiUnit_Cursor   " & _
              "                 Fetch Next From TMultiUnit_Cursor into @JGoodsID,@JUnit,@JTransRate   " & _
              "             While @@Fetch_STATUS=0   " & _
              "             begin   " & _
              "           if exists(select * from TAuxMultiUnit where JGoodsID=@JGoodsID)   " & _
              "             " & vbTab & "begin   " & _
              "                      Set @TransStr=ltrim(str(@MaxTransRate/@JTransRate,len(@MaxTransRate/@JTransRate),5))   " & _
              "                   begin   " & _
              "                  while right(@TransStr,1)='0'   " & _
              "                          Set @TransStr=left(@TransStr,len(@TransStr)-1)   " & _
              "                  if right(@TransStr,1)='.'   " & _
              "                          Set @TransStr=left(@TransStr,len(@TransStr)-1)   " & _
              "                   end   " & _
              "           " & vbTab & "update TAuxMultiUnit   " & _
              "                      set JMultiUnit=JMultiUnit + '=' + @TransStr + @JUnit   " & _
              "                     where JGoodsID=@JGoodsID   " & _
              "             " & vbTab & "end   " & _
              "              else   " & _
              "             " & vbTab & "begin   " & _
              "                      Set @MaxTransRate=@JTransRate   " & _
              "             " & vbTab & "insert into  TAuxMultiUnit  values( @JGoodsID,@JTransRate,'1' + @JUnit)   " & _
              "             " & vbTab & "end   " & _
              "              Fetch Next From TMultiUnit_Cursor into @JGoodsID,@JUnit,@JTransRate   " & _
              "              end   " & _
              "          Close TMultiUnit_Cursor   " & _
              "                  Deallocate TMultiUnit_Cursor   " & _
              "      end  "
        PRunTransCmd(sql)
    End Sub
End Class
