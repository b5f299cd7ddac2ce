' Changes a database's schema and configuration data in one pass: a single private routine builds
' SQL text in one reused string and sends each statement through PRunTransCmd. It adds columns and
' backfills them, uses PSelectDSWithTrans on sysobjects to drop views that already exist and then
' recreates them, inserts column, page-setup and permission rows keyed by numeric ids, and creates
' three stored procedures that pivot quantities by JAuxAttID2. Order matters. Each ALTER runs
' before the UPDATE that fills the new column, and each DROP VIEW runs before its CREATE VIEW.
' These go in separate commands so that SQL Server compiles each batch against the schema left by
' the one before.
Partial Public Class AccountSet

    ''' <summary>
    ''' Takes no arguments and works only through the database. The views VMembercard,
    ''' VSaleOrderStatus, VAuxSaleOrderStatus, VLocalTranStockList and VLocalTranStockListByFIFO are
    ''' dropped first when present; no other statement checks for existing objects. So the routine
    ''' expects a database that has not yet received these columns, rows, VMemberStat or the three
    ''' procedures. Nothing is wrapped in Try, so an exception from PRunTransCmd or
    ''' PSelectDSWithTrans ends the routine at that step and leaves the later steps unrun.
    ''' </summary>
    Private Sub PAfterCreate2008_2_20081120()
        Dim strSql As String

        ' Adds a nullable integer column with a default. In SQL Server, that default fills only
        ' rows inserted later; rows already in the table get NULL, which the next command handles.
        ' The ALTER has to be a separate command from that UPDATE, because a batch that names a
        ' column the table does not yet have fails to compile.
        strSql = "        alter table TIntegralRealizeBill add JDeptID int default 0  "
        PRunTransCmd(strSql)

        ' Backfills only the rows that existed before the ALTER. After this step, older bills
        ' carry JDeptID 1, while bills inserted later default to 0.
        strSql = "        update TIntegralRealizeBill set JDeptID =1 where JDeptID is null "
        PRunTransCmd(strSql)

        ''VMembercard 
        If PSelectDSWithTrans("sysobjects", " where name = 'VMembercard'").Tables(0).Rows.Count > 0 Then
            ' Runs only when the sysobjects lookup returns at least one row named VMembercard.
            ' CREATE VIEW raises an error if the name is already taken, so the old definition is
            ' removed first and rebuilt below; four more views further down follow the same
            ' drop-then-create pattern.
            strSql = " Drop View VMembercard"
            PRunTransCmd(strSql)
        End If

        ' Builds one row per TMemberCard. Every join is LEFT OUTER, so a card with no class, size,
        ' department, user or POS history still appears. VCustomCard sums TPosBill.JBillAmt per
        ' JCustomID above 0, and the output JCustomAmt is JYearConsumeAmt + JCustomAmt + that sum.
        ' JDiscRate depends on JDiscID: 0 gives the class rate. 2 gives the JDiscount of the
        ' highest TMemCardConsumeDisc threshold (JFunctionID 30060) not above that total, or 1 if
        ' none qualifies. Any other value, NULL included, gives 0. With thresholds 1000 at 0.95
        ' and 5000 at 0.90, a total of 3200 yields 0.95 and a total of 500 yields 1.
        strSql = " create view VMembercard" & _
                "          as" & _
                "          SELECT TMemberCard.JID, TMemberCard.JDeptID, TMemberCard.JEmpCode," & _
                "          TMemberCard.JEmpName, TMemberCard.JTele, TMemberCard.JConsumeCount," & _
                "         TMemberCard.JBirthday, TMemberCard.JEmail," & _
                "          TMemberCard.JCustomAddress, TMemberCard.JIdentityCode," & _
                "          TMemberCard.JSizeID, ISNULL(TGoodsAuxAtt.JClassName, '')" & _
                "          AS JSizeName, TMemberCardClass.JDiscID," & _
                "          CASE TMemberCardClass.JDiscID WHEN 0 THEN '会员折扣' WHEN 1 THEN '会员价' WHEN" & _
                "         2 THEN '消费金额折扣' ELSE '' END AS JDiscName," & _
                "          CASE TMemberCardClass.JDiscID WHEN 0 THEN TMemberCardClass.JDiscRate WHEN" & _
                "         2 THEN isnull ((SELECT TOP 1 JDiscount FROM TMemCardConsumeDisc" & _
                "         WHERE JTotalConsumeAmt <= (TMemberCard.JYearConsumeAmt + TMemberCard.JCustomAmt" & _
                "         + isnull(VCustomCard.JBillAmt, 0.0)) AND JFunctionID = 30060" & _
                "         ORDER BY JTotalConsumeAmt DESC), 1) ELSE 0 END AS JDiscRate," & _
                "          TMemberCard.JCardClassID," & _
                "          TMemberCardClass.JClassCode AS JCardClassCode," & _
                "          TMemberCardClass.JClassName AS JCardClassName," & _
                "          TMemberCard.JYearConsumeAmt + TMemberCard.JCustomAmt + ISNULL(VCustomCard.JBillAmt, 0.0) AS JCustomAmt," & _
                "          CASE TMemberCard.JDeptID WHEN 0 THEN '' ELSE TDepartment.JClassName END AS JDeptName," & _
                "          TMemberCard.JPassword,JCustomSexName = case TMemberCard.JCustomSex when 0 then '男' else '女' end," & _
                "          TMemberCard.JCustomSex,TMemberCard.JInputrID," & _
                "         TMemberCard.JMobileNumber, TMemberCard.JFillID," & _
                "          TMemberCard.JOpenQty, TMemberCard.JOpenFillAmt," & _
                "          TMemberCard.JInFillQty, TMemberCard.JInFillAmt," & _
                "          TMemberCard.JOutFillQty, TMemberCard.JOutFillAmt," & _
                "          TMemberCard.JEndFillAmt, TMemberCard.JCardType," & _
                "          TMemberCard.JBeginDate, TMemberCard.JEndDate," & _
                "          TMemberCard.JStateID, TMemberCard.JBuildDate," & _
                "          TMemberCard.JBuildBatchCode, u.JUserName," & _
                "          TMemberCard.JChkrID, TMemberCard.JChkDate, TMemberCard.JMemo," & _
                "          TMemberCard.JNoUse,  TMemberCard.JEndQty," & _
                "         CASE TMemberCard.JStateID WHEN - 3 THEN '作废' WHEN - 2 THEN '挂失' WHEN - 1 THEN '停用'" & _
                "          WHEN 0 THEN '未使用' WHEN 1 THEN '领用中' WHEN 2 THEN '已发放' WHEN 3 THEN '已使用' END AS JUseState" & _
                "         FROM TMemberCard" & _
                "          LEFT OUTER JOIN TMemberCardClass ON  TMemberCardClass.JID = TMemberCard.JCardClassID" & _
                "         LEFT OUTER JOIN (SELECT JCustomID, JBillAmt = SUM(JBillAmt) FROM TPosBill WHERE JCustomID > 0" & _
                "         GROUP BY JCustomID) VCustomCard ON" & _
                "         VCustomCard.JCustomID = TMemberCard.JID" & _
                "         LEFT OUTER JOIN TGoodsAuxAtt ON" & _
                "         TGoodsAuxAtt.JID = TMemberCard.JSizeID" & _
                "         LEFT OUTER JOIN TDepartment ON TDepartment.JID = TMemberCard.JDeptID" & _
                "         LEFT outer join TUser u ON u.JID= TMemberCard.JInputrID "
        ' Sent as its own command because CREATE VIEW must be the only statement in its batch. In
        ' the view, JCustomSex 0 gets one label and every other value gets the other, NULL
        ' included, since a simple CASE sends NULL to ELSE. JStateID values -3 through 3 each get
        ' a label; any other value gives a NULL JUseState because that CASE has no ELSE. JDeptID 0
        ' gives an empty JDeptName, while a nonzero id with no matching department row gives NULL.
        PRunTransCmd(strSql)

        'VMemberStat
        strSql = "       create view VMemberStat " & _
                 "       as " & _
                 "        select c.JID,c.JEmpCode,c.JEmpName,JCustomSex=case c.JCustomSex when 0 then '男' else '女' end,c.JCardClassID, " & _
                 "       n.JClassName,b.JDeptID,JDepName= TDepartment.JClassName,b.JCustomID,b.JBillDate,b.JConsumeAmt,JIntegralAmt=b.JIntegral, " & _
                 "       u.JUserName,b.JMemo from TMemberconsumebill b " & _
                 "        left outer join TMembercard c on c.JID=b.JCustomID " & _
                 "       left outer join TUser u on u.JID=b.JInputrID " & _
                 "       left outer join TMemberCardClass n on n.JID=c.JCardClassID " & _
                 "       left outer join TDepartment on TDepartment.JID=b.JDeptID "
        ' VMemberStat yields one row per TMemberconsumebill record, joined to its card through
        ' JCustomID. JDepName comes from the bill's department rather than the card's, and
        ' JIntegral is renamed JIntegralAmt. This view is created with no sysobjects check, so the
        ' command requires that no object named VMemberStat exist yet.
        PRunTransCmd(strSql)


        ' Registers nine column rows under id 61980, with the second value rising by 10 from 10 to
        ' 90. The third value is a field name that lines up with a VMemberStat alias, such as
        ' JDepName or JIntegralAmt. Each row then has two identical captions, a number between 15
        ' and 80, and three values of 1.
        strSql = "       insert into tbodycol values(61980,10,'JBillDate','日期','日期',30,1,1,1) " & _
                 "       insert into tbodycol values(61980,20,'JEmpCode','会员卡号','会员卡号',30,1,1,1) " & _
                 "       insert into tbodycol values(61980,30,'JEmpName','姓名','姓名',20,1,1,1) " & _
                 "       insert into tbodycol values(61980,40,'JDepName','消费机构','消费机构',20,1,1,1) " & _
                 "       insert into tbodycol values(61980,50,'JClassName','分类','分类',15,1,1,1) " & _
                 "       insert into tbodycol values(61980,60,'JConsumeAmt','消费金额','消费金额',30,1,1,1) " & _
                 "       insert into tbodycol values(61980,70,'JIntegralAmt','消费积分','消费积分',30,1,1,1) " & _
                 "       insert into tbodycol values(61980,80,'JInputrName','操作员','操作员',20,1,1,1) " & _
                 "       insert into tbodycol values(61980,90,'JMemo','备注','备注',80,1,1,1) "
        ' All nine INSERTs travel in one command. SQL Server accepts consecutive statements in a
        ' batch without separators, so one PRunTransCmd call covers them.
        PRunTransCmd(strSql)


        ' Registers eighteen rows under id 61982. Their field names, such as JCustomSexName,
        ' JCardClassName, JCustomAmt and JUseState, are column aliases computed by VMembercard
        ' above. Positions rise in tens except for 25, which places JCustomSexName between 20 and
        ' 30 without renumbering the rest.
        strSql = "       insert into tbodycol values(61982,10,'JEmpCode','会员卡号','会员卡号',30,1,1,1) " & _
                 "       insert into tbodycol values(61982,20,'JEmpName','姓名','姓名',20,1,1,1) " & _
                 "       insert into tbodycol values(61982,25,'JCustomSexName','性别','性别',10,1,1,1) " & _
                 "       insert into tbodycol values(61982,30,'JBirthday','会员生日','会员生日',25,1,1,1) " & _
                 "       insert into tbodycol values(61982,40,'JTele','电话','电话',20,1,1,1) " & _
                 "       insert into tbodycol values(61982,50,'JEmail','Email','Email',40,1,1,1) " & _
                 "       insert into tbodycol values(61982,60,'JCustomAddress','联系地址','联系地址',40,1,1,1) " & _
                 "       insert into tbodycol values(61982,70,'JCardClassName','分类','分类',15,1,1,1) " & _
                 "       insert into tbodycol values(61982,80,'JDeptName','发卡机构','发卡机构',20,1,1,1) " & _
                 "       insert into tbodycol values(61982,90,'JCustomAmt','消费总额','消费总额',20,1,1,1) " & _
                 "       insert into tbodycol values(61982,100,'JEndQty','总积分','总积分',20,1,1,1) " & _
                 "       insert into tbodycol values(61982,110,'JConsumeCount','消费次数','消费次数',20,1,1,1) " & _
                 "       insert into tbodycol values(61982,120,'JOpenFillAmt','期初总额','期初总额',20,1,1,1) " & _
                 "       insert into tbodycol values(61982,130,'JOpenQty','期初积分','期初积分',20,1,1,1) " & _
                 "       insert into tbodycol values(61982,140,'JUseState','会员状态','会员状态',20,1,1,1) " & _
                 "       insert into tbodycol values(61982,150,'JBuildDate','发卡日期','发卡日期',30,1,1,1) " & _
                 "       insert into tbodycol values(61982,160,'JUserName','操作员','操作员',20,1,1,1) " & _
                 "       insert into tbodycol values(61982,170,'JMemo','备注','备注',80,1,1,1) "
        ' Like the 61980 rows, these rows end in 1,1,1 and repeat the caption twice.
        PRunTransCmd(strSql)


        ' Adds one page-setup row per id, here for 61980 and below for 61982, with identical
        ' values; each row is its own command.
        strSql = "       insert into TPageSetup values(61980,'A4',0,120,120,200,200) "

        PRunTransCmd(strSql)

        strSql = "       insert into TPageSetup values(61982,'A4',0,120,120,200,200) "

        PRunTransCmd(strSql)


        ' Ids 61980 and 61982 each get the same three values, 35060, 35050 and 35051, with a
        ' leading 1. They go once into TUserFunc and once into TUserGroupFunc, so the four
        ' commands from here down keep the two tables in step and must be edited together.
        strSql = "       insert TUserFunc values(1,61980,35060) " & _
                 "       insert TUserFunc values(1,61980,35050) " & _
                 "       insert TUserFunc values(1,61980,35051) "
        PRunTransCmd(strSql)

        ' Same three rows for 61980, written to TUserGroupFunc.
        strSql = "       insert TUserGroupFunc values(1,61980,35060) " & _
                 "       insert TUserGroupFunc values(1,61980,35050) " & _
                 "       insert TUserGroupFunc values(1,61980,35051) "
        PRunTransCmd(strSql)

        ' Same three values as for 61980, now for 61982 in TUserFunc.
        strSql = "       insert TUserFunc values(1,61982,35060) " & _
                 "       insert TUserFunc values(1,61982,35050) " & _
                 "       insert TUserFunc values(1,61982,35051) "
        PRunTransCmd(strSql)


        ' Matching TUserGroupFunc rows for 61982, completing the pairs started above.
        strSql = "       insert TUserGroupFunc values(1,61982,35060) " & _
                 "       insert TUserGroupFunc values(1,61982,35050) " & _
                 "       insert TUserGroupFunc values(1,61982,35051) "
        PRunTransCmd(strSql)


        ' Adds JPriceAttID to both tposgrid and TPosGridHist in one command, keeping the two
        ' tables' column lists alike. As with JDeptID above, existing rows receive NULL rather
        ' than the default. The backfill must come in a later batch because it names the new
        ' column.
        strSql = " alter table tposgrid  add JPriceAttID int default 0  alter table TPosGridHist  add JPriceAttID int default 0 "
        PRunTransCmd(strSql)


        ' Sets the pre-existing NULLs to 0, so old rows end up with the same value the default
        ' gives new rows. The JDeptID backfill, by contrast, uses 1 where its default is 0.
        strSql = "update tposgrid set JPriceAttID=0 where JPriceAttID is null update TPosGridHist set JPriceAttID=0 where JPriceAttID is null "


        PRunTransCmd(strSql)

        ' One more column row for id 61901, at position 126, with an empty second caption and
        ' trailing 0,0,0 instead of the 1,1,1 used above.
        strSql = "insert into tbodycol values(61901,126,'JUserCode','收款员编号','',25,0,0,0) "

        PRunTransCmd(strSql)

        ' Creates a procedure whose staging query copies sale order lines of bill types 1301 and
        ' 1302, with JUseID of 0 or more, into #SaleOrderStatus, one row per TOrderGridAux entry
        ' matched on bill and goods. @sCon is pasted as raw text after FROM in every dynamic
        ' query, and in the cursor query it is followed directly by ' and JAuxAttID2>0'. So when
        ' @sCon is not empty it must start with WHERE, as the default ' where JDeptID=1' does.
        ' @iGroupID 1 groups by customer and goods, and 2 by season and goods, each also by
        ' JAuxAttName1; any other value returns no result set.
        strSql = "create proc CCountColorSizeFor61315 ( @iGroupID int =1, @sCon varchar(1000)=' where JDeptID=1' ) as " & _
        " declare @AddFields varchar(5000) set @AddFields='' set nocount on select * into #SaleOrderStatus from (  select" & _
          "                  TmpSaleOrderStatus.JID,TmpSaleOrderStatus.JGridID,TmpSaleOrderStatus.JBillDate," & _
          "                          TmpSaleOrderStatus.JBillCode, TmpSaleOrderStatus.JBillType," & _
          "                          TmpSaleOrderStatus.JDeptID," & _
          "             TmpSaleOrderStatus.JStockID," & _
          "                          JStockCode=isnull(TStock.JClassCode,'')," & _
          "                          JStockName=isnull(TStock.JClassName,'')," & _
          "                             JDeptCode=isnull(TDepartment.JClassCode,'')," & _
          "             JDeptName=isnull(TDepartment.JClassName,'')," & _
          "                           TmpSaleOrderStatus.JSecondDeptID," & _
          "             JSecondDeptCode=isnull(TSecondDepartment.JClassCode,'')," & _
          "                           JSecondDeptName=isnull(TSecondDepartment.JClassName,'')," & _
          "                           JSecondDeptType=isnull(TSecondDepartment.JDeptType,0)," & _
          "                          TmpSaleOrderStatus.JHandleID," & _
          "              JHandleCode=isnull(TEmployee.JEmpCode,'')," & _
          "                          JHandleName=isnull(TEmployee.JEmpName,'')," & _
          "              JAreaID=isnull(TSupClient.JAreaID,0)," & _
          "                          JAreaCode=isnull(TBasicSort.JClassCode,'')," & _
          "              JAreaName=isnull(TBasicSort.JClassName,'')," & _
          "                          JSupClientClassID=isnull(TSupClient.JClassID,0)," & _
          "              TmpSaleOrderStatus.JSupClientID," & _
          "                          JSupClientCode=isnull(TSupClient.JSupClientCode,'')," & _
          "                           JSupClientName=isnull(TSupClient.JSupClientName,'')," & _
          "                               TmpSaleOrderStatus.JMemo," & _
          "             TGoods.JClassID," & _
          "             JClassCode=isnull(TGoodsClass.JClassCode,'')," & _
          "                           JClassName=isnull(TGoodsClass.JClassName,'')," & _
          "             TmpSaleOrderStatus.JGoodsID," & _
          "             TGoods.JGoodsCode," & _
          "                           TGoods.JGoodsName," & _
          "             TGoods.JModel," & _
          "              TGoods.JUnit," & _
          "             TmpSaleOrderStatus.JAuxAttID1," & _
          "              JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,'')," & _
          "                JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,'')," & _
          "              TmpSaleOrderStatus.JAuxAttID2,TGoods.JSeasonID," & _
          "              JSeasonName=isnull(TClothingSeason.JClassName,'')," & _
          "             TGoods.JBrandID,JBrandCode = isnull(TBrand.JClassCode,''),JBrandName = isnull(TBrand.JClassName,''),TGoods.JSex," & _
          "                           TGoods.JPlace," & _
          "             JOrderQty=TmpSaleOrderStatus.JAuxQty," & _
          "             JOrderPrice=TmpSaleOrderStatus.JGridPrice," & _
          "                           TmpSaleOrderStatus.JTaxOrderPrice," & _
          "             TmpSaleOrderStatus.JTaxRate,JDiscRate," & _
          "              JGridAmt=TmpSaleOrderStatus.JAuxQty*TmpSaleOrderStatus.JTaxOrderPrice*TmpSaleOrderStatus.JDiscRate ," & _
          "              JSupplierID=TGoods.JSupClientID,TGoods.JSupplyType," & _
          "                           JSupplierCode=case TGoods.JSupplyType when 0 then isnull(TSupplier.JSupClientCode,'')" & _
          "                            else isnull(TInSupplier.JClassCode,'') end, JSupplierName=case TGoods.JSupplyType when 0 then" & _
          "                           isnull(TSupplier.JSupClientName,'')  else isnull(TInSupplier.JClassName,'') end" & _
          "         from" & _
          "                           " & vbTab & "(select TOrderBill.JID,JGridID=TOrderGrid.JID,TOrderBill.JBillDate," & _
          "                          " & vbTab & "TOrderBill.JBillCode,TOrderBill.JBillType," & _
          "                        " & vbTab & "TOrderBill.JDeptID,TOrderBill.JSecondDeptID,TOrderBill.JStockID," & _
          "                     " & vbTab & "TOrderBill.JHandleID,     TOrderBill.JSupClientID," & _
          "                    " & vbTab & "TOrderBill.JMemo,TOrderGrid.JGoodsID,TOrderGridAux.JAuxAttID1," & _
          "                 TOrderGridAux.JAuxAttID2,TOrderGrid.JGridQty,TOrderGridAux.JAuxQty," & _
          "                     " & vbTab & "TOrderGrid.JGridPrice,JTaxOrderPrice=case TOrderGrid.JTaxRate" & _
          "                   when 0 then TOrderGrid.JGridPrice else TOrderGrid.JGridPrice * (1+TOrderGrid.JTaxRate) end," & _
          "                 TOrderGrid.JTaxRate,TOrderGrid.JDiscRate,TOrderGrid.JGridAmt" & _
          "                         " & vbTab & "from TOrderBill" & _
          "                           " & vbTab & "left outer join TOrderGrid on TOrderBill.JID=TOrderGrid.JBillID" & _
          "                  left outer join TOrderGridAux on TOrderGridAux.JBillID=TOrderGrid.JBillID" & _
          "                       and TOrderGridAux.JGoodsID=TOrderGrid.JGoodsID" & _
          "                          " & vbTab & "where TOrderBill.JUseID>=0 and TOrderBill.JBillType in(1301,1302) )" & _
          "                    as TmpSaleOrderStatus" & _
          "                          left outer join TDepartment on TDepartment.JID=TmpSaleOrderStatus.JDeptID" & _
          "                           left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=TmpSaleOrderStatus.JSecondDeptID" & _
          "                           left outer join TGoods on TGoods.JID=TmpSaleOrderStatus.JGoodsID" & _
          "                    left outer join TBrand on TGoods.JBrandID = TBrand.JID" & _
          "                          left outer join TSupClient as TSupplier on TSupplier.JID=TGoods.JSupClientID" & _
          "                         left outer join TDepartment as TInSupplier on TInSupplier.JID=TGoods.JSupClientID" & _
          "                          left outer join TSupClient on TSupClient.JID=TmpSaleOrderStatus.JSupClientID" & _
          "                           left outer join TEmployee on TEmployee.JID=TmpSaleOrderStatus.JHandleID" & _
          "                           left outer join TBasicSort on TBasicSort.JID=isnull(TSupClient.JAreaID,0)" & _
          "                           left outer join TBasicSort as TGoodsClass on TGoodsClass.JID=TGoods.JClassID" & _
          "                      left outer join TStock as TStock on TStock.JID=TmpSaleOrderStatus.JStockID" & _
          "             left outer join TClothingSeason  on TClothingSeason.JID=TGoods.JSeasonID" & _
          "           left outer join TGoodsAuxAtt as TGoodsAuxAtt1" & _
          "                on TGoodsAuxAtt1.JID=TmpSaleOrderStatus.JAuxAttID1" & _
          "          ) as a " & _
         "declare @JID varchar(60) " & _
          "exec('declare TSize_Cursor Cursor for " & _
          "select JAuxAttID2 from #SaleOrderStatus " & _
          "  left outer join TGoodsAuxAtt " & _
          "              on TGoodsAuxAtt.JID=#SaleOrderStatus.JAuxAttID2" & _
          " ' +@sCon+ ' and JAuxAttID2>0 group by JAuxAttID2,JAttOrderID  order by TGoodsAuxAtt.JAttOrderID ')" & _
          " open TSize_Cursor fetch next from TSize_Cursor into @JID" & _
          " while @@fetch_status=0" & _
          " begin " & _
          " set @AddFields=@AddFields+',JOrderQty_' + @JID +  " & _
          " '=sum(case when JAuxAttID2='+ @JID + ' then JOrderQty else 0 end)'  " & _
          " fetch next from  TSize_Cursor into @JID " & _
          " end" & _
          " close TSize_Cursor" & _
          " deallocate TSize_Cursor" & _
          " if @iGroupID=1  exec('select JSupClientID ,JSupClientCode, " & _
          "JSupClientName ,  " & _
          "JGoodsID,JGoodsCode,  " & _
          "JGoodsName,JModel,JUnit,JAuxAttName1,sum(JOrderQty) as JOrderQty,sum(JGridAmt) as JGridAmt'  " & _
          "+ @AddFields + ' from #SaleOrderStatus  ' + @sCon +'  group by   " & _
          "JSupClientID, JSupClientCode, JSupClientName  ,  " & _
          "JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1')" & _
          " else   if @iGroupID=2   " & _
          "exec('select JSeasonName,JGoodsID,JGoodsCode,  " & _
          "JGoodsName,JModel,JUnit,JAuxAttName1,sum(JOrderQty) as JOrderQty,sum(JGridAmt) as JGridAmt'  " & _
          "+ @AddFields + ' from #SaleOrderStatus  ' + @sCon +'  group by  JSeasonName ,JGoodsID,JGoodsCode,  " & _
          "JGoodsName,JModel,JUnit,JAuxAttName1') "


        ' After staging, a cursor walks the distinct JAuxAttID2 values above 0 that pass @sCon,
        ' ordered by TGoodsAuxAtt.JAttOrderID, which is why JAttOrderID also sits in the GROUP BY.
        ' Each fetched id is turned into text through the varchar @JID and adds one pivot column
        ' to @AddFields. For example, ids 5 and 8 give ',JOrderQty_5=sum(case when JAuxAttID2=5
        ' then JOrderQty else 0 end),JOrderQty_8=...'. The cursor is declared inside exec but
        ' opened, fetched and deallocated outside it, which works only while cursors default to
        ' global scope.
        PRunTransCmd(strSql)

        ' Creates the same kind of pivot procedure over TStockIOBill rows of bill type 1102 with
        ' JUseID of 0 or more, staged in #VMoveInList. The inner join to TDepartment drops bills
        ' whose JDeptID matches no department. JSaleQty takes the TStockIOGridAux quantity when an
        ' aux row matched (its JGoodsID is above 0) and the grid quantity otherwise. JSaleAmt
        ' strips tax and rounds: price 117, quantity 2 and JTaxRate 0.17 give round(234 / 1.17, 2)
        ' = 200.00.
        strSql = "create proc CCountColorSizeFor1102 ( @iGroupID int =1, @sCon varchar(1000)=' where JDeptID=1' ) as " & _
        "declare @AddFields varchar(5000) " & _
        "set @AddFields='' " & _
        "set nocount on " & _
        "select * into #VMoveInList from " & _
        " (   select" & _
        "                   TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode," & _
        "                     " & vbTab & "TStockIOBill.JDeptID,JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName," & _
        "                    " & vbTab & "TStockIOBill.JStockID,TStockIOBill.JSupClientID," & _
        "                    " & vbTab & "TStockIOBill.JHandleID,TStockIOBill.JOperType,TGoods.JClassID," & _
        "                         " & vbTab & "TStockIOGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName," & _
        "                    " & vbTab & "TGoods.JModel,TGoods.JUnit," & _
        "                 JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0)," & _
        "                JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,'')," & _
        "                JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,'')," & _
        " " & vbTab & "       JSaleQty=case when isnull(TStockIOGridAux.JGoodsID,0)>0" & _
        "          " & vbTab & "       then TStockIOGridAux.JAuxQty else TStockIOGrid.JGridQty end," & _
        "            " & vbTab & "JSaleAmt=round((TStockIOGrid.JGridPrice*(case when isnull(TStockIOGridAux.JGoodsID,0)>0 then" & _
        "          " & vbTab & "            TStockIOGridAux.JAuxQty else TStockIOGrid.JGridQty end))/(1+TStockIOGrid.JTaxRate),2)," & _
        "                 JSupClientCode=isnull(TSupClient.JSupClientCode,'')," & _
        "                              JSupClientName=isnull(TSupClient.JSupClientName,'')," & _
        "                JSeasonName=isnull(TClothingSeason.JClassName,'')," & _
        "                    JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end," & _
        "                         " & vbTab & "JGridAmt=TStockIOGrid.JGridAmt," & _
        "                      TStockIOGrid.JPointSalePrice," & _
        "                      JPointSaleAmt=TStockIOGrid.JPointSalePrice * (case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end)," & _
        "                         " & vbTab & "TStockIOBill.JMemo,JSummary=isnull('['+TSupClient.JSupClientName+']','')+TStockIOBill.JMemo" & _
        "                                    from " & vbTab & "TStockIOBill" & _
        "                                  left outer join   TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" & _
        "                            " & vbTab & "    left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID" & _
        "                          " & vbTab & "    left outer join TSupClient on TSupClient.JID=TStockIOBill.JSupClientID" & _
        "                     " & vbTab & "    inner join TDepartment on TStockIOBill.JDeptID =  TDepartment.JID" & _
        "                           left outer join   TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOGrid.JBillID" & _
        "                                   and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID" & _
        "                     left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=TStockIOGridAux.JAuxAttID1" & _
        "                        left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=TStockIOGridAux.JAuxAttID2" & _
        "                       left outer join TClothingSeason  on TClothingSeason.JID=TGoods.JSeasonID" & _
        "              where TStockIOBill.JBillType =1102 and TStockIOBill.JUseID>=0" & _
        "    ) as a " & _
        "declare @JID varchar(60) " & _
        " exec('Declare TSize_Cursor Cursor for" & _
        "                select JAuxAttID2 from #VMoveInList" & _
        "           left outer join TGoodsAuxAtt" & _
        "               on TGoodsAuxAtt.JID=#VMoveInList.JAuxAttID2" & _
        "        '+ @sCon +'and JAuxAttID2>0  group by JAuxAttID2,JAttOrderID  order by TGoodsAuxAtt.JAttOrderID ') " & _
        " open TSize_Cursor fetch  next From TSize_Cursor into @JID " & _
        "while @@fetch_status=0 " & _
        "   begin" & _
        "         SET @AddFields=@AddFields + ',JQty_' + @JID +" & _
        "            '=sum(case when JAuxAttID2='+ @JID + ' then JSaleQty else 0 end)'" & _
        "         Fetch Next From TSize_Cursor into @JID" & _
        "        end" & _
        "     Close TSize_Cursor" & _
        "       Deallocate TSize_Cursor" & _
        "         if @iGroupID=1" & _
        "         exec('select JSupClientID ,JSupClientCode, JSupClientName ," & _
        "         JGoodsID,JGoodsCode," & _
        "         JGoodsName,JModel,JUnit,JAuxAttName1,sum(JSaleQty) as JSaleQty,sum(JSaleAmt) as JSaleAmt'" & _
        "         + @AddFields + ' from #VMoveInList  ' + @sCon +'" & _
        "         group by   JSupClientID, JSupClientCode, JSupClientName ," & _
        "         JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1')" & _
        "         else" & _
        "          if @iGroupID=2" & _
        "         exec('select JSeasonName,JGoodsID,JGoodsCode," & _
        "         JGoodsName,JModel,JUnit,JAuxAttName1,sum(JSaleQty) as JSaleQty,sum(JSaleAmt) as JSaleAmt'" & _
        "         + @AddFields + ' from #VMoveInList  ' + @sCon +'" & _
        "          group by  JSeasonName,JGoodsID,JGoodsCode," & _
        "         JGoodsName,JModel,JUnit,JAuxAttName1')" & _
        "         else" & _
        "          if @iGroupID=3" & _
        "        exec('select JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1," & _
        "         sum(JSaleQty) as JSaleQty,sum(JSaleAmt) as JSaleAmt'" & _
        "         + @AddFields + ' from #VMoveInList  ' + @sCon +'" & _
        "          group by  JGoodsID,JGoodsCode," & _
        "         JGoodsName,JModel,JUnit,JAuxAttName1')  "
        ' Pivot columns here are named JQty_<id> and sum JSaleQty. @iGroupID 1 groups by customer
        ' and goods, 2 by season and goods, and 3 by goods alone, each also by JAuxAttName1. So a
        ' goods item yields one row per JAuxAttName1 value, with its JAuxAttID2 quantities spread
        ' across the pivot columns. Any other @iGroupID returns no result set.
        PRunTransCmd(strSql)

        ' Creates the same pivot procedure for bill type 1202, staged in #VMoveIOList. Here
        ' TStockIOGrid is replaced by a derived table that converts multi-unit lines to base
        ' units. With JMultiUnitID above 0, JGridQty 2 and JTransRate 12 become 24, and JGridPrice
        ' 240 becomes 20; the price division is skipped when JTransRate is 0. The aux join matches
        ' on bill id and goods id, as in the 1102 procedure.
        strSql = "create proc CCountColorSizeFor1202 ( @iGroupID int =1, @sCon varchar(1000)=' where JDeptID=1' ) as " & _
        "declare @AddFields varchar(5000) " & _
        "set @AddFields='' " & _
        "set nocount on " & _
        "select * into #VMoveIOList from " & _
        " (select " & vbTab & "         TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode," & _
        "             " & vbTab & "TStockIOBill.JDeptID,JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName," & _
        "           " & vbTab & "TStockIOBill.JStockID,TStockIOBill.JSupClientID," & _
        "           " & vbTab & "TStockIOBill.JHandleID,TStockIOBill.JOperType,TGoods.JClassID," & _
        "             " & vbTab & "TStockIOGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName," & _
        "           " & vbTab & "TGoods.JModel,TGoods.JUnit," & _
        "                 JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0)," & _
        "         JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0)," & _
        "         JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,'')," & _
        "         JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,'')," & _
        "        JSaleQty=case when isnull(TStockIOGridAux.JGoodsID,0)>0" & _
        "          " & vbTab & "       then TStockIOGridAux.JAuxQty else TStockIOGrid.JGridQty end," & _
        "           JSaleAmt=round((TStockIOGrid.JGridPrice*(case when isnull(TStockIOGridAux.JGoodsID,0)>0 then" & _
        "          " & vbTab & "         TStockIOGridAux.JAuxQty else TStockIOGrid.JGridQty end))/(1+TStockIOGrid.JTaxRate),2)," & _
        "          JSupClientCode=isnull(TSupClient.JSupClientCode,'')," & _
        "                       JSupClientName=isnull(TSupClient.JSupClientName,'')," & _
        "         JSeasonName=isnull(TClothingSeason.JClassName,'')," & _
        "             TStockIOGrid.JGridQty," & _
        "             " & vbTab & "JGridAmt=case JBillType when 1102 then TStockIOGrid.JGridAmt when 1202" & _
        "              " & vbTab & "then round(TStockIOGrid.JGridQty*isnull(VSaleCostPrice.JCostPrice,0),2) end," & _
        "             " & vbTab & "TStockIOBill.JMemo,JSummary=isnull('['+TSupClient.JSupClientName+']','')+TStockIOBill.JMemo" & _
        "             from " & vbTab & "TStockIOBill" & _
        "                 left outer join" & _
        "                 (select JID, JBillID, JGoodsID," & _
        "          " & vbTab & "JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt," & _
        "          " & vbTab & "JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ," & _
        "          " & vbTab & "JOldPrice, JCostPrice, JTaxRate," & _
        "          " & vbTab & "JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten," & _
        "          " & vbTab & "JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice," & _
        "          " & vbTab & "JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid)" & _
        "                 as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" & _
        "                       " & vbTab & "left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID" & _
        "             " & vbTab & "left outer join TSupClient on TSupClient.JID=TStockIOBill.JSupClientID" & _
        "             " & vbTab & "left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)" & _
        "             " & vbTab & "and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate)" & _
        "             " & vbTab & "and VSaleCostPrice.JDeptID=TStockIOBill.JDeptID" & _
        "             " & vbTab & "and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID" & _
        "             " & vbTab & "inner join TDepartment on TStockIOBill.JDeptID=TDepartment.JID" & _
        "            left outer join   TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOGrid.JBillID" & _
        "                  and TStockIOGrid.JGoodsID=TStockIOGridAux.JGoodsID" & _
        "         left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=TStockIOGridAux.JAuxAttID1" & _
        "            left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=TStockIOGridAux.JAuxAttID2" & _
        "          left outer join TClothingSeason on TClothingSeason.JID=TGoods.JSeasonID" & _
        "         where TStockIOBill.JBillType =1202 and TStockIOBill.JUseID>=0" & _
        "    )as a " & _
        "declare @JID varchar(60) " & _
        " exec('Declare TSize_Cursor Cursor for" & _
        "                select JAuxAttID2 from #VMoveIOList" & _
        "     left outer join TGoodsAuxAtt" & _
        "               on TGoodsAuxAtt.JID=#VMoveIOList.JAuxAttID2" & _
        "        '+ @sCon +' and JAuxAttID2>0  group by JAuxAttID2 ,JAttOrderID" & _
        "       order by TGoodsAuxAtt.JAttOrderID ') " & _
        " open TSize_Cursor fetch  next From TSize_Cursor into @JID " & _
        "while @@fetch_status=0 " & _
        "   begin" & _
        "         SET @AddFields=@AddFields + ',JQty_' + @JID +" & _
        "            '=sum(case when JAuxAttID2='+ @JID + ' then JSaleQty else 0 end)'" & _
        "         Fetch Next From TSize_Cursor into @JID" & _
        "        end" & _
        "     Close TSize_Cursor" & _
        "       Deallocate TSize_Cursor" & _
        "      if @iGroupID=1  exec('select JSupClientID ,JSupClientCode, JSupClientName ," & _
        "  JGoodsID,JGoodsCode," & _
        "  JGoodsName,JModel,JUnit,JAuxAttName1,sum(JSaleQty) as JSaleQty,sum(JSaleAmt) as JSaleAmt'" & _
        "  + @AddFields + ' from #VMoveIOList  ' + @sCon +'" & _
        "  group by   JSupClientID, JSupClientCode, JSupClientName ," & _
        "  JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1')" & _
        "  else   if @iGroupID=2   exec('select JSeasonName,JGoodsID,JGoodsCode," & _
        "  JGoodsName,JModel,JUnit,JAuxAttName1,sum(JSaleQty) as JSaleQty,sum(JSaleAmt) as JSaleAmt'" & _
        "  + @AddFields + ' from #VMoveIOList  ' + @sCon +'" & _
        "  group by  JSeasonName,JGoodsID,JGoodsCode," & _
        "  JGoodsName,JModel,JUnit,JAuxAttName1')" & _
        "  else   if @iGroupID=3   exec('select JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JAuxAttName1," & _
        "  sum(JSaleQty) as JSaleQty,sum(JSaleAmt) as JSaleAmt'" & _
        "  + @AddFields + ' from #VMoveIOList  ' + @sCon +'" & _
        "  group by  JGoodsID,JGoodsCode," & _
        "  JGoodsName,JModel,JUnit,JAuxAttName1')  "
        ' In the staging table, JGridAmt is the quantity times the VSaleCostPrice cost for the
        ' bill's year, month, department and goods, rounded to 2 places, and 0 when no cost row
        ' exists. For example, 24 units at 3.456 give 82.94. The final queries report only
        ' JSaleQty, JSaleAmt and the pivot columns, with the same three @iGroupID choices as the
        ' 1102 procedure.
        PRunTransCmd(strSql)

        ' Id 62301 gets the same three values as the earlier ids, written to TUserFunc here and
        ' mirrored in TUserGroupFunc by the next command.
        strSql = "insert into tuserfunc values(1,62301,35060) " & _
                 "insert into tuserfunc values(1,62301,35051) " & _
                 "insert into tuserfunc values(1,62301,35050) "
        PRunTransCmd(strSql)
        ' Keeps TUserGroupFunc in step with the TUserFunc rows just inserted for 62301.
        strSql = "insert into tusergroupfunc values(1,62301,35060) " & _
                 "insert into tusergroupfunc values(1,62301,35051) " & _
                 "insert into tusergroupfunc values(1,62301,35050) "
        PRunTransCmd(strSql)

        ' Ten column rows for id 62301, at positions 1 to 10. JOrderQty, JOrderPrice,
        ' JTaxOrderPrice, JTaxRate, JDiscRate and JGridAmt are columns of the order-status views
        ' built below. The four price and rate rows carry 0,0 where the others carry 1,1.
        strSql = "insert into TBodyCol values(62301,1,'JCode','编号','编号',30,1,1,0) " & _
                    "insert into TBodyCol values(62301,2,'JName','名称','名称',30,1,1,0) " & _
                    "insert into TBodyCol values(62301,3,'JModel','规格','规格',25,1,1,0) " & _
                    "insert into TBodyCol values(62301,4,'JUnit','单位','单位',15,1,1,0) " & _
                    "insert into TBodyCol values(62301,5,'JOrderQty','订货数量','订货数量',20,1,1,0) " & _
                    "insert into TBodyCol values(62301,6,'JOrderPrice','单价','单价',25,0,0,0) " & _
                    "insert into TBodyCol values(62301,7,'JTaxOrderPrice','含税单价','含税单价',25,0,0,0) " & _
                    "insert into TBodyCol values(62301,8,'JTaxRate','税率','税率',25,0,0,0) " & _
                    "insert into TBodyCol values(62301,9,'JDiscRate','折扣率','折扣率',25,0,0,0) " & _
                    "insert into TBodyCol values(62301,10,'JGridAmt','金额','金额',25,1,1,0) "
        PRunTransCmd(strSql)
        ' Same page-setup shape as for 61980 and 61982, but with 150 in place of 120 for the two
        ' values after 0.
        strSql = "insert into TPageSetup values(62301,'A4',0,150,150,200,200) "
        PRunTransCmd(strSql)

        ''VSaleOrderStatus
        If PSelectDSWithTrans("sysobjects", " where name = 'VSaleOrderStatus'").Tables(0).Rows.Count > 0 Then
            ' Removed only when present, so the CREATE VIEW below can take the name.
            strSql = " Drop View VSaleOrderStatus"
            PRunTransCmd(strSql)
        End If
        ' Builds one row per order line of bill types 1301 and 1302 with JUseID of 0 or more, with
        ' no size breakdown. The TOrderGrid derived table converts multi-unit lines to base units,
        ' so JOrderQty and JOrderPrice are per base unit while JGridAmt keeps the stored line
        ' amount. JTaxOrderPrice is the price when JTaxRate is 0 and price × (1 + JTaxRate)
        ' otherwise; for example, 20 at 0.17 gives 23.4. JSupplierCode and JSupplierName read
        ' TGoods.JSupClientID as a TSupClient id when JSupplyType is 0, and as a TDepartment id
        ' otherwise.
        strSql = "create View VSaleOrderStatus" & _
                "              as" & _
                "           select" & _
                "                   TmpSaleOrderStatus.JID,TmpSaleOrderStatus.JGridID,TmpSaleOrderStatus.JBillDate," & _
                "                             TmpSaleOrderStatus.JBillCode, TmpSaleOrderStatus.JBillType," & _
                "                             TmpSaleOrderStatus.JDeptID,TmpSaleOrderStatus.JStockID," & _
                "                             JStockCode=isnull(TStock.JClassCode,'')," & _
                "                             JStockName=isnull(TStock.JClassName,'')," & _
                "                                JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,'')," & _
                "                              TmpSaleOrderStatus.JSecondDeptID,JSecondDeptCode=isnull(TSecondDepartment.JClassCode,'')," & _
                "                              JSecondDeptName=isnull(TSecondDepartment.JClassName,'')," & _
                "                              JSecondDeptType=isnull(TSecondDepartment.JDeptType,0)," & _
                "                             TmpSaleOrderStatus.JHandleID, JHandleCode=isnull(TEmployee.JEmpCode,'')," & _
                "                             JHandleName=isnull(TEmployee.JEmpName,''), JAreaID=isnull(TSupClient.JAreaID,0)," & _
                "                             JAreaCode=isnull(TBasicSort.JClassCode,''), JAreaName=isnull(TBasicSort.JClassName,'')," & _
                "                             JSupClientClassID=isnull(TSupClient.JClassID,0), TmpSaleOrderStatus.JSupClientID," & _
                "                             JSupClientCode=isnull(TSupClient.JSupClientCode,'')," & _
                "                              JSupClientName=isnull(TSupClient.JSupClientName,'')," & _
                "                                  TmpSaleOrderStatus.JMemo,TGoods.JClassID,JClassCode=isnull(TGoodsClass.JClassCode,'')," & _
                "                              JClassName=isnull(TGoodsClass.JClassName,''),TmpSaleOrderStatus.JGoodsID,TGoods.JGoodsCode," & _
                "                              TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TGoods.JSeasonID," & _
                "                           TGoods.JBrandID,JBrandCode = isnull(TBrand.JClassCode,''),JBrandName = isnull(TBrand.JClassName,''),TGoods.JSex," & _
                "                              TGoods.JPlace,JOrderQty=TmpSaleOrderStatus.JGridQty,JOrderPrice=TmpSaleOrderStatus.JGridPrice," & _
                "                              TmpSaleOrderStatus.JTaxOrderPrice,TmpSaleOrderStatus.JTaxRate,JDiscRate," & _
                "                 TmpSaleOrderStatus.JGridAmt,JSupplierID=TGoods.JSupClientID,TGoods.JSupplyType," & _
                "                              JSupplierCode=case TGoods.JSupplyType when 0 then isnull(TSupplier.JSupClientCode,'')" & _
                "                               else isnull(TInSupplier.JClassCode,'') end, JSupplierName=case TGoods.JSupplyType when 0 then" & _
                "                              isnull(TSupplier.JSupClientName,'')  else isnull(TInSupplier.JClassName,'') end" & _
                "            from" & _
                "                              " & vbTab & "(select TOrderBill.JID,JGridID=TOrderGrid.JID,TOrderBill.JBillDate," & _
                "                             " & vbTab & "TOrderBill.JBillCode,TOrderBill.JBillType," & _
                "                           " & vbTab & "TOrderBill.JDeptID,TOrderBill.JSecondDeptID,TOrderBill.JStockID," & _
                "                        " & vbTab & "TOrderBill.JHandleID,     TOrderBill.JSupClientID," & _
                "                       " & vbTab & "TOrderBill.JMemo,TOrderGrid.JGoodsID, TOrderGrid.JGridQty," & _
                "                        " & vbTab & "TOrderGrid.JGridPrice,JTaxOrderPrice=case TOrderGrid.JTaxRate" & _
                "                      when 0 then TOrderGrid.JGridPrice else TOrderGrid.JGridPrice * (1+TOrderGrid.JTaxRate) end," & _
                "                    TOrderGrid.JTaxRate,TOrderGrid.JDiscRate,TOrderGrid.JGridAmt" & _
                "                            " & vbTab & "from TOrderBill" & _
                "                              " & vbTab & "left outer join" & _
                "            " & vbTab & "(select JID, JBillID, JGoodsID," & _
                "           " & vbTab & "JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end," & _
                "           " & vbTab & "JChkrQty=case when JMultiUnitID>0 then JChkrQty*JTransRate else JChkrQty end,JGridAmt," & _
                "           " & vbTab & "JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end," & _
                "           " & vbTab & "JDiscRate, JUseID, JReceivingInform, JOrderID, JUseBillType," & _
                "           " & vbTab & "JTaxRate, JMultiUnitID, JMultiUnitText, JTransRate from TOrderGrid)" & _
                "           " & vbTab & "as TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID" & _
                "                             " & vbTab & "where TOrderBill.JUseID>=0 and TOrderBill.JBillType in(1301,1302))" & _
                "                       as TmpSaleOrderStatus" & _
                "                             left outer join TDepartment on TDepartment.JID=TmpSaleOrderStatus.JDeptID" & _
                "                              left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=TmpSaleOrderStatus.JSecondDeptID" & _
                "                              left outer join TGoods on TGoods.JID=TmpSaleOrderStatus.JGoodsID" & _
                "                       left outer join TBrand on TGoods.JBrandID = TBrand.JID" & _
                "                             left outer join TSupClient as TSupplier on TSupplier.JID=TGoods.JSupClientID" & _
                "                            left outer join TDepartment as TInSupplier on TInSupplier.JID=TGoods.JSupClientID" & _
                "                             left outer join TSupClient on TSupClient.JID=TmpSaleOrderStatus.JSupClientID" & _
                "                              left outer join TEmployee on TEmployee.JID=TmpSaleOrderStatus.JHandleID" & _
                "                              left outer join TBasicSort on TBasicSort.JID=isnull(TSupClient.JAreaID,0)" & _
                "                              left outer join TBasicSort as TGoodsClass on TGoodsClass.JID=TGoods.JClassID" & _
                "                         left outer join TStock as TStock on TStock.JID=TmpSaleOrderStatus.JStockID     "
        ' The LEFT OUTER JOIN to the grid keeps a bill with no lines as one row with NULL goods
        ' columns. TBasicSort is joined twice: once on the customer's JAreaID, which is 0 when the
        ' customer is missing, and once as TGoodsClass on the goods class.
        PRunTransCmd(strSql)


        ''VAuxSaleOrderStatus
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxSaleOrderStatus'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VAuxSaleOrderStatus"
            PRunTransCmd(strSql)
        End If
        ' Has every column of VSaleOrderStatus plus JAuxAttID1, JAuxAttCode1, JAuxAttName1 and
        ' JAuxAttID2, with one row per TOrderGridAux entry matched on bill and goods. It reads
        ' TOrderGrid directly, so no multi-unit conversion happens. JOrderQty is the aux quantity,
        ' and JGridAmt is recomputed as JAuxQty × JTaxOrderPrice × JDiscRate. For example, 3 units
        ' at price 100, JTaxRate 0.17 and JDiscRate 0.9 give 3 × 117 × 0.9 = 315.9. A line with no
        ' aux entry still appears, with NULL JOrderQty and JGridAmt.
        strSql = "create View VAuxSaleOrderStatus" & _
                "                  as select" & _
                "                TmpSaleOrderStatus.JID,TmpSaleOrderStatus.JGridID,TmpSaleOrderStatus.JBillDate," & _
                "                          TmpSaleOrderStatus.JBillCode, TmpSaleOrderStatus.JBillType," & _
                "                          TmpSaleOrderStatus.JDeptID,TmpSaleOrderStatus.JStockID," & _
                "                          JStockCode=isnull(TStock.JClassCode,'')," & _
                "                          JStockName=isnull(TStock.JClassName,'')," & _
                "                             JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,'')," & _
                "                           TmpSaleOrderStatus.JSecondDeptID,JSecondDeptCode=isnull(TSecondDepartment.JClassCode,'')," & _
                "                           JSecondDeptName=isnull(TSecondDepartment.JClassName,'')," & _
                "                           JSecondDeptType=isnull(TSecondDepartment.JDeptType,0)," & _
                "                          TmpSaleOrderStatus.JHandleID, JHandleCode=isnull(TEmployee.JEmpCode,'')," & _
                "                          JHandleName=isnull(TEmployee.JEmpName,''), JAreaID=isnull(TSupClient.JAreaID,0)," & _
                "                          JAreaCode=isnull(TBasicSort.JClassCode,''), JAreaName=isnull(TBasicSort.JClassName,'')," & _
                "                          JSupClientClassID=isnull(TSupClient.JClassID,0), TmpSaleOrderStatus.JSupClientID," & _
                "                          JSupClientCode=isnull(TSupClient.JSupClientCode,'')," & _
                "                           JSupClientName=isnull(TSupClient.JSupClientName,'')," & _
                "                               TmpSaleOrderStatus.JMemo,TGoods.JClassID,JClassCode=isnull(TGoodsClass.JClassCode,'')," & _
                "                           JClassName=isnull(TGoodsClass.JClassName,''),TmpSaleOrderStatus.JGoodsID,TGoods.JGoodsCode," & _
                "                           TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TmpSaleOrderStatus.JAuxAttID1," & _
                "              JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,'')," & _
                "                JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,'')," & _
                "              TmpSaleOrderStatus.JAuxAttID2,TGoods.JSeasonID," & _
                "                        TGoods.JBrandID,JBrandCode = isnull(TBrand.JClassCode,''),JBrandName = isnull(TBrand.JClassName,''),TGoods.JSex," & _
                "                           TGoods.JPlace,JOrderQty=TmpSaleOrderStatus.JAuxQty,JOrderPrice=TmpSaleOrderStatus.JGridPrice," & _
                "                           TmpSaleOrderStatus.JTaxOrderPrice,TmpSaleOrderStatus.JTaxRate,JDiscRate," & _
                "              JGridAmt=TmpSaleOrderStatus.JAuxQty*TmpSaleOrderStatus.JTaxOrderPrice*TmpSaleOrderStatus.JDiscRate ," & _
                "              JSupplierID=TGoods.JSupClientID,TGoods.JSupplyType," & _
                "                           JSupplierCode=case TGoods.JSupplyType when 0 then isnull(TSupplier.JSupClientCode,'')" & _
                "                            else isnull(TInSupplier.JClassCode,'') end, JSupplierName=case TGoods.JSupplyType when 0 then" & _
                "                           isnull(TSupplier.JSupClientName,'')  else isnull(TInSupplier.JClassName,'') end" & _
                "         from" & _
                "                           " & vbTab & "(select TOrderBill.JID,JGridID=TOrderGrid.JID,TOrderBill.JBillDate," & _
                "                          " & vbTab & "TOrderBill.JBillCode,TOrderBill.JBillType," & _
                "                        " & vbTab & "TOrderBill.JDeptID,TOrderBill.JSecondDeptID,TOrderBill.JStockID," & _
                "                     " & vbTab & "TOrderBill.JHandleID,     TOrderBill.JSupClientID," & _
                "                    " & vbTab & "TOrderBill.JMemo,TOrderGrid.JGoodsID,TOrderGridAux.JAuxAttID1," & _
                "                 TOrderGridAux.JAuxAttID2,TOrderGrid.JGridQty,TOrderGridAux.JAuxQty," & _
                "                     " & vbTab & "TOrderGrid.JGridPrice,JTaxOrderPrice=case TOrderGrid.JTaxRate" & _
                "                   when 0 then TOrderGrid.JGridPrice else TOrderGrid.JGridPrice * (1+TOrderGrid.JTaxRate) end," & _
                "                 TOrderGrid.JTaxRate,TOrderGrid.JDiscRate,TOrderGrid.JGridAmt" & _
                "                         " & vbTab & "from TOrderBill" & _
                "                           " & vbTab & "left outer join TOrderGrid on TOrderBill.JID=TOrderGrid.JBillID" & _
                "                  left outer join TOrderGridAux on TOrderGridAux.JBillID=TOrderGrid.JBillID" & _
                "                       and TOrderGridAux.JGoodsID=TOrderGrid.JGoodsID" & _
                "                          " & vbTab & "where TOrderBill.JUseID>=0 and TOrderBill.JBillType in(1301,1302) )" & _
                "                    as TmpSaleOrderStatus" & _
                "                          left outer join TDepartment on TDepartment.JID=TmpSaleOrderStatus.JDeptID" & _
                "                           left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=TmpSaleOrderStatus.JSecondDeptID" & _
                "                           left outer join TGoods on TGoods.JID=TmpSaleOrderStatus.JGoodsID" & _
                "                    left outer join TBrand on TGoods.JBrandID = TBrand.JID" & _
                "                          left outer join TSupClient as TSupplier on TSupplier.JID=TGoods.JSupClientID" & _
                "                         left outer join TDepartment as TInSupplier on TInSupplier.JID=TGoods.JSupClientID" & _
                "                          left outer join TSupClient on TSupClient.JID=TmpSaleOrderStatus.JSupClientID" & _
                "                           left outer join TEmployee on TEmployee.JID=TmpSaleOrderStatus.JHandleID" & _
                "                           left outer join TBasicSort on TBasicSort.JID=isnull(TSupClient.JAreaID,0)" & _
                "                           left outer join TBasicSort as TGoodsClass on TGoodsClass.JID=TGoods.JClassID" & _
                "                      left outer join TStock as TStock on TStock.JID=TmpSaleOrderStatus.JStockID" & _
                "             left outer join TGoodsAuxAtt as TGoodsAuxAtt1" & _
                "                on TGoodsAuxAtt1.JID=TmpSaleOrderStatus.JAuxAttID1   "
        ' The staging query inside CCountColorSizeFor61315 repeats this view's body, adding a join
        ' to TClothingSeason for JSeasonName. A change to the order-status logic here needs the
        ' same change there.
        PRunTransCmd(strSql)

        ' Adds positions 9 and 10 to id 61818, with empty second captions and trailing 0,0,0.
        strSql = "insert into TBodyCol values(61818,9,'JHandleName','经办人','',20,0,0,0) " & _
                    "insert into TBodyCol values(61818,10,'JMemo','备注','',30,0,0,0) "
        PRunTransCmd(strSql)

        '' VLocalTranStockList
        If PSelectDSWithTrans("sysobjects", " where name = 'VLocalTranStockList'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VLocalTranStockList"
            PRunTransCmd(strSql)
        End If
        ' Lists bill type 1205 lines of every JUseID, one row per TStockIOGrid line. JGridAmt is
        ' not the stored amount: it is the quantity times the VSaleCostPrice cost for the bill's
        ' year, month, department and goods, rounded to 2 places, and 0 when that cost is missing.
        ' JMoveInStockID is unqualified, so it must be a column of exactly one joined table.
        strSql = " create  VIEW VLocalTranStockList " & _
                 " as  " & _
                 " select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode,TStockIOBill.JBillType, " & _
                 " TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JSecondDeptID,JMoveInStockID, " & _
                 "TGoods.JClassID, TStockIOGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel, " & _
                 "TGoods.JUnit, TStockIOGrid.JGridQty,JGridAmt=round(TStockIOGrid.JGridQty*isnull(VSaleCostPrice.JCostPrice,0),2), TStockIOBill.JHandleID, " & _
                 " JHandleName=ISNULL(TEmployee.JEmpName,''), JMemo=TStockIOBill.JMemo + space(1) +  TStockIOGrid.JMemo from TStockIOBill " & _
                 " left outer join TStockIOGrid on " & _
                 "TStockIOGrid.JBillID=TStockIOBill.JID " & _
                 " left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)" & _
                 "       and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate)" & _
                 " and VSaleCostPrice.JDeptID=TStockIOBill.JDeptID" & _
                 "       and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID" & _
                 "  left outer join TEmployee on TEmployee.JID=TStockIOBill.JHandleID" & _
                 " left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID" & _
                 " where TStockIOBill.JBillType in (1205) "
        ' JMemo joins the bill memo, a space and the line memo. Under SQL Server's default
        ' CONCAT_NULL_YIELDS_NULL setting, a NULL in either memo makes the whole JMemo NULL.
        PRunTransCmd(strSql)

        ''VLocalTranStockListByFIFO
        If PSelectDSWithTrans("sysobjects", " where name = 'VLocalTranStockListByFIFO'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop View VLocalTranStockListByFIFO"
            PRunTransCmd(strSql)
        End If
        ' Same rows and columns as VLocalTranStockList, but it keeps only bills with JUseID of 0
        ' or more and reports the stored TStockIOGrid.JGridAmt instead of recomputing it from
        ' VSaleCostPrice.
        strSql = "create VIEW VLocalTranStockListByFIFO" & _
                 "            as" & _
                 "          select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode,TStockIOBill.JBillType," & _
                 "            TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JSecondDeptID,JMoveInStockID,TGoods.JClassID," & _
                 "            TStockIOGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit," & _
                 "            TStockIOGrid.JGridQty,TStockIOGrid.JGridAmt," & _
                 "            TStockIOBill.JHandleID," & _
                 "         JHandleName=ISNULL(TEmployee.JEmpName,'')," & _
                 "         JMemo=TStockIOBill.JMemo + space(1) +  TStockIOGrid.JMemo" & _
                 "            from TStockIOBill" & _
                 "            left outer join TStockIOGrid" & _
                 "            on TStockIOGrid.JBillID=TStockIOBill.JID" & _
                 "            left outer join TEmployee on TEmployee.JID=TStockIOBill.JHandleID" & _
                 "         left outer join TGoods" & _
                 "            on TGoods.JID=TStockIOGrid.JGoodsID" & _
                 "            where TStockIOBill.JBillType in (1205) and TStockIOBill.JUseID >=0  "
        PRunTransCmd(strSql)


        ' Page setup for id 61326, with the same margins-style values 150,150,200,200 as for
        ' 62301.
        strSql = "insert into TPageSetup values(61326,'A4','0',150,150,200,200) "
        PRunTransCmd(strSql)

        ' Five column rows for 61326, at positions 10, 20, 30, 40 and 70, with empty second
        ' captions. JPointSalePrice is a TStockIOGrid column, and JPointSaleAmt is the same alias
        ' that #VMoveInList computes as price × base quantity.
        strSql = "insert into TBodyCol values(61326,10,'JCode','编号','',10,1" & vbTab & ",1,0) " & _
                    "insert into TBodyCol values(61326,20,'JName','名称','',50,1,1,0) " & _
                    "insert into TBodyCol values(61326,30,'JGridQty','数量','',25,1,1,0) " & _
                    "insert into TBodyCol values(61326,40,'JPointSalePrice','原价','',20,1,1,0) " & _
                    "insert into TBodyCol values(61326,70,'JPointSaleAmt','原金额','',15,1,1,0) "
        PRunTransCmd(strSql)

        ' Id 61326 gets the same three values as the earlier ids, first in TUserFunc and then
        ' mirrored in TUserGroupFunc by the last command.
        strSql = "insert into TUserFunc values(1,61326,35060) " & _
                 "insert into TUserFunc values(1,61326,35051) " & _
                 "insert into TUserFunc values(1,61326,35050) "
        PRunTransCmd(strSql)

        ' Final command; once it returns, every step of the routine has been sent.
        strSql = "insert into TUserGroupFunc values(1,61326,35060) " & _
                     "insert into TUserGroupFunc values(1,61326,35051) " & _
                     "insert into TUserGroupFunc values(1,61326,35050) "
        PRunTransCmd(strSql)

    End Sub

End Class
