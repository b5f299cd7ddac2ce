Partial Public Class AccountSet

    ''' <summary>
    ''' Rebuilds the stock ledger view, the current stock by attribute view and the unit text
    ''' procedure. Each object is dropped if its name exists and then created again, so running this
    ''' step twice leaves the same result.
    ''' </summary>
    Private Sub PAfterCreate2008_2_20081105()
        ' The same SQL variable holds each statement in turn: the drop text when it is needed,
        ' then the create text for each of the three objects.
        Dim SQL As String
        ' The flag is set again before each drop, from a sysobjects row count. It is true when at
        ' least one object of any type has the checked name.
        Dim blnExist As Boolean

        ' The sysobjects lookup matches the name for any object type. The name must therefore
        ' belong only to this view, or the drop below fails.
        blnExist = PSelectDSWithTrans("sysobjects", " where name = 'VStockAccGather'").Tables(0).Rows.Count > 0
        ' On a database where the view does not exist yet, no drop is sent and only the create
        ' below runs.
        If blnExist Then
            ' The drop must come before the create, because the create fails while the name still
            ' exists.
            SQL = " Drop View VStockAccGather"
            PRunTransCmd(SQL)
        End If

        ' The union pairs columns by position, so the columns of VCurStockAcc must keep the order
        ' of the thirteen listed from TStockAccHist. Goods are left joined, so rows with no goods
        ' record keep null goods fields. Rows with no matching department or stock are dropped by
        ' the inner joins.
        SQL = "create View VStockAccGather " & _
              "                  as " & _
              "           select 	TStockAccGather.JYear,TStockAccGather.JMonth,TStockAccGather.JDeptID,  " & _
              "         	JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName, " & _
              "          TStockAccGather.JStockID,JStockName=TStock.JClassname, " & _
              "          TGoods.JClassID,TStockAccGather.JGoodsID,  " & _
              "          TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TGoods.JNoUse, " & _
              "           TStockAccGather.JOpenQty,JOpenAmt=TStockAccGather.JOpenAmt,  " & _
              "           JCurrentInQty=TStockAccGather.JCurrentInQty,JCurrentInAmt=TStockAccGather.JCurrentInAmt,  " & _
              "           JCurrentOutQty=TStockAccGather.JCurrentOutQty,JCurrentOutAmt=TStockAccGather.JCurrentOutAmt,  " & _
              "           JStockQty=TStockAccGather.JStockQty,TStockAccGather.JStockPrice,JStockAmt=TStockAccGather.JStockAmt  " & _
              "           from 	(select JYear,JMonth,JDeptID,JStockID,JGoodsID,JOpenQty,JOpenAmt,JCurrentInQty,JCurrentInAmt,  " & _
              "           		JCurrentOutQty,JCurrentOutAmt,JStockQty,JStockPrice,JStockAmt from TStockAccHist  " & _
              "           		union all  " & _
              "           		select * from VCurStockAcc) as TStockAccGather  " & _
              "           left outer join TGoods on TGoods.JID=TStockAccGather.JGoodsID    " & _
              "      inner join TDepartment on TStockAccGather.JDeptID= TDepartment.JID  " & _
              "        inner join TStock on TStockAccGather.JStockID=TStock.JID  "


        ' A view can only be created when the objects it names exist. TStockAccHist, VCurStockAcc,
        ' TGoods, TDepartment and TStock must all be present before this runs, or the create fails
        ' and the drop above has already removed the old view.
        PRunTransCmd(SQL)

        ' The same lookup as above, now for the attribute stock view. A match on any object type
        ' with this name sets the flag.
        blnExist = PSelectDSWithTrans("sysobjects", " where name = 'VAuxStockDistribut'").Tables(0).Rows.Count > 0
        ' When no object has this name, the drop is skipped and only the create is sent.
        If blnExist Then
            ' This text is sent as a view drop. The check above matches any object type, so this
            ' name must belong only to the view for the drop to succeed.
            SQL = " Drop VIEW VAuxStockDistribut"
            ' The drop must run before the create below, because the create fails while the name
            ' is still in use.
            PRunTransCmd(SQL)
        End If


        ' Opening quantity comes from TStockAccJoin rows. The goods row's own quantity is used
        ' when both attribute IDs are zero or null; otherwise each attribute row's quantity is
        ' used. Current in minus out is added only for bills whose year and month equal the
        ' TSystemPara values.
        SQL = "create View VAuxStockDistribut " & _
              "        	 as select VAuxCurrentStockAcc.JDeptID,VAuxCurrentStockAcc.JStockID,TGoods.JClassID, " & _
              "         VAuxCurrentStockAcc.JGoodsID,TGoods.JGoodsCode,TGoods.JBarCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,  " & _
              "         JSupplierID=TGoods.JSupClientID,TGoods.JSupplyType,TGoods.JSeasonID,TGoods.JBrandID, " & _
              "         TGoods.JSex,TGoods.JPlace,TGoods.JAuxClassID1,TGoods.JAuxClassID2, " & _
              "         VAuxCurrentStockAcc.JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''), " & _
              "         JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),VAuxCurrentStockAcc.JAuxAttID2,TGoods.JUseAuxID, " & _
              "         JStockQty=sum(VAuxCurrentStockAcc.JStockQty),JStockPrice=isnull(VCurCostPrice.JCostPrice,0), " & _
              "         JStockAmt=round(sum(VAuxCurrentStockAcc.JStockQty*isnull(VCurCostPrice.JCostPrice,0)),2), " & _
              "         TGoods.JPointSalePrice,JPointSaleAmt=round(sum(VAuxCurrentStockAcc.JStockQty*TGoods.JPointSalePrice),2) ,          " & _
              "         TGoods.JNouse  " & _
              "         from  " & _
              "            (select JBillType=0,TStockAcc.JDeptID, " & _
              "             TStockAcc.JStockID,TStockAcc.JGoodsID,JAuxAttID1=isnull(TStockAuxAcc.JAuxAttID1,0),  " & _
              "             JAuxAttID2=isnull(TStockAuxAcc.JAuxAttID2,0), " & _
              "             JStockQty=case isnull(TStockAuxAcc.JAuxAttID1,0)+isnull(TStockAuxAcc.JAuxAttID2,0)  " & _
              "             when 0 then TStockAcc.JOpenQty else TStockAuxAcc.JOpenQty end, " & _
              "             JStockAmt=0.0  " & _
              "             from TStockAcc " & _
              "            left outer join TStockAuxAcc on TStockAuxAcc.JYear=TStockAcc.JYear " & _
              "            and TStockAuxAcc.JMonth=TStockAcc.JMonth and TStockAuxAcc.JStockID=TStockAcc.JStockID " & _
              "            and TStockAuxAcc.JGoodsID=TStockAcc.JGoodsID " & _
              "          union all " & _
              "            select JBillType,JDeptID,JStockID,  " & _
              "            JGoodsID,JAuxAttID1,JAuxAttID2,JStockQty=JCurrentInQty-JCurrentOutQty,JStockAmt=0.0 " & _
              "            from VAuxGoodsIOSList " & _
              "            where year(JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
              "            and month(JBillDate)=(select JPara from TSystemPara where JID=41007)) " & _
              "         as VAuxCurrentStockAcc  " & _
              "            left outer join TGoods on TGoods.JID=VAuxCurrentStockAcc.JGoodsID  " & _
              "            left outer join TGoodsAuxAtt as TGoodsAuxAtt1  " & _
              "             on TGoodsAuxAtt1.JID=VAuxCurrentStockAcc.JAuxAttID1 " & _
              "            left outer join VCurCostPrice on VCurCostPrice.JDeptID=VAuxCurrentStockAcc.JDeptID " & _
              "            and VCurCostPrice.JGoodsID=VAuxCurrentStockAcc.JGoodsID  " & _
              "            group by VAuxCurrentStockAcc.JDeptID, " & _
              "            VAuxCurrentStockAcc.JStockID,VAuxCurrentStockAcc.JGoodsID,TGoods.JGoodsCode,TGoods.JBarCode, " & _
              "            TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TGoods.JSupClientID,TGoods.JSupplyType,TGoods.JSeasonID, " & _
              "            TGoods.JBrandID,TGoods.JSex,TGoods.JPlace,TGoods.JAuxClassID1,TGoods.JAuxClassID2,TGoods.JClassID, " & _
              "            VAuxCurrentStockAcc.JAuxAttID1,TGoodsAuxAtt1.JClassCode,TGoodsAuxAtt1.JClassName, " & _
              "            VAuxCurrentStockAcc.JAuxAttID2,TGoods.JUseAuxID,isnull(VCurCostPrice.JCostPrice,0),TGoods.JPointSalePrice,  " & _
              "             TGoods.JNouse  "

        ' Rows are grouped after the union, so opening and current rows with the same department,
        ' stock, goods and attribute pair add into one JStockQty. For example, an opening quantity
        ' of 3 plus current in 4 and out 2 gives 5. With a cost price of 1.5, the amount is
        ' round(5*1.5,2)=7.5. With no VCurCostPrice row, the price is 0 and so is the amount. When
        ' a goods has several TStockAuxAcc rows, the TStockAcc row is repeated once per attribute
        ' row. The CASE adds the two IDs, so IDs 5 and 0 give 5 and the attribute row's quantity
        ' is taken.
        PRunTransCmd(SQL)

        ' The existence check for the procedure follows the same pattern as the two views. The
        ' name is matched in sysobjects regardless of object type.
        blnExist = PSelectDSWithTrans("sysobjects", " where name = 'CAuxMultiUnit'").Tables(0).Rows.Count > 0
        ' When no object of this name exists, the drop is skipped and the create runs alone.
        If blnExist Then
            ' This text is sent as a procedure drop. It relies on the name not being used by
            ' another kind of object.
            SQL = " Drop proc CAuxMultiUnit"
            ' The procedure is dropped only after its existence was confirmed. This keeps a second
            ' run of this step from failing at this point.
            PRunTransCmd(SQL)
        End If

        ' tmpMultiUnit is an ordinary table that is dropped and rebuilt on every call. It only
        ' ever holds the last call's rows. A @CurGoodsID of 0 builds rows for all goods; any other
        ' value builds rows for that goods only.
        SQL = "CREATE PROCEDURE CAuxMultiUnit ( @CurGoodsID int =0 )  " & _
              "AS " & _
              " SET NOCOUNT ON  " & _
              "   " & _
              "if exists(select * from sysobjects where id=object_id('tmpMultiUnit')) " & _
              "  drop table tmpMultiUnit " & _
              "  create table tmpMultiUnit  " & _
              "  ( " & _
              "   jgoodsid int default 0,   " & _
              "   jtransrate decimal(18,6),   " & _
              "   JMultiUnit varchar(800) default '' " & _
              "  )  " & _
              " " & _
              " " & _
              "  declare @JGoodsID varchar(60)    " & _
              "  declare @JUnit varchar(60)  " & _
              "  declare @JTransRate decimal(18,6)  " & _
              "  declare @TransStr varchar(20)  " & _
              "  declare @MaxTransRate decimal(18,6) " & _
              "if @CurGoodsID=0 " & _
              "begin " & _
              " Declare TMultiUnit_Cursor Cursor for " & _
              "        select JGoodsID,JUnit,JTransRate from VGoodsMultiUnit where jtransrate>0 order by JGoodsID,JTransRate desc " & _
              "   Open TMultiUnit_Cursor  " & _
              "     " & _
              "  Fetch Next From TMultiUnit_Cursor into @JGoodsID,@JUnit,@JTransRate  " & _
              "  While @@Fetch_STATUS=0  " & _
              "      begin " & _
              "     if exists(select * from tmpMultiUnit where JGoodsID=@JGoodsID)  " & _
              "  	begin " & _
              "        	Set @TransStr=ltrim(str(@MaxTransRate/@JTransRate,len(@MaxTransRate/@JTransRate),1)) " & _
              "          if right(@TransStr,1)='0' " & _
              "         	Set @TransStr=left(@TransStr,len(@TransStr)-2) " & _
              "    	update tmpMultiUnit      " & _
              "          set JMultiUnit=JMultiUnit + '=' + @TransStr + @JUnit      " & _
              "          where JGoodsID=@JGoodsID  " & _
              "  	end " & _
              "    else  " & _
              "  	begin " & _
              "        	Set @MaxTransRate=@JTransRate  " & _
              "  	insert into  tmpMultiUnit  values( @JGoodsID,@JTransRate,'1' + @JUnit) " & _
              "  	end " & _
              "    Fetch Next From TMultiUnit_Cursor into @JGoodsID,@JUnit,@JTransRate " & _
              "   end  " & _
              "    " & _
              "  Close TMultiUnit_Cursor    " & _
              "    " & _
              "  Deallocate TMultiUnit_Cursor " & _
              "end " & _
              "else " & _
              "begin " & _
              " Declare TMultiUnit_Cursor Cursor for " & _
              "        select JGoodsID,JUnit,JTransRate from VGoodsMultiUnit where JGoodsID=@CurGoodsID and jtransrate>0 order by JGoodsID,JTransRate desc " & _
              "   Open TMultiUnit_Cursor  " & _
              "     " & _
              "  Fetch Next From TMultiUnit_Cursor into @JGoodsID,@JUnit,@JTransRate  " & _
              "  While @@Fetch_STATUS=0  " & _
              "      begin " & _
              "     if exists(select * from tmpMultiUnit where JGoodsID=@JGoodsID)  " & _
              "  	begin " & _
              "        	Set @TransStr=ltrim(str(@MaxTransRate/@JTransRate,len(@MaxTransRate/@JTransRate),1)) " & _
              "          if right(@TransStr,1)='0' " & _
              "         	Set @TransStr=left(@TransStr,len(@TransStr)-2) " & _
              "    	update tmpMultiUnit      " & _
              "          set JMultiUnit=JMultiUnit + '=' + @TransStr + @JUnit      " & _
              "          where JGoodsID=@JGoodsID  " & _
              "  	end " & _
              "    else  " & _
              "  	begin " & _
              "        	Set @MaxTransRate=@JTransRate  " & _
              "  	insert into  tmpMultiUnit  values( @JGoodsID,@JTransRate,'1' + @JUnit) " & _
              "  	end " & _
              "    Fetch Next From TMultiUnit_Cursor into @JGoodsID,@JUnit,@JTransRate " & _
              "   end  " & _
              "    " & _
              "  Close TMultiUnit_Cursor    " & _
              "    " & _
              "  Deallocate TMultiUnit_Cursor " & _
              "end " & _
              " "
        ' The cursor reads each goods' units with the largest rate first. The first row for a
        ' goods inserts '1'+unit and stores its rate as @MaxTransRate. Each later row appends
        ' '='+max/rate+unit. For example, rates box 12, pack 6 and piece 1 give 1box, then 12/6
        ' formatted by str with one decimal is "2.0". Its last character is '0', so two characters
        ' are cut, leaving "2". The final text is "1box=2pack=12piece", while a quotient of 2.5
        ' stays "2.5". The filter jtransrate>0 keeps the divisor from being zero. The two branches
        ' differ only in the cursor's where clause. Anyone reading tmpMultiUnit must call the
        ' procedure first, since each call replaces the table.
        PRunTransCmd(SQL)

    End Sub

End Class
