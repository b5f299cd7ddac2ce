' Upgrades a newly created account database by running schema and data changes, each sent as one
' SQL batch through PRunTransCmd. The three private subs do not depend on each other: the first
' adds a user-to-goods link table and rebuilds a price-adjustment view, the second rebuilds a
' stock quantity and cost procedure, and the third sets one system parameter. Objects that may
' already exist are looked up by name in sysobjects through PSelectDSWithTrans and dropped before
' being recreated, so running a sub again replaces the object instead of failing on a duplicate
' name.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Partial Public Class AccountSet

#Region "建完帐后处理"

    ''' <summary>
    ''' Adds the TUserGoods table only when it is absent, then drops and recreates VPosAdjGrid so
    ''' that its column list matches the text below.
    ''' </summary>
    Private Sub PAfterCreate2009_7_20090720()
        Dim sSQL As String = ""

        ' The not-exists guard makes this batch do nothing on a database that already has the
        ' table; JID is an identity key starting at 1, and both ID columns default to 0 when an
        ' insert leaves them out.
        sSQL = "if not exists(select * from sysobjects where name ='TUserGoods')"
        sSQL = sSQL & " create table TUserGoods (  "
        sSQL = sSQL & " JID int primary key identity(1,1),  "
        sSQL = sSQL & " JUserID int default 0,  "
        sSQL = sSQL & " JGoodsID int default 0"
        sSQL = sSQL & " )  "
        PRunTransCmd(sSQL)


        ' CREATE VIEW fails if the name is taken, so any existing object named VPosAdjGrid is
        ' dropped first; the sysobjects lookup matches by name alone, whatever the object type.
        If PSelectDSWithTrans("sysobjects", " where name = 'VPosAdjGrid'").Tables(0).Rows.Count > 0 Then
            sSQL = " Drop View VPosAdjGrid"

            PRunTransCmd(sSQL)
        End If

        ' Each old price column is paired with its new value for the same price level; the left
        ' outer join keeps every adjustment row, leaving the goods code, name, barcode, model and
        ' unit null when the goods ID has no TGoods row.
        sSQL = "create VIEW  VPosAdjGrid" & _
                "           as select" & _
                "            TPosAdjGrid.JID,TPosAdjGrid.JBillID," & _
                "           TPosAdjGrid.JGoodsID,TGoods.JGoodsCode," & _
                "           TGoods.JGoodsName,TGoods.JBarCode," & _
                "           TGoods.JModel,TGoods.JUnit," & _
                "           TPosAdjGrid.JPointSalePrice," & _
                "           TPosAdjGrid.JNewPointSalePrice," & _
                "           TPosAdjGrid.JSale3Price," & _
                "           TPosAdjGrid.JNewSale3Price," & _
                "          TPosAdjGrid.JSale4Price," & _
                "            TPosAdjGrid.JNewSale4Price," & _
                "          TPosAdjGrid.JSale5Price," & _
                "           TPosAdjGrid.JNewSale5Price," & _
                "          TPosAdjGrid.JSale6Price," & _
                "           TPosAdjGrid.JNewSale6Price," & _
                "          TPosAdjGrid.JSale7Price," & _
                "           TPosAdjGrid.JNewSale7Price," & _
                "           TPosAdjGrid.JWholesalePrice," & _
                "           TPosAdjGrid.JNewWholesalePrice," & _
                "          TPosAdjGrid.JRefCostPrice," & _
                "          TPosAdjGrid.JNewRefCostPrice," & _
                "         " & _
                "         TPosAdjGrid.JMemo," & _
                "           TPosAdjGrid.JOrderID" & _
                "           from TPosAdjGrid" & _
                "           left outer join TGoods on TGoods.JID=TPosAdjGrid.JGoodsID   "

        ' Runs after the drop above, so the view is created fresh with the current column list.
        PRunTransCmd(sSQL)

    End Sub

    ''' <summary>
    ''' Replaces CCoreAuxGoodsStockCost, which returns current-period stock quantity per department,
    ''' stock, goods and two auxiliary attributes, optionally with an average cost price, either as
    ''' a result set or saved into a named table.
    ''' </summary>
    Private Sub PAfterCreate2009_7_20090727()
        Dim sSQL As String = ""


        ' The old procedure is dropped first because CREATE PROC cannot replace an existing one.
        If PSelectDSWithTrans("sysobjects", " where name = 'CCoreAuxGoodsStockCost'").Tables(0).Rows.Count > 0 Then
            sSQL = " Drop proc CCoreAuxGoodsStockCost"
            PRunTransCmd(sSQL)
        End If

        ' Department, stock and goods parameters are comma lists placed straight into IN clauses,
        ' and a value of '' or '0' skips that filter. Each clause starts with ' and', and
        ' right(len-4) strips the first one: with @sDeptID='3' and @sStockID='5', the text ' and
        ' JDeptID in (3) and JStockID in (5)' becomes ' Where  JDeptID in (3) and JStockID in
        ' (5)'. A non-empty @sBuildTable is dropped if present and then filled by SELECT INTO.
        ' With @NeedCost=1, CCostPriceForAvg runs first, and its table (tmp, then the machine
        ' code, then CostPrice) is joined on department and goods, with missing prices giving 0.
        sSQL = "create  proc CCoreAuxGoodsStockCost " & _
               "(@sMachineCode varchar(100)='1',@sDeptID varchar(200)='',@sStockID varchar(200)='', @sGoodsID varchar(500)='',@sBuildTable varchar(50)='',@NeedCost int=1)  " & _
               "       as  " & _
               "set nocount on " & _
               "declare @sBuildTableStr varchar(50)   " & _
               "declare @sCostPriceTable varchar(50)  " & _
               "declare @sSeleCon varchar(8000)   " & _
               "declare @sSQL varchar(8000) " & _
               "  " & _
               "if @sBuildTable<>'' " & _
               "begin   " & _
               "set @sSQL='if exists(select * from sysobjects where name =''' " & _
               "+ @sBuildTable +''')   " & _
               "         drop table ' + @sBuildTable   " & _
               "exec (@sSQL) " & _
               "end " & _
               "if @sBuildTable<>''   " & _
               "set @sBuildTableStr=' into ' +@sBuildTable " & _
               "else   " & _
               "set @sBuildTableStr='' " & _
               "set  @sSeleCon ='' " & _
               "if @sDeptID<>'' and @sDeptID<>'0' " & _
               "set  @sSeleCon =' and JDeptID in (' +@sDeptID +')' " & _
               "if @sStockID<>'' and @sStockID<>'0' " & _
               "set  @sSeleCon =@sSeleCon + ' and JStockID in (' +@sStockID +')' " & _
               "if @sGoodsID<>'' and @sGoodsID<>'0' " & _
               "begin " & _
               " set  @sSeleCon =@sSeleCon + ' and JGoodsID in (' +@sGoodsID +')' " & _
               "end " & _
               "if @sSeleCon<>''  " & _
               "begin    " & _
               "set @sSeleCon=' Where ' +right(@sSeleCon,len(@sSeleCon)-4) " & _
               " end " & _
               "if @NeedCost=1 " & _
               " begin     " & _
               "set @sCostPriceTable='tmp' + @sMachineCode+ 'CostPrice'   " & _
               "    exec CCostPriceForAvg @sMachineCode,@sDeptID,@sGoodsID " & _
               " end " & _
               "set @sSQL ='" & _
               "declare @iyear int  " & _
               vbTab & "declare @imonth int  " & _
               vbTab & " " & _
               vbTab & "select @iyear=jpara from tsystempara where jid=41006 " & _
               vbTab & "select @imonth=jpara from tsystempara where jid=41007 " & _
               vbTab & "select TAuxGoodsStock.JDeptID,TAuxGoodsStock.JStockID,TGoods.JClassID,TAuxGoodsStock.JGoodsID,   " & _
               vbTab & "        TAuxGoodsStock.JAuxAttID1,TAuxGoodsStock.JAuxAttID2,JStockQty=sum(TAuxGoodsStock.JStockQty),TGoods.JNoUse          into #aa   " & _
               vbTab & "from ( " & _
               vbTab & "    select b.JDeptID,b.JStockID,b.JGoodsID,   " & _
               vbTab & "    JAuxAttID1=isnull(g.JAuxAttID1,0),JAuxAttID2=isnull(g.JAuxAttID2,0),   " & _
               vbTab & "    JStockQty=case isnull(g.JGoodsID,0) when 0 then b.JOpenQty    " & _
               vbTab & "    else g.JOpenQty end  " & _
               vbTab & "    from TStockAcc b  " & _
               vbTab & "    left outer join TStockAuxAcc g   " & _
               vbTab & "    on g.JStockID=b.JStockID and g.JGoodsID=b.JGoodsID   " & _
               vbTab & "    and g.JStockID=b.JStockID   " & _
               vbTab & "  union all   " & _
               vbTab & "    select b.JDeptID,b.JStockID,g.JGoodsID,   " & _
               vbTab & "    JAuxAttID1=isnull(x.JAuxAttID1,0),JAuxAttID2=isnull(x.JAuxAttID2,0),   " & _
               vbTab & "    JStockQty= case when b.JBillType in (1101,1102,1103,1104,1299,1106,1108)   " & _
               vbTab & "                    then  " & _
               vbTab & "                         case isnull(x.JGoodsID,0)  " & _
               vbTab & "                         when 0 then g.JGridQty else isnull(x.JAuxQty,0) end  " & _
               vbTab & "                    else  " & _
               vbTab & "                         case isnull(x.JGoodsID,0)  " & _
               vbTab & "                         when 0 then -g.JGridQty else -isnull(x.JAuxQty,0) end  " & _
               vbTab & "               end   " & _
               vbTab & "    from TStockIOBill  b  " & _
               vbTab & "    left outer join TStockIOGrid g on g.JBillID=b.JID   " & _
               vbTab & "    left outer join TStockIOGridAux x on x.JBillID=b.JID and x.JGoodsID=g.JGoodsID   " & _
               vbTab & "    where b.JUseID>=0 and (b.JBillType in (1102,1103,1104,1106,1108,1202,1203,1204,1205,1206,1208)    " & _
               vbTab & "                            or (b.JBillType in (1101,1199,1201,1299) and b.JDeptID    " & _
               vbTab & "                            in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))   " & _
               vbTab & "    and year(b.JBillDate)*100+month(b.JBillDate) in (@iyear*100+@imonth)   " & _
               vbTab & "  union all   " & _
               vbTab & "    select JDeptID=b.JSecondDeptID,JStockID=b.JMoveInStockID,   " & _
               vbTab & "    g.JGoodsID,JAuxAttID1=isnull(x.JAuxAttID1,0),   " & _
               vbTab & "    JAuxAttID2=isnull(x.JAuxAttID2,0),   " & _
               vbTab & "    JStockQty= case isnull(x.JGoodsID,0)  " & _
               vbTab & "                    when 0 then g.JGridQty else isnull(x.JAuxQty,0)   " & _
               vbTab & "               end " & _
               vbTab & "    from TStockIOBill b    " & _
               vbTab & "    left outer join TStockIOGrid g on g.JBillID=b.JID   " & _
               vbTab & "    left outer join TStockIOGridAux x on x.JBillID=b.JID and x.JGoodsID=g.JGoodsID   " & _
               vbTab & "    where b.JBillType =1205 and b.JUseID>=0   " & _
               vbTab & "    and year(b.JBillDate)*100+month(b.JBillDate) in (@iyear*100+@imonth)  " & _
               vbTab & "  union all   " & _
               vbTab & "    select TStock.JDeptID,b.JStockID,g.JGoodsID,   " & _
               vbTab & "    JAuxAttID1=isnull(g.JAuxAttID1,0),JAuxAttID2=isnull(g.JAuxAttID2,0),   " & _
               vbTab & "    JStockQty= -sum(g.JGridQty) " & _
               vbTab & "    from TPosBill b  " & _
               vbTab & "    left outer join TPosGrid g on g.JBillID=b.JID   " & _
               vbTab & "    left outer join TStock on b.JStockID=TStock.JID   " & _
               vbTab & "    where year(b.JBillDate)*100+month(b.JBillDate) in (@iyear*100+@imonth)  " & _
               vbTab & "    group by TStock.JDeptID,b.JStockID,g.JGoodsID,isnull(g.JAuxAttID1,0),isnull(g.JAuxAttID2,0) " & _
               vbTab & "  union all   " & _
               vbTab & "    select TStock.JDeptID,b.JStockID,g.JGoodsID,   " & _
               vbTab & "    JAuxAttID1=isnull(g.JAuxAttID1,0),JAuxAttID2=isnull(g.JAuxAttID2,0),   " & _
               vbTab & "    JStockQty= -sum(g.JGridQty) " & _
               vbTab & "    from TPosBillHist b   " & _
               vbTab & "    left outer join TPosGridHist g on g.JBillID=b.JBillID   " & _
               vbTab & "    left outer join TStock on b.JStockID=TStock.JID   " & _
               vbTab & "    where year(b.JBillDate)*100+month(b.JBillDate) in (@iyear*100+@imonth) " & _
               vbTab & "    group by TStock.JDeptID,b.JStockID,g.JGoodsID,   " & _
               vbTab & "    isnull(g.JAuxAttID1,0),isnull(g.JAuxAttID2,0) " & _
               vbTab & ")   " & _
               vbTab & "as TAuxGoodsStock        " & _
               "  left outer join TGoods on TGoods.JID=TAuxGoodsStock.JGoodsID   " & _
               "'+@sSeleCon +' " & _
               vbTab & "group by TAuxGoodsStock.JDeptID,TAuxGoodsStock.JStockID,TGoods.JClassID,   " & _
               vbTab & "    TAuxGoodsStock.JGoodsID,TAuxGoodsStock.JAuxAttID1,TAuxGoodsStock.JAuxAttID2,TGoods.JNoUse " & _
               "' " & _
               "if @NeedCost=1  " & _
               " begin    " & _
               "   set @sSQL=@sSQL+' select #aa.*,isnull(jcostprice,0) as jcostprice,jcostamt=isnull(#aa.jstockqty*jcostprice,0) '+ @sBuildTableStr +'    " & _
               "        from #aa    " & _
               "        left outer join '+@sCostPriceTable+' on #aa.jdeptid ='+ @sCostPriceTable+'.jdeptid and #aa.jgoodsid ='+@sCostPriceTable+'.jgoodsid '" & _
               "   end else  " & _
               " set @sSQL=@sSQL+' select * '+ @sBuildTableStr +' from #aa'" & _
               " exec (@sSQL) "

        ' Running this only stores the procedure. Its inner query sums, per key, opening
        ' quantities from TStockAcc, using the TStockAuxAcc quantity instead when a matching aux
        ' row exists. It then adds stock bills from the period read from tsystempara 41006 and
        ' 41007, compared as year*100+month. Bills of the listed inbound types add their quantity
        ' and the rest subtract it. Type 1205 is subtracted from its own stock and added again
        ' under JSecondDeptID and JMoveInStockID. POS quantities from current and history bills
        ' are negated. Types 1101, 1199, 1201 and 1299 count only for departments whose TDeptPara
        ' 7007 value is 0.
        PRunTransCmd(sSQL)

    End Sub

    ''' <summary>
    ''' Sets system parameter 41044 to 1500 unconditionally, so running it again leaves the same
    ''' value; if no row has that JID, the update changes nothing.
    ''' </summary>
    Private Sub PAfterCreate2009_7_20090728()
        Dim sSQL As String = ""


        sSQL = "Update TSystempara set JPara=1500 where JID=41044"

        PRunTransCmd(sSQL)
    End Sub


#End Region

#Region "事务中建帐"

#End Region

End Class
