Imports System
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Math


Partial Public Class AccountSet

    Private Sub PAfterCreate2009_10_20091015()
        Dim strSql As String = ""
        ''******批发销售单******
        strSql = "if not exists(select * from topbottom where  jfunctionid=1515 and JFieldName='JSubtractAmt') insert topbottom values(1515,110,'扣减项:','扣减项:',20,51,0,1,'JSubtractAmt')"
        PRunTransCmd(strSql)
        strSql = "if not exists(select * from topbottom where jfunctionid=1515 and JSystemName='收款人:')  insert topbottom values(1515,120,'收款人:','收款人:',20,61,0,1,'') "
        PRunTransCmd(strSql)
        strSql = "if not exists(select * from topbottom where jfunctionid=1515 and JSystemName='会计:')  insert topbottom values(1515,130,'会计:','会计:',60,61,0,1,'')"
        PRunTransCmd(strSql)
        strSql = "if not exists(select * from topbottom where jfunctionid=1515 and JSystemName='出纳:')  insert topbottom values(1515,140,'出纳:','出纳:',100,61,0,1,'') "
        PRunTransCmd(strSql)
        strSql = "if not exists(select * from topbottom where jfunctionid=1515 and JSystemName='委托受权人:') insert topbottom values(1515,150,'委托受权人:','委托受权人:',140,61,0,1,'') "
        PRunTransCmd(strSql)
        strSql = "if not exists(select * from topbottom where jfunctionid=1515 and JSystemName='截止日期:')   insert topbottom values(1515,160,'截止日期:','截止日期:',140,51,0,1,'JEndDate') "
        PRunTransCmd(strSql)


        ''******VGoodsStockAnalyse******
        Dim isExists As Boolean = _
        PSelectDSWithTrans("sysobjects", " where name = 'VGoodsStockAnalyse'").Tables(0).Rows.Count > 0
        If isExists Then '如果存在则删除
            strSql = " Drop View VGoodsStockAnalyse"
            PRunTransCmd(strSql)
        End If
        strSql = " create VIEW VGoodsStockAnalyse" & _
        " as " & _
        " select TStockQtyAnalyse.JDeptID,TGoods.JClassID,TStockQtyAnalyse.JGoodsID, " & _
        " TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit," & _
        " TStockQtyAnalyse.JMaxStockQty,TStockQtyAnalyse.JMinStockQty," & _
        " JStockQty=VGoodsStock.JNowQty ," & _
        " JBalanceQty=case when VGoodsStock.JNowQty > TStockQtyAnalyse.JMaxStockQty  " & _
        " then VGoodsStock.JNowQty - TStockQtyAnalyse.JMaxStockQty " & _
        " when VGoodsStock.JNowQty < TStockQtyAnalyse.JMinStockQty  " & _
        " then VGoodsStock.JNowQty - TStockQtyAnalyse.JMinStockQty else 0 end" & _
        " from TStockQtyAnalyse " & _
        " left outer join (select JDeptID,JGoodsID,JNowQty=sum(JNowQty) from VGoodsStock " & _
        " group by JDeptID,JGoodsID) as VGoodsStock  " & _
        " on VGoodsStock.JDeptID=TStockQtyAnalyse.JDeptID and VGoodsStock.JGoodsID=TStockQtyAnalyse.JGoodsID " & _
        " left outer join TGoods on TGoods.JID=TStockQtyAnalyse.JGoodsID" & _
        " where VGoodsStock.JNowQty is not null "

        PRunTransCmd(strSql)

        '********增加参数项
        strSql = "if not exists(select * from tpospara where  JParaOrderID=52)  insert tpospara(JMachineID,JPara,JParaText,JParaOrderID) select JMachineID,JPara=1, " & _
                 " JParaText='', JParaOrderID=52 from tpospara group by JMachineID"
        PRunTransCmd(strSql)

        ''*****将“JStateName”项改成“JUseState”
        strSql = "update tbodycol set JFieldName='JUseState' where jfunctionid=31201 and JFieldName='JStateName' "
        PRunTransCmd(strSql)

        ''**********update TPosGrid tmp  补充TPosGrid .JHandleID 
        strSql = "UPDATE TPosGrid SET JHandleID = TPosBill.JHandleID " & _
                     "FROM TPosGrid LEFT OUTER JOIN" & _
                     " TPosBill ON TPosBill.JID = TPosGrid.JBillID " & _
                     " where TPosGrid.JHandleID=0 or TPosGrid.JHandleID is Null"
        PRunTransCmd(strSql)

        ''*********Update TPosGridHist tmp  补充TPosGridHist .JHandleID 
        strSql = "UPDATE TPosGridHist SET JHandleID = TPosBillHist.JHandleID " & _
                     "FROM TPosGridHist LEFT OUTER JOIN" & _
                     " TPosBillHist ON TPosBillHist.JBillID = TPosGridHist.JBillID " & _
                     " where TPosGridHist.JHandleID=0 or TPosGridHist.JHandleID is Null"
        PRunTransCmd(strSql, 240)

        '*******Create Proc CPosBillList2
        isExists = _
        PSelectDSWithTrans("sysobjects", " where name = 'CPosBillList2'").Tables(0).Rows.Count > 0
        If isExists Then '如果存在则删除
            strSql = " Drop proc CPosBillList2"
            PRunTransCmd(strSql)
        End If
        strSql = " create proc CPosBillList2 " & _
                 "(@sMachineCode varchar(100)='a1',@Fields varchar(1000)=' * ', " & _
                 "@GroupFields varchar(1000)='',    @Con varchar(1000)='',@DateCon varchar(1000)='') " & _
                 "as " & _
                 " set nocount on " & _
                 " declare @sql varchar(5000) " & _
                 " declare @sIntoTable varchar(100) " & _
                 " set @sIntoTable ='tmp'+@sMachineCode+'PosBill' " & _
                 " exec('if exists(select * from sysobjects where name =''' + @sIntoTable +''')            drop table ' + @sIntoTable) " & _
                 " set @sql= 'select a.JID,JBillDate,JBillCode = JSequenceID,TStock.JDeptID,JDeptCode=TDepartment.JClassCode, " & _
                 " JDeptName=TDepartment.JClassName,JStockID,JStockCode=TStock.JClassCode,JStockName=TStock.JClassName,  " & _
                 " JMachineID, g.JClassID, " & _
                 "        JClassCode = isnull(TBasicSort.JClassCode, ''''), " & _
                 "        JClassName = isnull(TBasicSort.JClassName, ''''),  a.JGoodsID,g.JGoodsCode, g.JGoodsName, g.JModel,JMultiUnitID, " & _
                 "        JUnit = CASE JMultiUnitID WHEN 0 THEN g.JUnit ELSE TMultiUnit.JUnit END,  " & _
                 "        JAuxAttID1 = isnull(JAuxAttID1, 0), " & _
                 "        JAuxAttCode1 = isnull(TGoodsAuxAtt1.JClassCode, ''''), " & _
                 "        JAuxAttName1 = isnull(TGoodsAuxAtt1.JClassName, ''''), " & _
                 "        JAuxAttID2 = isnull(JAuxAttID2, 0), " & _
                 "        JAuxAttCode2 = isnull(TGoodsAuxAtt2.JClassCode, ''''), " & _
                 "        JAuxAttName2 = isnull(TGoodsAuxAtt2.JClassName, ''''),  a.JPointSalePrice, " & _
                 "    JGridQty,JProductCode, " & _
                 "       JGridPrice = CASE JGridQty WHEN 0 THEN 0.0 ELSE round(JGridAmt / JGridQty, 2) END, " & _
                 "        JGridAmt = CASE JGridQty WHEN 0 THEN 0.0 ELSE JGridAmt END, " & _
                 "        a.JInputrID, JUserCode, JUserName, a.JCustomID, " & _
                 "        JCustomCode= ISNULL(TMemberCard.JEmpCode, ''''),  " & _
                 " JCustomName= ISNULL(TMemberCard.JEmpName, ''''),     a.JHandleID, " & _
                 "        JHandleCode=ISNULL(TEmployee.JEmpCode, ''''),  " & _
                 " JHandleName=ISNULL(TEmployee.JEmpName, ''''),  g.JSupplyType,  JTeamCode,a.JMemo,JSaleType, " & _
                 "        a.JSupClientID, " & _
                 "       JSupClientCode = case a.JSupClientID when 0 then '''' else TSupClient.JSupClientCode end, " & _
                 "       JSupClientName = case a.JSupClientID when 0 then '''' else TSupClient.JSupClientName end, " & _
                 "       JGridType, " & _
                 "        JGridTypeName = CASE JGridType WHEN 3001 THEN ''收据'' " & _
                 "                                WHEN 3002 THEN ''发票'' " & _
                 "                                ELSE '''' END,  " & _
                 " JCRCID,JBillAmt,JWithdrawID, " & _
                 "        JSaleMethodName = CASE JWithdrawID WHEN 0 THEN ''销售'' WHEN 1 THEN ''退货'' ELSE '''' END ,   " & _
                 "    a.JPriceAttID " & _
                 "     into ' + @sIntoTable + '   from  " & _
                 " ( SELECT b.JID,JMachineID,JStockID,JInputrID,JSequenceID,JBillDate,JCustomID,JBillAmt,g.JHandleID, " & _
                 "       JMemo,JGridType,JTeamCode,JCommissionRate,b.JSupClientID,JWithdrawID, " & _
                 "       JClientName,JClientAddress,JTakeMethod, " & _
                 "       JAccBillID,JSaleType,JWeather,JHighestTemp,JLowestTemp,JGoodsID,JGridQty,JGridAmt,JPointSalePrice, " & _
                 "       JAuxAttID1,JAuxAttID2,JMultiUnitID, " & _
                 "       JTaxRate,JCRCID,JProductCode,JSettlementID,JSaveCardID,JCreditCardNO, " & _
                 "       JPriceAttID,JTransRate " & _
                 " from TPosBill b " & _
                 " left outer join TPosGrid g on b.JID=g.JBillID '+@DateCon +' " & _
                 " union all " & _
                 "SELECT b.JBillID as JID,JMachineID,JStockID,JInputrID,JSequenceID,JBillDate,JCustomID,JBillAmt,g.JHandleID, " & _
                 "       JMemo,JGridType,JTeamCode,JCommissionRate,b.JSupClientID,JWithdrawID, " & _
                 "       JClientName,JClientAddress,JTakeMethod, " & _
                 "       JAccBillID,JSaleType,JWeather,JHighestTemp,JLowestTemp,JGoodsID,JGridQty,JGridAmt,JPointSalePrice, " & _
                 "       JAuxAttID1,JAuxAttID2,JMultiUnitID, " & _
                 "       JTaxRate,JCRCID,JProductCode,JSettlementID,JSaveCardID,JCreditCardNO, " & _
                 "       JPriceAttID,JTransRate " & _
                 " from TPosBillHist b " & _
                 " left outer join TPosGridHist g on b.JBillID=g.JBillID '+@DateCon +' " & _
                 " ) as a left outer join TStock on a.JStockID =TStock.JID " & _
                 " left outer join TDepartment on TDepartment.JID =TStock.JDeptID " & _
                 " left outer join TGoods g on g.JID=a.JGoodsID left outer join TBasicSort on TBasicSort.JID=g.JClassID " & _
                 " left outer join TUser on TUser.JID=a.JInputrID left outer join TMemberCard on TMemberCard.JID=a.JCustomID " & _
                 " left outer join TEmployee on TEmployee.JID=a.JHandleID " & _
                 " LEFT OUTER JOIN TMultiUnit ON TMultiUnit.JID = a.JMultiUnitID " & _
                 " LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1 ON TGoodsAuxAtt1.JID = a.JAuxAttID1  " & _
                 " LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = a.JAuxAttID2   " & _
                 " LEFT OUTER JOIN TSupClient as TSupClient ON TSupClient.JID = a.JSupClientID '  exec(@sql) " & _
                 " set @sql='Select ' + @Fields +' from ' +@sIntoTable + ' '+ @Con +' '+ @GroupFields " & _
                 " set @sql=@sql+' if exists(select * from sysobjects where name =''' + @sIntoTable +''')            drop table ' + @sIntoTable " & _
                 " exec(@sql) "
        PRunTransCmd(strSql)

        ''*******创View VPosBillList
        isExists = _
        PSelectDSWithTrans("sysobjects", " where name = 'VPosBillList'").Tables(0).Rows.Count > 0
        If isExists Then '如果存在则删除
            strSql = " Drop View VPosBillList"
            PRunTransCmd(strSql)
        End If
        strSql = "CREATE view VPosBillList as " & _
                 "SELECT TmpPosBillList.JID, TmpPosBillList.JBillDate, " & _
                 "       TmpPosBillList.JSequenceID AS JBillCode, TmpPosBillList.JDeptID, " & _
                 "       dbo.TDepartment.JClassCode AS JDeptCode, " & _
                 "       dbo.TDepartment.JClassName AS JDeptName, TmpPosBillList.JStockID, " & _
                 "       TmpPosBillList.JStockCode, TmpPosBillList.JStockName, " & _
                 "       TmpPosBillList.JTeamCode, TmpPosBillList.JMachineID, dbo.TGoods.JClassID, " & _
                 "       ISNULL(dbo.TBasicSort.JClassCode, '') AS JClassCode, " & _
                 "       ISNULL(dbo.TBasicSort.JClassName, '') AS JClassName, TmpPosBillList.JGoodsID, " & _
                 "       dbo.TGoods.JGoodsCode, dbo.TGoods.JGoodsName, dbo.TGoods.JModel, " & _
                 "       dbo.TGoods.JUnit, dbo.TGoods.JSeasonID, dbo.TGoods.JBrandID, dbo.TGoods.JSex, " & _
                 "       dbo.TGoods.JPlace, ISNULL(TmpPosBillList.JAuxAttID1, 0) AS JAuxAttID1, " & _
                 "       CASE JAuxAttID1 WHEN 0 THEN '' ELSE TGoodsAuxAtt1.JClassCode END AS JAuxAttCode1, " & _
                 "       CASE JAuxAttID1 WHEN 0 THEN '' ELSE TGoodsAuxAtt1.JClassName END AS jAuxAttName1, " & _
                 "       ISNULL(TmpPosBillList.JAuxAttID2, 0) AS JAuxAttID2, " & _
                 "       CASE JAuxAttID2 WHEN 0 THEN '' ELSE TGoodsAuxAtt2.JClassCode END AS JAuxAttCode2, " & _
                 "       CASE JAuxAttID2 WHEN 0 THEN '' ELSE TGoodsAuxAtt2.JClassName END AS jAuxAttName2, " & _
                 "       CASE TmpPosBillList.JMultiUnitID WHEN 0 THEN TmpPosBillList.JPointSalePrice ELSE " & _
                 "       TmpPosBillList.JPointSalePrice / TmpPosBillList.JTransRate END AS JPointSalePrice, " & _
                 "       CASE TmpPosBillList.JMultiUnitID WHEN 0 THEN TmpPosBillList.JGridQty ELSE TmpPosBillList.JGridQty " & _
                 "       * TmpPosBillList.JTransRate END AS JGridQty, " & _
                 "       CASE CASE TmpPosBillList.JMultiUnitID WHEN 0 THEN TmpPosBillList.JGridQty ELSE " & _
                 "       TmpPosBillList.JGridQty * TmpPosBillList.JTransRate END WHEN 0 THEN 0.0 ELSE round(TmpPosBillList.JGridAmt " & _
                 "       / CASE TmpPosBillList.JMultiUnitID WHEN 0 THEN TmpPosBillList.JGridQty ELSE TmpPosBillList.JGridQty " & _
                 "       * TmpPosBillList.JTransRate END, 2) END AS JGridPrice, TmpPosBillList.JTaxRate, " & _
                 "       ROUND(CASE TmpPosBillList.JGridQty WHEN 0 THEN 0.0 ELSE TmpPosBillList.JGridAmt " & _
                 "       END / (1 + TmpPosBillList.JTaxRate), 2) AS JNoTaxAmt, " & _
                 "       CASE TmpPosBillList.JGridQty WHEN 0 THEN 0.0 ELSE TmpPosBillList.JGridAmt END - " & _
                 "       ROUND(CASE TmpPosBillList.JGridQty WHEN 0 THEN 0.0 ELSE TmpPosBillList.JGridAmt " & _
                 "       END / (1 + TmpPosBillList.JTaxRate), 2) AS JTaxAmt, " & _
                 "       CASE TmpPosBillList.JGridQty WHEN 0 THEN 0.0 ELSE TmpPosBillList.JGridAmt END AS " & _
                 "       JGridAmt, " & _
                 "       CASE WHEN TmpPosBillList.JGridAmt <= 0 THEN 0.0 ELSE CASE isnull(VPosGridCount.JGridCount, " & _
                 "       0) WHEN 0 THEN 0.0 ELSE round(isnull(VPosCollectGrid.JCollectAmt, 0.0) " & _
                 "       / VPosGridCount.JGridCount, 2) END END AS JPosDescAmt, TmpPosBillList.JInputrID, " & _
                 "       dbo.TUser.JUserCode, dbo.TUser.JUserName, TmpPosBillList.JCustomID, " & _
                 "       ISNULL(dbo.TMemberCard.JEmpCode, '') AS JCustomCode, " & _
                 "       ISNULL(dbo.TMemberCard.JEmpName, '') AS JCustomName, " & _
                 "       TmpPosBillList.JHandleID, ISNULL(dbo.TEmployee.JEmpCode, '') AS JHandleCode, " & _
                 "       ISNULL(dbo.TEmployee.JEmpName, '') AS JHandleName, " & _
                 "       ISNULL(dbo.VSaleCostPrice.JCostPrice, 0) AS JCostPrice, " & _
                 "       ISNULL(ROUND(dbo.VSaleCostPrice.JCostPrice * TmpPosBillList.JGridQty2, 2), 0) " & _
                 "       AS JCostAmt, " & _
                 "       ROUND(CASE TmpPosBillList.JGridQty WHEN 0 THEN 0.0 ELSE TmpPosBillList.JGridAmt " & _
                 "       END / (1 + TmpPosBillList.JTaxRate), 2) " & _
                 "       - ISNULL(ROUND(dbo.VSaleCostPrice.JCostPrice * TmpPosBillList.JGridQty2, 2), 0) " & _
                 "       AS JGPAmt, 0.0 AS JSingleGPPercent, TmpPosBillList.JSupClientID, " & _
                 "       ISNULL(TSupClient2.JSupClientCode, '') AS JSupClientCode, " & _
                 "       ISNULL(TSupClient2.JSupClientName, '') AS JSupClientName, " & _
                 "       dbo.TGoods.JSupClientID AS JSupplierID, dbo.TGoods.JSupplyType, " & _
                 "       CASE TGoods.JSupplyType WHEN 0 THEN isnull(TSupClient.JSupClientCode, '') " & _
                 "       ELSE isnull(TmpSupplier.JClassCode, '') END AS JSupplierCode, " & _
                 "       CASE TGoods.JSupplyType WHEN 0 THEN isnull(TSupClient.JSupClientName, '') " & _
                 "       ELSE isnull(TmpSupplier.JClassName, '') END AS JSupplierName, " & _
                 "       TmpPosBillList.JWithdrawID, TmpPosBillList.JPriceAttID " & _
                 "FROM (SELECT TPosBill.JID, JBillDate = CONVERT(char(20), JBillDate, 120), " & _
                 "               TPosBill.JSequenceID, TPosBill.JStockID, JStockCode = TStock.JClassCode, " & _
                 "               JStockName = TStock.JClassName, TStock.JDeptID, TPosBill.JMachineID, " & _
                 "               TPosBill.JInputrID, TPosBill.JCustomID, TPosGrid.JHandleID, " & _
                 "               TPosBill.JWithdrawID, TPosBill.JMemo, TPosGrid.JGoodsID, " & _
                 "               TPosGrid.JAuxAttID1, TPosGrid.JAuxAttID2, TPosGrid.JMultiUnitID, " & _
                 "               TPosGrid.JPointSalePrice, TPosGrid.JTaxRate, TPosGrid.JGridQty, " & _
                 "               JGridQty2 = CASE TPosGrid.JMultiUnitID WHEN 0 THEN TPosGrid.JGridQty ELSE " & _
                 "               TPosGrid.JGridQty * TPosGrid.JTransRate END, TPosGrid.JGridAmt, " & _
                 "               TPosGrid.JSupClientID, TPosGrid.JPriceAttID, TPosBill.JTeamCode, " & _
                 "               TPosGrid.JTransRate " & _
                 "        FROM TPosBill LEFT OUTER JOIN " & _
                 "              TPosGrid ON TPosGrid.JBillID = TPosBill.JID LEFT OUTER JOIN " & _
                 "              TStock ON TStock.JID = TPosBill.JStockID " & _
                 "        UNION ALL " & _
                 "        SELECT JID = TPosBillHist.JBillID, JBillDate = CONVERT(char(20), JBillDate, 120), " & _
                 "               TPosBillHist.JSequenceID, TPosBillHist.JStockID, " & _
                 "               JStockCode = TStock.JClassCode, JStockName = TStock.JClassName, " & _
                 "               TStock.JDeptID, TPosBillHist.JMachineID, TPosBillHist.JInputrID, " & _
                 "               TPosBillHist.JCustomID, TPosGridHist.JHandleID, TPosBillHist.JWithdrawID, " & _
                 "               TPosBillHist.JMemo, TPosGridHist.JGoodsID, TPosGridHist.JAuxAttID1, " & _
                 "               TPosGridHist.JAuxAttID2, TPosGridHist.JMultiUnitID, " & _
                 "               TPosGridHist.JPointSalePrice, TPosGridHist.JTaxRate, TPosGridHist.JGridQty, " & _
                 "               JGridQty2 = CASE TPosGridHist.JMultiUnitID WHEN 0 THEN TPosGridHist.JGridQty " & _
                 "               ELSE TPosGridHist.JGridQty * TPosGridHist.JTransRate END, " & _
                 "               TPosGridHist.JGridAmt, TPosGridHist.JSupClientID, TPosGridHist.JPriceAttID, " & _
                 "               TPosBillHist.JTeamCode, TPosGridHist.JTransRate " & _
                 "        FROM TPosBillHist LEFT OUTER JOIN " & _
                 "              TPosGridHist ON " & _
                 "               TPosGridHist.JBillID = TPosBillHist.JBillID LEFT OUTER JOIN " & _
                 "              TStock ON TStock.JID = TPosBillHist.JStockID) " & _
                 "       TmpPosBillList LEFT OUTER JOIN " & _
                 "      dbo.TDepartment ON " & _
                 "       dbo.TDepartment.JID = TmpPosBillList.JDeptID LEFT OUTER JOIN " & _
                 "      dbo.TUser ON dbo.TUser.JID = TmpPosBillList.JInputrID LEFT OUTER JOIN " & _
                 "      dbo.TMemberCard ON " & _
                 "       dbo.TMemberCard.JID = TmpPosBillList.JCustomID LEFT OUTER JOIN " & _
                 "      dbo.TEmployee ON " & _
                 "       dbo.TEmployee.JID = TmpPosBillList.JHandleID LEFT OUTER JOIN " & _
                 "      dbo.TGoods ON TmpPosBillList.JGoodsID = dbo.TGoods.JID LEFT OUTER JOIN " & _
                 "      dbo.TSupClient ON dbo.TSupClient.JID = dbo.TGoods.JSupClientID LEFT OUTER JOIN " & _
                 "      dbo.TSupClient TSupClient2 ON " & _
                 "       TSupClient2.JID = TmpPosBillList.JSupClientID LEFT OUTER JOIN " & _
                 "      dbo.TDepartment TmpSupplier ON " & _
                 "       TmpSupplier.JID = dbo.TGoods.JSupClientID LEFT OUTER JOIN " & _
                 "      dbo.TBasicSort ON dbo.TGoods.JClassID = dbo.TBasicSort.JID LEFT OUTER JOIN " & _
                 "      dbo.VSaleCostPrice ON dbo.VSaleCostPrice.JYear = YEAR(TmpPosBillList.JBillDate) " & _
                 "       AND dbo.VSaleCostPrice.JMonth = MONTH(TmpPosBillList.JBillDate) AND " & _
                 "       dbo.VSaleCostPrice.JDeptID = TmpPosBillList.JDeptID AND " & _
                 "       dbo.VSaleCostPrice.JGoodsID = TmpPosBillList.JGoodsID LEFT OUTER JOIN " & _
                 "          (SELECT JBillID, COUNT(*) AS JGridCount " & _
                 "         FROM tposgrid " & _
                 "         WHERE JGridAmt > 0 " & _
                 "         GROUP BY JBillID " & _
                 "         UNION ALL " & _
                 "         SELECT JBillID, COUNT(*) AS JGridCount " & _
                 "         FROM tposgridHist " & _
                 "         WHERE JGridAmt > 0 " & _
                 "         GROUP BY JBillID) VPosGridCount ON " & _
                 "       VPosGridCount.JBillID = TmpPosBillList.JID LEFT OUTER JOIN " & _
                 "          (SELECT JID = 0, JBillID, JSettlementID = 0, SUM(JCollectAmt) AS JCollectAmt, " & _
                 "                JCreditCardNo = '', JSaveCardID = 0 " & _
                 "         FROM (SELECT * " & _
                 "                 FROM tposcollectgrid " & _
                 "                 WHERE JSettlementID IN " & _
                 "                           (SELECT JID " & _
                 "                          FROM TPosSettlement " & _
                 "                          WHERE JMarkID IN (3, 4)) " & _
                 "                 UNION ALL " & _
                 "                 SELECT * " & _
                 "                 FROM tposcollectgridhist " & _
                 "                 WHERE JSettlementID IN " & _
                 "                           (SELECT JID " & _
                 "                          FROM TPosSettlement " & _
                 "                          WHERE JMarkID IN (3, 4))) AS TmpPosCollectGrid " & _
                 "         GROUP BY JBillID) VPosCollectGrid ON " & _
                 "       VPosCollectGrid.JBillID = TmpPosBillList.JID LEFT OUTER JOIN " & _
                 "      dbo.TGoodsAuxAtt TGoodsAuxAtt1 ON " & _
                 "       TGoodsAuxAtt1.JID = TmpPosBillList.JAuxAttID1 LEFT OUTER JOIN " & _
                 "      dbo.TGoodsAuxAtt TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = TmpPosBillList.JAuxAttID2 "

        PRunTransCmd(strSql)

        ''*********Create view VPosSaleAnalyse
        isExists = _
        PSelectDSWithTrans("sysobjects", " where name = 'VPosSaleAnalyse'").Tables(0).Rows.Count > 0
        If isExists Then '如果存在则删除
            strSql = " Drop VIEW VPosSaleAnalyse"
            PRunTransCmd(strSql)
        End If
        strSql = "create VIEW VPosSaleAnalyse " & _
                    " as " & _
                    " select VPosBillList.JID,VPosBillList.JBillDate,JBillCode='TC' " & _
                    "                    +replicate('0',3-len(VPosBillList.JMachineID))+cast(VPosBillList.JMachineID as varchar) " & _
                    "                    +replicate('0',6-len(VPosBillList.JBillCode))+cast(VPosBillList.JBillCode as varchar), " & _
                    "                    VPosBillList.JDeptID,VPosBillList.JDeptCode,VPosBillList.JDeptName, " & _
                    "                    VPosBillList.JStockID,VPosBillList.JStockCode,VPosBillList.JStockName, " & _
                    "                    VPosBillList.JClassID,VPosBillList.JClassCode,VPosBillList.JClassName, " & _
                    "                    VPosBillList.JGoodsID,VPosBillList.JGoodsCode,VPosBillList.JGoodsName,VPosBillList.JModel,VPosBillList.JUnit, " & _
                    "                    VPosBillList.JSeasonID,VPosBillList.JBrandID,VPosBillList.JSex,VPosBillList.JPlace, " & _
                    "                    VPosBillList.JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''), " & _
                    "                    JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),VPosBillList.JAuxAttID2, " & _
                    "                    JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''),JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''), " & _
                    "                    VPosBillList.JPointSalePrice,VPosBillList.JGridQty, " & _
                    "                VPosBillList.JNoTaxAmt,VPosBillList.JTaxAmt, " & _
                    "                VPosBillList.JGridAmt,VposBillList.JTeamCode, " & _
                    "                VPosBillList.JInputrID,VPosBillList.JUserCode, " & _
                    "                    VPosBillList.JUserName,VPosBillList.JCustomID,VPosBillList.JCustomCode,VPosBillList.JCustomName, " & _
                    "                    VPosBillList.JHandleID,VPosBillList.JHandleCode,VPosBillList.JHandleName, " & _
                    "                    VPosBillList.JCostPrice,VPosBillList.JCostAmt,VPosBillList.JGPAmt,JSingleGPPercent=0.0, " & _
                    "                    VPosBillList.JSupplierID,VPosBillList.JSupplyType,VPosBillList.JSupplierCode,VPosBillList.JSupplierName, " & _
                    "               VPosBillList.JSupClientID,VPosBillList.JSupClientCode,VPosBillList.JSupClientName,    " & _
                    "                   VPosBillList.JWithdrawID,   " & _
                    "               VPosBillList.JPriceAttID " & _
                    "                from VPosBillList " & _
                    "                    left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=VPosBillList.JAuxAttID1 " & _
                    "                      left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=VPosBillList.JAuxAttID2   "

        PRunTransCmd(strSql)

        ''*********Create View VPosBillListQueue
        isExists = _
        PSelectDSWithTrans("sysobjects", " where name = 'VPosBillListQueue'").Tables(0).Rows.Count > 0
        If isExists Then '如果存在则删除
            strSql = " Drop View VPosBillListQueue"
            PRunTransCmd(strSql)
        End If
        strSql = "create view VPosBillListQueue as SELECT TmpPosBillList.JID, TmpPosBillList.JBillDate, " & _
                "       TmpPosBillList.JSequenceID AS JBillCode, dbo.TStock.JDeptID, " & _
                "       TmpPosBillList.JTeamCode, dbo.TDepartment.JClassCode AS JDeptCode, " & _
                "       dbo.TDepartment.JClassName AS JDeptName, TmpPosBillList.JStockID, " & _
                "       dbo.TStock.JClassCode AS JStockCode, dbo.TStock.JClassName AS JStockName, " & _
                "       TmpPosBillList.JMachineID, dbo.TGoods.JClassID, " & _
                "       ISNULL(dbo.TBasicSort.JClassCode, '') AS JClassCode, " & _
                "       ISNULL(dbo.TBasicSort.JClassName, '') AS JClassName, TmpPosBillList.JGoodsID, " & _
                "       dbo.TGoods.JGoodsCode, dbo.TGoods.JGoodsName, dbo.TGoods.JModel, " & _
                "       dbo.TGoods.JUnit, dbo.TGoods.JSeasonID, dbo.TGoods.JBrandID, dbo.TGoods.JSex, " & _
                "       dbo.TGoods.JPlace, ISNULL(TmpPosBillList.JAuxAttID1, 0) AS JAuxAttID1, " & _
                "       CASE JAuxAttID1 WHEN 0 THEN '' ELSE TGoodsAuxAtt1.JClassCode END AS JAuxAttCode1, " & _
                "       CASE JAuxAttID1 WHEN 0 THEN '' ELSE TGoodsAuxAtt1.JClassName END AS JAuxAttName1, " & _
                "       ISNULL(TmpPosBillList.JAuxAttID2, 0) AS JAuxAttID2, " & _
                "       CASE JAuxAttID2 WHEN 0 THEN '' ELSE TGoodsAuxAtt2.JClassCode END AS JAuxAttCode2, " & _
                "       CASE JAuxAttID2 WHEN 0 THEN '' ELSE TGoodsAuxAtt2.JClassName END AS jAuxAttName2, " & _
                "       CASE TmpPosBillList.JMultiUnitID WHEN 0 THEN TmpPosBillList.JPointSalePrice ELSE " & _
                "       TmpPosBillList.JPointSalePrice / TMultiUnit.JTransRate END AS JPointSalePrice, " & _
                "       CASE TmpPosBillList.JMultiUnitID WHEN 0 THEN TmpPosBillList.JGridQty ELSE TmpPosBillList.JGridQty " & _
                "       * TMultiUnit.JTransRate END AS JGridQty, " & _
                "       CASE CASE TmpPosBillList.JMultiUnitID WHEN 0 THEN TmpPosBillList.JGridQty ELSE " & _
                "       TmpPosBillList.JGridQty * TMultiUnit.JTransRate END WHEN 0 THEN 0.0 ELSE round(TmpPosBillList.JGridAmt " & _
                "       / CASE TmpPosBillList.JMultiUnitID WHEN 0 THEN TmpPosBillList.JGridQty ELSE TmpPosBillList.JGridQty " & _
                "       * TMultiUnit.JTransRate END, 2) END AS JGridPrice, TmpPosBillList.JTaxRate, " & _
                "       ROUND(CASE TmpPosBillList.JGridQty WHEN 0 THEN 0.0 ELSE TmpPosBillList.JGridAmt " & _
                "       END / (1 + TmpPosBillList.JTaxRate), 2) AS JNoTaxAmt, " & _
                "       CASE TmpPosBillList.JGridQty WHEN 0 THEN 0.0 ELSE TmpPosBillList.JGridAmt END - " & _
                "       ROUND(CASE TmpPosBillList.JGridQty WHEN 0 THEN 0.0 ELSE TmpPosBillList.JGridAmt " & _
                "       END / (1 + TmpPosBillList.JTaxRate), 2) AS JTaxAmt, " & _
                "       CASE TmpPosBillList.JGridQty WHEN 0 THEN 0.0 ELSE TmpPosBillList.JGridAmt END AS " & _
                "       JGridAmt, " & _
                "       CASE WHEN TmpPosBillList.JGridAmt <= 0 THEN 0.0 ELSE CASE isnull(VPosGridCount.JGridCount, " & _
                "       0) WHEN 0 THEN 0.0 ELSE round(isnull(VPosCollectGrid.JCollectAmt, 0.0) " & _
                "       / VPosGridCount.JGridCount, 2) END END AS JPosDescAmt, TmpPosBillList.JInputrID, " & _
                "       dbo.TUser.JUserCode, dbo.TUser.JUserName, TmpPosBillList.JCustomID, " & _
                "       ISNULL(dbo.TMemberCard.JEmpCode, '') AS JCustomCode, " & _
                "       ISNULL(dbo.TMemberCard.JEmpName, '') AS JCustomName, " & _
                "       TmpPosBillList.JHandleID, ISNULL(dbo.TEmployee.JEmpCode, '') AS JHandleCode, " & _
                "       ISNULL(dbo.TEmployee.JEmpName, '') AS JHandleName, 0.0 AS JCostPrice, " & _
                "       0.0 AS JCostAmt, 0.0 AS JGPAmt, 0.0 AS JSingleGPPercent, " & _
                "       TmpPosBillList.JSupClientID, ISNULL(TSupClient2.JSupClientCode, '') " & _
                "       AS JSupClientCode, ISNULL(TSupClient2.JSupClientName, '') AS JSupClientName, " & _
                "       dbo.TGoods.JSupClientID AS JSupplierID, dbo.TGoods.JSupplyType, " & _
                "       CASE TGoods.JSupplyType WHEN 0 THEN isnull(TSupClient.JSupClientCode, '') " & _
                "       ELSE isnull(TmpSupplier.JClassCode, '') END AS JSupplierCode, " & _
                "       CASE TGoods.JSupplyType WHEN 0 THEN isnull(TSupClient.JSupClientName, '') " & _
                "       ELSE isnull(TmpSupplier.JClassName, '') END AS JSupplierName, " & _
                "       TmpPosBillList.JWithdrawID, TmpPosBillList.JPriceAttID " & _
                "FROM (SELECT TPosBill.JID, TPosBill.JBillDate, TPosBill.JSequenceID, TPosBill.JStockID, " & _
                "               TPosBill.JTeamCode, TPosBill.JMachineID, TPosBill.JInputrID, " & _
                "               TPosBill.JCustomID, TPosGrid.JHandleID, TPosBill.JWithdrawID, " & _
                "               TPosBill.JMemo, TPosGrid.JGoodsID, TPosGrid.JAuxAttID1, " & _
                "               TPosGrid.JAuxAttID2, TPosGrid.JMultiUnitID, TPosGrid.JPointSalePrice, " & _
                "               TPosGrid.JTaxRate, TPosGrid.JGridQty, TPosGrid.JGridAmt, " & _
                "               TPosGrid.JSupClientID, TPosGrid.JPriceAttID " & _
                "        FROM TPosBill LEFT OUTER JOIN " & _
                "              TPosGrid ON TPosGrid.JBillID = TPosBill.JID " & _
                "        UNION ALL " & _
                "        SELECT JID = TPosBillHist.JBillID, TPosBillHist.JBillDate, " & _
                "               TPosBillHist.JSequenceID, TPosBillHist.JStockID, TPosBillHist.JTeamCode, " & _
                "               TPosBillHist.JMachineID, TPosBillHist.JInputrID, TPosBillHist.JCustomID, " & _
                "               TPosGridHist.JHandleID, TPosBillHist.JWithdrawID, TPosBillHist.JMemo, " & _
                "               TPosGridHist.JGoodsID, TPosGridHist.JAuxAttID1, TPosGridHist.JAuxAttID2, " & _
                "               TPosGridHist.JMultiUnitID, TPosGridHist.JPointSalePrice, " & _
                "               TPosGridHist.JTaxRate, TPosGridHist.JGridQty, TPosGridHist.JGridAmt, " & _
                "               TPosGridHist.JSupClientID, TPosGridHist.JPriceAttID " & _
                "        FROM TPosBillHist LEFT OUTER JOIN " & _
                "              TPosGridHist ON TPosGridHist.JBillID = TPosBillHist.JBillID) " & _
                "       TmpPosBillList LEFT OUTER JOIN " & _
                "      dbo.TStock ON dbo.TStock.JID = TmpPosBillList.JStockID LEFT OUTER JOIN " & _
                "      dbo.TDepartment ON dbo.TDepartment.JID = dbo.TStock.JDeptID LEFT OUTER JOIN " & _
                "      dbo.TUser ON dbo.TUser.JID = TmpPosBillList.JInputrID LEFT OUTER JOIN " & _
                "      dbo.TMemberCard ON " & _
                "       dbo.TMemberCard.JID = TmpPosBillList.JCustomID LEFT OUTER JOIN " & _
                "      dbo.TEmployee ON " & _
                "       dbo.TEmployee.JID = TmpPosBillList.JHandleID LEFT OUTER JOIN " & _
                "      dbo.TGoods ON TmpPosBillList.JGoodsID = dbo.TGoods.JID LEFT OUTER JOIN " & _
                "      dbo.TSupClient ON dbo.TSupClient.JID = dbo.TGoods.JSupClientID LEFT OUTER JOIN " & _
                "      dbo.TSupClient TSupClient2 ON " & _
                "       TSupClient2.JID = TmpPosBillList.JSupClientID LEFT OUTER JOIN " & _
                "      dbo.TDepartment TmpSupplier ON " & _
                "       TmpSupplier.JID = dbo.TGoods.JSupClientID LEFT OUTER JOIN " & _
                "      dbo.TBasicSort ON dbo.TGoods.JClassID = dbo.TBasicSort.JID LEFT OUTER JOIN " & _
                "      dbo.TMultiUnit ON dbo.TMultiUnit.JID = TmpPosBillList.JMultiUnitID AND " & _
                "       dbo.TMultiUnit.JGoodsID = TmpPosBillList.JGoodsID LEFT OUTER JOIN " & _
                "          (SELECT JBillID, COUNT(*) AS JGridCount " & _
                "         FROM tposgrid " & _
                "         WHERE JGridAmt > 0 " & _
                "         GROUP BY JBillID " & _
                "         UNION ALL " & _
                "         SELECT JBillID, COUNT(*) AS JGridCount " & _
                "         FROM tposgridHist " & _
                "         WHERE JGridAmt > 0 " & _
                "         GROUP BY JBillID) VPosGridCount ON " & _
                "       VPosGridCount.JBillID = TmpPosBillList.JID LEFT OUTER JOIN " & _
                "          (SELECT JID = 0, JBillID, JSettlementID = 0, SUM(JCollectAmt) AS JCollectAmt, " & _
                "                JCreditCardNo = '', JSaveCardID = 0 " & _
                "         FROM (SELECT * " & _
                "                 FROM tposcollectgrid " & _
                "                 WHERE JSettlementID IN " & _
                "                           (SELECT JID " & _
                "                          FROM TPosSettlement " & _
                "                          WHERE JMarkID IN (3, 4)) " & _
                "                 UNION ALL " & _
                "                 SELECT * " & _
                "                 FROM tposcollectgridhist " & _
                "                 WHERE JSettlementID IN " & _
                "                           (SELECT JID " & _
                "                          FROM TPosSettlement " & _
                "                          WHERE JMarkID IN (3, 4))) AS TmpPosCollectGrid " & _
                "         GROUP BY JBillID) VPosCollectGrid ON " & _
                "       VPosCollectGrid.JBillID = TmpPosBillList.JID LEFT OUTER JOIN " & _
                "      dbo.TGoodsAuxAtt TGoodsAuxAtt1 ON " & _
                "       TGoodsAuxAtt1.JID = TmpPosBillList.JAuxAttID1 LEFT OUTER JOIN " & _
                "      dbo.TGoodsAuxAtt TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = TmpPosBillList.JAuxAttID2 "
        PRunTransCmd(strSql)


        ''*********Create view VPosSaleAnalyseQueue
        isExists = _
        PSelectDSWithTrans("sysobjects", " where name = 'VPosSaleAnalyseQueue'").Tables(0).Rows.Count > 0
        If isExists Then '如果存在则删除
            strSql = " Drop View VPosSaleAnalyseQueue"
            PRunTransCmd(strSql)
        End If
        strSql = "create VIEW VPosSaleAnalyseQueue " & _
                " as " & _
                " select VPosBillListQueue.JID,VPosBillListQueue.JBillDate,JBillCode='TC' " & _
                "                          +replicate('0',3-len(VPosBillListQueue.JMachineID))+cast(VPosBillListQueue.JMachineID as varchar) " & _
                "                          +replicate('0',6-len(VPosBillListQueue.JBillCode))+cast(VPosBillListQueue.JBillCode as varchar), " & _
                "                          VPosBillListQueue.JDeptID,VPosBillListQueue.JDeptCode,VPosBillListQueue.JDeptName, " & _
                "                          VPosBillListQueue.JStockID,VPosBillListQueue.JStockCode,VPosBillListQueue.JStockName, " & _
                "                          VPosBillListQueue.JClassID,VPosBillListQueue.JClassCode,VPosBillListQueue.JClassName, " & _
                "                          VPosBillListQueue.JGoodsID,VPosBillListQueue.JGoodsCode,VPosBillListQueue.JGoodsName,VPosBillListQueue.JModel,VPosBillListQueue.JUnit, " & _
                "                          VPosBillListQueue.JSeasonID,VPosBillListQueue.JBrandID,VPosBillListQueue.JSex,VPosBillListQueue.JPlace, " & _
                "                          VPosBillListQueue.JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''), " & _
                "                          JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),VPosBillListQueue.JAuxAttID2, " & _
                "                          JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''),JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''), " & _
                "                          VPosBillListQueue.JPointSalePrice,VPosBillListQueue.JGridQty, " & _
                "                      VPosBillListQueue.JNoTaxAmt,VPosBillListQueue.JTaxAmt, " & _
                "                      VPosBillListQueue.JGridAmt,VPosBillListQueue.JTeamCode, " & _
                "                      VPosBillListQueue.JInputrID,VPosBillListQueue.JUserCode, " & _
                "                          VPosBillListQueue.JUserName,VPosBillListQueue.JCustomID,VPosBillListQueue.JCustomCode,VPosBillListQueue.JCustomName, " & _
                "                          VPosBillListQueue.JHandleID,VPosBillListQueue.JHandleCode,VPosBillListQueue.JHandleName, " & _
                "                          VPosBillListQueue.JCostPrice,VPosBillListQueue.JCostAmt,VPosBillListQueue.JGPAmt,JSingleGPPercent=0.0, " & _
                "                          VPosBillListQueue.JSupplierID,VPosBillListQueue.JSupplyType,VPosBillListQueue.JSupplierCode,VPosBillListQueue.JSupplierName, " & _
                "                     VPosBillListQueue.JSupClientID,VPosBillListQueue.JSupClientCode,VPosBillListQueue.JSupClientName,    " & _
                "                         VPosBillListQueue.JWithdrawID,  " & _
                "                  VPosBillListQueue.JPriceAttID       " & _
                "                        from VPosBillListQueue " & _
                "                      left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=VPosBillListQueue.JAuxAttID1 " & _
                "                          left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=VPosBillListQueue.JAuxAttID2    "

        PRunTransCmd(strSql)

        '*****ModifyVPosGridHistByPrint
        isExists = _
        PSelectDSWithTrans("sysobjects", " where name = 'VPosGridHistByPrint'").Tables(0).Rows.Count > 0
        If isExists Then '如果存在则删除
            strSql = " Drop View VPosGridHistByPrint"
            PRunTransCmd(strSql)
        End If
        strSql = "create View VPosGridHistByPrint" & _
         "          as select " & _
         "          TPosGridHist.*, " & _
         "         TGoods.JGoodsCode, " & _
         "            TGoods.JGoodsName, " & _
         "         JauxCode=TGoods.JGoodsCode, " & _
         "           isnull(case when TPosGridhist.JMultiUnitID = 0 then TGoods.JBarCode else TMultiUnit.JBarCode end,'') as JBarCode, " & _
         "             TGoods.JModel, " & _
         "             JUnit=case TPosGridHist.JMultiUnitID when 0 then TGoods.JUnit else TMultiUnit.JUnit end, " & _
         "          JAuxAttName1=case TPosGridHist.JAuxAttID1 when 0 then '' else TGoodsAuxAtt1.JClassName end, " & _
         "          JAuxAttName2=case TPosGridHist.JAuxAttID2 when 0 then '' else TGoodsAuxAtt2.JClassName end, " & _
         "          JGridPrice=case TPosGridHist.JGridQty when 0 then 0.0 else round(TPosGridHist.JGridAmt/TPosGridHist.JGridQty,2) end, " & _
         "          JDiscRate =case TPosGridHist.JGridQty when 0 then 0 else round(TPosGridHist.JGridAmt/TPosGridHist.JGridQty,6) end, " & _
         "          JPriceStatus='' " & _
         "              from TPosGridHist left outer join TGoods on TPosGridHist.JGoodsID=TGoods.JID " & _
         "             left outer join TMultiUnit on TMultiUnit.JID=TPosGridHist.JMultiUnitID and TMultiUnit.JGoodsID=TPosGridHist.JGoodsID " & _
         "           LEFT OUTER JOIN TGoodsAuxAtt as TGoodsAuxAtt1 on TPosGridHist.JAuxAttID1= TGoodsAuxAtt1.JID " & _
         "            LEFT OUTER JOIN TGoodsAuxAtt as TGoodsAuxAtt2 on TPosGridHist.JAuxAttID2= TGoodsAuxAtt2.JID    "
        PRunTransCmd(strSql)
    End Sub
End Class
