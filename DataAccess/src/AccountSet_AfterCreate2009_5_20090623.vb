Imports System.Data.SqlClient
Partial Public Class AccountSet

        ''' <summary>
        ''' Runs one upgrade step through PRunTransCmd and PSelectDSWithTrans, the same helper pair
        ''' for every statement here. TAuxMultiUnit is recreated and filled before the report
        ''' procedures are created, and each of those procedures left-joins it to add a JMultiUnit
        ''' column.
        ''' </summary>
        Private Sub PAfterCreate2009_5_20090623()


            Dim sSql As String = ""
            ' The batch drops TAuxMultiUnit when any sysobjects row has that name and then always
            ' creates it, so each run starts with an empty table. JMultiunit holds unit text such
            ' as '1' followed by a unit name.
            sSql = "IF EXISTS (SELECT name FROM sysobjects " _
       & "         WHERE name = 'TAuxMultiUnit') " _
       & "      DROP table TAuxMultiUnit " _
       & "       CREATE TABLE TAuxMultiUnit( " _
       & "  JID int IDENTITY(1,1) , " _
       & "   JGoodsID int DEFAULT 0,    " _
       & "  JTransRate decimal(18,6) DEFAULT 0, " _
       & "  JMultiunit varchar(800) DEFAULT ''  "
            sSql = sSql & "  PRIMARY KEY(JID))"
            PRunTransCmd(sSql)
            ' An existence test returns at least one row when an object with that name exists; the
            ' table must be dropped first because CREATE TABLE fails on an existing name, and the
            ' drop discards its rows.
            If PSelectDSWithTrans("sysobjects", " where name = 'TUserStockReport'").Tables(0).Rows.Count > 0 Then
                sSql = " Drop table TUserStockReport"
                PRunTransCmd(sSql)
            End If

            ' Both foreign keys cascade on delete, so removing a user or department also removes
            ' its rows here; the unique constraint allows each user and department pair only once.
            sSql = "CREATE TABLE TUserStockReport(  " _
                    & " JID int IDENTITY(1,1) ,    " _
                    & " JUserID int REFERENCES TUser(JID) ON DELETE CASCADE,    " _
                    & " JDeptID int REFERENCES TDepartment(JID) ON DELETE CASCADE,   " _
                    & " PRIMARY KEY(JID) ,   " _
                    & " Constraint TUserStockReport_JUserReportID    " _
                    & " unique   (JUserID,JDeptID)) "
            PRunTransCmd(sSql)
            ' CREATE PROCEDURE fails when the name already exists, so each procedure below is
            ' dropped first if sysobjects lists it.
            If PSelectDSWithTrans("sysobjects", " where name = 'CExecGoodsAndMultiUnit'").Tables(0).Rows.Count > 0 Then
                sSql = " Drop proc CExecGoodsAndMultiUnit"
                PRunTransCmd(sSql)
            End If
            ' The procedure empties TAuxMultiUnit and gives every goods item with no positive rate
            ' in TMultiUnit one row with rate 1 and text '1' plus its unit. The cursor then reads
            ' only goods that do have positive rates, ordered by goods and by rate, largest first.
            ' For each goods item, the first row finds no existing TAuxMultiUnit row, so it
            ' inserts '1' plus its unit and stores its rate in @MaxTransRate. Each later row
            ' appends '=' followed by the ratio @MaxTransRate/@JTransRate and the unit.
            sSql = "Create PROCEDURE CExecGoodsAndMultiUnit  " _
        & "          AS  " _
        & "          SET NOCOUNT on  " _
        & "              " _
    & "if exists(select * from sysobjects where id=object_id('TAuxMultiUnit'))  " _
    & "  delete  TAuxMultiUnit   " _
    & "  " _
    & "insert into TAuxMultiUnit(JGoodsID,JTransRate,JMultiUnit)  " _
    & "    select JID as JGoodsID, JTransRate=1,('1' + JUnit) as JMultUnit from TGoods where JID not in(select JGoodsID from TMultiUnit where jtransrate>0)  " _
            & "   " _
            & "  declare @JGoodsID varchar(60)  " _
            & "  declare @JUnit varchar(60)  " _
            & "  declare @JTransRate decimal(18,6)  " _
            & "  declare @TransStr varchar(20)  " _
            & "  declare @MaxTransRate decimal(18,6)  " _
            & "    declare @TmpTransRate decimal(18,6)  " _
            & "  Declare TMultiUnit_Cursor Cursor for  " _
            & "      select JGoodsID,JUnit,JTransRate from VGoodsMultiUnit where jtransrate>0 and JGoodsID in(select JGoodsID from TMultiUnit where JTransRate>0 ) order by JGoodsID,JTransRate desc  " _
            & "  Open TMultiUnit_Cursor  " _
            & "      Fetch Next From TMultiUnit_Cursor into @JGoodsID,@JUnit,@JTransRate  " _
           & "    While @@Fetch_STATUS=0  " _
           & "    begin  " _
           & "  if exists(select * from TAuxMultiUnit where JGoodsID=@JGoodsID)  " _
           & "    	begin   " _
           & "           Set @TransStr=ltrim(str(@MaxTransRate/@JTransRate,len(@MaxTransRate/@JTransRate),1))  " _
           & "        if right(@TransStr,1)='0'  " _
           & "           Set @TransStr=left(@TransStr,len(@TransStr)-2)  " _
           & "       	update TAuxMultiUnit  " _
           & "      	set JMultiUnit=JMultiUnit + '=' + @TransStr + @JUnit  " _
           & "     	where JGoodsID=@JGoodsID  " _
           & "    	end  " _
           & "     else  " _
           & "    	begin  " _
           & "           Set @MaxTransRate=@JTransRate  " _
           & "    	insert into  TAuxMultiUnit  values( @JGoodsID,@JTransRate,'1' + @JUnit)  " _
           & "    	end  " _
           & "      Fetch Next From TMultiUnit_Cursor into @JGoodsID,@JUnit,@JTransRate  " _
           & "      end  " _
           & "   Close TMultiUnit_Cursor  " _
           & "       Deallocate TMultiUnit_Cursor "
            ' The ratio is formatted with one decimal, and a trailing '0' removes the last two
            ' characters. For example, rates 12 (box) and 1 (piece) give 12/1 = 12, which formats
            ' as '12.0' and is trimmed to '12', so the result is '1box=12piece'. A ratio of 2.5
            ' stays '2.5'.
            PRunTransCmd(sSql)
            sSql = "Exec CExecGoodsAndMultiUnit "
            ' Runs the fill once inside the transaction. This is the only call that passes the
            ' extra argument 240 to PRunTransCmd.
            PRunTransCmd(sSql, 240)

            If PSelectDSWithTrans("sysobjects", " where name = 'CLocalTranStockListBy1216'").Tables(0).Rows.Count > 0 Then
                sSql = " Drop proc CLocalTranStockListBy1216"
                PRunTransCmd(sSql)
            End If
            ' @sCon is raw filter text pasted after the temp table name in the dynamic select, so
            ' it must start with WHERE or be empty; its default is ' where JStockID=1'.
            ' @iCostMethod 0 reads VLocalTranStockListBy1216, and any other value reads the FIFO
            ' view. The joined rows are copied into a temp table so that the dynamic exec, which
            ' runs in a nested scope, can still read them. The left join keeps goods with no
            ' TAuxMultiUnit row, giving them a null JMultiUnit. Each price is sum(amount)/sum(qty)
            ' rounded to six places, or 0 when the quantities sum to 0. For example, amounts 30
            ' and 20 with quantities 4 and 6 give 50/10 = 5.
            sSql = " create  PROCEDURE CLocalTranStockListBy1216 " _
            & "             ( " _
            & "                    @sCon   varchar(1000)=' where JStockID=1', " _
            & "            @iCostMethod int =0 " _
            & "                        ) " _
            & "               AS" _
            & "	              SET NOCOUNT ON" _
            & "             if @iCostMethod=0 " _
            & "          begin " _
            & "           select *  into #VLocalTranStockListBy1216 " _
            & "          from  " _
            & "          (select VLocalTranStockListBy1216.*,TauxMultiUnit.JMultiUnit from  VLocalTranStockListBy1216 " _
            & "          left outer join TauxMultiUnit on  TauxMultiUnit.JGoodsID=VLocalTranStockListBy1216.JGoodsID " _
            & "          ) as a  " _
            & "               exec('select JDeptCode,JDeptName,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JMultiUnit, " _
            & "          JGridQty=sum(JGridQty),JAuxStockText='''', " _
            & "          JMoveInPrice =case sum(JGridQty) when 0 then 0 else round(sum(JGridAmt)/sum(JGridQty),6) end, " _
            & "          JGridAmt=sum(JGridAmt), " _
            & "          JMoveOutPrice =case sum(JGridQty) when 0 then 0 else round(sum(JOutGridAmt)/sum(JGridQty),6) end, " _
            & "          JOutGridAmt=sum(JOutGridAmt),JDeferenceAmt=sum(JGridAmt)-sum(JOutGridAmt) " _
            & "          from #VLocalTranStockListBy1216  ' + @sCon + ' " _
            & "          group by JDeptCode,JDeptName,JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit,JMultiUnit')" _
            & "          end " _
            & "          else " _
            & "          begin " _
            & "           select *  into #VLocalTranStockListBy1216FIFO " _
            & "          from  " _
            & "          (select VLocalTranStockListBy1216FIFO.*,TauxMultiUnit.JMultiUnit from  VLocalTranStockListBy1216FIFO " _
            & "          left outer join TauxMultiUnit on  TauxMultiUnit.JGoodsID=VLocalTranStockListBy1216FIFO.JGoodsID " _
            & "          ) as a  " _
            & "              exec('select JDeptCode,JDeptName,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JMultiUnit, " _
            & "          JGridQty=sum(JGridQty),JAuxStockText='''', " _
            & "          JMoveInPrice =case sum(JGridQty) when 0 then 0 else round(sum(JGridAmt)/sum(JGridQty),6) end, " _
            & "          JGridAmt=sum(JGridAmt), " _
            & "          JMoveOutPrice =case sum(JGridQty) when 0 then 0 else round(sum(JOutGridAmt)/sum(JGridQty),6) end, " _
            & "          JOutGridAmt=sum(JOutGridAmt),JDeferenceAmt=sum(JGridAmt)-sum(JOutGridAmt) " _
            & "          from #VLocalTranStockListBy1216FIFO  ' + @sCon + ' " _
            & "          group by JDeptCode,JDeptName,JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit,JMultiUnit')" _
                        & "          end  "
            ' Within the exec literal, '''' becomes '' in the executed text, so JAuxStockText is
            ' always an empty string. JDeferenceAmt is the in-amount total minus the out-amount
            ' total.
            PRunTransCmd(sSql)
            If PSelectDSWithTrans("sysobjects", " where name = 'CMoveOutStatus'").Tables(0).Rows.Count > 0 Then
                sSql = " Drop proc CMoveOutStatus"
                PRunTransCmd(sSql)
            End If
            ' Follows the same pattern as the previous procedure. @iCostMethod 0 groups
            ' VMoveIOList and any other value groups VMoveInList; only quantity and amount sums
            ' are returned, with no price columns.
            sSql = " create  PROCEDURE CMoveOutStatus " _
            & "              ( " _
            & "                    @sCon   varchar(1000)=' where JStockID=1', " _
            & "           @iCostMethod int =0 " _
            & "                       ) " _
            & "               AS	" _
            & "             SET NOCOUNT ON " _
            & "             if @iCostMethod=0 " _
            & "          begin " _
            & "           select *  into #VMoveIOList " _
            & "          from  " _
            & "          (select VMoveIOList.*,TAuxMultiUnit.JMultiUnit from  VMoveIOList " _
            & "          left outer join TAuxMultiUnit on  TAuxMultiUnit.JGoodsID=VMoveIOList.JGoodsID " _
            & "          ) as a  " _
            & "           exec('select JDeptCode,JDeptName,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JMultiUnit, " _
            & "          JGridQty=sum(JGridQty),JAuxStockText='''',JGridAmt=sum(JGridAmt) from #VMoveIOList ' + @sCon + ' " _
            & "          group by JDeptCode,JDeptName,JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit,JMultiUnit')" _
            & "          end " _
        & "          else" _
        & "          begin" _
        & "           select *  into #VMoveInList " _
        & "          from  " _
        & "          (select VMoveInList.*,TAuxMultiUnit.JMultiUnit from  VMoveInList " _
        & "          left outer join TAuxMultiUnit on  TAuxMultiUnit.JGoodsID=VMoveInList.JGoodsID " _
        & "          ) as a  " _
        & "           exec('select JDeptCode,JDeptName,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JMultiUnit, " _
        & "          JGridQty=sum(JGridQty),JAuxStockText='''',JGridAmt=sum(JGridAmt) from #VMoveInList ' + @sCon + ' " _
        & "          group by JDeptCode,JDeptName,JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit,JMultiUnit')" _
        & "          end "
            PRunTransCmd(sSql)

            If PSelectDSWithTrans("sysobjects", " where name = 'CMoveInStatus'").Tables(0).Rows.Count > 0 Then
                sSql = " Drop proc CMoveInStatus"
                PRunTransCmd(sSql)
            End If
            ' This procedure takes only @sCon and always reads VMoveInList. JPointSalePrice is
            ' sum(JPointSaleAmt)/sum(JGridQty) and is not rounded. It is 0.0 when the quantity sum
            ' is null or zero; for example, 90 over 3 gives 30.
            sSql = " create  PROCEDURE CMoveInStatus  " _
             & "             (     " _
             & "                   @sCon   varchar(1000)=' where JStockID=1'      " _
             & "                     )       " _
             & "               AS	   " _
             & "             SET NOCOUNT ON           " _
             & "           select *  into #VMoveInList  " _
             & "          from   " _
             & "         (select VMoveInList.*,TAuxMultiUnit.JMultiUnit from  VMoveInList  " _
             & "         left outer join TAuxMultiUnit on  TAuxMultiUnit.JGoodsID=VMoveInList.JGoodsID  " _
             & "          ) as a  " _
             & "         exec('select JDeptCode,JDeptName,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JMultiUnit,JGridQty=sum(JGridQty),  " _
             & "         JAuxStockText='''',JGridAmt=sum(JGridAmt),JPointSalePrice=case when isnull(sum(JGridQty),0)=0 then 0.0  " _
             & "         else sum(JPointSaleAmt)/sum(JGridQty) end,JPointSaleAmt=sum(JPointSaleAmt) " _
             & "          from #VMoveInList ' + @sCon + '  " _
             & "          group by JDeptCode,JDeptName,JGoodsCode,JGoodsID,JGoodsName,JModel,JUnit,JMultiUnit')  "
            PRunTransCmd(sSql)
            If PSelectDSWithTrans("sysobjects", " where name = 'CPurchaseStatus'").Tables(0).Rows.Count > 0 Then
                sSql = " Drop proc CPurchaseStatus"
                PRunTransCmd(sSql)
            End If
            ' The caller supplies the select list, the group-by list and the filter, and all three
            ' are concatenated into one dynamic statement. Every field in @sFields must therefore
            ' be grouped or aggregated. With @iGroupID 1 the temp table includes JMultiUnit. With
            ' any other value VPurchaseStatus is copied without the join, so naming JMultiUnit in
            ' the fields would fail.
            sSql = " create  PROCEDURE CPurchaseStatus   " _
                & "    (    @iGroupID int =1,     " _
                & "    @sFields varchar(300)='JGoodsID,JGoodsCode,JGoodsName' ,     " _
                & "      @sGroupByFields varchar(300)='JGoodsID,JGoodsCode,JGoodsName' ,      " _
                & "    @sCon   varchar(1000)=' where JStockID=1'   " _
                & "      )   " _
                & "   AS	 " _
                & "    SET NOCOUNT ON " _
                & "   if @iGroupID=1  " _
                & " begin " _
                & "select *  into #VPurchaseStatus   " _
                & " from  " _
                & " (select VPurchaseStatus.*,TAuxMultiUnit.JMultiUnit from  VPurchaseStatus " _
                & "   left outer join TAuxMultiUnit on  TAuxMultiUnit.JGoodsID=VPurchaseStatus.JGoodsID  " _
                & ") as a  " _
                & " exec('select '+ @sFields + ' from #VPurchaseStatus '+ @sCon +'  group by ' + @sGroupByFields ) " _
                & "   end " _
                & "   else " _
                & "   begin " _
                & "   select *  into #VPurchaseStatus2 from VPurchaseStatus " _
                & " exec('select ' + @sFields + ' from #VPurchaseStatus2 ' + @sCon + ' group by ' + @sGroupByFields )    " _
                & "  end  "
            ' Creates the procedure; nothing here calls it.
            PRunTransCmd(sSql)
            ' The row is inserted only when function 61811 has no JPointSalePrice entry, so
            ' repeated runs add no duplicate. The values are positional, so they rely on tbodycol
            ' having exactly these nine columns in this order. The field name matches the price
            ' column that CMoveInStatus returns.
            If PSelectDSWithTrans("tbodycol", " where JFunctionID=61811 and JFieldName='JPointSalePrice' ").Tables(0).Rows.Count = 0 Then
                sSql = "insert into tbodycol values(61811,13,'JPointSalePrice','零售价格','',20,0,0,0)"
                PRunTransCmd(sSql)
            End If
        End Sub
    End Class
