' Applies a set of database changes from private AccountSet methods: each method builds T-SQL text
' and runs it through PRunTransCmd, PSelectDSWithTrans reads rows or checks sysobjects, and
' PUpDateTableByTrans writes an edited DataSet back. The steps insert layout rows into tbodycol
' and topbottom, add and fill a column, fill null conversion rates, store a print template file in
' TPrintStyle, and rebuild two views and a stored procedure. Each object that is rebuilt is first
' looked up by name in sysobjects and dropped in its own command, because SQL Server needs CREATE
' VIEW and CREATE PROC to start their own batch. Within a method the commands run in the written
' order, and later commands depend on earlier ones.
Imports System
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO

Partial Public Class AccountSet


    ''' <summary>
    ''' Adds the column rows for function 61804, then loads the HTKY.frx template into TPrintStyle.
    ''' It creates the 汇通快递单 style when the table is empty and refreshes the stored bytes of every
    ''' matching style.
    ''' </summary>
    Private Sub PAfterCreate2009_5_20090605()
        Dim sSql As String = ""
        ' One batch of INSERT statements separated only by spaces, which SQL Server accepts
        ' without semicolons. Every row uses 61804, and the second value climbs in steps of 10
        ' from 190 to 360 with no row for 220. The inserts give no column list, so they depend on
        ' tbodycol keeping exactly nine columns in this order.
        sSql = "insert tbodycol values(61804,190,'jcurinqty_purch','采购','',20,1,1,0)   " _
            & "insert tbodycol values(61804,200,'jcurinqty_movein','调入','',25,1,1,0)   " _
            & "insert tbodycol values(61804,210,'jcurinqty_overage','盘盈','',20,1,1,0)   " _
            & "insert tbodycol values(61804,230,'jcurinqty_consin','受托','',25,1,1,0)  " _
            & "insert tbodycol values(61804,240,'JCurInQty_Combination','组装','',25,1,1,0)  " _
            & "insert tbodycol values(61804,250,'jcurinqty_dismantle','拆卸','',25,1,1,0)  " _
            & "insert tbodycol values(61804,260,'jcurinqty_2','生产入库','',25,1,1,0)  " _
            & "insert tbodycol values(61804,270,'jcurinqty_3','其他入库','',25,1,1,0)  " _
            & "insert tbodycol values(61804,280,'JCurOutQty_Sale','销售','',25,1,1,0)  " _
            & "insert tbodycol values(61804,290,'JCurOutQty_MoveOut','调出','',25,1,1,0)  " _
            & "insert tbodycol values(61804,300,'JCurOutQty_Shortage','盘亏','',25,1,1,0)  " _
            & "insert tbodycol values(61804,310,'JCurOutQty_LoanOut','委托','',25,1,1,0)  " _
            & "insert tbodycol values(61804,320,'JCurOutQty_Combination','组装','',25,1,1,0)  " _
            & "insert tbodycol values(61804,330,'JCurOutQty_dismantle','拆卸','',25,1,1,0)  " _
            & "insert tbodycol values(61804,340,'JCurOutQty_pointsale','零售','',25,1,1,0)  " _
            & "insert tbodycol values(61804,350,'JCurOutQty_5','领料','',25,1,1,0)  " _
            & "insert tbodycol values(61804,360,'JCurOutQty_6','其他出库','',25,1,1,0)  "
        PRunTransCmd(sSql)

        Dim myDs As System.Data.DataSet
        ' Reads TPrintStyle with column list " * " and an empty third argument, so the loop below
        ' can see existing styles. The same table name and column list go to PUpDateTableByTrans
        ' at the end.
        myDs = PSelectDSWithTrans("TPrintStyle", " * ", "")
        Dim lFrxBytes() As Byte
        Dim lFrxFileStream As System.IO.FileStream
        ' FileMode.Open throws if HTKY.frx is missing from the startup folder. The tbodycol
        ' inserts above have already run by then, but TPrintStyle has not been touched yet.
        lFrxFileStream = New System.IO.FileStream(System.Windows.Forms.Application.StartupPath + "\HTKY.frx", IO.FileMode.Open, IO.FileAccess.Read)
        Dim lFileLength As Integer
        ' FileStream.Length is a Long and is narrowed to Integer here because
        ' BinaryReader.ReadBytes takes an Integer count. A file larger than Integer.MaxValue bytes
        ' would fail this conversion.
        lFileLength = lFrxFileStream.Length
        Dim lFrxReader As System.IO.BinaryReader
        lFrxReader = New System.IO.BinaryReader(lFrxFileStream)
        ' Reads the whole file in one call, so lFrxBytes holds the complete template that is
        ' stored below.
        lFrxBytes = lFrxReader.ReadBytes(lFileLength)
        ' Closing the BinaryReader also closes the stream under it, so the second Close has
        ' nothing left to release.
        lFrxReader.Close()
        lFrxFileStream.Close()
        ' Names the DataTable after the table that PUpDateTableByTrans is told to update.
        myDs.Tables(0).TableName = "TPrintStyle"
        ' Seeds a style only when TPrintStyle has no rows at all. If any style exists, even an
        ' unrelated one, no 汇通快递单 row is added and the loop only refreshes rows that already
        ' match.
        If myDs.Tables(0).Rows.Count = 0 Then
            Dim lNewRow As DataRow
            lNewRow = myDs.Tables(0).NewRow
            lNewRow.Item("JFunctionID") = 1201
            ' Two bracketed groups of semicolon-separated field captions, the sender side first
            ' and then the recipient side. Numbered suffixes such as 省1 and 省2 tell the two sides
            ' apart.
            lNewRow.Item("JField") = "[寄件人;始发地;省1;市1;县(区)1;地址1;单位1;电话1;手机1;年1;月1;日1;时1]" _
            & "[收件人;目的地;省2;市2;县(区)2;地址2;单位2;电话2;手机2]"
            lNewRow.Item("JFormatName") = "汇通快递单"
            lNewRow.Item("JPrintFormat") = lFrxBytes
            lNewRow.Item("JStyleID") = 1
            myDs.Tables(0).Rows.Add(lNewRow)
        End If
        ' Runs for every 1201 waybill row named 汇通快递单, not only the one seeded above. Other
        ' styles keep their layouts.
        For Each dr As DataRow In myDs.Tables(0).Rows
            ' The IsDBNull check has to run before CInt, which would throw on a null JFunctionID.
            ' A null JFormatName turns into an empty string through ToString and does not match. A
            ' row seeded just above also matches and gets the same bytes again.
            If Not IsDBNull(dr("JFunctionID")) AndAlso CInt(dr("JFunctionID")) = 1201 AndAlso dr("JFormatName").ToString() = "汇通快递单" Then
                dr("JPrintFormat") = lFrxBytes
            End If
        Next
        ' Writes the added row and the changed JPrintFormat values back to TPrintStyle.
        Me.PUpDateTableByTrans(myDs, "TPrintStyle", " * ", "")
    End Sub

    ''' <summary>
    ''' Adds a remark column row for function 61104, adds JPreBalanceAmt to tpaycollectbill and sets
    ''' it to zero, inserts balance and total labels into topbottom, and adds a price column row for
    ''' function 61811.
    ''' </summary>
    Private Sub PAfterCreate2009_5_20090610()
        Dim sSql As String = ""
        sSql = "insert into tbodycol values(61104,150,'JMemo','备注','',30,0,1,0)"
        PRunTransCmd(sSql)
        ' The ALTER has to run as its own command before the UPDATE below. SQL Server checks
        ' column names when it compiles a batch, so an UPDATE in the same batch as the ALTER would
        ' fail. The ALTER also fails if the column already exists.
        sSql = " alter table tpaycollectbill add JPreBalanceAmt decimal(18,6) "
        PRunTransCmd(sSql)
        ' The new column allows nulls, so existing rows start as NULL. This sets every existing
        ' row to 0, and later reads of the column see a number on all rows.
        sSql = " update tpaycollectbill set  JPreBalanceAmt=0"
        PRunTransCmd(sSql)

        ' Twelve rows: functions 1501 and 1507 get payment labels (付款) and 1502 and 1508 get
        ' collection labels (收款). 1501 and 1502 use 33, 35 and 37 and 1507 and 1508 use 70, 71 and
        ' 72 for the before-balance, after-balance and total labels. The fifth value is 20, 80 and
        ' 120 in that same order.
        sSql = "insert into topbottom values(1501,33,'付款前余额','付款前余额：',20,40,0,1,'')   " _
            & "insert into topbottom values(1502,33,'收款前余额','收款前余额：',20,40,0,1,'')   " _
            & "insert into topbottom values(1507,70,'付款前余额','付款前余额：',20,40,0,1,'')   " _
            & "insert into topbottom values(1508,70,'收款前余额','收款前余额：',20,40,0,1,'')   " _
            & "insert into topbottom values(1501,35,'付款后余额','付款后余额：',80,40,0,1,'')   " _
            & "insert into topbottom values(1502,35,'收款后余额','收款后余额：',80,40,0,1,'')   " _
            & "insert into topbottom values(1507,71,'付款后余额','付款后余额：',80,40,0,1,'')   " _
            & "insert into topbottom values(1508,71,'收款后余额','收款后余额：',80,40,0,1,'')   " _
            & "insert into topbottom values(1501,37,'本次付款总额','本次付款总额：',120,40,0,1,'')   " _
            & "insert into topbottom values(1502,37,'本次收款总额','本次收款总额：',120,40,0,1,'')   " _
            & "insert into topbottom values(1507,72,'本次付款总额','本次付款总额：',120,40,0,1,'')   " _
            & "insert into topbottom values(1508,72,'本次收款总额','本次收款总额：',120,40,0,1,'')"
        PRunTransCmd(sSql)

        sSql = "insert into tbodycol values(61811,12,'JDeptPrice','机构价格','',20,0,0,0)"
        PRunTransCmd(sSql)

    End Sub

    ''' <summary>
    ''' Fills null JTransRate values in tPosGrid and tPosGridHist. Each UPDATE runs only when the
    ''' column exists, checked through syscolumns joined by object id to sysobjects, so a database
    ''' without the column skips that step instead of failing.
    ''' </summary>
    Private Sub PAfterCreate2009_5_20090620()
        Dim sSql As String
        ' Rows with no multi-unit link (JMultiUnitID = 0) get a rate of 1.
        sSql = "if  exists(select id from syscolumns where name = 'JTransRate' and id = (select id from sysobjects where name = 'tPosGrid')) " _
                & " Update TPosGrid Set JTransRate =1 where JMultiUnitID=0 and JTransRate is Null"
        PRunTransCmd(sSql)

        ' Linked rows take the rate from TMultiUnit. The left join plus isnull falls back to 1
        ' when no TMultiUnit row matches. For example, JMultiUnitID 5 with TMultiUnit JID 5 at
        ' rate 12 gets 12, and a missing JID 5 gives 1. Rows with a negative or null JMultiUnitID
        ' are not touched by either update.
        sSql = "if  exists(select id from syscolumns where name = 'JTransRate' and id = (select id from sysobjects where name = 'tPosGrid')) " _
                & "   update tPosGrid set JTransRate=isnull(TMultiUnit.JTransRate,1) from tposgrid " _
                & "left outer join TMultiUnit on tPosGrid.JMultiUnitID=TMultiUnit.JID " _
                & "where JMultiUnitID>0 and tPosGrid.JTransRate is Null"
        PRunTransCmd(sSql)

        sSql = "if  exists(select id from syscolumns where name = 'JTransRate' and id = (select id from sysobjects where name = 'tPosGridHist')) " _
                & " Update TPosGridHist  Set JTransRate =1 where JMultiUnitID=0 and JTransRate is Null"
        ' The history table gets the same two updates. These two calls pass 300 as an extra
        ' argument, which the tPosGrid calls do not.
        PRunTransCmd(sSql, 300)

        sSql = "if  exists(select id from syscolumns where name = 'JTransRate' and id = (select id from sysobjects where name = 'TPosGridHist')) " _
                & "   update TPosGridHist  set JTransRate=isnull(TMultiUnit.JTransRate,1) from TPosGridHist  " _
                & "left outer join TMultiUnit on TPosGridHist.JMultiUnitID=TMultiUnit.JID " _
                & "where JMultiUnitID>0 and TPosGridHist.JTransRate is Null"
        PRunTransCmd(sSql, 300)
    End Sub

    ''' <summary>
    ''' Rebuilds VSaveCardConsume. A name match in sysobjects of any object type triggers the DROP,
    ''' which runs as its own command before CREATE VIEW.
    ''' </summary>
    Private Sub PAfterCreate2009_5_20090621()
        Dim sSql As String
        If PSelectDSWithTrans("sysobjects", " where name = 'VSaveCardConsume'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VSaveCardConsume"
            PRunTransCmd(sSql)
        End If
        ' Renames TSaveCard columns into employee-style names such as JEmpCode and JEmpName, and
        ' adds constants JDiscRate = 1 and JFillID = 1. JSexName maps 0 to 男 and any other value
        ' to 女. JStateName maps 0, -1, -2 and -3 to fixed labels and any other value to an empty
        ' string. State 1 is 生效 while the end date is today or later and 失效 after that. CONVERT
        ' style 102 gives yyyy.mm.dd text, so comparing the strings follows date order and ignores
        ' the time of day; a card ending yesterday shows 失效.
        sSql = " create view VSaveCardConsume " _
                    & "   as " _
                    & "    SELECT s.JID, s.JSaveCardCode AS JEmpCode, s.JPassword, s.JTele, s.JBirthday, " _
                    & "          s.JSaveCardName AS JEmpName, s.JAddress AS JContractAddress, c.JEndFillAmt, " _
                    & "        CASE s.JCustomSex WHEN 0 THEN '男' ELSE '女' END AS JSexName, " _
                    & "          s.JBeginDate,s.JEndDate,s.JEmail,s.JIdentityCode,s.JOpenAmt, " _
                    & "         c.JInFillAmt,c.JOutFillAmt,d.JClassName as JDeptName,s.JDeptID, " _
                    & "         isnull(m.JEmpCode,0) as JMemCardCode, " _
                    & "         s.JConsumeCount, s.JCustomAmt, s.JEndQty, s.JMemo, 1 AS JDiscRate, 1 AS JFillID, " _
                    & "        s.JStateID, " _
                    & "          CASE s.JStateID WHEN 0 THEN '初始状态' WHEN 1 THEN CASE WHEN CONVERT(char(10), " _
                    & "          s.JEndDate, 102) >= CONVERT(char(10), getdate(), 102) " _
                    & "          THEN '生效' ELSE '失效' END WHEN - 1 THEN '停用' WHEN - 2 THEN '挂失' WHEN - 3 THEN " _
                    & "         '作废' ELSE '' END AS JStateName    FROM TSaveCard s LEFT OUTER JOIN " _
                    & "         VSaveCardFillAmt c ON c.JID = s.JID " _
                    & "         left outer join TDepartment d on d.JID = s.JDeptID " _
                    & "         left outer join TMemberCard m on m.JID = s.JMemCardID "
        PRunTransCmd(sSql)
    End Sub

    Private Sub PAfterCreate2009_5_20090622()
        Dim sSql As String = ""
        ' A name match in sysobjects decides whether the old procedure has to be dropped before it
        ' is created again.
        Dim bHave As Boolean = PSelectDSWithTrans("sysobjects", " where name = 'CCountColorSizeFor61817'").Tables(0).Rows.Count > 0
        If bHave Then
            sSql = " Drop proc CCountColorSizeFor61817"
            PRunTransCmd(sSql)
        End If
        ' The procedure copies stock bills of type 1205 with JUseID >= 0 into #Tmp61817. Quantity
        ' comes from the aux row when there is one, otherwise from the grid row. Amount is
        ' quantity times the VSaleCostPrice cost for the bill's year, month, department and goods,
        ' rounded to 2 places, and it is 0 when no cost row matches. Aux rows join on bill and
        ' goods, so a grid line with several aux rows gives one row for each aux row.
        sSql = "create proc CCountColorSizeFor61817    " _
            & " ( " _
            & "      @iGroupID int =1, " _
            & "      @sCon varchar(1000)=' where JDeptID=1' " _
            & "      )    " _
            & "   as     " _
            & "   declare @AddFields varchar(5000)    " _
            & "   declare @sql varchar(5000)    " _
            & "   set @AddFields=''    " _
            & "   set nocount on    " _
            & "   select * into #Tmp61817 from    " _
            & "   (                        " _
            & "     select Tmp61817Status.JID,Tmp61817Status.JBillDate,Tmp61817Status.JBillCode,Tmp61817Status.JBillType,    " _
            & vbTab & vbTab & "Tmp61817Status.JDeptID,Tmp61817Status.JStockID,Tmp61817Status.JSecondDeptID,Tmp61817Status.JMoveInStockID,   " _
            & vbTab & vbTab & "TGoods.JClassID, Tmp61817Status.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,   " _
            & vbTab & vbTab & "TGoods.JUnit, " _
            & "                   Tmp61817Status.JAuxAttID1,  " _
            & "                   JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''),  " _
            & "                    JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),  " _
            & "                  Tmp61817Status.JAuxAttID2,  " _
            & "               JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''),  " _
            & "                    JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''),  " _
            & "                 TGoods.JSeasonID,  " _
            & "                  JSeasonName=isnull(TClothingSeason.JClassName,''),  " _
            & "                TGoods.JBrandID,JBrandCode = isnull(TBrand.JClassCode,''),JBrandName = isnull(TBrand.JClassName,''),TGoods.JSex, " _
            & "               JGridQty=isnull(Tmp61817Status.JAuxQty,Tmp61817Status.JGridQty), " _
            & "               JGridAmt=round(isnull(Tmp61817Status.JAuxQty,Tmp61817Status.JGridQty)*isnull(VSaleCostPrice.JCostPrice,0),2),  " _
            & "                  Tmp61817Status.JHandleID,    " _
            & vbTab & vbTab & "JHandleName=ISNULL(TEmployee.JEmpName,''),   " _
            & vbTab & vbTab & "Tmp61817Status.JMemo             " _
            & "            from                                  " _
            & vbTab & "(select b.JID,JGridID=g.JID,b.JBillDate,                                " _
            & vbTab & "b.JBillCode,b.JBillType,    " _
            & "                          " & vbTab & "b.JDeptID,b.JSecondDeptID,b.JStockID,b.JMoveInStockID,     " _
            & "                      " & vbTab & "b.JHandleID, b.JSupClientID,    " _
            & "                      " & vbTab & "g.JGoodsID,x.JAuxAttID1, " _
            & "                      x.JAuxAttID2,g.JGridQty,x.JAuxQty,     " _
            & "                      " & vbTab & "g.JGridPrice,g.JGridAmt,JMemo=b.JMemo + space(1) + g.JMemo                               " _
            & vbTab & "from TStockIOBill b                               " _
            & " " & vbTab & "left outer join TStockIOGrid g on b.JID=g.JBillID  " _
            & "       left outer join TStockIOGridAux x on x.JBillID=g.JBillID  " _
            & "           and x.JGoodsID=g.JGoodsID                         " _
            & "     " & vbTab & "where b.JUseID >=0 and b.JBillType in(1205))    " _
            & "               as Tmp61817Status   " _
            & "                            left outer join TGoods on TGoods.JID=Tmp61817Status.JGoodsID   " _
            & "               left outer join TBrand on TGoods.JBrandID = TBrand.JID   " _
            & "                  left outer join TEmployee on TEmployee.JID=Tmp61817Status.JHandleID   " _
            & "                left outer join TClothingSeason  on TClothingSeason.JID=TGoods.JSeasonID   " _
            & "                left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=Tmp61817Status.JAuxAttID1 " _
            & "               left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=Tmp61817Status.JAuxAttID2 " _
            & "               left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(Tmp61817Status.JBillDate) " _
            & "   " & vbTab & "     and VSaleCostPrice.JMonth=month(Tmp61817Status.JBillDate) and VSaleCostPrice.JDeptID=Tmp61817Status.JDeptID " _
            & "   " & vbTab & "     and VSaleCostPrice.JGoodsID=Tmp61817Status.JGoodsID         ) as a  " _
            & " " & vbTab & " " & vbTab _
            & "declare @JID varchar(60)   " _
            & "        set @sql='declare TSize_Cursor Cursor   " _
            & vbTab & "for   " _
            & vbTab & "select JAuxAttID2 from #Tmp61817  " _
            & "  " & vbTab & "left outer join TGoodsAuxAtt   " _
            & "   " & vbTab & "       on TGoodsAuxAtt.JID=#Tmp61817.JAuxAttID2 '  " _
            & " " & vbTab & "+@sCon+ ' and JAuxAttID2>0 group by JAuxAttID2,JAttOrderID   " _
            & vbTab & "order by TGoodsAuxAtt.JAttOrderID ' " _
            & vbTab & "exec(@sql)   " _
            & vbTab & "open TSize_Cursor   " _
            & vbTab & "fetch next from TSize_Cursor   " _
            & vbTab & "into @JID   " _
            & vbTab & "while @@fetch_status=0   " _
            & vbTab & "begin   " _
            & vbTab & "set @AddFields=@AddFields+',JGridQty_' + @JID +   " _
            & vbTab & "'=sum(case when JAuxAttID2='+ @JID + ' then JGridQty else 0 end)'    " _
            & vbTab & "fetch next from  TSize_Cursor into @JID    " _
            & vbTab & "end   " _
            & vbTab & "close TSize_Cursor   " _
            & vbTab & "deallocate TSize_Cursor     " _
            & "      if @iGroupID=1   " _
            & "       begin " _
            & "    set @sql='select JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1,    " _
            & vbTab & "sum(JGridQty) as JGridQty,sum(JGridAmt) as JGridAmt' " _
            & "    " & vbTab & "+ @AddFields + ' from #Tmp61817  ' + @sCon +'    " _
            & vbTab & " group by  JGoodsID,JGoodsCode,    " _
            & vbTab & "JGoodsName,JModel,JUnit,JAuxAttName1' " _
            & vbTab & "exec(@sql)  " _
            & vbTab & " " _
            & "        end " _
            & vbTab & "if @iGroupID=2   " _
            & "       begin " _
            & "    set @sql= 'select JSeasonName,JGoodsID,JGoodsCode, " _
            & "   " _
            & vbTab & "JGoodsName,JModel,JUnit,JAuxAttName1,sum(JGridQty) as JGridQty,sum(JGridAmt) as JGridAmt'" _
            & "   " _
            & " " & vbTab & "+ @AddFields + ' from #Tmp61817  ' + @sCon +'    " & vbTab & "group by  JSeasonName ,JGoodsID,JGoodsCode,    " _
            & vbTab & "JGoodsName,JModel,JUnit,JAuxAttName1' " _
            & vbTab & "exec(@sql)  " _
            & vbTab & "end "
        ' CREATE PROC has to be the first statement of its batch, which is why the DROP above runs
        ' as a separate command.
        PRunTransCmd(sSql)

        ' VAuxSaleStatus is rebuilt the same way: it is dropped first if its name is found in
        ' sysobjects.
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxSaleStatus'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop view VAuxSaleStatus"
            PRunTransCmd(sSql)
        End If
        ' Joins stock bills of types 1201, 1199, 1206 and 1209 with adjustment bills of type 1402
        ' through UNION ALL. When an aux row matches, the line's quantity and amounts are split in
        ' proportion to the aux quantity. For example, JGridAmt 226, JTaxRate 0.13, fee 0,
        ' JGridQty 10 and aux quantity 4 give JSaleAmt round(226/1.13/10*4,2) = 80, JGridAmt 90.40
        ' and JSaleTax 80*0.13 = 10.40. Without aux the same line gives 200, 226 and 26.
        sSql = "Create View VAuxSaleStatus   " _
                    & "     as select  " _
                    & "      TmpSaleStatus.JID,TmpSaleStatus.JGridID,TmpSaleStatus.JBillDate,  " _
                    & "                TmpSaleStatus.JBillCode, TmpSaleStatus.JBillType,TmpSaleStatus.JRedkey,  " _
                    & "                TmpSaleStatus.JDeptID,TmpSaleStatus.JStockID,  " _
                    & "                JStockCode=isnull(TStock.JClassCode,''),  " _
                    & "                JStockName=isnull(TStock.JClassName,''),    " _
                    & "                JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,''), " _
                    & "                 TmpSaleStatus.JSecondDeptID,JSecondDeptCode=isnull(TSecondDepartment.JClassCode,''),  " _
                    & "                 JSecondDeptName=isnull(TSecondDepartment.JClassName,''),  " _
                    & "                 JSecondDeptType=isnull(TSecondDepartment.JDeptType,0),  " _
                    & "                TmpSaleStatus.JHandleID, JHandleCode=isnull(TEmployee.JEmpCode,''),  " _
                    & "                JHandleName=isnull(TEmployee.JEmpName,''), JAreaID=isnull(TSupClient.JAreaID,0),  " _
                    & "                JAreaCode=isnull(TBasicSort.JClassCode,''), JAreaName=isnull(TBasicSort.JClassName,''),  " _
                    & "                JSupClientClassID=isnull(TSupClient.JClassID,0), TmpSaleStatus.JSupClientID, " _
                    & "                JSupClientCode=isnull(TSupClient.JSupClientCode,''),  " _
                    & "                JSupClientName=isnull(TSupClient.JSupClientName,''),TmpSaleStatus.JPurchSaleMethod," _
                    & "            TmpSaleStatus.JGridType,     " _
                    & "                TmpSaleStatus.JMemo,TGoods.JClassID,JClassCode=isnull(TGoodsClass.JClassCode,''),  " _
                    & "                 JClassName=isnull(TGoodsClass.JClassName,''),TmpSaleStatus.JGoodsID,TGoods.JGoodsCode,  " _
                    & "                 TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit, " _
                    & "    TmpSaleStatus.JAuxAttID1,JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''), " _
                    & "    TmpSaleStatus.JAuxAttID2,JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''), " _
                    & "    TGoods.JSeasonID,JSeasonName=isnull(TClothingSeason.JClassName,''),           " _
                    & "         TGoods.JBrandID,JBrandCode = isnull(TBrand.JClassCode,''),JBrandName = isnull(TBrand.JClassName,''),TGoods.JSex, " _
                    & "                 TGoods.JPlace,JSaleQty=TmpSaleStatus.JGridQty,TmpSaleStatus.JSaleAmt,TmpSaleStatus.JSaleTax, " _
                    & "                 TmpSaleStatus.JGridAmt,JClrAmt=round(TmpSaleStatus.JClrPrice*TmpSaleStatus.JGridQty,2), " _
                    & "                 TmpSaleStatus.JCostPrice,JSupplierID=TGoods.JSupClientID,TGoods.JSupplyType, " _
                    & "                 JSupplierCode=case TGoods.JSupplyType when 0 then isnull(TSupplier.JSupClientCode,'')  " _
                    & "                 else isnull(TInSupplier.JClassCode,'') end, " _
                    & "                 JSupplierName=case TGoods.JSupplyType when 0 then  " _
                    & "                 isnull(TSupplier.JSupClientName,'') " _
                    & " else isnull(TInSupplier.JClassName,'') end          from  " _
                    & "      " & vbTab & "(select TStockIOBill.JID,JGridID=TStockIOGrid.JID,TStockIOBill.JBillDate,  " _
                    & "                     " & vbTab & "TStockIOBill.JBillCode,TStockIOBill.JBillType,TStockIOBill.JRedkey,  " _
                    & "                     " & vbTab & "TStockIOBill.JDeptID,TStockIOBill.JSecondDeptID,TStockIOBill.JStockID, " _
                    & "                " & vbTab & "TStockIOBill.JHandleID,TStockIOBill.JSupClientID,TStockIOBill.JPurchSaleMethod,JGridType, " _
                    & "                " & vbTab & "TStockIOBill.JMemo,TStockIOGrid.JGoodsID, " _
                    & "                 JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0),   " _
                    & "  " & vbTab & "JGridQty=case when isnull(TStockIOGridAux.JGoodsID,0)>0     " _
                    & "  " & vbTab & "       then TStockIOGridAux.JAuxQty else TStockIOGrid.JGridQty end,     " _
                    & "                            JSaleAmt=case isnull(TStockIOGridAux.JGoodsID,0) when 0    " _
                    & "       then round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+TStockIOGrid.JSharedFeeAmt    " _
                    & "         else case TStockIOGrid.JGridQty when 0 then 0    " _
                    & "       else round((TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate)+ " _
                    & "         TStockIOGrid.JSharedFeeAmt)/TStockIOGrid.JGridQty *TStockIOGridAux.JAuxQty,2) end end, " _
                    & "   JGridAmt=case isnull(TStockIOGridAux.JGoodsID,0) when 0   " _
                    & "        then TStockIOGrid.JGridAmt+TStockIOGrid.JSharedFeeAmt  " _
                    & "           else case TStockIOGrid.JGridQty when 0 then 0    " _
                    & "       else round((TStockIOGrid.JGridAmt+  " _
                    & "        TStockIOGrid.JSharedFeeAmt)/TStockIOGrid.JGridQty *TStockIOGridAux.JAuxQty,2) " _
                    & "     end end, " _
                    & "   JSaleTax= case isnull(TStockIOGridAux.JGoodsID,0) when 0     " _
                    & "      then round(TStockIOGrid.JGridAmt-TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2) " _
                    & "           else case TStockIOGrid.JGridQty when 0 then 0   " _
                    & "      else round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate)/TStockIOGrid.JGridQty *TStockIOGridAux.JAuxQty,2)*TStockIOGrid.JTaxRate "
        ' The SQL text continues here in the middle of the JSaleTax expression, so neither string
        ' is valid SQL without the other. UNION ALL matches columns by position, so both branches
        ' list the same 23 columns in the same order. The adjustment branch's JSaleQty alias lands
        ' in the JGridQty position, and its value, JGridQty minus itself, is always 0. Adjustment
        ' rows therefore add a JSaleAmt but no quantity, and zeros for the other amounts and
        ' prices.
        sSql = sSql _
         & "end end, " _
                    & "   TStockIOGrid.JClrPrice,TStockIOGrid.JCostPrice    from TStockIOBill  " _
                    & "                     " & vbTab & "left outer join TStockIOGrid on TStockIOBill.JID=TStockIOGrid.JBillID     " _
                    & " " & vbTab & "left outer join TStockIOGridAux on  TStockIOGridAux.JBillID=TStockIOGrid.JBillID     " _
                    & " " & vbTab & "and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID   " _
                    & "                " & vbTab & "where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1201,1199,1206,1209)   union all  " _
                    & "                     " & vbTab & "select TAdjBill.JID,JGridID=TAdjGrid.JID,TAdjBill.JBillDate,TAdjBill.JBillCode, " _
                    & "                     " & vbTab & "TAdjBill.JBillType,JRedkey=0,TAdjBill.JDeptID,JSecondDeptID=0,JStockID=0,TAdjBill.JHandleID, " _
                    & "                     " & vbTab & "TAdjBill.JSupClientID,JPurchSaleMethod=0,JGridType=0,  " _
                    & "           " & vbTab & "TAdjBill.JMemo,TAdjGrid.JGoodsID,JAuxAttID1=0,JAuxAttID2=0, " _
                    & "                      " & vbTab & "JSaleQty=TAdjGrid.JGridQty-TAdjGrid.JGridQty,JSaleAmt=TAdjGrid.JGridAmt, " _
                    & "                     " & vbTab & "JGridAmt=0.0,JSaleTax=0.0,JClrPrice=0.0,JCostPrice=0.0   " _
                    & "       " & vbTab & "from TAdjBill  " _
                    & "                     " & vbTab & "left outer join TAdjGrid on TAdjGrid.JBillID=TAdjBill.JID   " _
                    & "                    " & vbTab & "where TAdjBill.JUseID>=0 and TAdjBill.JBillType=1402)     as TmpSaleStatus " _
                    & "                     left outer join TDepartment on TDepartment.JID=TmpSaleStatus.JDeptID  " _
                    & "                     left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=TmpSaleStatus.JSecondDeptID  " _
                    & "                     left outer join TGoods on TGoods.JID=TmpSaleStatus.JGoodsID " _
                    & "               left outer join TBrand on TGoods.JBrandID = TBrand.JID " _
                    & "                     left outer join TSupClient as TSupplier on TSupplier.JID=TGoods.JSupClientID  " _
                    & "                    left outer join TDepartment as TInSupplier on TInSupplier.JID=TGoods.JSupClientID   " _
                    & "                     left outer join TSupClient on TSupClient.JID=TmpSaleStatus.JSupClientID  " _
                    & "                     left outer join TEmployee on TEmployee.JID=TmpSaleStatus.JHandleID  " _
                    & "                     left outer join TBasicSort on TBasicSort.JID=isnull(TSupClient.JAreaID,0)  " _
                    & "                     left outer join TBasicSort as TGoodsClass on TGoodsClass.JID=TGoods.JClassID " _
                    & "                left outer join TStock as TStock on TStock.JID=TmpSaleStatus.JStockID" _
                    & "     left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=TmpSaleStatus.JAuxAttID1  " _
                    & "     left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=TmpSaleStatus.JAuxAttID2 " _
                    & "    left outer join TClothingSeason  on TClothingSeason.JID=TGoods.JSeasonID  "
        ' Creates the view from the combined text. CREATE VIEW has to be the only statement in its
        ' batch, so it runs apart from the DROP.
        PRunTransCmd(sSql)
    End Sub

End Class
