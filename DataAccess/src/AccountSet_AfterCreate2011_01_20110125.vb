Partial Public Class AccountSet


#Region "2011"

    Private Sub PAfterCreate2011_01_20110125()
        Dim mySql As String = ""
        '更正销售订单的客户名称问题
        mySql = "ALTER View VStockIOBillBrow     " & _
              "as   " & _
              "select                  b.JID,b.JBillType,b.JBillDate,                " & _
              "JBillCode=case when  len(rtrim(ltrim(isnull(b.JCustomBillCode,''))))>0 then b.JBillCode+'/'+b.JCustomBillCode else b.JBillCode end,        b.JSupClientID,JSupClientClassID=isnull(TSupClient.JClassID,0),        JSupClientClassName = isnull(TBasicSort.JClassName,''),                   JSupClientName = case b.JSupClientID when 0 then '' else TSupClient.JSupClientName end,              JGridQty=(select sum(JGridQty) from TStockIOGrid where TStockIOGrid.JBillID = b.JID),              b.JBillAmt,    b.JHandleID,                  JEmpName =case b.JHandleID    when 0 then ''    else TEmployee.JEmpName end,     b.JHandleID2,   JEmpName2 = CASE b.JHandleID2   WHEN 0 THEN ''   ELSE t.JEmpName END,   b.JDeptID,JDeptName =case b.JDeptID when 0 then '' else TDepartment.JClassName end,                b.JStockID,JStockName =case b.JStockID when 0 then '' else TStock.JClassName end,                  b.JMoveInStockID,                  JMoveInStockName =case b.JMoveInStockID when 0 then '' else TStockMove.JClassName end,                 b.JOperType,b.JPurchSaleMethod,b.JGridType,                  b.JSecondDeptID,b.JClientDisc,                 JSecondDeptName=case b.JSecondDeptID when 0 then '' else TDeptMove.JClassName end,                b.JTransportID,                  JTransportName=case b.JTransportID when 0 then '' else JTransport.JSupClientName end,             b.JEscrowAmt,              b.JUseID,                 b.JUseBillType,b.JClientAddr,          JRelationFrom =isnull(case when b.JUseBillType in (1301,1302,1303,1310,1304) then TOrderBill.JBillCode           when b.JUseBillType in (1101,1299,1201,1199,1205,1203,1103,1102,1202,1104,1204,1106,1206,1108,1208,1109,1209) then TStockIOBillRela.JBillCode           when b.JUseBillType in (1403) then TInventTableBill.JBillCode           when b.JUseBillType in (1309,1311) then TContractBill.JBillCode end,''),          JUseState=case when b.JChkrID>0 then '已审' when b.JChkrID=0 then case when b.JUseID=-1 then '作废' else '' end end,          b.JInputrID,JInputrName=TUser.JUserName,                  b.JChkrID, JChkrName = case b.JChkrID When 0 then '' else TUserChkrID.JUserName end,                b.JRedKey,b.JMobile,b.JReceiverID,b.JMemo,        JPayCollID=case when b.JTransPortID>0  then 1               when isnull(tpaygrid.JUseID,0)>0 then  1               when  isnull(t1201collect.JBillID,0)>0 then 1           when  isnull(t1302collect.JID,0)>0 then 1             else 0 end ,        JPayCollName = case when case when b.JTransPortID>0  then 1         " & _
              vbTab & vbTab & vbTab & "  when isnull(tpaygrid.JUseID,0)>0 then  1         " & _
              vbTab & vbTab & vbTab & "  when  isnull(t1201collect.JBillID,0)>0 then 1    " & _
              vbTab & vbTab & vbTab & "  when  isnull(t1302collect.JID,0)>0 then 1      " & _
              vbTab & vbTab & vbTab & "  else 0 END " & _
              vbTab & vbTab & vbTab & "  >0 then  " & _
              vbTab & vbTab & vbTab & "  " & vbTab & " CASE WHEN b.JBillType IN (1101,1299,1106) THEN '已付款'  " & _
              vbTab & vbTab & vbTab & "  " & vbTab & "      WHEN b.JBillType IN (1201,1199,1206) THEN '已收款'  " & _
              vbTab & vbTab & vbTab & "  " & vbTab & "      else '' " & _
              vbTab & vbTab & vbTab & "      END " & _
              vbTab & vbTab & vbTab & "  else  " & _
              vbTab & vbTab & vbTab & "      CASE WHEN b.JBillType IN (1101,1299,1106) THEN '未付款'  " & _
              vbTab & vbTab & vbTab & "  " & vbTab & "      WHEN b.JBillType IN (1201,1199,1206) THEN '未收款'  " & _
              vbTab & vbTab & vbTab & "  " & vbTab & "      else '' " & _
              vbTab & vbTab & vbTab & "      END " & _
              vbTab & vbTab & vbTab & "  end, JAccBillCode=CASE WHEN b.jaccjid>0 then tbc.JClassCode +'-'+convert(varchar(10),tb.JBillCode) ELSE '' END, JAccCostBillCode=CASE WHEN b.JACCCostJID>0 then tbc2.JClassCode +'-'+convert(varchar(10),tb2.JBillCode) ELSE '' END  " & _
              "From TStockIOBill b    " & _
              "LEFT OUTER JOIN TEmployee on b.JHandleID = TEmployee.JID   " & _
              "LEFT OUTER JOIN TEmployee t ON b.JHandleID2 = t.JID   " & _
              "LEFT OUTER JOIN TDepartment on b.JDeptID = TDepartment.JID                  " & _
              "LEFT OUTER JOIN TStock on b.JStockID = TStock.JID                  " & _
              "LEFT OUTER JOIN TStock as TStockMove on b.JMoveInStockID = TStockMove.JID                  " & _
              "LEFT OUTER JOIN TDepartment as TDeptMove on b.JSecondDeptID = TDeptMove.JID                  " & _
              "LEFT OUTER JOIN TUser on b.JInputrID = TUser.JID                  " & _
              "LEFT OUTER JOIN TUser as TUserChkrID on b.JChkrID = TUserChkrID.JID                  " & _
              "LEFT OUTER JOIN TSupClient on b.JSupClientID = TSupClient.JID            " & _
              "LEFT OUTER JOIN TSupClient as JTransport on b.JTransportID = JTransport.JID           " & _
              "LEFT OUTER JOIN TOrderBill on b.JUseID = TOrderBill.JID and b.JUseBillType = TOrderBill.JBillType          " & _
              "LEFT OUTER JOIN TStockIOBill as TStockIOBillRela on b.JUseID = TStockIOBillRela.JID and b.JUseBillType = TStockIOBillRela.JBillType          " & _
              "LEFT OUTER JOIN TContractBill on b.JUseID = TContractBill.JID and b.JUseBillType = TContractBill.JBillType          " & _
              "LEFT OUTER JOIN TInventTableBill on b.JUseID = TInventTableBill.JID and b.JUseBillType = TInventTableBill.JBillType          " & _
              "LEFT OUTER JOIN TBasicSort on TSupClient.JClassID=TBasicSort.JID        " & _
              "left outer join    (select juseid,JUseBillType from tpaycollectgrid     " & _
              "where JUseBillType IN (1201,1199,1101,1299,1106,1206) group by juseid,JUseBillType)  as tpaygrid on tpaygrid.JUseID = b.JID AND tpaygrid.JUseBillType = b.JBillType         " & _
              "left outer join    (select jbillid from tprecollect where jbilltype=1201 group by jbillid)    as t1201collect on t1201collect.JBillID = b.JID  " & _
              "LEFT OUTER JOIN        (select jid from TStockIOBill       " & _
              "where jbilltype=1201 AND JUseID <>-1       " & _
              "AND JID IN (SELECT jbillid FROM TStockIOGrid                   " & _
              "WHERE JUseBillType=1302                   " & _
              "AND juseid IN (select jid from tordergrid where jbillid IN (SELECT jbillid FROM TPreCollect WHERE JBillType=1302)) " & _
              vbTab & vbTab & vbTab & vbTab & ")     )    as t1302collect on t1302collect.JID = b.JID  " & _
              "LEFT OUTER JOIN TAccBill tb ON tb.JID=b.JAccJID LEFT OUTER JOIN TAccBill tb2 ON tb2.JID=b.JACCCostJID LEFT OUTER JOIN TAccBillClass tbc on tb.JBillType=tbc.jid LEFT OUTER JOIN TAccBillClass tbc2 on tb2.JBillType=tbc2.jid "

        PRunTransCmd(mySql)

#Region "退货合同指定品牌"

        If PSelectDSWithTrans("sysobjects", " where name = 'TReturnContractBrandGrid'").Tables(0).Rows.Count = 0 Then
            mySql = "CREATE TABLE TReturnContractBrandGrid(       " & _
                "JID int IDENTITY(1,1),        " & _
                "JBillID int DEFAULT 0,    " & _
                "JBrandID int DEFAULT 0,        " & _
                "JReturnAmt decimal(18,6) DEFAULT 0 ,   " & _
                "JReturnRate decimal(18,6) DEFAULT 0 ,   " & _
                "JReturnRate2 decimal(18,6) DEFAULT 0    " & _
                "PRIMARY KEY(JID))  "

            PRunTransCmd(mySql)

            mySql = "Create View VReturnContractBrandGrid as  " & _
                "select t.JID,JBillID,JBrandID=TBrand.JID,JClassCode , JClassName,JReturnAmt=isnull(JReturnAmt,0.0),JReturnRate=isnull(JReturnRate,0.0), " & _
                "JReturnRate2=isnull(JReturnRate2,0.0)  from TReturnContractBrandGrid t right outer join TBrand  on TBrand.JID=JBrandID "

            PRunTransCmd(mySql)

            mySql = "insert into tbodycol values(61327,50,'JBrandCode','品牌编码','品牌编码',20,1,1,7,60) " & _
                    "insert into tbodycol values(61327,60,'JBrandName','品牌名称','品牌名称',20,1,1,7,60) "

            PRunTransCmd(mySql)

        End If

#End Region

        mySql = "alter view VContractReturn1311 as    " & _
              "select           TContractBill.JID,           " & _
              "TContractBill.JReturnType,           " & _
              "TContractBill.JBillDate,           " & _
              "Dept.JClassCode, Dept.JClassName,SupClient.JSupClientCode,SupClient.JSupClientName,           " & _
              "TContractBill.JBillCode, JGoodsCode=isnull(TGoods.JGoodsCode,''),JGoodsName=isnull(TGoods.JGoodsName,''),         " & _
              "JBrandCode=ISNull(TBrand.JClassCode,''),JBrandName=ISNull(TBrand.JClassName,''),          " & _
              "JMissionQty=  case JReturnType when 1 then 0 else isnull(TContractGrid.JGridQty,0) end,           " & _
              "JInMissionQty=case JReturnType when 1 then 0                                else  case when  (isnull(a.JCompleteQty,0)- TContractGrid.JGridQty)>0                                        then TContractGrid.JGridQty else isnull(a.JCompleteQty,0)end                          end,           " & _
              "JInPeriodReturn=isnull(TContractGrid.JInPeriodReturn,0),           " & _
              "JOutMissionQty=case JReturnType when 1 then 0                        " & _
              "else case when (isnull(a.JCompleteQty,0)-isnull(TContractGrid.JGridQty,0))<0 then 0                                  " & _
              "else isnull(a.JCompleteQty,0)-isnull(TContractGrid.JGridQty,0) end                       end,           " & _
              "JOutPeriodReturn=isnull(TContractGrid.JOutPeriodReturn,0) ,           " & _
              "JReturnProfitByQty=case JReturnType when 1 then 0                              " & _
              "else   case when  (isnull(a.JCompleteQty,0)- isnull(TContractGrid.JGridQty,0))>0                                      " & _
              "then (isnull(TContractGrid.JGridQty,0) * isnull(TContractGrid.JInPeriodReturn,0))                                            " & _
              "+ ((isnull(a.JCompleteQty,0)- isnull(TContractGrid.JGridQty,0)) *  isnull(TContractGrid.JOutPeriodReturn,0))                                    " & _
              "else isnull(a.JCompleteQty,0)* isnull( TContractGrid.JInPeriodReturn ,0)                                      end                              end,           " & _
              "JMissionAmt= case JReturnType when 0 then 0 " & _
              "when 3 then isnull(d.JMissionAmt,0)  " & _
              "else isnull(b.JMissionAmt,0) end ,           " & _
              "JInMissionAmt=case JReturnType when 0 then 0  " & _
              "when 3 then case when d.JGridAmt-d.JMissionAmt>0 " & _
              "then isnull(d.JMissionAmt,0) else isnull(d.JGridAmt,0) end                              " & _
              "else case when ( isnull(b.JCompleteAmt,0)- isnull(b.JMissionAmt,0))>0 then isnull( b.JMissionAmt,0) else  isnull(b.JCompleteAmt,0)  end                        end,           " & _
              "JInMissionReturn=case JReturnType when 0 then 0 when 3 then isnull(d.JReturnRate,0) else isnull(b.JInMissionReturn,0) end,           " & _
              "JOutMissionAmt=case JReturnType when 0 then 0  when 3 then case when d.JGridAmt-d.JMissionAmt >0 then isnull(d.JGridAmt-d.JMissionAmt,0) else 0 end                                " & _
              "else case when ( isnull(b.JCompleteAmt,0)- isnull(b.JMissionAmt,0))>0                                        then isnull(b.JCompleteAmt,0)- isnull(b.JMissionAmt,0)   else  0  end                          end,           " & _
              "JOutMissionReturn=case JReturnType when 0 then 0 when 3 then isnull(d.JReturnRate2,0) else isnull(b.JOutMissionReturn,0) end,           " & _
              "JReturnProfitByAmt=case JReturnType when 0 then 0 when 3 then isnull(d.JReturnAmt,0) " & _
              "else isnull(b.JReturnAmt,0) end,           TContractBill.JDeptID,TContractBill.JSupClientID,           " & _
              "TContractBill.JBilltype,           JGoodsID=isnull( TContractGrid.JGoodsID,0),           " & _
              "TContractBill.JBeginDate,TContractBill.JEndDate           " & _
              "from TContractGrid     right join TContractBill on TContractBill.JID=TContractGrid.JBillID  and TContractBill.JBilltype=1311 and TContractBill.JUseID<>-1    " & _
              "left outer join TDepartment Dept on Dept.JID=TContractBill.JDeptID    " & _
              "left outer join TSupClient SupClient on SupClient.JID=TContractBill.JSupClientID    " & _
              "left outer join TGoods on TGoods.JID=TContractGrid.JGoodsID    " & _
              "left outer join    (    select           " & _
              "TReturnContractGrid.JID,TReturnContractGrid.JBillID,TReturnContractGrid.JReturnTimeType,          " & _
              "TReturnContractGrid.JReturnMethodType ,           " & _
              "TReturnContractGrid.JBeginDate,TReturnContractGrid.JEndDate,           " & _
              "TReturnContractGrid.JInMissionReturn ,TReturnContractGrid.JOutMissionReturn ,           " & _
              "TReturnContractGrid.JMissionAmt,           JCompleteAmt=isnull(sum(TStockIOBill.JBillAmt) ,0),           " & _
              "JReturnAmt=case when (isnull(sum(TStockIOBill.JBillAmt) ,0) - JMissionAmt)>0                           then (JMissionAmt * JInMissionReturn) + ((isnull(sum(TStockIOBill.JBillAmt) ,0) - JMissionAmt)* JOutMissionReturn)                          else isnull(sum(TStockIOBill.JBillAmt) ,0) * JInMissionReturn end    " & _
              " from TReturnContractGrid    " & _
              "left outer join     TContractBill on TContractBill.JID=TReturnContractGrid.JBillID  and TContractBill.JUseID<>-1    " & _
              "left outer join     TStockIOBill on TStockIOBill.JDeptID=TContractBill.JDeptID                  " & _
              "and TStockIOBill.JSupClientID=TContractBill.JSupClientID                 and      " & _
              "(year(TStockIOBill.JBillDate)*10000 + month(TStockIOBill.JBillDate)*100 +  + day(TStockIOBill.JBillDate))    " & _
              "between  year(TReturnContractGrid.JBeginDate)*10000 + month(TReturnContractGrid.JBeginDate)*100 +  + day(TReturnContractGrid.JBeginDate)     " & _
              "and  year(TReturnContractGrid.JEndDate)*10000 + month(TReturnContractGrid.JEndDate)*100 +  + day(TReturnContractGrid.JEndDate)    and TStockIOBill.JBilltype in(1101,1299)  and TContractBill.JUseID<>-1     where  TReturnContractGrid.JReturnMethodType=4    " & _
              "group by    TReturnContractGrid.JID,TReturnContractGrid.JBillID,TReturnContractGrid.JReturnTimeType,    " & _
              "TReturnContractGrid.JReturnMethodType ,    TReturnContractGrid.JBeginDate,TReturnContractGrid.JEndDate,    " & _
              "TReturnContractGrid.JInMissionReturn ,TReturnContractGrid.JOutMissionReturn ,    TReturnContractGrid.JMissionAmt    ) " & _
              "as b on b.JBillID=TContractBill.JID   " & _
              "left outer join" & _
              "( select g.JID,g.JBillID,g.JBrandID,JMissionAmt=JReturnAmt,JGridAmt=IsNull(JGridAmt,0),JReturnRate,JReturnRate2,JReturnAmt=Case when isnull(JGridAmt,0)>JReturnAmt then JReturnAmt*JReturnRate/100 + (JGridAmt-JReturnAmt)*JReturnRate2/100 else isnull(JGridAmt,0)*JReturnRate/100 end  from  TReturnContractBrandGrid g left outer join TContractBill c on g.JBillID=c.JID left outer join (select b.JDeptID,b.JSupClientID,JBrandID,JGridAmt=sum(JGridAmt) from TStockIOBill b left outer join  TStockIOGrid g on b.JID=g.JBillID left outer join TGoods on TGoods.JID=JGoodsID  where  b.JBilltype in(1101,1299) and b.JUseID<>-1 and JBrandID>0 group by b.JDeptID,b.JSupClientID,JBrandID )  as TSale on TSale.JDeptID=c.JDeptID and TSale.JSupclientID=c.JSupClientID and TSale.JBrandID=g.JBrandID where c.JUseID<>-1 and c.JReturnType=3 " & _
              ") as d on  d.JBillID=TContractBill.JID  " & _
              "left outer join TBrand on TBrand.JID=d.JBrandID " & _
              "left outer join     " & _
              "(   select TContractBill.JID,TStockIOBill.JDeptID,TStockIOBill.JSupClientID, TStockIOGrid.JGoodsID,      " & _
              "sum(TStockIOGrid.JGridQty) as JCompleteQty                    from TStockIOGrid   " & _
              "join TStockIOBill on TStockIOBill.JID=TStockIOGrid.JBillID and JBilltype in(1101,1299)   " & _
              "join TContractBill on TContractBill.JDeptID=TStockIOBill.JDeptID   " & _
              "and TStockIOBill.JSupClientID=TContractBill.JSupClientID   " & _
              "and    (year(TStockIOBill.JBillDate)*10000 + month(TStockIOBill.JBillDate)*100 +  + day(TStockIOBill.JBillDate))    " & _
              "between  year(TContractBill.JBeginDate)*10000 + month(TContractBill.JBeginDate)*100 +  + day(TContractBill.JBeginDate)   " & _
              "and  year(TContractBill.JEndDate)*10000 + month(TContractBill.JEndDate)*100 +  + day(TContractBill.JEndDate)   group by  TContractBill.JID,TStockIOGrid.JGoodsID ,TStockIOBill.JSupClientID,TStockIOBill.JDeptID   ) as a   " & _
              "on a.JID=TContractGrid.JBillID and a.JGoodsID=TContractGrid.JGoodsID    where JBillType =1311 and TContractBill.JUseID<>-1   "

        PRunTransCmd(mySql)


        mySql = "alter view VContractReturn1309 as          " & _
                "select     TContractBill.JID,     TContractBill.JReturnType,     TContractBill.JBillDate,     Dept.JClassCode, Dept.JClassName,SupClient.JSupClientCode,SupClient.JSupClientName,     TContractBill.JBillCode, JGoodsCode=isnull(TGoods.JGoodsCode,''),JGoodsName=isnull(TGoods.JGoodsName,''),  " & _
                "JBrandCode=ISNull(TBrand.JClassCode,''),JBrandName=ISNull(TBrand.JClassName,''),      " & _
                "JMissionQty=  case JReturnType when 1 then 0 else isnull(TContractGrid.JGridQty,0) end,     " & _
                "JInMissionQty=case JReturnType when 1 then 0                          else  case when  (isnull(a.JCompleteQty,0)- TContractGrid.JGridQty)>0                                  then TContractGrid.JGridQty else isnull(a.JCompleteQty,0)end                    end,     " & _
                "JInPeriodReturn=isnull(TContractGrid.JInPeriodReturn,0),       " & _
                "JOutMissionQty=case JReturnType when 1 then 0                  else case when (isnull(a.JCompleteQty,0)-isnull(TContractGrid.JGridQty,0))<0 then 0                            else isnull(a.JCompleteQty,0)-isnull(TContractGrid.JGridQty,0) end                 end,     " & _
                "JOutPeriodReturn=isnull(TContractGrid.JOutPeriodReturn,0) ,     " & _
                "JReturnProfitByQty=case JReturnType when 1 then 0                        " & _
                "else   case when  (isnull(a.JCompleteQty,0)- isnull(TContractGrid.JGridQty,0))>0                                then (isnull(TContractGrid.JGridQty,0) * isnull(TContractGrid.JInPeriodReturn,0))                                      + ((isnull(a.JCompleteQty,0)- isnull(TContractGrid.JGridQty,0)) *  isnull(TContractGrid.JOutPeriodReturn,0))                              else isnull(a.JCompleteQty,0)* isnull( TContractGrid.JInPeriodReturn ,0)                                end                        end,     " & _
                "JMissionAmt= case JReturnType when 0 then 0 when 3 then isnull(d.JMissionAmt,0)   else isnull(b.JMissionAmt,0) end ,     " & _
                "JInMissionAmt=case JReturnType when 0 then 0 when 3 then case when d.JGridAmt-d.JMissionAmt >0 then isnull(d.JMissionAmt,0) else isnull(d.JGridAmt,0) end                       else case when ( isnull(b.JCompleteAmt,0)- isnull(b.JMissionAmt,0))>0 then isnull( b.JMissionAmt,0) else  isnull(b.JCompleteAmt,0)  end                  end,     " & _
                "JInMissionReturn=case JReturnType when 0 then 0 when 3 then isnull(d.JReturnRate,0) else isnull(b.JInMissionReturn,0) end,     " & _
                "JOutMissionAmt=case JReturnType when 0 then 0  when 3 then case when d.JGridAmt-d.JMissionAmt >0 then isnull(d.JGridAmt-d.JMissionAmt,0) else 0 end                         else case when ( isnull(b.JCompleteAmt,0)- isnull(b.JMissionAmt,0))>0                                  then isnull(b.JCompleteAmt,0)- isnull(b.JMissionAmt,0)   else  0  end                    end,     " & _
                "JOutMissionReturn=case JReturnType when 0 then 0  when 3 then  isnull(d.JReturnRate2,0) else isnull(b.JOutMissionReturn,0) end,     " & _
                "JReturnProfitByAmt=case JReturnType when 0 then 0 when 3 then isnull(d.JReturnAmt,0) else isnull(b.JReturnAmt,0) end,     " & _
                "TContractBill.JDeptID,TContractBill.JSupClientID,     " & _
                "TContractBill.JBilltype,     JGoodsID=isnull( TContractGrid.JGoodsID,0),     " & _
                "TContractBill.JBeginDate,TContractBill.JEndDate       " & _
                "from TContractGrid      right join TContractBill on TContractBill.JID=TContractGrid.JBillID  and TContractBill.JBilltype=1309 and TContractBill.JUseID<>-1     " & _
                "left outer join TDepartment Dept on Dept.JID=TContractBill.JDeptID     " & _
                "left outer join TSupClient SupClient on SupClient.JID=TContractBill.JSupClientID     " & _
                "left outer join TGoods on TGoods.JID=TContractGrid.JGoodsID   " & _
                "left outer join     (     select g.JID,g.JBillID,g.JReturnTimeType,g.JReturnMethodType ,     " & _
                vbTab & "   g.JBeginDate,g.JEndDate, g.JInMissionReturn ,g.JOutMissionReturn ,     " & _
                vbTab & "   g.JMissionAmt,     " & _
                vbTab & "   JCompleteAmt=isnull(sum(s.JBillAmt) ,0),     " & _
                vbTab & "   JReturnAmt=case when (isnull(sum(s.JBillAmt) ,0) - JMissionAmt)>0      " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "  then (JMissionAmt * JInMissionReturn/100) + ((isnull(sum(s.JBillAmt) ,0) - JMissionAmt)* JOutMissionReturn/100)     " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "  else isnull(sum(s.JBillAmt) ,0) * JInMissionReturn/100 end      " & _
                "from TReturnContractGrid g    left outer join TContractBill b on b.JID=g.JBillID     left outer join TStockIOBill s on s.JDeptID=b.JDeptID and s.JSupClientID=b.JSupClientID     " & _
                "where  g.JReturnMethodType=4    AND (b.jnonpromole =0 OR (b.jnonpromole =1 AND s.JPromole=0))   and (year(s.JBillDate)*10000 + month(s.JBillDate)*100 +  + day(s.JBillDate))     between  year(g.JBeginDate)*10000 + month(g.JBeginDate)*100 +  + day(g.JBeginDate)     and  year(g.JEndDate)*10000 + month(g.JEndDate)*100 +  + day(g.JEndDate)     and s.JBilltype in(1201,1199) and s.JUseID<>-1 and b.JUseID<>-1     group by g.JID,g.JBillID,g.JReturnTimeType, g.JReturnMethodType ,     g.JBeginDate,g.JEndDate,g.JInMissionReturn ,g.JOutMissionReturn , g.JMissionAmt    ) as b on b.JBillID=TContractBill.JID  " & _
                "left outer join( select g.JID,g.JBillID,g.JBrandID,JMissionAmt=JReturnAmt,JGridAmt=IsNull(JGridAmt,0),JReturnRate,JReturnRate2,JReturnAmt=Case when isnull(JGridAmt,0)>JReturnAmt then JReturnAmt*JReturnRate/100 + (JGridAmt-JReturnAmt)*JReturnRate2/100 else isnull(JGridAmt,0)*JReturnRate/100 end  from  TReturnContractBrandGrid g left outer join TContractBill c on g.JBillID=c.JID left outer join (select b.JDeptID,b.JSupClientID,JBrandID,JGridAmt=sum(JGridAmt) from TStockIOBill b left outer join  TStockIOGrid g on b.JID=g.JBillID left outer join TGoods on TGoods.JID=JGoodsID  where  b.JBilltype in(1201,1199) and b.JUseID<>-1 and JBrandID>0 group by b.JDeptID,b.JSupClientID,JBrandID )  as TSale on TSale.JDeptID=c.JDeptID and TSale.JSupclientID=c.JSupClientID and TSale.JBrandID=g.JBrandID where c.JUseID<>-1 and c.JReturnType=3 ) as d on  d.JBillID=TContractBill.JID  left outer join TBrand on TBrand.JID=d.JBrandID left outer join       (     select c.JID,b.JDeptID,b.JSupClientID, TStockIOGrid.JGoodsID,sum(TStockIOGrid.JGridQty) as JCompleteQty                      from TStockIOGrid     join TStockIOBill b on b.JID=TStockIOGrid.JBillID     right outer join TContractBill c on c.JDeptID=b.JDeptID     and b.JSupClientID=c.JSupClientID     WHERE b.JBilltype in(1201,1199) and b.JUseID<>-1  and c.JUseID<>-1     AND (c.jnonpromole =0 OR (c.jnonpromole =1 AND b.JPromole=0))   and (year(b.JBillDate)*10000 + month(b.JBillDate)*100 +  + day(b.JBillDate))      between  year(c.JBeginDate)*10000 + month(c.JBeginDate)*100 +  + day(c.JBeginDate)     and  year(c.JEndDate)*10000 + month(c.JEndDate)*100 +  + day(c.JEndDate)     group by  c.JID,TStockIOGrid.JGoodsID ,b.JSupClientID,b.JDeptID     ) as a     on a.JID=TContractGrid.JBillID and a.JGoodsID=TContractGrid.JGoodsID      where JBilltype=1309 and TContractBill.JUseID<>-1    "

        PRunTransCmd(mySql)


        mySql = "alter view VContractReturn1312 as   " & _
                "select  TContractBill.JID,TContractBill.JReturnType, TContractBill.JBillDate,   Dept.JClassCode, Dept.JClassName,SupClient.JClassCode as JSupClientCode,SupClient.JClassName as JSupClientName,  TContractBill.JBillCode, JGoodsCode=isnull(TGoods.JGoodsCode,''),JGoodsName=isnull(TGoods.JGoodsName,''),   JBrandCode=ISNull(TBrand.JClassCode,''),JBrandName=ISNull(TBrand.JClassName,''),      " & _
                "JMissionQty=  case JReturnType when 1 then 0 else isnull(TContractGrid.JGridQty,0) end,   " & _
                "JInMissionQty=case JReturnType when 1 then 0                        " & _
                "else  case when  (isnull(a.JCompleteQty,0)- TContractGrid.JGridQty)>0                                then TContractGrid.JGridQty else isnull(a.JCompleteQty,0)end                  end,   " & _
                "JInPeriodReturn=isnull(TContractGrid.JInPeriodReturn,0),   " & _
                "JOutMissionQty=case JReturnType when 1 then 0                " & _
                "else case when (isnull(a.JCompleteQty,0)-isnull(TContractGrid.JGridQty,0))<0 then 0                          " & _
                "else isnull(a.JCompleteQty,0)-isnull(TContractGrid.JGridQty,0) end               end,   JOutPeriodReturn=isnull(TContractGrid.JOutPeriodReturn,0) ,   " & _
                "JReturnProfitByQty=case JReturnType when 1 then 0                      " & _
                "else   case when  (isnull(a.JCompleteQty,0)- isnull(TContractGrid.JGridQty,0))>0                              " & _
                "then (isnull(TContractGrid.JGridQty,0) * isnull(TContractGrid.JInPeriodReturn,0))                                    " & _
                "+ ((isnull(a.JCompleteQty,0)- isnull(TContractGrid.JGridQty,0)) *  isnull(TContractGrid.JOutPeriodReturn,0))                            " & _
                "else isnull(a.JCompleteQty,0)* isnull( TContractGrid.JInPeriodReturn ,0)                              end                      end,   JMissionAmt= " & _
                "case JReturnType when 0 then 0 when 3 then ISNull(d.JMissionAmt,0) " & _
                "else isnull( b.JMissionAmt,0) end ,   " & _
                "JInMissionAmt=case JReturnType when 0 then 0 when 3 then case when d.JGridAmt>d.JMissionAmt then isnull(d.JMissionAmt,0) else isnull(d.JGridAmt,0) end                      " & _
                "else case when ( isnull(b.JCompleteAmt,0)- isnull(b.JMissionAmt,0))>0 then isnull( b.JMissionAmt,0) else  isnull(b.JCompleteAmt,0)  end                end,   " & _
                "JInMissionReturn=case JReturnType when 0 then 0 when 3 then isnull(d.JReturnRate,0) else isnull(b.JInMissionReturn,0) end,   " & _
                "JOutMissionAmt=case JReturnType when 0 then 0 when 3 then case when d.JGridAmt>d.JMissionAmt then isnull(d.JGridAmt-d.JMissionAmt,0) else 0 end                       " & _
                "else case when ( isnull(b.JCompleteAmt,0)- isnull(b.JMissionAmt,0))>0                                then isnull(b.JCompleteAmt,0)- isnull(b.JMissionAmt,0)   else  0  end                  end,   " & _
                "JOutMissionReturn=case JReturnType when 0 then 0 when 3 then isnull(JReturnRate2,0) else isnull(b.JOutMissionReturn,0) end,   " & _
                "JReturnProfitByAmt=case JReturnType when 0 then 0 when 3 then isnull(d.JReturnAmt,0) else isnull(b.JReturnAmt,0) end,   " & _
                "TContractBill.JDeptID,TContractBill.JSupClientID,   TContractBill.JBilltype,   JGoodsID=isnull( TContractGrid.JGoodsID,0),   TContractBill.JBeginDate,TContractBill.JEndDate     " & _
                "from TContractGrid    right join TContractBill on TContractBill.JID=TContractGrid.JBillID  and TContractBill.JBilltype=1312 and TContractBill.JUseID<>-1   " & _
                "left outer join TDepartment Dept on Dept.JID=TContractBill.JDeptID   " & _
                "left outer join TDepartment SupClient on SupClient.JID=TContractBill.JSupClientID   " & _
                "left outer join TGoods on TGoods.JID=TContractGrid.JGoodsID   " & _
                "left outer join   (   " & _
                "select    TReturnContractGrid.JID,TReturnContractGrid.JBillID,TReturnContractGrid.JReturnTimeType,   " & _
                "TReturnContractGrid.JReturnMethodType ,   TReturnContractGrid.JBeginDate,TReturnContractGrid.JEndDate,   " & _
                "TReturnContractGrid.JInMissionReturn ,TReturnContractGrid.JOutMissionReturn ,   " & _
                "TReturnContractGrid.JMissionAmt,   JCompleteAmt=isnull(sum(TStockIOBill.JBillAmt) ,0),   " & _
                "JReturnAmt=case when (isnull(sum(TStockIOBill.JBillAmt) ,0) - JMissionAmt)>0                   then (JMissionAmt * JInMissionReturn) + ((isnull(sum(TStockIOBill.JBillAmt) ,0) - JMissionAmt)* JOutMissionReturn)                  else isnull(sum(TStockIOBill.JBillAmt) ,0) * JInMissionReturn end    from TReturnContractGrid   " & _
                "left outer join    TContractBill on TContractBill.JID=TReturnContractGrid.JBillID  and TContractBill.JUseID<>-1   " & _
                "left outer join    TStockIOBill on TStockIOBill.JDeptID=TContractBill.JDeptID          and TStockIOBill.JSecondDeptID=TContractBill.JSupClientID         and    " & _
                "(year(TStockIOBill.JBillDate)*10000 + month(TStockIOBill.JBillDate)*100 +  + day(TStockIOBill.JBillDate))   " & _
                "between  year(TReturnContractGrid.JBeginDate)*10000 + month(TReturnContractGrid.JBeginDate)*100 +  + day(TReturnContractGrid.JBeginDate)   " & _
                "and  year(TReturnContractGrid.JEndDate)*10000 + month(TReturnContractGrid.JEndDate)*100 +  + day(TReturnContractGrid.JEndDate)   " & _
                "and TStockIOBill.JBilltype in(1206)  and TContractBill.JUseID<>-1   " & _
                "where  TReturnContractGrid.JReturnMethodType=4   " & _
                "group by   TReturnContractGrid.JID,TReturnContractGrid.JBillID,TReturnContractGrid.JReturnTimeType,   " & _
                "TReturnContractGrid.JReturnMethodType ,   TReturnContractGrid.JBeginDate,TReturnContractGrid.JEndDate,   " & _
                "TReturnContractGrid.JInMissionReturn ,TReturnContractGrid.JOutMissionReturn ,   " & _
                "TReturnContractGrid.JMissionAmt   ) as b on b.JBillID=TContractBill.JID " & _
                "left outer join( select g.JID,g.JBillID,g.JBrandID,JMissionAmt=JReturnAmt," & _
                "JGridAmt=IsNull(JGridAmt,0),JReturnRate,JReturnRate2," & _
                "JReturnAmt=Case when isnull(JGridAmt,0)>JReturnAmt then JReturnAmt*JReturnRate/100 + (JGridAmt-JReturnAmt)*JReturnRate2/100 else isnull(JGridAmt,0)*JReturnRate/100 end  " & _
                "from  TReturnContractBrandGrid g left outer join TContractBill c on g.JBillID=c.JID " & _
                "left outer join (select b.JDeptID,b.JSecondDeptID,JBrandID,JGridAmt=sum(JGridAmt) from TStockIOBill b " & _
                "left outer join  TStockIOGrid g on b.JID=g.JBillID left outer join TGoods on TGoods.JID=JGoodsID " & _
                " where  b.JBilltype in(1206) and b.JUseID<>-1 and JBrandID>0 group by b.JDeptID,b.JSecondDeptID,JBrandID )  " & _
                "as TSale on TSale.JDeptID=c.JDeptID and TSale.JSecondDeptID=c.JSupclientID " & _
                "and TSale.JBrandID=g.JBrandID where c.JUseID<>-1 and c.JReturnType=3 ) as d " & _
                "on  d.JBillID=TContractBill.JID  left outer join TBrand on TBrand.JID=d.JBrandID " & _
                "left outer join     (   select TContractBill.JID,TStockIOBill.JDeptID,TStockIOBill.JSecondDeptID, " & _
                "TStockIOGrid.JGoodsID,   sum(TStockIOGrid.JGridQty) as JCompleteQty                    from TStockIOGrid   " & _
                "join TStockIOBill on TStockIOBill.JID=TStockIOGrid.JBillID and JBilltype in(1206)   " & _
                "right outer join TContractBill on TContractBill.JDeptID=TStockIOBill.JDeptID   " & _
                "and TStockIOBill.JSecondDeptID=TContractBill.JSupClientID   and    " & _
                "(year(TStockIOBill.JBillDate)*10000 + month(TStockIOBill.JBillDate)*100 +  + day(TStockIOBill.JBillDate))    " & _
                "between  year(TContractBill.JBeginDate)*10000 + month(TContractBill.JBeginDate)*100 +  + day(TContractBill.JBeginDate)   " & _
                "and  year(TContractBill.JEndDate)*10000 + month(TContractBill.JEndDate)*100 +  + day(TContractBill.JEndDate)   " & _
                "group by  TContractBill.JID,TStockIOGrid.JGoodsID ,TStockIOBill.JSecondDeptID,TStockIOBill.JDeptID    ) as a   " & _
                "on  a.JID=TContractGrid.JBillID and a.JGoodsID=TContractGrid.JGoodsID    where JBilltype=1312 and TContractBill.JUseID<>-1   "

        PRunTransCmd(mySql)

        mySql = "alter View VPSClrBalance                  as select                 TStockIOBill.JID,               TStockIOBill.JInputrID,              TStockIOBill.JChkrID,              TStockIOBill.JHandleID,              TStockIOBill.JBillType, TStockIOBill.JBillDate,                TStockIOBill.JBillCode,  TStockIOBill.JSupClientID,                JSupClientName=isnull(TSupClient.JSupClientName,''),                TStockIOBill.JBillAmt,                 JClrAmt=isnull(TPayCollectClred.JClrAmt,0.0),                JClrBalance=TStockIOBill.JBillAmt-isnull(TPayCollectClred.JClrAmt,0.0),                 TStockIOBill.JDeptID,JDeptName=isnull(TDepartment.JClassName,''),                TStockIOBill.JSecondDeptID, JSecondDeptName=isnull(TSecondDept.JClassName,''),                TStockIOBill.JUseID,TStockIOBill.JMemo       from                      " & _
                vbTab & "(select JID,JInputrID,JChkrID,JHandleID,JBillType,JBillDate,JBillCode,                " & _
                vbTab & "JSupClientID=case when JBillType in (1106,1206) then JSecondDeptID else JSupClientID end,                     " & _
                vbTab & "JDeptID,JSecondDeptID,JUseID,JBillAmt=JBillAmt-JEscrowAmt ,JMemo                  " & _
                vbTab & "  from TStockIOBill                    " & _
                vbTab & " where JBillType in (1201,1101,1299,1199,1106,1206,1109,1209) and JUseID>=0                 " & _
                vbTab & "union all                     " & _
                vbTab & "select JID,JInputrID,JChkrID,JHandleID,JBillType,JBillDate,JBillCode,JSupClientID=JTransportID, JDeptID,JSecondDeptID,JUseID,                   " & _
                vbTab & " JBillAmt=JEscrowAmt ,JMemo                    " & _
                vbTab & "from TStockIOBill                    " & _
                vbTab & "where JBillType in (1201,1299,1199,1106,1206,1109,1209)                 " & _
                vbTab & "and JUseID>=0 and JTransportID>0                union all                     " & _
                vbTab & "select JID,JInputrID,JChkrID,JHandleID,JBillType,JBillDate,JBillCode,JSupClientID=JTransportID, JDeptID,JSecondDeptID,JUseID,                   " & _
                vbTab & " JBillAmt=JExpensesAmt   ,JMemo                 " & _
                vbTab & "from TStockIOBill                    " & _
                vbTab & "where JBillType=1101                " & _
                vbTab & "and JUseID>=0 and JTransportID>0               " & _
                vbTab & "union all          " & _
                vbTab & "select JID,JInputrID,JChkrID,JHandleID=0,JBillType,JBillDate,JBillCode,JSupClientID,JDeptID,JSecondDeptID=0,JUseID,                   " & _
                vbTab & " JBillAmt=JTotalSettleAmt-JTotalSubAmt   ,JMemo                  " & _
                vbTab & "from TSettleBill                    " & _
                vbTab & "where  JUseID>=0                 union all         " & _
                vbTab & "select JID,JInputrID,JChkrID,JHandleID=0,JBillType,JBillDate,JBillCode,JSupClientID,JDeptID,JSecondDeptID=0,JUseID,                   " & _
                vbTab & " JBillAmt     ,JMemo                " & _
                vbTab & "from TAdjBill                    " & _
                vbTab & "where  JBilltype in (1404,1402) and JUseID>=0            " & _
                vbTab & "union all                " & _
                vbTab & "select TPosBill.JID,JInputrID,JChkrID,TPosBill.JHandleID,TPosBill.JBillType,TPosBill.JBillDate,TPosBill.JBillCode,               " & _
                vbTab & " TPosBill.JSupClientID,JDeptID=TStock.JDeptID,TPosBill.JSecondDeptID,JUseID=0,                " & _
                vbTab & "TPosBill.JBillAmt  ,JMemo              " & _
                vbTab & " from                 " & _
                vbTab & "        (select JID,JMachineID,JStockID,JInputrID,JChkrID=0,JHandleID,JBillType=1207,JBillDate,JBillCode=CONVERT(varchar(20),JSequenceID),                " & _
                vbTab & "        JSupClientID,JDeptID=0,JSecondDeptID=0,JUseID=0,JBillAmt=JCollectAmt from TPosBill  " & _
                vbTab & vbTab & vbTab & " left outer join (select JBillID,JCollectAmt from tposcollectgrid  " & _
                vbTab & vbTab & vbTab & "where JSettlementID IN(select JID from TPosSettlement where JMarkID=2)) as tposcollectgrid " & _
                vbTab & vbTab & vbTab & "on JBillID=TPosBill.JID where JSupClientID >0         " & _
                vbTab & "        union all                 " & _
                vbTab & "        select JID=TPosBillHist.JBillID,JMachineID,JStockID,JInputrID,JChkrID=0,JHandleID,JBillType=1207,JBillDate,JBillCode=CONVERT(varchar(20),JSequenceID),                " & _
                vbTab & "        JSupClientID,JDeptID=0,JSecondDeptID=0,JUseID=0,JBillAmt=JCollectAmt from TPosBillHist              left outer join (select JBillID,JCollectAmt from tposcollectgridhist  " & _
                vbTab & vbTab & vbTab & "where JSettlementID IN(select JID from TPosSettlement where JMarkID=2)) as tposcollectgridhist " & _
                vbTab & vbTab & vbTab & "on tposcollectgridhist.JBillID=TPosBillHist.JBillID where JSupClientID >0             ) as TPosBill               " & _
                vbTab & "left outer join TSupClient as TSupClient on TSupClient.JID=TPosBill.JSupClientID               " & _
                vbTab & "left outer join TStock as TStock on TStock.JID=TPosBill.JStockID       )                " & _
                vbTab & "as TStockIOBill                  left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID                  left outer join TDepartment as TSecondDept on TSecondDept.JID=TStockIOBill.JSecondDeptID                  left outer join TSupClient on TSupClient.JID=TStockIOBill.JSupClientID                  left outer join                            (select a.JUseBillType,a.JUseID,a.JSupClientID,                           sum(a.JClrAmt) as JClrAmt            " & _
                vbTab & "from" & vbTab & "(select TPayCollectGrid.JUseBillType,TPayCollectGrid.JUseID,TPayCollectBill.JSupClientID,                           JClrAmt=sum(TPayCollectGrid.JCurClrAmt+TPayCollectGrid.JCurDiscAmt+TPayCollectGrid.JCurExpensesAmt)                              from TPayCollectGrid                              left outer join TPayCollectBill on TPayCollectBill.JID=TPayCollectGrid.JBillID                             where TPayCollectGrid.JUseBillType in (1201,1101,1299,1199,1106,1206,1109,1209,1207,1513,1514,1515,1402,1404)                        and TPayCollectGrid.JUseID>0                              group by TPayCollectGrid.JUseBillType,TPayCollectGrid.JUseID,TPayCollectBill.JSupClientID            " & _
                vbTab & "union all            " & _
                vbTab & vbTab & "(select JUseBillType=TStockIOBill.JBillType,JUseID=TStockIOBill.JID,TStockIOBill.JSupClientID,            " & _
                vbTab & vbTab & "       JCurClrAmt=sum(JPreCollectAmt)            " & _
                vbTab & vbTab & "from   TPreCollect            " & _
                vbTab & vbTab & "left outer join TOrderBill on TOrderBill.JID =TPreCollect.JBillID and TOrderBill.JBillType =TPreCollect.JBillType             " & _
                vbTab & vbTab & "left outer join TStockIOBill on TOrderBill.JID =TStockIOBill.JUseID and TOrderBill.JBillType =TStockIOBill.JUseBillType             " & _
                vbTab & vbTab & "where TPreCollect.jbillType=1302 and TStockIOBill.JUseID >=0 and JBillID in (Select JUseID from TStockIOBill where JBillType =1201 and JUseID >0 and JUseBillType=1302)            " & _
                vbTab & vbTab & "group by TStockIOBill.JBillType,TStockIOBill.JID,TStockIOBill.JSupClientID)                    union all            " & _
                vbTab & vbTab & "select JUseBillType=TStockIOBill.JBillType,JUseID=TStockIOBill.JID,TStockIOBill.JSupClientID,            " & _
                vbTab & vbTab & "       JCurClrAmt=sum(JPreCollectAmt)            " & _
                vbTab & vbTab & "from   TPreCollect            " & _
                vbTab & vbTab & "left outer join TStockIOBill on TStockIOBill.JID =TPreCollect.JBillID and TStockIOBill.JBillType =TPreCollect.JBillType             " & _
                vbTab & vbTab & "where TPreCollect.jbillType=1201 and TStockIOBill.JUseID >=0            " & _
                vbTab & vbTab & "group by TStockIOBill.JBillType,TStockIOBill.JID,TStockIOBill.JSupClientID) as a            " & _
                vbTab & "group by a.JUseBillType,a.JUseID,a.JSupClientID            " & _
                vbTab & ") as TPayCollectClred                       on TPayCollectClred.JUseBillType=TStockIOBill.JBillType                        and TPayCollectClred.JUseID=TStockIOBill.JID                          and TPayCollectClred.JSupClientID=TStockIOBill.JSupClientID    "

        PRunTransCmd(mySql)


        mySql = "alter VIEW VRepairMoveInCarryOutStatus        as  " & _
              "select VRepairBill.JID,VRepairBill.JBillType,VRepairBill.JBillDate,VRepairBill.JBillCode,        VRepairBill.JDeptID,JDeptName=TDepartment.JClassName,VRepairBill.JStockID,JStockName=TStock.JClassName,        JSecondDeptID=VRepairBill.JSecondDeptID,JSecondDeptName=isnull(TSecondDepartment.JClassName,''),        VRepairBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,        JRepairQty=VRepairBill.JChkrQty,JCarryOutQty=sum(isnull(VMoveInBill.JGridQty,0)),        JBalanceQty=case when VRepairBill.JChkrQty>sum(isnull(VMoveInBill.JGridQty,0))         then VRepairBill.JChkrQty-sum(isnull(VMoveInBill.JGridQty,0)) else 0 end,        JCarryOutStatus=case when VRepairBill.JChkrQty>sum(isnull(VMoveInBill.JGridQty,0)) then 0 else 1 end        from (      " & _
              "select TRepairBill.JID,TRepairGrid.JID as JGridID,TRepairBill.JBillType,TRepairBill.JBillDate,TRepairBill.JBillCode,        TRepairBill.JDeptID,TRepairBill.JStockID,TRepairBill.JSecondDeptID,TRepairGrid.JGoodsID,        JChkrQty=sum(TRepairGrid.JChkrQty)        from TOrderBill as TRepairBill        left outer join TOrderGrid as TRepairGrid on TRepairGrid.JBillID=TRepairBill.JID         where TRepairBill.JBillType=1303 and TRepairBill.JUseID>=0        and (select JIndieDeptID from VDeptRelation where JDeptID=TRepairBill.JDeptID)        =(select JIndieDeptID from VDeptRelation where JDeptID=TRepairBill.JSecondDeptID)        group by TRepairBill.JID,TRepairGrid.JID,TRepairBill.JBillType,TRepairBill.JBillDate,TRepairBill.JBillCode,        TRepairBill.JDeptID,TRepairBill.JStockID,TRepairBill.JSecondDeptID,TRepairBill.JUseID,TRepairGrid.JGoodsID )  as VRepairBill        left outer join         (select TMoveInBill.JID,TMoveInGrid.JUseID,TMoveInGrid.JUseBillType,TMoveInGrid.JGoodsID,JGridQty=sum(TMoveInGrid.JGridQty)        from TStockIOBill as TMoveInBill        left outer join TStockIOGrid as TMoveInGrid on TMoveInGrid.JBillID=TMoveInBill.JID        where TMoveInBill.JBillType=1203 and TMoveInBill.JUseID>0        group by TMoveInBill.JID,TMoveInGrid.JUseID,TMoveInGrid.JGoodsID,TMoveInGrid.JUseBillType)        as VMoveInBill on VMoveInBill.JUseID=VRepairBill.JGridID and JBillType=JUseBillType and VMoveInBill.JGoodsID=VRepairBill.JGoodsID        left outer join TDepartment on TDepartment.JID=VRepairBill.JDeptID        left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=VRepairBill.JSecondDeptID        left outer join TStock on TStock.JID=VRepairBill.JStockID        left outer join TGoods on TGoods.JID=VRepairBill.JGoodsID        group by VRepairBill.JID,VRepairBill.JBillType,VRepairBill.JBillDate,VRepairBill.JBillCode,        VRepairBill.JDeptID,TDepartment.JClassName,VRepairBill.JStockID,TStock.JClassName,        VRepairBill.JSecondDeptID,isnull(TSecondDepartment.JClassName,''),VRepairBill.JGoodsID,        TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,VRepairBill.JChkrQty  "

        PRunTransCmd(mySql)


        mySql = "alter VIEW VRepairInPurchCarryOutStatus        as " & _
                "select VRepairBill.JID,VRepairBill.JBillType,VRepairBill.JBillDate,VRepairBill.JBillCode,        VRepairBill.JDeptID,JDeptName=TDepartment.JClassName,VRepairBill.JStockID,JStockName=TStock.JClassName,        JSecondDeptID=VRepairBill.JSecondDeptID,JSecondDeptName=isnull(TSecondDepartment.JClassName,''),        VRepairBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,        JRepairQty=VRepairBill.JChkrQty,JCarryOutQty=sum(isnull(VInPurchBill.JGridQty,0)),        JBalanceQty=case when VRepairBill.JChkrQty>sum(isnull(VInPurchBill.JGridQty,0))         then VRepairBill.JChkrQty-sum(isnull(VInPurchBill.JGridQty,0)) else 0 end,        JCarryOutStatus=case when VRepairBill.JChkrQty>sum(isnull(VInPurchBill.JGridQty,0)) then 0 else 1 end        from  (select TRepairBill.JID,TRepairGrid.JID as JGridID,TRepairBill.JBillType,TRepairBill.JBillDate,TRepairBill.JBillCode,        TRepairBill.JDeptID,TRepairBill.JStockID,TRepairBill.JSecondDeptID,TRepairGrid.JGoodsID,        JChkrQty=sum(TRepairGrid.JChkrQty)        from TOrderBill as TRepairBill        left outer join TOrderGrid as TRepairGrid on TRepairGrid.JBillID=TRepairBill.JID         where TRepairBill.JBillType=1303 and TRepairBill.JUseID>=0        and (select JIndieDeptID from VDeptRelation where JDeptID=TRepairBill.JDeptID)        <>(select JIndieDeptID from VDeptRelation where JDeptID=TRepairBill.JSecondDeptID)        group by TRepairBill.JID,TRepairGrid.JID,TRepairBill.JBillType,TRepairBill.JBillDate,TRepairBill.JBillCode,        TRepairBill.JDeptID,TRepairBill.JStockID,TRepairBill.JSecondDeptID,TRepairBill.JUseID,TRepairGrid.JGoodsID)        as VRepairBill          left outer join         (select TInPurchBill.JID,TInPurchGrid.JUseID,TInPurchGrid.JUseBillType,TInPurchGrid.JGoodsID,JGridQty=sum(TInPurchGrid.JGridQty)        from TStockIOBill as TInPurchBill        left outer join TStockIOGrid as TInPurchGrid on TInPurchGrid.JBillID=TInPurchBill.JID        where TInPurchBill.JBillType=1206 and TInPurchBill.JUseID>0        group by TInPurchBill.JID,TInPurchGrid.JUseID,TInPurchGrid.JGoodsID,TInPurchGrid.JUseBillType)        as VInPurchBill on VInPurchBill.JUseID=VRepairBill.JGridID and JUseBillType=JBillType and  VInPurchBill.JGoodsID=VRepairBill.JGoodsID        left outer join TDepartment on TDepartment.JID=VRepairBill.JDeptID        left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=VRepairBill.JSecondDeptID        left outer join TStock on TStock.JID=VRepairBill.JStockID        left outer join TGoods on TGoods.JID=VRepairBill.JGoodsID        group by VRepairBill.JID,VRepairBill.JBillType,VRepairBill.JBillDate,VRepairBill.JBillCode,        VRepairBill.JDeptID,TDepartment.JClassName,VRepairBill.JStockID,TStock.JClassName,        VRepairBill.JSecondDeptID,isnull(TSecondDepartment.JClassName,''),VRepairBill.JGoodsID,        TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,VRepairBill.JChkrQty  "

        PRunTransCmd(mySql)


        mySql = "ALTER VIEW VGoodsForPos AS  " & _
                "SELECT TGoods.JID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit," & _
                " TGoods.JMainProductsMark,TGoods.JPlace,JBrandName = CASE TGoods.JBrandID WHEN 0 THEN '' ELSE TBrand.JClassName END,TGoods.JClassID,JPriceAttID = " & _
                " ISNULL(TBasicsort.JPriceAttID, 0),TGoods.JBarCode,TGoods.JPYCode,TGoods.JPointSalePrice," & _
                " TGoods.JSale3Price,TGoods.JSale4Price,TGoods.JSale5Price,TGoods.JSale6Price," & _
                " TGoods.JSale7Price,TGoods.JWholesaleprice,TGoods.JRefCostPrice,TGoods.JNoUse," & _
                " TGoods.JAuxClassID1,TGoods.JAuxClassID2,TGoods.JUseAuxID,TGoods.JTaxRate,TGoods.JWeigh," & _
                " TGoods.JChangePrice,TGoods.JRetailDiscRate,TGoods.JShareUse" & _
                " FROM   TGoods LEFT OUTER JOIN TBasicsort ON " & _
                " TGoods.JClassID = TBasicsort.JID LEFT OUTER JOIN TBrand ON " & _
                " TGoods.JBrandID = TBrand.JID "

        PRunTransCmd(mySql)


        '升级CPOSLIST
        mySql = "alter proc CPosBillListCount (@sMachineCode varchar(100)='a1',@Fields varchar(8000)=' * ',                                    " & _
                "@GroupFields varchar(5000)='',                                    " & _
                "@Con varchar(8000)='',@OrderByCon varchar(5000)='',@DateCon varchar(5000)='',                                    " & _
                "@iNeedCost int=0,@sDeptID varchar(8000)='',                                     " & _
                "@sGoodsID varchar(8000)='',@iDispColor int =0,@sBeginYM int,                                       " & _
                "@sEndYM int,@iGroupID int = 0)          as           set nocount on           " & _
                "declare @sql varchar(8000)          declare @sIntoTable varchar(100)          declare @sCorePosTable varchar(100)          " & _
                "declare @sExtandFields varchar(8000)          declare @sColorFields varchar(8000)          declare @sLeftOuterStr varchar(8000)          " & _
                "declare @sCostTableName varchar(200)          declare @AddSql varchar(8000)          set @AddSql=''          " & _
                "set @sIntoTable ='tmp'+@sMachineCode+'PosBillCount'          " & _
                "exec('if exists(select * from sysobjects where name =''' + @sIntoTable +''')                     drop table ' + @sIntoTable)          " & _
                "set @sCorePosTable ='tmp'+@sMachineCode+'CorePosBill'          " & _
                "exec('if exists(select * from sysobjects where name =''' + @sCorePosTable +''')                     drop table ' + @sCorePosTable)          " & _
                "if @iNeedCost=0           begin            set @sExtandFields=''            set @sLeftOuterStr=''           end          " & _
                "else           begin                set @sCostTableName ='tmp' + @sMachineCode+ 'CostPrice'               " & _
                "set @sExtandFields='JCostPrice=isnull(' + @sCostTableName+ '.JCostPrice,0),                               " & _
                vbTab & "JCostAmt=isnull(round(' + @sCostTableName+ '.JCostPrice*a.JGridQty2,2),0),                               " & _
                vbTab & "JGPAmt=round(case a.JGridQty when 0 then 0.0                         else a.JGridAmt end/(1+a.JTaxRate),2)-                                  " & _
                "isnull(round(' + @sCostTableName+ '.JCostPrice*a.JGridQty2,2),0),JSingleGPPercent=0.0,'                            " & _
                "set @sLeftOuterStr=' left outer join ' + @sCostTableName+ ' on TStock.JDeptID ='+@sCostTableName+'.JDeptID                                   " & _
                "and year(a.jbilldate) =' + @sCostTableName+ '.Jyear and month(a.jbilldate) =' + @sCostTableName+ '.JMonth and                                    " & _
                "a.JGoodsID =' + @sCostTableName+ '.JGoodsID '               " & _
                "exec CCostPriceForAvg @sMachineCode=@sMachineCode,@sDeptID=@sDeptID,@sGoodsID=@sGoodsID,@sBeginYM=@sBeginYM,@sEndYM=@sEndYM           end           " & _
                "exec('select * into ' +@sCorePosTable +' from           " & _
                vbTab & "(SELECT b.JID,JMachineID,JStockID,JInputrID,JSequenceID,JBillDate,JCustomID,JBillAmt,   " & _
                vbTab & "case when g.JHandleID > 0 then     " & _
                vbTab & "g.JHandleID     else     " & _
                vbTab & "b.JHandleID     end as JHandleID,          " & _
                vbTab & "       JMemo,JGridType,JTeamCode,JCommissionRate,b.JSupClientID,   " & _
                vbTab & "       JWithdrawID,JClientName,JClientAddress,JTakeMethod,          " & _
                vbTab & "       JAccBillID,JSaleType,JWeather,JHighestTemp,JLowestTemp,JGoodsID,JGridQty,          " & _
                vbTab & "       JGridQty2 = case g.JMultiUnitID when 0 then g.JGridQty                 " & _
                vbTab & "                   else g.JGridQty*g.JTransRate end,           " & _
                vbTab & "       JGridAmt,JPointSalePrice, JPointSaleAmt=round(JGridQty*JPointSalePrice,2),          " & _
                vbTab & "       JAuxAttID1,JAuxAttID2,JMultiUnitID,          " & _
                vbTab & "       JTaxRate,JCRCID,JProductCode,JSettlementID,JSaveCardID,JCreditCardNO,          " & _
                vbTab & "       JPriceAttID,JTransRate,g.JSupClientID as JGridSupClientID           " & _
                vbTab & "from TPosBill b           " & _
                vbTab & "left outer join TPosGrid g on b.JID=g.JBillID '+@DateCon +'           " & _
                vbTab & "union all          " & _
                vbTab & "SELECT b.JBillID as JID,JMachineID,JStockID,JInputrID,JSequenceID,JBillDate,JCustomID,JBillAmt,case     when g.JHandleID > 0 then     " & _
                vbTab & "g.JHandleID     else     " & _
                vbTab & "b.JHandleID     end as JHandleID,          " & _
                vbTab & "       JMemo,JGridType,JTeamCode,JCommissionRate,b.JSupClientID,   " & _
                vbTab & "       JWithdrawID,JClientName,JClientAddress,JTakeMethod,          " & _
                vbTab & "       JAccBillID,JSaleType,JWeather,JHighestTemp,JLowestTemp,JGoodsID,JGridQty,          " & _
                vbTab & "       JGridQty2 = case g.JMultiUnitID when 0 then g.JGridQty                 " & _
                vbTab & "                   else g.JGridQty*g.JTransRate end,           " & _
                vbTab & "       JGridAmt,JPointSalePrice, JPointSaleAmt=round(JGridQty*JPointSalePrice,2),          " & _
                vbTab & "       JAuxAttID1,JAuxAttID2,JMultiUnitID,          " & _
                vbTab & "       JTaxRate,JCRCID,JProductCode,JSettlementID,JSaveCardID,JCreditCardNO,          " & _
                vbTab & "       JPriceAttID,JTransRate,g.JSupClientID as JGridSupClientID            " & _
                vbTab & "from TPosBillHist b           " & _
                vbTab & "left outer join TPosGridHist g on b.JBillID=g.JBillID' +@DateCon+') as a' )          " & _
                "set @sql=          'select a.JID,JBillDate,JBillCode = JSequenceID,TStock.JDeptID,JDeptCode=TDepartment.JClassCode,          " & _
                "JDeptName=TDepartment.JClassName,JStockID,JStockCode=TStock.JClassCode,JStockName=TStock.JClassName,           " & _
                "JMachineID, g.JClassID,                  " & _
                "JClassCode = isnull(TBasicSort.JClassCode, ''''),                  " & _
                "JClassName = isnull(TBasicSort.JClassName, ''''),           " & _
                "a.JGoodsID,g.JGoodsCode, g.JGoodsName, g.JModel,          " & _
                "g.JUnit,           " & _
                "g.JSeasonID,          " & _
                "g.JBrandID,    JBrandCode = isnull(TBrand.JClassCode, ''''),                  " & _
                "JBrandName = isnull(TBrand.JClassName, ''''),    g.JSex,          " & _
                "g.JPlace,          " & _
                "JAuxAttID1 = isnull(JAuxAttID1, 0),               " & _
                "JAuxAttCode1=case JAuxAttID1 when 0 then '''' else TGoodsAuxAtt1.JClassCode end,               " & _
                "jAuxAttName1=case JAuxAttID1 when 0 then '''' else TGoodsAuxAtt1.JClassName end,                " & _
                "JAuxAttID2=isnull(a.JAuxAttID2,0),                     " & _
                "JAuxAttCode2=case JAuxAttID2 when 0 then '''' else TGoodsAuxAtt2.JClassCode end,               " & _
                "jAuxAttName2=case JAuxAttID2 when 0 then '''' else TGoodsAuxAtt2.JClassName end,               " & _
                "JPointSalePrice=case a.JTransRate when 0 then a.JPointSalePrice                                                " & _
                "else a.JPointSalePrice/a.JTransRate end,              " & _
                "JGridQty=case a.JTransRate when 0 then a.JGridQty                          " & _
                "else a.JGridQty*a.JTransRate end,           " & _
                "JGridPrice = case case a.JTransRate when 0 then a.JGridQty                            " & _
                "else a.JGridQty*a.JTransRate end                                           " & _
                "when 0 then 0.0 else round(a.JGridAmt/case                            " & _
                "a.JTransRate when 0 then a.JGridQty                                           " & _
                "else a.JGridQty*a.JTransRate end,2) end,           " & _
                "a.JTaxRate,              " & _
                "JNoTaxAmt=round(case a.JGridQty when 0 then 0.0                           " & _
                "else a.JGridAmt end/(1+a.JTaxRate),2),                             " & _
                "JTaxAmt=case a.JGridQty when 0 then 0.0 else a.JGridAmt end-                                     " & _
                "round(case a.JGridQty when 0 then 0.0                          " & _
                "else a.JGridAmt end/(1+a.JTaxRate),2),                            " & _
                "JGridAmt=case a.JGridQty when 0 then 0.0 else a.JGridAmt end,            " & _
                "JPointSaleAmt,                      " & _
                "JPosDescAmt=0.0,          " & _
                "'+@sExtandFields+'                        " & _
                "a.JInputrID, JUserCode, JUserName, a.JCustomID,                  " & _
                "JCustomCode= ISNULL(TMemberCard.JEmpCode, ''''),           " & _
                "JCustomName= ISNULL(TMemberCard.JEmpName, ''''),              " & _
                "a.JHandleID,                  " & _
                "JHandleCode=ISNULL(TEmployee.JEmpCode, ''''),           " & _
                "JHandleName=ISNULL(TEmployee.JEmpName, ''''),           " & _
                "JTeamCode,a.JMemo,JSaleType,               " & _
                "a.JGridSupClientID as JSupClientID,          " & _
                "JSupClientCode = isnull(TSupClient2.JSupClientCode,''''),           " & _
                "JSupClientName = isnull(TSupClient2.JSupClientName,''''),           " & _
                "g.JSupplyType,           " & _
                "JSupplierID=g.JSupClientID,             " & _
                "JSupplierCode=case g.JSupplyType when 0 then                        " & _
                "isnull(TSupClient.JSupClientCode,'''') else isnull(TmpSupplier.JClassCode,'''') end,       " & _
                "JSupplierName=case g.JSupplyType when 0 then                        " & _
                "isnull(TSupClient.JSupClientName,'''') else isnull(TmpSupplier.JClassName,'''') end,           " & _
                "JWithdrawID,                  " & _
                "a.JPriceAttID               " & _
                "into ' + @sIntoTable + '            " & _
                "from              '+@sCorePosTable +'            as a           " & _
                "left outer join TStock on a.JStockID =TStock.JID          " & _
                "left outer join TDepartment on TDepartment.JID =TStock.JDeptID          " & _
                "left outer join TGoods g on g.JID=a.JGoodsID          " & _
                "left outer join TBasicSort on TBasicSort.JID=g.JClassID      " & _
                "left outer join TBrand on TBrand.JID=g.JBrandID    " & _
                "left outer join TUser on TUser.JID=a.JInputrID          " & _
                "left outer join TMemberCard on TMemberCard.JID=a.JCustomID          " & _
                "left outer join TEmployee on TEmployee.JID=a.JHandleID          " & _
                "LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1 ON TGoodsAuxAtt1.JID = a.JAuxAttID1           " & _
                "LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = a.JAuxAttID2            " & _
                "left outer join TSupClient on TSupClient.JID=g.JSupClientID                            " & _
                "left outer join TSupClient as TSupClient2 on TSupClient2.JID=a.JGridSupClientID                              " & _
                "left outer join TDepartment as TmpSupplier on TmpSupplier.JID=g.JSupClientID  ' +          " & _
                "@sLeftOuterStr          exec(@sql)          if @iDispColor=1           begin             declare  @cc nvarchar(4000)               " & _
                "set @cc='declare @sTable varchar(50)          " & _
                vbTab & "set @sTable='''+@sCorePosTable+'''          " & _
                vbTab & "select @mySql=''''          " & _
                vbTab & "select @mySql=@mySql+''                  ,[JGridQty''+convert(varchar(10),Jauxattid2)+'']           =isnull(sum(case when JAuxAttID2 = ''+convert(varchar(10),JAuxAttID2)+'' then JGridQty end),0)''          " & _
                vbTab & "from                       (select JAuxAttID2,jattorderid,sum(JGridQty) as JGridQty from '+@sCorePosTable+'                       " & _
                "left outer join TGoodsAuxAtt on TGoodsAuxAtt.JID = '+ @sCorePosTable +'.JAuxAttID2                       " & _
                "Where JAuxAttid2<>0                      group by JAuxAttID2,jattorderid)                       as a          " & _
                vbTab & "group by JAuxattID2,jattorderid order by JAttOrderID '               " & _
                "exec sp_executesql @cc,N'@mySql varchar(4000) output',@AddSql output            end           " & _
                "if CHARINDEX('jdeptcode',@GroupFields)>0 and @iNeedCost>0       " & _
                vbTab & vbTab & "begin        " & _
                vbTab & vbTab & "  declare @sDepartPosTable varchar(200)        " & _
                vbTab & vbTab & "  set @sDepartPosTable ='tmp'+@sMachineCode+'DepartPosBill'            " & _
                vbTab & vbTab & "  set @sql=' if exists(select * from sysobjects where name =''' + @sDepartPosTable +''') drop table ' + @sDepartPosTable         " & _
                vbTab & vbTab & "  exec (@sql)        " & _
                vbTab & vbTab & "  exec('Select ' + @Fields+',JDeptID,JCollectDiscAmt=convert(decimal(18,4),0),   " & _
                vbTab & vbTab & "  JCollectDiscGPAmt=convert(decimal(18,4),0),JCollectDiscGPPercent=convert(decimal(18,4),0) '   " & _
                vbTab & vbTab & "   +@AddSql  +' into '+ @sDepartPosTable +' from ' +@sIntoTable + ' '+ @Con +' '   " & _
                vbTab & vbTab & "   + @GroupFields +',JDeptID '+@OrderByCon)            " & _
                vbTab & vbTab & "  set @sql='update ' +@sDepartPosTable +' set JCollectDiscAmt=isnull(b.JCollectDiscAmt,0),   " & _
                vbTab & vbTab & "  JCollectDiscGPAmt=JGPAmt-isnull(b.JCollectDiscAmt,0)        " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "   from ' +@sDepartPosTable +'         " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & "   left outer join (select JDeptID,sum(JCollectDiscAmt) as JCollectDiscAmt from         " & _
                vbTab & vbTab & vbTab & "(select b.JID,JStockID,JCollectAmt,JCollectDiscAmt=convert(decimal(18,4),JCollectAmt*JFillDisc)         " & _
                vbTab & vbTab & vbTab & " from TPosCollectGrid g        " & _
                vbTab & vbTab & vbTab & " left outer join TPosBill b on b.JID=g.JBillID        " & _
                vbTab & vbTab & vbTab & " where JFillDisc <>0 and b.JID in (select JID from '+@sIntoTable +')        " & _
                vbTab & vbTab & vbTab & " union all         " & _
                vbTab & vbTab & vbTab & " select b.JBillID as JID,JStockID,JCollectAmt,JCollectDiscAmt=convert(decimal(18,4),JCollectAmt*JFillDisc)         " & _
                vbTab & vbTab & vbTab & " from TPosCollectGridHist g        " & _
                vbTab & vbTab & vbTab & " left outer join TPosBillHist b on b.JBillID=g.JBillID        " & _
                vbTab & vbTab & vbTab & " where JFillDisc <>0 and b.JBillID in (select JID from '+@sIntoTable +')        " & _
                vbTab & vbTab & vbTab & ") as a         " & _
                vbTab & vbTab & vbTab & "left outer join TStock on a.JStockID =TStock.JID        " & _
                vbTab & vbTab & vbTab & "group by JDeptID) as b        " & _
                vbTab & vbTab & vbTab & vbTab & vbTab & " on '+@sDepartPosTable+'.JDeptID = b.JDeptID'        " & _
                vbTab & vbTab & " exec (@sql)        " & _
                vbTab & vbTab & " set @sql='select * from '+ @sDepartPosTable        " & _
                vbTab & vbTab & "end        else     if @iGroupID =1  begin  " & _
                vbTab & vbTab & "set @sql='Select ' + @Fields +@AddSql + ' ,JGridAVGAmt=sum(JGridAmt) /case when count(*) =0 then 1 else count(*) end from (Select JID, ' + @Fields +@AddSql  +' from ' +@sIntoTable + ' '+ @Con +' '+ @GroupFields +',JID ) as a ' + @GroupFields +' '+@OrderByCon          " & _
                "set @sql=@sql+' if exists(select * from sysobjects where name =''' + @sCorePosTable +''')          " & _
                vbTab & vbTab & "drop table ' + @sCorePosTable          " & _
                vbTab & vbTab & "set @sql=@sql+' if exists(select * from sysobjects where name =''' + @sIntoTable +''')          " & _
                vbTab & vbTab & "drop table ' + @sIntoTable    end else begin  " & _
                vbTab & vbTab & "set @sql='Select ' + @Fields +@AddSql  +' from ' +@sIntoTable + ' '+ @Con +' '+ @GroupFields +' '+@OrderByCon            " & _
                vbTab & vbTab & "set @sql=@sql+' if exists(select * from sysobjects where name =''' + @sCorePosTable +''')          " & _
                vbTab & vbTab & "drop table ' + @sCorePosTable          " & _
                vbTab & vbTab & "set @sql=@sql+' if exists(select * from sysobjects where name =''' + @sIntoTable +''')          " & _
                vbTab & vbTab & "drop table ' + @sIntoTable  END exec(@sql) "

        PRunTransCmd(mySql)


        '重建视图
        mySql = "alter View VOrderBillBrow                         " & _
                vbTab & vbTab & vbTab & "    as select                         " & _
                vbTab & vbTab & vbTab & "    TOrderBill.JID,TOrderBill.JBillDate,         " & _
                vbTab & vbTab & vbTab & "    JBillCode=case  " & _
                vbTab & vbTab & vbTab & "    when  len(rtrim(ltrim(isnull(TOrderBill.JCustomBillCode,''))))>0  " & _
                vbTab & vbTab & vbTab & "    then TOrderBill.JBillCode+'/'+TOrderBill.JCustomBillCode  " & _
                vbTab & vbTab & vbTab & "    else  TOrderBill.JBillCode end,         " & _
                vbTab & vbTab & vbTab & "    TOrderBill.JSupClientID,                         " & _
                vbTab & vbTab & vbTab & "    JSupClientName =case  " & _
                vbTab & vbTab & vbTab & "    when TOrderBill.JBillType =1303 or (TOrderBill.JBillType=1301 and TOrderBill.JSupplyType=1)                         " & _
                vbTab & vbTab & vbTab & "    then isnull(TDepartment1.JClassName,'')  " & _
                vbTab & vbTab & vbTab & "    else isnull(TSupClient.JSupClientName,'') end,                         " & _
                vbTab & vbTab & vbTab & "    JGridQty=(select isnull(sum(JGridQty),0)  " & _
                vbTab & vbTab & vbTab & "              from TOrderGrid where JBillID = TOrderBill.JID),                  " & _
                vbTab & vbTab & vbTab & "    TOrderBill.JBillAmt,TOrderBill.JHandleID,                         " & _
                vbTab & vbTab & vbTab & "    JEmpName =case TOrderBill.JHandleID when 0 then ''  " & _
                vbTab & vbTab & vbTab & "    else TEmployee.JEmpName end,                         " & _
                vbTab & vbTab & vbTab & "    TOrderBill.JDeptID,                         " & _
                vbTab & vbTab & vbTab & "    JDeptName =case TOrderBill.JDeptID when 0 then ''  " & _
                vbTab & vbTab & vbTab & "    else TDepartment.JClassName end,                         " & _
                vbTab & vbTab & vbTab & "    TOrderBill.JBillType, TOrderBill.JAskType, TOrderBill.JStockID,                         " & _
                vbTab & vbTab & vbTab & "    JStockName=case TOrderBill.JStockID when 0 then ''  " & _
                vbTab & vbTab & vbTab & "    else TStock.JClassName end,                         " & _
                vbTab & vbTab & vbTab & "    TOrderBill.JDeliveryDaten, TOrderBill.JUseID, TOrderBill.JClientDisc,                        " & _
                vbTab & vbTab & vbTab & "    JUseState=case TOrderBill.JUseID when -2 then '完成'                       " & _
                vbTab & vbTab & vbTab & "                              when -1 then '中止'                       " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "   else                        " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "       case  when TOrderBill.JChkrID = 0 then '待审'                       " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "             when TOrderBill.JChkrID > 0 then                        " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "             case when TOrderBill.JBilltype =1301 then                        " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "                  case isnull((Select top 1 JID from TStockIOBill  " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "                               where JUseID =TOrderBill.JID and JUseBillType=1301),0)                      " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "                       when 0 then '已审'                     " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "                         else case isnull((Select top 1 JID from VPurchOrderCarryOutStatus  " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "                                           where JID =TOrderBill.JID and JCarryoutStatus=0),0)                       " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "                     " & vbTab & "    when 0 then '完成' else '未完成'                      " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "                             end                       " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "                  end                      " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "              when TOrderBill.JBilltype =1302 then                        " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "                  case isnull((Select top 1 JID from TStockIOBill where JUseID =TOrderBill.JID and JUseBillType=1302),0)                      " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "                       when 0 then '已审'                     " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "                         else case isnull((Select top 1 JID from VSaleOrderCarryOutStatus  " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "                                           where JID =TOrderBill.JID and JCarryoutStatus=0),0)                       " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "                     " & vbTab & "    when 0 then '完成' else '未完成'                      " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "                             end                       " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "                  end                " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "              when TOrderBill.JBilltype =1313 then              " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "                  case when TOrderBill.JChkrID>0 then '已审' else '' end             " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "              else '已审'                       " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "             end                       " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "       end                         " & _
                vbTab & vbTab & vbTab & "    " & vbTab & "  end,                           " & _
                vbTab & vbTab & vbTab & "    TOrderBill.JInputrID,JInputrName=TUser.JUserName,TOrderBill.JChkrID,                         " & _
                vbTab & vbTab & vbTab & "    TOrderBill.JChkrID2,TOrderBill.JSupplyType,TOrderBill.JSecondDeptID,                         " & _
                vbTab & vbTab & vbTab & "    JSecondDeptName= case TOrderBill.JSecondDeptID when 0 then '' else TDepartment1.JClassName end,                         " & _
                vbTab & vbTab & vbTab & "    JChkrName =case TOrderBill.JChkrID when 0 then '' else TUserChkrID.JUserName end,                         " & _
                vbTab & vbTab & vbTab & "    JIsUsed=case when (select count(*) from TStockIOBill where JUseID=TOrderBill.JID                         " & _
                vbTab & vbTab & vbTab & "    and JUseBillType=TOrderBill.JBillType) >0 then 1 else 0 end,                         " & _
                vbTab & vbTab & vbTab & "    JRelationFrom =isnull(case when TOrderBill.JBillType in (1301,1302) then TContractBill.JBillCode end,''),                         " & _
                vbTab & vbTab & vbTab & "    TOrderBill.JMaster,           " & _
                vbTab & vbTab & vbTab & "    TOrderBill.JMemo,                 " & _
                vbTab & vbTab & vbTab & "    TOrderBill.JProductDaten,TOrderBill.JCompleteDaten,                  " & _
                vbTab & vbTab & vbTab & "    JFeedBack =case when TOrderBill.JBilltype=1301 and TOrderBill.JSupplyType>0 then                  " & _
                vbTab & vbTab & vbTab & "             case when JChkrID2 >0 then '已反馈' else '未反馈' end                  " & _
                vbTab & vbTab & vbTab & "        else '' end,       " & _
                vbTab & vbTab & vbTab & "    TOrderBill.JReply,       " & _
                vbTab & vbTab & vbTab & "    JReplyText=case TOrderBill.JReply when 0 then '未回复' when 1 then '已回复' else '' end,     " & _
                vbTab & vbTab & vbTab & "    JFillInID,     " & _
                vbTab & vbTab & vbTab & "    JFillInText = case TOrderBill.JBillType      " & _
                vbTab & vbTab & vbTab & "                  when 1303     " & _
                vbTab & vbTab & vbTab & "                  then case TOrderBill.JFillInID when 0 then '手工填制'  " & _
                vbTab & vbTab & vbTab & "                  when 1 then '汇总下属机构生成' when 2 then '合并本机构生成' " & _
                vbTab & vbTab & vbTab & "                  when 3 then '自动生成' else '' end      " & _
                vbTab & vbTab & vbTab & "                  else ''     " & _
                vbTab & vbTab & vbTab & "                  end,     " & _
                vbTab & vbTab & vbTab & "    JGoodsConfirmID,                     " & _
                vbTab & vbTab & vbTab & "    JGoodsConfirmText =case TOrderBill.JBillType when 1303 then case when JGoodsConfirmID >0  " & _
                vbTab & vbTab & vbTab & "    then '已确认发货' else '未确认发货' end else '' end,     " & _
                vbTab & vbTab & vbTab & "    JGoodsConfirmOperName =case TOrderBill.JBillType when 1303 then case when JGoodsConfirmID >0  " & _
                vbTab & vbTab & vbTab & "    then TGoodsConfirmID.JUserName else '' end else '' end ,TOrderBill.JMobile    " & _
                vbTab & vbTab & vbTab & "    From TOrderBill  " & _
                vbTab & vbTab & vbTab & "    LEFT OUTER JOIN TEmployee on TOrderBill.JHandleID = TEmployee.JID                         " & _
                vbTab & vbTab & vbTab & "    LEFT OUTER JOIN TDepartment on TOrderBill.JDeptID = TDepartment.JID                         " & _
                vbTab & vbTab & vbTab & "    LEFT OUTER JOIN TDepartment as TDepartment1 on TOrderBill.JSecondDeptID = TDepartment1.JID                         " & _
                vbTab & vbTab & vbTab & "    LEFT OUTER JOIN TStock on TOrderBill.JStockID = TStock.JID                         " & _
                vbTab & vbTab & vbTab & "    LEFT OUTER JOIN TUser on TOrderBill.JInputrID = TUser.JID                         " & _
                vbTab & vbTab & vbTab & "    LEFT OUTER JOIN TUser as TUserChkrID on TOrderBill.JChkrID = TUserChkrID.JID                         " & _
                vbTab & vbTab & vbTab & "    LEFT OUTER JOIN TUser as TGoodsConfirmID on TOrderBill.JGoodsConfirmID = TGoodsConfirmID.JID      " & _
                vbTab & vbTab & vbTab & "    LEFT OUTER JOIN TSupClient on TOrderBill.JSupClientID = TSupClient.JID                         " & _
                vbTab & vbTab & vbTab & "    LEFT OUTER JOIN TContractBill on TOrderBill.JUseID = TContractBill.JID and TOrderBill.JUseBillType = TContractBill.JBillType "

        PRunTransCmd(mySql)


        mySql = "ALTER VIEW VPosGoods                " & _
                "as select JGoodsID=TGoods.JID,JMultiUnitID=0,JGoodsMarkCode=TGoods.JGoodsCode,TGoods.JGoodsCode,                   TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TGoods.JMemo,TGoods.JClassID,                   TGoods.JSupClientID,JBarCode='',TGoods.JPointSalePrice,TGoods.JSale3Price,                   JPriceAttID=isnull(TBasicSort.JPriceAttID,0),TGoods.JNoUse,TGoods.JDrawingNumber,               TGoods.JRetailDiscRate,TGoods.JMinInPrice,TGoods.JWholeSalePrice,TGoods.JSale4Price,TGoods.JRefCostPrice,             TGoods.JSale5Price,TGoods.JSale6Price,TGoods.JSale7Price,TGoods.JMainProductsMark,TGoods.JShareUse                 " & _
                "from TGoods                   " & _
                "left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID                   " & _
                "union all                   " & _
                "select JGoodsID=TGoods.JID,JMultiUnitID=0,JGoodsMarkCode=TGoods.JBarCode,TGoods.JGoodsCode,                   " & _
                "TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TGoods.JMemo,TGoods.JClassID,                   " & _
                "TGoods.JSupClientID,TGoods.JBarCode,TGoods.JPointSalePrice,                   " & _
                "TGoods.JSale3Price,JPriceAttID=isnull(TBasicSort.JPriceAttID,0),TGoods.JNoUse,TGoods.JDrawingNumber,               " & _
                "JRetailDiscRate,JMinInPrice,JWholeSalePrice,JSale4Price,JRefCostPrice,             " & _
                "TGoods.JSale5Price,TGoods.JSale6Price,TGoods.JSale7Price ,TGoods.JMainProductsMark,TGoods.JShareUse                   " & _
                "from TGoods                   " & _
                "left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID                   " & _
                "where TGoods.JBarCode<>'' AND  TGoods.JBarCode<> TGoods.JGoodsCode            union all                   " & _
                "select                    JGoodsID=VMultiUnit.JGoodsID,JMultiUnitID=VMultiUnit.JID,JGoodsMarkCode=VMultiUnit.JBarCode,VMultiUnit.JGoodsCode,                   " & _
                "VMultiUnit.JGoodsName,VMultiUnit.JModel,VMultiUnit.JUnit,VMultiUnit.JMemo,                   " & _
                "VMultiUnit.JClassID,VMultiUnit.JSupClientID,VMultiUnit.JBarCode,VMultiUnit.JPointSalePrice,                   " & _
                "VMultiUnit.JSale3Price,JPriceAttID=isnull(TBasicSort.JPriceAttID,0),VMultiUnit.JNoUse,VMultiUnit.JDrawingNumber,               " & _
                "VMultiUnit.JRetailDiscRate,VMultiUnit.JMinInPrice,VMultiUnit.JWholeSalePrice,VMultiUnit.JSale4Price,VMultiUnit.JRefCostPrice,             " & _
                "VMultiUnit.JSale5Price,JSale6Price =0,JSale7Price =0,JMainProductsMark=0,VMultiUnit.JShareUse                   " & _
                "from VMultiUnit                   " & _
                "left outer join TBasicSort on TBasicSort.JID=VMultiUnit.JClassID "

        PRunTransCmd(mySql)


        '5.14 客户信息每次修改时间的添加
        mySql = "ALTER TABLE TGoods ADD JModifyTime DATETIME DEFAULT GETDATE()"
        PRunTransCmd(mySql)
        mySql = "UPDATE TGoods SET JModifyTime=GETDATE()"
        PRunTransCmd(mySql)

        mySql = "ALTER TABLE TSupClient ADD JModifyTime DATETIME DEFAULT GETDATE() "
        PRunTransCmd(mySql)
        mySql = "UPDATE TSupClient SET JModifyTime=GETDATE()"
        PRunTransCmd(mySql)

        mySql = "ALTER TABLE TMemberCard ADD JModifyTime DATETIME DEFAULT GETDATE() "
        PRunTransCmd(mySql)
        mySql = "UPDATE TMemberCard SET JModifyTime=GETDATE()"
        PRunTransCmd(mySql)

        mySql = "ALTER TABLE TEmployee ADD JModifyTime DATETIME DEFAULT GETDATE() "
        PRunTransCmd(mySql)
        mySql = "UPDATE TEmployee SET JModifyTime=GETDATE()"
        PRunTransCmd(mySql)

        mySql = "ALTER VIEW VMembercard AS " & _
                "SELECT TMemberCard.JID, TMemberCard.JDeptID, TMemberCard.JEmpCode, TMemberCard.JEmpName, TMemberCard.JTele, TMemberCard.JConsumeCount, TMemberCard.JBirthday, TMemberCard.JEmail, TMemberCard.JCustomAddress, TMemberCard.JIdentityCode, TMemberCard.JSizeID, " & _
                "ISNULL(TGoodsAuxAtt.JClassName, '') AS JSizeName, TMemberCardClass.JDiscID, " & _
                "CASE TMemberCardClass.JDiscID WHEN 0 THEN '会员折扣' WHEN 1 THEN '会员价' WHEN 2 THEN '消费金额折扣' ELSE '' END AS JDiscName, " & _
                "CASE TMemberCardClass.JDiscID WHEN 0 THEN TMemberCardClass.JDiscRate WHEN 2 THEN ISNULL( ( SELECT TOP 1 JDiscount FROM TMemCardConsumeDisc WHERE JTotalConsumeAmt <= ( TMemberCard.JYearConsumeAmt + TMemberCard.JCustomAmt + ISNULL(VCustomCard.JBillAmt, 0.0) ) AND JFunctionID = 30060 ORDER BY JTotalConsumeAmt DESC ), 1 ) ELSE 0 END AS JDiscRate, " & _
                "TMemberCard.JCardClassID, TMemberCardClass.JClassCode AS JCardClassCode, TMemberCardClass.JClassName AS JCardClassName, TMemberCardClass.JNoDiscWhenZero AS JNoDiscWhenZero, " & _
                "TMemberCard.JYearConsumeAmt + TMemberCard.JCustomAmt + ISNULL(VCustomCard.JBillAmt, 0.0) AS JCustomAmt, " & _
                "CASE TMemberCard.JDeptID WHEN 0 THEN '' ELSE TDepartment.JClassName END AS JDeptName, " & _
                "TMemberCard.JPassword, JCustomSexName = CASE TMemberCard.JCustomSex WHEN 0 THEN '男' ELSE '女' END, " & _
                "TMemberCard.JCustomSex, TMemberCard.JInputrID, TMemberCard.JMobileNumber, TMemberCard.JFillID, TMemberCard.JOpenQty, TMemberCard.JOpenFillAmt, TMemberCard.JInFillQty, TMemberCard.JInFillAmt, TMemberCard.JOutFillQty, TMemberCard.JOutFillAmt, TMemberCard.JEndFillAmt, TMemberCard.JCardType, TMemberCard.JBeginDate, TMemberCard.JEndDate, TMemberCard.JStateID, TMemberCard.JBuildDate, TMemberCard.JBuildBatchCode, " & _
                "u.JUserName, TMemberCard.JChkrID, TMemberCard.JChkDate, TMemberCard.JMemo, TMemberCard.JNoUse, TMemberCard.JEndQty, " & _
                "CASE TMemberCard.JStateID WHEN -3 THEN '作废' WHEN -2 THEN '挂失' WHEN -1 THEN '停用' WHEN 0 THEN '未使用' WHEN 1 THEN '领用中' WHEN 2 THEN '已发放' WHEN 3 THEN '已使用' END AS JUseState," & _
                "TMemberCard.JModifyTime " & _
                "FROM TMemberCard " & _
                "LEFT OUTER JOIN TMemberCardClass ON TMemberCardClass.JID = TMemberCard.JCardClassID " & _
                "LEFT OUTER JOIN ( SELECT JCustomID, JBillAmt = SUM(JBillAmt) FROM TPosBill WHERE JCustomID > 0 GROUP BY JCustomID ) VCustomCard ON VCustomCard.JCustomID = TMemberCard.JID " & _
                "LEFT OUTER JOIN TGoodsAuxAtt ON TGoodsAuxAtt.JID = TMemberCard.JSizeID " & _
                "LEFT OUTER JOIN TDepartment ON TDepartment.JID = TMemberCard.JDeptID " & _
                "LEFT OUTER JOIN TUser u ON u.JID = TMemberCard.JInputrID "

        PRunTransCmd(mySql)

        '当期1-3月份销售额、1-3月份流水笔数  的POS表头
        mySql = "ALTER PROC [dbo].[CPosBillList2]      " & _
                vbTab & "@sMachineCode VARCHAR(100) = 'a1',      " & _
                vbTab & "@Fields VARCHAR(1000) = ' * ',      " & _
                vbTab & "@GroupFields VARCHAR(1000) = '',      " & _
                vbTab & "@Con VARCHAR(1000) = '',      " & _
                vbTab & "@DateCon VARCHAR(1000) = '' AS " & _
                vbTab & "SET NOCOUNT ON   " & _
                vbTab & "DECLARE @sql         VARCHAR(5000)  " & _
                vbTab & "DECLARE @sIntoTable  VARCHAR(100)  " & _
                vbTab & "SET @sIntoTable = 'tmp' + @sMachineCode + 'PosBill'  " & _
                vbTab & "EXEC ('if exists(select * from sysobjects where name =''' + @sIntoTable + ''') drop table ' + @sIntoTable)  " & _
                vbTab & "SET @sql = 'select a.JID, JBillDate, JBillCode = JSequenceID,  " & _
                vbTab & "TStock.JDeptID, JDeptCode=TDepartment.JClassCode,  " & _
                vbTab & "JDeptName=TDepartment.JClassName, JStockID, JStockCode=TStock.JClassCode, JStockName=TStock.JClassName, JMachineID,  " & _
                vbTab & "g.JClassID, JClassCode = isnull(TBasicSort.JClassCode, ''''),  " & _
                vbTab & "JClassName = isnull(TBasicSort.JClassName, ''''),  " & _
                vbTab & "a.JGoodsID, g.JGoodsCode, g.JGoodsName, g.JModel, JMultiUnitID,  " & _
                vbTab & "JUnit = CASE JMultiUnitID WHEN 0 THEN g.JUnit ELSE TMultiUnit.JUnit END,  " & _
                vbTab & "JAuxAttID1 = isnull(JAuxAttID1, 0), JAuxAttCode1 = isnull(TGoodsAuxAtt1.JClassCode, ''''),   " & _
                vbTab & "JAuxAttName1 = isnull(TGoodsAuxAtt1.JClassName, ''''),  JAuxAttID2 = isnull(JAuxAttID2, 0),   " & _
                vbTab & "JAuxAttCode2 = isnull(TGoodsAuxAtt2.JClassCode, ''''),  JAuxAttName2 = isnull(TGoodsAuxAtt2.JClassName, ''''),   " & _
                vbTab & "a.JPointSalePrice,a.JCreditCardNO,  JGridQty,JProductCode,   " & _
                vbTab & "JGridPrice = CASE JGridQty WHEN 0 THEN 0.0 ELSE round(JGridAmt / JGridQty, 2) END,   " & _
                vbTab & "JGridAmt = CASE JGridQty WHEN 0 THEN 0.0 ELSE JGridAmt END,  a.JInputrID, TUser.JUserCode,TUser.JUserName, a.JCustomID,   " & _
                vbTab & "JCustomCode= ISNULL(TMemberCard.JEmpCode, ''''),  JCustomName= ISNULL(TMemberCard.JEmpName, ''''),   " & _
                vbTab & "a.JHandleID,   " & _
                vbTab & "JHandleCode=ISNULL(TEmployee.JEmpCode, ''''),   " & _
                vbTab & "JHandleName=ISNULL(TEmployee.JEmpName, ''''),  " & _
                vbTab & "a.JInputrID2,     JUserCode2 = ISNULL(emp.JUserCode,''''),     JUserName2 = ISNULL(emp.JUserName, ''''), " & _
                vbTab & "g.JSupplyType, JTeamCode, a.JMemo, JSaleType,  a.JSupClientID,  JSupClientCode = case a.JSupClientID  " & _
                vbTab & "when 0 then '''' else TSupClient.JSupClientCode end,  JSupClientName = case a.JSupClientID when 0 then ''''  " & _
                vbTab & "else TSupClient.JSupClientName end,  JGridType,  JGridTypeName = CASE JGridType WHEN 3001 THEN ''收据''   " & _
                vbTab & "WHEN 3002 THEN ''发票''  ELSE '''' END,  JCRCID, JBillAmt, JWithdrawID,  JSaleMethodName = CASE JWithdrawID  " & _
                vbTab & "WHEN 0 THEN ''销售'' WHEN 1 THEN ''退货'' ELSE '''' END,  a.JPriceAttID, JPriceAttName = CASE a.JPriceAttID  " & _
                vbTab & "WHEN 0 THEN ''原价'' WHEN 1 THEN ''分类特价'' WHEN 2 THEN ''促销价'' WHEN 3 THEN ''会员价'' WHEN 4 THEN ''会员折扣''  " & _
                vbTab & "WHEN 5 THEN ''买一送一(主)'' WHEN 6 THEN ''买一送一(送)'' WHEN 7 THEN ''电子秤商品'' WHEN 9 THEN ''改单价''  " & _
                vbTab & "WHEN 10 THEN ''货品分类折扣'' WHEN 11 THEN ''开始赠送'' WHEN 12 THEN ''改单价'' WHEN 13 THEN ''100+1促销''  " & _
                vbTab & vbTab & "WHEN 14 THEN ''组合促销'' END into ' + @sIntoTable + '  " & _
                vbTab & vbTab & "from  (SELECT b.JID, JMachineID, JStockID, JInputrID, JSequenceID, JBillDate, JCustomID,  " & _
                vbTab & vbTab & "JBillAmt,  " & _
                vbTab & vbTab & "JHandleID = CASE WHEN g.JHandleID > 0 THEN g.JHandleID ELSE b.JHandleID END, " & _
                vbTab & vbTab & "JInputrID2 = CASE WHEN g.JInputrID2 > 0 THEN g.JInputrID2 ELSE 0 END, " & _
                vbTab & vbTab & " JMemo, JGridType,  " & _
                vbTab & vbTab & "JTeamCode, JCommissionRate, b.JSupClientID, JWithdrawID, JClientName, JClientAddress, JTakeMethod, JAccBillID,  " & _
                vbTab & vbTab & "JSaleType, JWeather, JHighestTemp, JLowestTemp, JGoodsID, JGridQty, JGridAmt, JPointSalePrice, JAuxAttID1,  " & _
                vbTab & vbTab & "JAuxAttID2, JMultiUnitID, JTaxRate, JCRCID, JProductCode, JSettlementID, JSaveCardID, JCreditCardNO, JPriceAttID, JTransRate   " & _
                vbTab & vbTab & "       from TPosBill b  left outer join TPosGrid g on  b.JID=g.JBillID '  " & _
                vbTab & vbTab & "       + @DateCon + '   " & _
                vbTab & vbTab & "       union all  " & _
                vbTab & vbTab & "       SELECT b.JBillID as JID, JMachineID, JStockID, JInputrID, JSequenceID, JBillDate, JCustomID, JBillAmt,  " & _
                vbTab & vbTab & "       JHandleID = CASE WHEN g.JHandleID > 0 THEN g.JHandleID ELSE b.JHandleID END,  " & _
                vbTab & vbTab & "       JInputrID2 = CASE WHEN g.JInputrID2 > 0 THEN g.JInputrID2 ELSE 0 END, " & _
                vbTab & vbTab & "       JMemo, JGridType, JTeamCode, JCommissionRate, b.JSupClientID, JWithdrawID, JClientName, JClientAddress, JTakeMethod, JAccBillID, JSaleType, JWeather, JHighestTemp, JLowestTemp, JGoodsID, JGridQty, JGridAmt, JPointSalePrice, JAuxAttID1, JAuxAttID2, JMultiUnitID, JTaxRate, JCRCID, JProductCode, JSettlementID, JSaveCardID, JCreditCardNO, JPriceAttID, JTransRate from TPosBillHist b   " & _
                vbTab & vbTab & "       left outer join TPosGridHist g on  b.JBillID=g.JBillID ' + @DateCon + ' ) as a  " & _
                vbTab & vbTab & "       left outer join TStock on  a.JStockID =TStock.JID  " & _
                vbTab & vbTab & "       left outer join TDepartment on  TDepartment.JID =TStock.JDeptID  " & _
                vbTab & vbTab & "       left outer join TGoods g on  g.JID=a.JGoodsID  " & _
                vbTab & vbTab & "       left outer join TBasicSort on  TBasicSort.JID=g.JClassID  " & _
                vbTab & vbTab & "       left outer join TUser on  TUser.JID=a.JInputrID  " & _
                vbTab & vbTab & "       left outer join TMemberCard on  TMemberCard.JID=a.JCustomID  " & _
                vbTab & vbTab & "       left outer join TEmployee on  TEmployee.JID=a.JHandleID  " & _
                vbTab & vbTab & "       LEFT JOIN TUser emp ON  emp.jid = a.JInputrID2 " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TMultiUnit ON  TMultiUnit.JID = a.JMultiUnitID  " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt1 ON  TGoodsAuxAtt1.JID = a.JAuxAttID1  " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TGoodsAuxAtt AS TGoodsAuxAtt2 ON  TGoodsAuxAtt2.JID = a.JAuxAttID2  " & _
                vbTab & vbTab & "       LEFT OUTER JOIN TSupClient as TSupClient ON  TSupClient.JID = a.JSupClientID '   " & _
                vbTab & "PRINT @sql " & _
                vbTab & "EXEC (@sql)  " & _
                vbTab & "SET @sql = 'Select ' + @Fields + ' from ' + @sIntoTable + ' ' + @Con + ' ' + @GroupFields  " & _
                vbTab & "SET @sql = @sql + ' if exists(select * from sysobjects where name =''' + @sIntoTable + ''') drop table ' + @sIntoTable  " & _
                vbTab & "EXEC (@sql) "
        PRunTransCmd(mySql)

        '销售单价改为零售价，增加必选兼容
        mySql = "UPDATE tbodycol SET JFieldName = 'JPriceAttName' WHERE JFunctionID=61901 AND JFieldName='JSalePromoName'"
        PRunTransCmd(mySql)

        mySql = " INSERT INTO TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) " & _
                "VALUES(61901,111,'JPointSalePrice','零售价','零售价',25,1,1,0,60) "
        PRunTransCmd(mySql)

        '初始化新增POS选项
        mySql = "IF NOT EXISTS(SELECT * FROM TPosPara WHERE JParaOrderID = 57) " & _
                "BEGIN " & _
                vbTab & "INSERT TPosPara(JMachineID, JPara, JParaText, JParaOrderID) " & _
                vbTab & "SELECT JMachineID, JPara = 0, JParaText = '', JParaOrderID = 57 FROM TPosPara GROUP BY JMachineID " & _
                "END "
        PRunTransCmd(mySql)

        '供应商申请单
        mySql = " alter  Proc CBuildPurchOrderBillBrow(@MachineCode Varchar(50)='123',@sDeptID Varchar(500)='',@sSencondDeptID varchar(500)='',       " & _
                vbTab & "   @sVConStr varchar(2000)='',@sBeginDate varchar(50)='',@sEndDate varchar(50)='')       " & _
                vbTab & "   as        " & _
                vbTab & "   declare @TmpBuilTable varchar(50)       " & _
                vbTab & "   declare @TmpSaleTable varchar(50)          " & _
                vbTab & "   declare @sCon varchar(1000)       " & _
                vbTab & "   declare @sBillDate varchar(1000)      " & _
                vbTab & "   set @sBillDate=''     " & _
                vbTab & "   if @sBeginDate<>''     " & _
                vbTab & "     set @sBillDate=@sBillDate+'  and JBillDate >= '''+ @sBeginDate +''' '     " & _
                vbTab & "   if @sEndDate<>''     " & _
                vbTab & "     set @sBillDate=@sBillDate+' and JBillDate <= '''+@sEndDate+''' '     " & _
                vbTab & "   if @sSencondDeptID<>''     " & _
                vbTab & "     set @sBillDate=@sBillDate+' and JDeptID in('+@sSencondDeptID+')'     " & _
                vbTab & "   if @sVConStr<>''       " & _
                vbTab & "    set @sVConStr=replace( @sVConStr,'where','and')       " & _
                vbTab & "   if @sDeptID<>''       " & _
                vbTab & "    set @sVConStr=@sVConStr +' and TOrderBill.JDeptID in('+@sDeptID+')'       " & _
                vbTab & "   if @sSencondDeptID<>''       " & _
                vbTab & "    set @sVConStr=@sVConStr +' and JSecondDeptID in('+@sSencondDeptID+')'       " & _
                vbTab & "   set @TmpBuilTable='tempdb.dbo.Tmp'+@MachineCode       " & _
                vbTab & "   set @TmpSaleTable='tempdb.dbo.TmpSale'+@MachineCode       " & _
                vbTab & "   set @sCon='if exists(select * from tempdb.dbo.sysobjects where name =''Tmp' + @MachineCode+''')          " & _
                vbTab & "     drop table ' + @TmpBuilTable           " & _
                vbTab & "   exec (@sCon)        " & _
                vbTab & "   set @sCon='if exists(select * from tempdb.dbo.sysobjects where name =''TmpSale' + @MachineCode+''')          " & _
                vbTab & "      drop table ' + @TmpSaleTable           " & _
                vbTab & "   exec (@sCon)       " & _
                vbTab & "   exec CCoreGoodsStockCost  @sDeptID=@sSencondDeptID,@sStockID='',@sGoodsID='',@sBuildTable=@TmpBuilTable,@NeedCost=0          " & _
                vbTab & "   Exec('select TOrderGrid.JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,TOrderBill.JDeptID,TGoods.JSupClientID,JChkrQty=JChkrQty-isnull(TSBill.JGridQty,0),JMinStockQty=ISNull(JMinStockQty,0),      " & _
                vbTab & "   JSecondDeptID into '+ @TmpSaleTable +' from TOrderBill       " & _
                vbTab & "   left outer join(select JBillID,JGoodsID,JChkrQty=case when JMultiUnitID>0 then JTransRate*JChkrQty else JChkrQty end from TOrderGrid) as TOrderGrid       " & _
                vbTab & "   on TOrderBill.JID=JBillID left outer join TGoods       " & _
                vbTab & "   on TGoods.JID=TOrderGrid.JGoodsID       " & _
                vbTab & "   left outer join (select JDeptID as JBillDeptID,JGoodsID,JGridQty=sum(JGridQty) from TStockIOBill      " & _
                vbTab & "   left outer join (select JBillID,JGoodsID,JGridQty=case when JMultiUnitID>0 then JTransRate*JGridQty else JGridQty end from TStockIOGrid) as g     " & _
                vbTab & "   on TStockIOBill.JID=g.JBillID where JBillType in(1101,1299) '+ @sBillDate + ' group by JDeptID,JGoodsID ) as TSBill     " & _
                vbTab & "   on TSBill.JBillDeptID=JSecondDeptID and TSBill.JGoodsID =TOrderGrid.JGoodsID      " & _
                vbTab & "   left outer join(select JGoodsID,JStockDeptID=JDeptID,JMinStockQty,JMaxStockQty,JLowestPrice,JDeliveryPeriod,JLastDate from TStockQtyAnalyse ) as TStockQtyAnalyse on TStockQtyAnalyse.JStockDeptID=JSecondDeptID  and TOrderGrid.JGoodsID = TStockQtyAnalyse.JGoodsID   " & _
                vbTab & "   where  JBillType=1303 and TOrderBill.JUseID>=0 and JChkrID >0  and JChkrQty > isnull(TSBill.JGridQty,0)        " & _
                vbTab & "    '+@sVConStr+' ')       " & _
                vbTab & "   declare  @MoveInsql  nvarchar(4000)       " & _
                vbTab & "   declare  @aa nvarchar(4000)         " & _
                vbTab & "   set @aa='           " & _
                vbTab & "   select @mySql=''''           " & _
                vbTab & "   select @mySql=@mySql+''           " & _
                vbTab & "   ,[JDeptID''+convert(varchar(20),JDeptID)+'']=isnull(sum(case when JDeptID = ''+convert         " & _
                vbTab & "   (varchar(10),JDeptID)+''  then JChkrQty else 0 end),0)''           " & _
                vbTab & "   from '+@TmpSaleTable+'  group by JDeptID Order by JDeptID  '           " & _
                vbTab & "   exec sp_executesql @aa,N'@mySql varchar(8000) output',@MoveInsql output        " & _
                vbTab & "   exec('select TSaleBill.*,JStockQty=isnull(JStockQty,0),JDiffQty=JChkrQty+ISNull(JMinStockQty,0)-ISnull(JStockQty,0),JGridQty=case when JChkrQty+ISNull(JMinStockQty,0)-ISnull(JStockQty,0) >0 then cast(JChkrQty+ISnull(JMinStockQty,0)-ISnull(JStockQty,0) as decimal(18,3)) else 0 end        " & _
                vbTab & "    from (select JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JSupClientID '+ @MoveInsql +',JChkrQty=sum(JChkrQty),JMinStockQty=sum(JMinStockQty),JSecondDeptID       " & _
                vbTab & "    from '+ @TmpSaleTable +' group by JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JSupClientID,JSecondDeptID) as TSaleBill       " & _
                vbTab & "   left outer join(select JDeptID,JGoodsID,JStockQty=sum(JStockQty) from '+ @TmpBuilTable +'        " & _
                vbTab & "   group by JDeptID,JGoodsID ) as TStockQty on TSaleBill.JSecondDeptID=TStockQty.JDeptID       " & _
                vbTab & "   and TSaleBill.JGoodsID=TStockQty.JGoodsID  ')      "
        PRunTransCmd(mySql)

        mySql = "insert into tbodycol values(61804,380,'JApplyQty','申请数量','申请数量',25,0,0,0,40)"
        PRunTransCmd(mySql)
    End Sub
#End Region
End Class
