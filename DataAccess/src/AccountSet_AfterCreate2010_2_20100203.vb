Partial Public Class AccountSet
    Private Sub PAfterCreate2010_2_20100203()
        Dim sSql As String
        sSql = " CREATE TABLE TDineTableNum ( JID INT IDENTITY(1, 1) PRIMARY KEY, " & _
            " 	JDeptID INT DEFAULT 0, " & _
            " 	JDeptName VARCHAR(200) DEFAULT '', " & _
            " 	JClassCode VARCHAR(20) DEFAULT '', " & _
            " 	JClassName VARCHAR(20) DEFAULT '', " & _
            " 	JOrderID INT DEFAULT 0, " & _
            " 	JMemo VARCHAR(20) DEFAULT '' ) "
        PRunTransCmd(sSql)

        sSql = "INSERT TUserFunc SELECT 1, 30301, 35010 UNION ALL " & _
                "SELECT 1, 30301, 35020 UNION ALL " & _
                "SELECT 1, 30301, 35030 " & _
                "INSERT TUserGroupFunc SELECT 1, 30301, 35010 UNION ALL " & _
                "SELECT 1, 30301, 35020 UNION ALL " & _
                "SELECT 1, 30301, 35030 "
        PRunTransCmd(sSql)

        If PSelectDSWithTrans("sysobjects", " where name = 'CPosBillListCount'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop proc CPosBillListCount"
            PRunTransCmd(sSql)
        End If
        sSql = " create proc CPosBillListCount " & _
                "(@sMachineCode varchar(100)='a1', " & _
                "@Fields varchar(8000)=' * ', " & _
                "                               @GroupFields varchar(5000)='', " & _
                "                               @Con varchar(8000)='', " & _
                "@OrderByCon varchar(500)='', " & _
                "@DateCon varchar(5000)='', " & _
                "                               @iNeedCost int=0, " & _
                "@sDeptID varchar(800)='', " & _
                "                               " & _
                " @sGoodsID varchar(8000)='',  " & _
                "               @iDispColor int =0, " & _
                "                               @sBeginYM int,  " & _
                "                 @sEndYM int)  " & _
                "    as   " & _
                "    set nocount on   " & _
                "    declare @sql varchar(8000)  " & _
                "    declare @sIntoTable varchar(100)  " & _
                "    declare @sCorePosTable varchar(100)  " & _
                "    declare @sExtandFields varchar(1000)  " & _
                " declare @sColorFields varchar(1000)  " & _
                "    declare @sLeftOuterStr varchar(1000)  " & _
                "    declare @sCostTableName varchar(200)  " & _
                "    declare @AddSql varchar(5000)  " & _
                "    set @AddSql=''  " & _
                "    set @sIntoTable ='tmp'+@sMachineCode+'PosBillCount'  " & _
                "    exec('if exists(select * from sysobjects where name =''' + @sIntoTable +''')   " & _
                "                        " & _
                " drop table ' + @sIntoTable)  " & _
                "    set @sCorePosTable ='tmp'+@sMachineCode+'CorePosBill'  " & _
                "    exec('if exists(select * from sysobjects where name =''' + @sCorePosTable +''')   " & _
                "                        " & _
                " drop table ' + @sCorePosTable)  " & _
                "    if @iNeedCost=0   " & _
                "    begin  " & _
                "     set @sExtandFields=''  " & _
                "     set @sLeftOuterStr=''  " & _
                "    end  " & _
                "    else   " & _
                "    begin  " & _
                "   " & _
                "         set @sCostTableName ='tmp' + @sMachineCode+ 'CostPrice' " & _
                "         set @sExtandFields='JCostPrice=isnull(' + @sCostTableName+ '.JCostPrice,0),   " & _
                "                           JCostAmt=isnull(round(' + @sCostTableName+ '.JCostPrice*a.JGridQty2,2),0),   " & _
                "                           JGPAmt=round(case a.JGridQty when 0 then 0.0 " & _
                "                    else a.JGridAmt end/(1+a.JTaxRate),2)- " & _
                "                             isnull(round(' + @sCostTableName+ '.JCostPrice*a.JGridQty2,2),0),JSingleGPPercent=0.0,' " & _
                "                    set @sLeftOuterStr=' left outer join ' + @sCostTableName+ ' on TStock.JDeptID ='+@sCostTableName+'.JDeptID   " & _
                "                            " & _
                "   and year(a.jbilldate) =' + @sCostTableName+ '.Jyear and month(a.jbilldate) =' + @sCostTableName+ '.JMonth and  " & _
                "                              a.JGoodsID =' + @sCostTableName+ '.JGoodsID ' " & _
                "          exec CCostPriceForAvg @sMachineCode=@sMachineCode,@sDeptID=@sDeptID,@sGoodsID=@sGoodsID,@sBeginYM=@sBeginYM,@sEndYM=@sEndYM  " & _
                "   " & _
                "    end   " & _
                "    exec('select * into ' +@sCorePosTable +' from   " & _
                "   (SELECT b.JID,JMachineID,JStockID,JInputrID,JSequenceID,JBillDate,JCustomID,JBillAmt,g.JHandleID,   " & _
                "   " & vbTab & vbTab & "  JMemo,JGridType,JTeamCode,JCommissionRate,b.JSupClientID,JWithdrawID,JClientName,JClientAddress,JTakeMethod,   " & _
                "   " & vbTab & vbTab & "  JAccBillID,JSaleType,JWeather,JHighestTemp,JLowestTemp,JGoodsID,JGridQty,   " & _
                "   " & vbTab & vbTab & "  JGridQty2 = case g.JMultiUnitID when 0 then g.JGridQty  " & _
                "   " & vbTab & vbTab & "             " & vbTab & "        else g.JGridQty*g.JTransRate end,    " & _
                "   " & vbTab & vbTab & "  JGridAmt,JPointSalePrice, JPointSaleAmt=round(JGridQty*JPointSalePrice,2),   " & _
                "   " & vbTab & vbTab & "  JAuxAttID1,JAuxAttID2,JMultiUnitID,   " & _
                "   " & vbTab & vbTab & "  JTaxRate,JCRCID,JProductCode,JSettlementID,JSaveCardID,JCreditCardNO,   " & _
                "   " & vbTab & vbTab & "  JPriceAttID,JTransRate,g.JSupClientID as JGridSupClientID    " & vbTab & _
                "from TPosBill b   " & _
                "   " & vbTab & vbTab & "  left outer join TPosGrid g on b.JID=g.JBillID '+@DateCon +'  " & _
                "     " & vbTab & "   union all   " & _
                "   " & vbTab & "SELECT b.JBillID as JID,JMachineID,JStockID,JInputrID,JSequenceID,JBillDate,JCustomID,JBillAmt,g.JHandleID,   " & _
                "   " & vbTab & vbTab & "  JMemo,JGridType,JTeamCode,JCommissionRate,b.JSupClientID,JWithdrawID,JClientName,JClientAddress,JTakeMethod,   " & _
                "   " & vbTab & vbTab & "  JAccBillID,JSaleType,JWeather,JHighestTemp,JLowestTemp,JGoodsID,JGridQty,   " & _
                "   " & vbTab & vbTab & "  JGridQty2 = case g.JMultiUnitID when 0 then g.JGridQty  " & _
                "   " & vbTab & vbTab & "             " & vbTab & "        else g.JGridQty*g.JTransRate end,    " & _
                "   " & vbTab & vbTab & "  JGridAmt,JPointSalePrice, JPointSaleAmt=round(JGridQty*JPointSalePrice,2),   " & _
                "   " & vbTab & vbTab & "  JAuxAttID1,JAuxAttID2,JMultiUnitID,   " & _
                "   " & vbTab & vbTab & "  JTaxRate,JCRCID,JProductCode,JSettlementID,JSaveCardID,JCreditCardNO,   " & _
                "   " & vbTab & vbTab & "  JPriceAttID,JTransRate,g.JSupClientID as JGridSupClientID     " & vbTab & _
                "from TPosBillHist b   " & _
                "   " & vbTab & vbTab & "  left outer join TPosGridHist g on b.JBillID=g.JBillID' +@DateCon+') as a' )  " & _
                "    set @sql=  " & _
                "   'select a.JID,JBillDate,JBillCode = JSequenceID,TStock.JDeptID,JDeptCode=TDepartment.JClassCode, " & _
                "     JDeptName=TDepartment.JClassName,JStockID,JStockCode=TStock.JClassCode,JStockName=TStock.JClassName,  " & _
                "     JMachineID, g.JClassID,   " & _
                "    " & vbTab & vbTab & vbTab & vbTab & vbTab & "  JClassCode = isnull(TBasicSort.JClassCode, ''''),  " & _
                "    " & vbTab & vbTab & vbTab & vbTab & vbTab & "  JClassName = isnull(TBasicSort.JClassName, ''''),   " & vbCrLf & _
                "  a.JGoodsID,g.JGoodsCode, g.JGoodsName, g.JModel,  " & _
                "     g.JUnit,   " & _
                "    g.JSeasonID,   " & _
                "    g.JBrandID,   " & _
                "    g.JSex,   " & _
                "    g.JPlace,   " & _
                "     JAuxAttID1 = isnull(JAuxAttID1, 0),        " & vbCrLf & _
                "  JAuxAttCode1=case JAuxAttID1 when 0 then '''' else TGoodsAuxAtt1.JClassCode end,    " & _
                "  jAuxAttName1=case JAuxAttID1 when 0 then '''' else TGoodsAuxAtt1.JClassName end,     " & _
                "   JAuxAttID2=isnull(a.JAuxAttID2,0),     " & _
                "       JAuxAttCode2=case JAuxAttID2 when 0 then '''' else TGoodsAuxAtt2.JClassCode end, " & _
                "  jAuxAttName2=case JAuxAttID2 when 0 then '''' else TGoodsAuxAtt2.JClassName end, " & _
                "  " & vbTab & vbTab & vbTab & vbTab & "  JPointSalePrice=case a.JTransRate when 0 then a.JPointSalePrice   " & _
                "   " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  else a.JPointSalePrice/a.JTransRate end, " & _
                " " & vbTab & " JGridQty=case a.JTransRate when 0 then a.JGridQty " & _
                "                     else a.JGridQty*a.JTransRate end, " & _
                "      " & vbTab & " JGridPrice = case case a.JTransRate when 0 then a.JGridQty " & _
                "                       " & vbTab & vbTab & "" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  else a.JGridQty*a.JTransRate end  " & _
                "  " & _
                "                     when 0 then 0.0  " & _
                "                       " & vbTab & vbTab & "" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  else round(a.JGridAmt/case    " & _
                "   a.JTransRate when 0 then a.JGridQty" & _
                "  " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  else a.JGridQty*a.JTransRate end,2) end, " & _
                "  " & _
                "  a.JTaxRate, " & vbTab & vbTab & vbCrLf & _
                "     JNoTaxAmt=round(case a.JGridQty when 0 then 0.0  " & _
                "   " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " else a.JGridAmt end/(1+a.JTaxRate),2),   " & _
                "                    " & vbTab & vbTab & " JTaxAmt=case a.JGridQty when 0 then 0.0 else a.JGridAmt end- " & _
                "              " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " round(case a.JGridQty when 0 then 0.0  " & _
                "   " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  else a.JGridAmt end/(1+a.JTaxRate),2),  " & _
                "  " & vbTab & vbTab & vbTab & vbTab & vbTab & "  " & vbTab & " JGridAmt=case a.JGridQty when 0 then 0.0 else a.JGridAmt end, " & _
                "   " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   JPointSaleAmt,        " & vbTab & vbTab & " " & vbCrLf & _
                "JPosDescAmt=0.0,' " & _
                "                    +@sExtandFields+' " & _
                "   a.JInputrID, JUserCode, JUserName, a.JCustomID,    " & vbCrLf & _
                "          JCustomCode= ISNULL(TMemberCard.JEmpCode, ''''), " & _
                "  JCustomName= ISNULL(TMemberCard.JEmpName, ''''),  " & vbTab & _
                "        a.JHandleID,   " & _
                "    " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   JHandleCode=ISNULL(TEmployee.JEmpCode, ''''), " & _
                "  JHandleName=ISNULL(TEmployee.JEmpName, ''''),   " & _
                "   JTeamCode,a.JMemo,JSaleType,        " & vbTab & vbTab & vbTab & vbCrLf & _
                "   a.JGridSupClientID as JSupClientID," & vbTab & vbTab & vbTab & vbTab & vbTab & _
                "JSupClientCode = isnull(TSupClient2.JSupClientCode,''''),  " & " JSupClientName = isnull(TSupClient2.JSupClientName,''''),  " & _
                "   g.JSupplyType,   " & _
                "    JSupplierID=g.JSupClientID,    " & vbTab & "    " & _
                "   JSupplierCode=case g.JSupplyType when 0 then   " & _
                "                 " & vbTab & "  isnull(TSupClient.JSupClientCode,'''') " & vbTab & "    else isnull(TmpSupplier.JClassCode,'''') end,   " & _
                "   " & vbTab & vbTab & vbTab & vbCrLf & _
                " " & _
                "      JSupplierName=case g.JSupplyType when 0 then   " & _
                "  " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   " & vbTab & vbTab & "  isnull(TSupClient.JSupClientName,'''')  " & vbTab & _
                "  " & vbTab & vbTab & "  " & vbTab & vbTab & vbTab & "else isnull(TmpSupplier.JClassName,'''') end,  " & _
                "    " & vbTab & vbTab & "  JWithdrawID," & "      " & vbTab & vbTab & vbTab & vbTab & vbTab & "     a.JPriceAttID  " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "        into ' + @sIntoTable + '   " & _
                "     " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  from  " & vbTab & vbTab & "       '+@sCorePosTable +'        as a  " & _
                "     left outer join TStock on a.JStockID =TStock.JID  " & _
                "     left outer join TDepartment on TDepartment.JID =TStock.JDeptID " & _
                "     left outer join TGoods g on g.JID=a.JGoodsID  " & _
                "     left outer join TBasicSort on TBasicSort.JID=g.JClassID  " & _
                "     left outer join TUser on TUser.JID=a.JInputrID  " & _
                "     left outer join TMemberCard on TMemberCard.JID=a.JCustomID  " & _
                "     left outer join TEmployee on TEmployee.JID=a.JHandleID  " & _
                "     LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1 ON TGoodsAuxAtt1.JID = a.JAuxAttID1   " & _
                "  " & vbTab & "  LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = a.JAuxAttID2    " & vbCrLf & _
                " " & _
                "         left outer join TSupClient on TSupClient.JID=g.JSupClientID        " & vbCrLf & _
                "   left outer join TSupClient as TSupClient2 on TSupClient2.JID=a.JGridSupClientID  " & vbCrLf & _
                " " & _
                "    left outer join TDepartment as TmpSupplier on TmpSupplier.JID=g.JSupClientID  " & _
                "  '  " & _
                "     +@sLeftOuterStr " & vbCrLf & _
                "  exec(@sql)  " & _
                "    if @iDispColor=1   " & _
                "    begin  " & vbCrLf & _
                "   declare  @cc nvarchar(4000)   " & _
                "        set @cc='declare @sTable varchar(50)  " & _
                "    " & vbTab & "set @sTable='''+@sCorePosTable+'''  " & _
                "    " & vbTab & "select @mySql=''''  " & _
                "    " & vbTab & "select @mySql=@mySql+''" & vbTab & vbTab & _
                "              ,[JGridQty''+convert(varchar(10),Jauxattid2)+'']=isnull(sum(case when JAuxAttID2 = ''+convert(varchar(10),JAuxAttID2)+'' then JGridQty end),0)'' " & _
                "   " & vbTab & "from   " & _
                "                (select JAuxAttID2,jattorderid,sum(JGridQty) as JGridQty from '+@sCorePosTable+'   " & _
                "                left outer join TGoodsAuxAtt on TGoodsAuxAtt.JID = '+ @sCorePosTable +'.JAuxAttID2  " & _
                " " & vbTab & "                 Where JAuxAttid2<>0 " & _
                "                " & vbTab & "  group by JAuxAttID2,jattorderid)   " & _
                "                as a   " & _
                "    " & vbTab & "group by JAuxattID2,jattorderid order by JAttOrderID '   " & _
                "       " & vbCrLf & _
                "    exec sp_executesql @cc,N'@mySql varchar(4000) output',@AddSql output   " & _
                "     end  " & _
                "" & vbCrLf & vbCrLf & _
                "    if CHARINDEX('jdeptcode',@GroupFields)>0 and @iNeedCost>0  " & _
                "begin  " & _
                "    " & vbTab & "declare @sDepartPosTable varchar(200)  " & _
                "    " & vbTab & "set @sDepartPosTable ='tmp'+@sMachineCode+'DepartPosBill' " & vbTab & _
                "  set @sql=' if exists(select * from sysobjects where name =''' + @sDepartPosTable +''') drop table ' + @sDepartPosTable   " & _
                "  " & _
                "    exec (@sql)  " & _
                "    " & vbTab & "exec('Select ' + @Fields+',JDeptID,JCollectDiscAmt=convert(decimal(18,4),0),JCollectDiscGPAmt=convert(decimal(18,4),0),JCollectDiscGPPercent=convert(decimal(18,4),0) '+@AddSql  " & _
                "    +' into '+ @sDepartPosTable +' from ' +@sIntoTable + ' '+ @Con +' '+ @GroupFields +',JDeptID '+@OrderByCon) " & _
                "  " & _
                "    " & vbTab & vbTab & vbTab & "set @sql='update ' +@sDepartPosTable +' set JCollectDiscAmt=isnull(b.JCollectDiscAmt,0),JCollectDiscGPAmt=JGPAmt-isnull(b.JCollectDiscAmt,0) " & _
                "                  from ' +@sDepartPosTable +'  " & _
                "                  " & vbTab & "  left outer join (select JDeptID,sum(JCollectDiscAmt) as JCollectDiscAmt from " & _
                "  " & vbTab & vbTab & "  (select b.JID,JStockID,JCollectAmt,JCollectDiscAmt=convert(decimal(18,4),JCollectAmt*JFillDisc)  " & _
                "    " & vbTab & vbTab & " from TPosCollectGrid g  " & _
                " " & vbTab & vbTab & " left outer join TPosBill b on b.JID=g.JBillID  " & _
                " " & vbTab & vbTab & " where JFillDisc <>0 and b.JID in (select JID from '+@sIntoTable +')  " & _
                " " & vbTab & vbTab & " union all   " & _
                "  " & vbTab & vbTab & " select b.JBillID as JID,JStockID,JCollectAmt,JCollectDiscAmt=convert(decimal(18,4),JCollectAmt*JFillDisc)   " & _
                "  " & vbTab & vbTab & " from TPosCollectGridHist g  " & _
                " " & vbTab & vbTab & " left outer join TPosBillHist b on b.JBillID=g.JBillID  " & _
                " " & vbTab & vbTab & " where JFillDisc <>0 and b.JBillID in (select JID from '+@sIntoTable +')  " & _
                " " & vbTab & vbTab & " ) as a   " & _
                "  " & vbTab & vbTab & vbTab & "   left outer join TStock on a.JStockID =TStock.JID  " & _
                "  " & vbTab & vbTab & vbTab & "   group by JDeptID) as b                 on '+@sDepartPosTable+'.JDeptID = b.JDeptID'   " & _
                "    exec (@sql)   " & _
                "  " & vbTab & vbTab & "  set @sql='select * from '+ @sDepartPosTable   " & _
                " " & vbTab & vbTab & " end  " & _
                " " & vbTab & vbTab & " else  " & _
                "  " & vbTab & vbTab & vbTab & vbTab & "  set @sql='Select ' + @Fields +@AddSql  " & _
                "    +' from ' +@sIntoTable + ' '+ @Con +' '+ @GroupFields +' '+@OrderByCon     " & _
                "  " & vbTab & vbTab & vbTab & "  set @sql=@sql+' if exists(select * from sysobjects where name =''' + @sCorePosTable +''') " & _
                "    drop table ' + @sCorePosTable   " & _
                "  " & vbTab & vbTab & vbTab & "set @sql=@sql+' if exists(select * from sysobjects where name =''' + @sIntoTable +''')   " & _
                "    drop table ' + @sIntoTable   " & _
                "" & vbTab & vbTab & vbTab & "    exec(@sql)   "
        PRunTransCmd(sSql)

        sSql = "if not exists(select * from tuserfunc where jfunctionid=61844 ) begin " & _
                "insert tuserfunc values(1,61844,35050) " & _
                "insert tuserfunc values(1,61844,35060) " & _
                "insert tuserfunc values(1,61844,35051) " & _
                "end "
        PRunTransCmd(sSql)

        sSql = "if not exists(select * from tusergroupfunc where jfunctionid=61844 ) begin " & _
                "insert tusergroupfunc values(1,61844,35050) " & _
                "insert tusergroupfunc values(1,61844,35060) " & _
                "insert tusergroupfunc values(1,61844,35051) " & _
                "end "
        PRunTransCmd(sSql)

        sSql = "if not exists(select * from tpagesetup where jreportid=61844 ) begin " & _
                "insert tpagesetup values(61844,'A4',0,150,150,200,200) " & _
                "end "
        PRunTransCmd(sSql)

        sSql = "if not exists(select * from tbodycol where jfunctionid=61844 ) begin " & _
                "insert tbodycol values(61844,10,'JGoodsCode','货品编码','',22,1,1,0,22) " & _
                "insert tbodycol values(61844,20,'JGoodsName','货品名称','',15,1,1,0,15) " & _
                "insert tbodycol values(61844,30,'JClassName','分类名称','',15,1,1,0,15) " & _
                "insert tbodycol values(61844,40,'JUnit','单位','',15,1,1,0,15) " & _
                "end "
        PRunTransCmd(sSql)

        If PSelectDSWithTrans("sysobjects", " where name = 'CSaleGoodsStock'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop proc CSaleGoodsStock"
            PRunTransCmd(sSql)
        End If
        sSql = " create proc CSaleGoodsStock(@sBuildTable varchar(50)='TB12345', @sDeptID varchar(8000)='', " & _
                "@sStockID varchar(8000)='',  " & _
                "                           " & _
                "  @sGoodsID varchar(8000)='',@sCondtion varchar(8000)='',@iBeginDate varchar(20) ,@iEndDate varchar(20) )  " & _
                "                  as  " & _
                "                  declare @sLCondition varchar(8000)  " & _
                "                  declare @iVer varchar(10)  " & _
                "                  select @iVer=jpara from tsystempara where jid=41018  " & _
                "                  if @iVer='60'  " & _
                "                  set @sLCondition='left outer join  " & _
                "                                     (select JDeptID as JStockDeptID,JGoodsID as JTAuxGoodsStockGoodsID," & _
                "JAuxAttID1,JAuxAttID2,JStockQty=isnull(sum(JStockQty),0.0) from #TAuxGoodsStock " & _
                "                       " & _
                "               group by JDeptID,JGoodsID,JAuxAttID1,JAuxAttID2 )  " & _
                "                 " & vbTab & vbTab & vbTab & "                     as TAuxGoodsStock on TAuxGoodsStock.JStockDeptID=TSaleGrid.JDeptID  " & _
                " " & vbTab & vbTab & vbTab & "                      and TAuxGoodsStock.JTAuxGoodsStockGoodsID=TSaleGrid.JGoodsID  " & _
                "" & vbTab & vbTab & vbTab & "                      and TAuxGoodsStock.JAuxAttID1=TSaleGrid.JAuxAttID1  " & _
                " " & vbTab & vbTab & vbTab & _
                "                  and TAuxGoodsStock.JAuxAttID2=TSaleGrid.JAuxAttID2 '  " & _
                "                  else  " & _
                "                  set @sLCondition='left outer join  " & _
                "                                     (select JDeptID as JStockDeptID,JGoodsID as JTGoodsStockGoodsID, " & _
                "JAuxAttID1=0,JAuxAttID2=0,JStockQty=isnull(sum(JStockQty),0.0) from #TGoodsStock " & _
                "                       " & _
                "               group by JDeptID,JGoodsID )  " & _
                "                 " & vbTab & vbTab & vbTab & "                     as TGoodsStock on TGoodsStock.JStockDeptID=TSaleGrid.JDeptID  " & _
                " " & vbTab & vbTab & vbTab & "                      and TGoodsStock.JTGoodsStockGoodsID=TSaleGrid.JGoodsID  " & _
                "" & vbTab & vbTab & vbTab & "                      and TGoodsStock.JAuxAttID1=TSaleGrid.JAuxAttID1  " & _
                " " & vbTab & vbTab & vbTab & _
                "                  and TGoodsStock.JAuxAttID2=TSaleGrid.JAuxAttID2 '  " & _
                "                  if exists(select * from sysobjects where name=@sBuildTable)  " & vbTab & vbTab & _
                "                  exec('drop table  '+@sBuildTable)  " & vbTab & vbTab & vbTab & "    " & _
                "                 exec(  " & vbTab & vbTab & _
                "                  'set nocount on  " & _
                "                  declare @iAux1402 int " & _
                "                     declare @iVer varchar(10)" & vbTab & vbTab & vbTab & vbTab & _
                "                     select @iVer=jpara from tsystempara where jid=41018  " & _
                "                  if @iVer=''60''  " & _
                "                  begin  " & _
                "                      set @iAux1402=-1  " & _
                "                      select top 0 JDeptID=0,JStockID=0,JClassID=0,JGoodsID=0,JAuxAttID1=0,JAuxAttID2=0,JStockQty=convert(dec(18,6),0),JNoUse=0  into #TAuxGoodsStock  " & _
                "                  " & vbTab & vbTab & "  insert into #TAuxGoodsStock    " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
                "    " & vbTab & vbTab & vbTab & "  exec CCoreAuxGoodsStockCost @sDeptID='''+@sDeptID+''',@sStockID='''+@sStockID+''',@sGoodsID='''+@sGoodsID+''',@NeedCost=0 " & _
                "  " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
                "   end  " & _
                "                  else  " & _
                "                  begin  " & _
                "                      set @iAux1402=0  " & _
                "                  " & vbTab & _
                "  select top 0 JDeptID=0,JStockID=0,JGoodsID=0,JStockQty=convert(dec(18,6),0)  into #TGoodsStock " & _
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  " & vbTab & vbTab & _
                "insert into #TGoodsStock" & _
                "           " & vbTab & vbTab & vbTab & vbTab & vbTab & _
                "    exec CCoreGoodsStockCost  @sDeptID='''+@sDeptID+''',@sStockID='''+@sStockID+''',@sGoodsID='''+@sGoodsID+''',@NeedCost=0 " & _
                "  " & vbTab & vbTab & vbTab & vbTab & vbTab & " end  " & _
                "                   select TSaleGrid.JDeptID,TSaleGrid.JGoodsID,TSaleGrid.JAuxAttID1,TSaleGrid.JAuxAttID2,  " & _
                "                  JGoodsCode,JGoodsName=case TSaleGrid.JAuxAttID1 when -1 then JGoodsName+''[销售调价单]'' else JGoodsName end, " & _
                "                  JClassName=isnull(TBasicSort.JClassName,''''),JUnit,JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''''), " & vbTab & _
                "         " & _
                "               " & vbTab & "  JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''''),  " & _
                "               " & vbTab & "          JGridQty,JStockQty=isnull(JStockQty,0.0),JGridAmt into  '+ @sBuildTable +'  " & _
                "                  " & vbTab & "  from  " & vbTab & vbTab & "(  " & _
                "   " & vbTab & "  select  JDeptID,JGoodsID,JGridQty=sum(JGridQty),JGridAmt=sum(JGridAmt),JAuxAttID1,JAuxAttID2  " & _
                "   " & vbTab & "  from   " & _
                "   " & vbTab & "   (  " & _
                " " & vbTab & "  select JBillDate,JDeptID=tdepartment.JID,JGoodsID,  " & _
                " " & vbTab & "  JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end,  " & _
                " " & vbTab & "  JGridAmt,JAuxAttID1,JAuxAttID2  " & _
                " " & vbTab & "  from tposgrid  " & _
                " " & vbTab & "  left outer join tposbill on tposbill.jid=tposgrid.jbillid  " & _
                " " & vbTab & "  left outer join tstock on tstock.jid=tposbill.jstockid  " & _
                " " & vbTab & "  left outer join tdepartment on tdepartment.jid=tstock.jdeptid  " & _
                " " & vbTab & "  union all  " & _
                " " & vbTab & "  select  JBillDate,JDeptID=tdepartment.JID,JGoodsID,  " & _
                " " & vbTab & "  JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end,  " & _
                " " & vbTab & "  JGridAmt,JAuxAttID1,JAuxAttID2  " & _
                " " & vbTab & "  from tposgridhist  " & _
                " " & vbTab & "  left outer join tposbillhist on tposbillhist.jbillid=tposgridhist.jbillid  " & _
                " " & vbTab & "  left outer join tstock on tstock.jid=tposbillhist.jstockid  " & _
                " " & vbTab & "  left outer join tdepartment on tdepartment.jid=tstock.jdeptid  " & _
                " " & vbTab & "  union all  " & _
                " " & vbTab & "  select  JBillDate,JDeptID,tstockiogrid.JGoodsID,  " & _
                " " & vbTab & "  JGridQty=case when JMultiUnitID>0 then isnull(JAuxQty,JGridQty)*JTransRate else isnull(JAuxQty,JGridQty) end, " & _
                " " & vbTab & "  JGridAmt=case JGridQty when 0 then 0 else (JGridAmt/JGridQty)*isnull(JAuxQty,JGridQty) end ,  " & _
                "                  JAuxAttID1=isnull(JAuxAttID1,0),JAuxAttID2=isnull(JAuxAttID2,0)  " & _
                " " & vbTab & "  from tstockiogrid  " & _
                " " & vbTab & "  left outer join tstockiobill on tstockiobill.jid=tstockiogrid.jbillid  " & _
                " " & vbTab & "  left outer join tstockiogridaux on tstockiogridaux.jbillid=tstockiogrid.jbillid " & _
                "  " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "     and  tstockiogridaux.jgoodsid=tstockiogrid.jgoodsid  " & _
                " " & vbTab & "  where tstockiobill.juseid>=0 and jbilltype in (1201,1199,1209)  " & _
                " " & vbTab & "  union all  " & _
                " " & vbTab & "  select  JBillDate,JDeptID,JGoodsID,  " & _
                " " & vbTab & "  JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end,  " & _
                " " & vbTab & "  JGridAmt,JAuxAttID1=@iAux1402,JAuxAttID2=@iAux1402  " & _
                " " & vbTab & "   from tadjgrid  " & _
                " " & vbTab & "  left outer join TAdjBill on TAdjBill.jid=tadjgrid.jbillid  " & _
                " " & vbTab & "   where TAdjBill.JUseID>=0 and TAdjBill.JBillType=1402  " & _
                "                         " & vbTab & "  ) as TB    where year(JBillDate)*10000+month(jbilldate)*100+day(jbilldate)  between '+ @iBeginDate +' and '+@iEndDate+ '   " & vbTab & "  " & _
                "                   group by JDeptID,JGoodsID,JAuxAttID1,JAuxAttID2  " & _
                "                  ) as TSaleGrid  " & _
                "                  left outer join tgoods on tgoods.jid=TSaleGrid.jgoodsid  " & _
                " " & vbTab & " left outer join tbasicsort on tbasicsort.jid=tgoods.jclassid  " & _
                "                  LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1 ON TGoodsAuxAtt1.JID = TSaleGrid.JAuxAttID1 " & _
                "                     " & vbTab & " LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = TSaleGrid.JAuxAttID2 " & _
                "                   " & _
                "  " & vbTab & "  '  " & _
                "                  " & vbTab & "  +@sLCondition + @sCondtion  " & vbTab & vbTab & _
                "                  )   "
        PRunTransCmd(sSql)

    End Sub
End Class
