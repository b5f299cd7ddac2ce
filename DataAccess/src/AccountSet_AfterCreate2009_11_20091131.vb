Partial Public Class AccountSet
    Private Sub PAfterCreate2009_11_20091131()
        Dim sql As String = ""
        Dim bl2 As Boolean

        bl2 = PSelectDSWithTrans("sysobjects", " where name = 'VInPurchByInSaleStatus'").Tables(0).Rows.Count > 0
        If bl2 = True Then
            sql = " Drop VIEW VInPurchByInSaleStatus"
            PRunTransCmd(sql)
        End If
        sql = "create VIEW VInPurchByInSaleStatus " & _
              "           as select VInSaleBill.JID,VInSaleBill.JBillType,VInSaleBill.JBillDate,VInSaleBill.JBillCode, " & _
              "              VInSaleBill.JDeptID,JDeptName=TDepartment.JClassName,VInSaleBill.JStockID, " & _
              "            JStockName=isnull(TStock.JClassName,''),VInSaleBill.JSecondDeptID, " & _
              "            JSecondDeptName=isnull(TSecondDepartment.JClassName,''),VInSaleBill.JGridUseBillType, " & _
              "              VInSaleBill.JGridUseID,VInSaleBill.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode, " & _
              "            TGoods.JGoodsName,TGoods.JModel,JDiscRate, " & _
              "          JUnit =case VInSaleBill.JMultiUnitID when 0 then TGoods.JUnit else TMultiUnit.JUnit end, " & _
              "          VInSaleBill.JMultiUnitID,VInSaleBill.JMultiUnitText,VInSaleBill.JTransRate, " & _
              "          VInSaleBill.JGridQty,VInSaleBill.JGridPrice, " & _
              "            VInSaleBill.JGridAmt,JCarryOutQty=isnull(VInPurchBill.JGridQty,0), " & _
              "              JCarryOutAmt=round(isnull(VInPurchBill.JGridQty,0)*VInSaleBill.JGridPrice,2), " & _
              "              JBalanceQty=case when VInSaleBill.JGridQty>=0 then case " & _
              "             when VInSaleBill.JGridQty>isnull(VInPurchBill.JGridQty,0) " & _
              "               then VInSaleBill.JGridQty-isnull(VInPurchBill.JGridQty,0) else 0 end else " & _
              "              case when VInSaleBill.JGridQty<isnull(VInPurchBill.JGridQty,0) " & _
              "               then VInSaleBill.JGridQty-isnull(VInPurchBill.JGridQty,0) else 0 end end, " & _
              "              JBalanceAmt=case when VInSaleBill.JGridAmt>=0 then " & _
              "              case when VInSaleBill.JGridAmt>round(isnull(VInPurchBill.JGridQty,0)*VInSaleBill.JGridPrice,2) " & _
              "              then VInSaleBill.JGridAmt-round(isnull(VInPurchBill.JGridQty,0)*VInSaleBill.JGridPrice,2) else 0 end " & _
              "              else case when VInSaleBill.JGridAmt<round(isnull(VInPurchBill.JGridQty,0)*VInSaleBill.JGridPrice,2) " & _
              "              then VInSaleBill.JGridAmt-round(isnull(VInPurchBill.JGridQty,0)*VInSaleBill.JGridPrice,2) else 0 end end, " & _
              "              JCarryOutStatus=case when VInSaleBill.JGridQty>=0 then " & _
              "              case when VInSaleBill.JGridQty>isnull(VInPurchBill.JGridQty,0) then 0 else 1 end else  " & _
              "               case when VInSaleBill.JGridQty<isnull(VInPurchBill.JGridQty,0) then 0 else 1 end end, " & _
              "            JInClientID=isnull(VRepairBill.JInClientID,0),JInClientName=isnull(TInClient.JClassName,'') " & _
              "            from  " & _
              "             (select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode, " & _
              "              TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JSecondDeptID,TStockIOBill.JUseID, " & _
              "              JGridUseBillType=TStockIOGrid.JUseBillType,JGridUseID=TStockIOGrid.JUseID,JDiscRate, " & _
              "              TStockIOGrid.JGoodsID,TStockIOGrid.JMultiUnitID,TStockIOGrid.JMultiUnitText,TStockIOGrid.JTransRate, " & _
              "          JGridQty=sum(TStockIOGrid.JGridQty),JGridPrice=case sum(TStockIOGrid.JGridQty) when 0 then 0 " & _
              "               else sum(TStockIOGrid.JGridAmt)/sum(TStockIOGrid.JGridQty) end,JGridAmt=sum(TStockIOGrid.JGridAmt) " & _
              "              from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
              "              where TStockIOBill.JBillType=1206 and TStockIOBill.JUseID>=0 and TStockIOBill.jid not in " & _
              "       (select JUseID1=case when TStockIOBill.JUseID%10=-5 then abs(TStockIOBill.JUseID)/10 else " & _
              " TStockIOBill.JUseID end " & _
              "         from TstockioBill where jbilltype=1106 and JUseBillType=1206 " & _
              " and (JUseID <>-1 or JUseID<>-5))" & _
              "              group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode, " & _
              "              TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JSecondDeptID,TStockIOBill.JUseID,JDiscRate, " & _
              "              TStockIOGrid.JUseBillType,TStockIOGrid.JUseID,TStockIOGrid.JGoodsID, " & _
              "          TStockIOGrid.JMultiUnitID,TStockIOGrid.JMultiUnitText,TStockIOGrid.JTransRate ) " & _
              "              as VInSaleBill left outer join " & _
              "               (select TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,JGridUseBillType=TStockIOGrid.JUseBillType, " & _
              "              JGridUseID=TStockIOGrid.JUseID,TStockIOGrid.JGoodsID, " & _
              "          JGridQty=sum(TStockIOGrid.JGridQty) from TStockIOBill " & _
              "              left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
              "              where TStockIOBill.JBillType=1106 and TStockIOBill.JUseBillType=1206 and TStockIOBill.JUseID>=0 " & _
              "        group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType, " & _
              "              TStockIOGrid.JUseBillType,TStockIOGrid.JUseID,TStockIOGrid.JGoodsID) " & _
              "              as VInPurchBill on VInPurchBill.JUseID=VInSaleBill.JID and VInPurchBill.JUseBillType=VInSaleBill.JBillType " & _
              "              and VInPurchBill.JGridUseBillType=VInSaleBill.JGridUseBillType " & _
              "              and VInPurchBill.JGridUseID=VInSaleBill.JGridUseID and VInPurchBill.JGoodsID=VInSaleBill.JGoodsID " & _
              "              left outer join " & _
           " (select JID,JBillType,JInClientID=JDeptID from TOrderBill where JBillType=1303 " & _
           " and JDeptID in (select JID from TDepartment where JDeptType = 20)" & _
           " and JSecondDeptID in (select JID from TDepartment where JDeptType between 1 and 19) and JUseID>=0) " & _
           " as VRepairBill on VRepairBill.JID=VInSaleBill.JGridUseID and VRepairBill.JBillType=VInSaleBill.JGridUseBillType " & _
           " left outer join TStock on TStock.JID=VInSaleBill.JStockID " & _
           "              left outer join TDepartment on TDepartment.JID=VInSaleBill.JDeptID " & _
           "              left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=VInSaleBill.JSecondDeptID " & _
           "              left outer join TGoods on TGoods.JID=VInSaleBill.JGoodsID " & _
           "            left outer join TDepartment as TInClient on TInClient.JID=VRepairBill.JInClientID " & _
           "          left outer join TMultiUnit on TMultiUnit.JID=VInSaleBill.JMultiUnitID    "
        PRunTransCmd(sql)


        bl2 = PSelectDSWithTrans("sysobjects", " where name = 'VInventCompare'").Tables(0).Rows.Count > 0
        If bl2 = True Then
            sql = " Drop VIEW VInventCompare"
            PRunTransCmd(sql)
        End If
        sql = "create view VInventCompare as " & _
           "           select JBillID,JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JBrandName,JMultiUnitID, " & _
           "          JTransRate,JMultiUnitText,JBookMulText,JFirmMulText,JBarCode,JAuxAttID1,JAuxAttCode1,JAuxAttName1, " & _
           "          JAuxAttCode2,JAuxAttName2,JAuxAttID2,JStockQty,JGridQty, " & _
           "          JOverOrShortQty=JGridQty-JStockQty,JPointSalePrice,JPointSaleAmt from ( " & _
           "              SELECT ISNULL(TBookBill.JID, TFirmBill.JUseID) AS JBillID, ISNULL(TBookBill.JGoodsID, " & _
           "                    TFirmBill.JGoodsID) AS JGoodsID, TGoods.JGoodsCode, " & _
           "                    TGoods.JGoodsName, TGoods.JModel,  " & _
           "                  JUnit=case when isnull(JMultiUnitID,0)=0 then " & _
           "                 case when isnull(JFirmMulID,0)=0 then TGoods.JUnit else isnull(JFirmUnit,'') end " & _
           "                 else isnull(TBookBill.JUnit,'') end, " & _
           "                    JBrandName =isnull(TBrand.JClassName,''), " & _
           "                 JMultiUnitID=case when isnull(TBookBill.JMultiUnitID,0)=0 then case when isnull(JFirmMulID,0)=0 then 0 else isnull(JFirmMulID,0)end " & _
           "                              else isnull(TBookBill.JMultiUnitID,0) end, " & _
           "                JTransRate=case when isnull(TBookBill.JTransRate,1)=1 then case when isnull(JFirmTransRate,1)=1 then 1 else isnull(JFirmTransRate,1)end " & _
           "                              else isnull(TBookBill.JTransRate,1) end, " & _
           "                JMultiUnitText=isnull(JMultiUnitText,''),JBookMulText=isnull(JMultiUnitText,''), JFirmMulText=isnull(JFirmMulText,'')," & _
           "                            TGoods.JBarCode, ISNULL(TBookBill.JAuxAttID1, TFirmBill.JAuxAttID1) " & _
           "                    AS JAuxAttID1, ISNULL(TGoodsAuxAtt1.JClassCode, '') AS JAuxAttCode1, " & _
           "                    ISNULL(TGoodsAuxAtt1.JClassName, '') AS JAuxAttName1, " & _
           "                    ISNULL(TGoodsAuxAtt2.JClassCode, '') AS JAuxAttCode2, " & _
           "                    ISNULL(TGoodsAuxAtt2.JClassName, '') AS JAuxAttName2, " & _
           "                    ISNULL(TBookBill.JAuxAttID2, TFirmBill.JAuxAttID2) AS JAuxAttID2, " & _
           "                  JStockQty=round(case when isnull(TBookBill.JMultiUnitID,0)=0 then  " & _
           "                           case when isnull(JFirmTransRate,0) =0 then ISNULL(TBookBill.JStockQty, 0) else ISNULL(TBookBill.JStockQty, 0)/isnull(case JFirmTransRate when 0 then 1 else JFirmTransRate end, 1) end " & _
           "                           else  ISNULL(TBookBill.JStockQty, 0) end,3), " & _
           "                JGridQty=round(case when isnull(TBookBill.JMultiUnitID,0)=0 then ISNULL(TFirmBill.JGridQty, 0)  " & _
           "                          else (ISNULL(TFirmBill.JGridQty, 0)/isnull( case JFirmTransRate when 0 then 1 else JFirmTransRate end, 1)) * isnull(TBookBill.JTransRate,1) end,3), " & _
           "                 isnull(TBookBill.JPointSalePrice,TFirmBill.JPointSalePrice) as JPointSalePrice, " & _
           "                 JPointSaleAmt=isnull(TBookBill.JPointSalePrice,TFirmBill.JPointSalePrice)* " & _
           "                 (ISNULL(TFirmBill.JGridQty, 0) - ISNULL(TBookBill.JStockQty, 0)) " & _
           "                 FROM (" & _
           "          			SELECT TInventTableBill.JID, TInventTableGrid.JGoodsID,JMultiUnitID, " & _
           "                             TInventTableGrid.JTransRate,JMultiUnitText,JUnit, " & _
           "               				   TInventTableGrid.JAuxAttID1, TInventTableGrid.JAuxAttID2, " & _
           "              				   TInventTableGrid.JStockQty,TInventTableGrid.JPointSalePrice " & _
           "             			FROM TInventTableBill LEFT OUTER JOIN " & _
           "              				  TInventTableGrid ON TInventTableGrid.JBillID = TInventTableBill.JID " & _
           "                       LEFT OUTER JOIN TMultiUnit  on JMultiUnitID= TMultiUnit.JID " & _
           "              			WHERE TInventTableBill.JBillType = 1403 AND TInventTableBill.JUseID >= 0 ) " & _
           "              	   TBookBill  " & _
           "                 FULL OUTER JOIN " & _
           "                       (SELECT TInventTableBill.JUseID, TInventTableGrid.JGoodsID,JMultiUnitID as JFirmMulID, " & _
           "                         TInventTableGrid.JTransRate as JFirmTransRate,JMultiUnitText as JFirmMulText,JUnit as JFirmUnit, " & _
           "                         TInventTableGrid.JAuxAttID1, TInventTableGrid.JAuxAttID2, " & _
           "                             JGridQty = SUM(TInventTableGrid.JGridQty), " & _
           "                          max(TInventTableGrid.JPointSalePrice) as JPointSalePrice " & _
           "                      FROM TInventTableBill " & _
           "                       LEFT OUTER JOIN TInventTableGrid ON TInventTableGrid.JBillID = TInventTableBill.JID " & _
           "                    LEFT OUTER JOIN TMultiUnit  on JMultiUnitID= TMultiUnit.JID " & _
           "                       WHERE TInventTableBill.JBillType = 1407 AND " & _
           "                             TInventTableBill.JUseID > 0 " & _
           "                      GROUP BY TInventTableBill.JUseID, TInventTableGrid.JGoodsID,JMultiUnitID, " & _
           "                         TInventTableGrid.JTransRate,JMultiUnitText,JUnit, " & _
           "                             TInventTableGrid.JAuxAttID1, TInventTableGrid.JAuxAttID2) " & _
           "                  TFirmBill ON  TFirmBill.JUseID = TBookBill.JID AND TFirmBill.JGoodsID = TBookBill.JGoodsID AND " & _
           "                    TFirmBill.JAuxAttID1 = TBookBill.JAuxAttID1 AND " & _
           "                    TFirmBill.JAuxAttID2 = TBookBill.JAuxAttID2 " & _
           "              LEFT OUTER JOIN TGoods ON TGoods.JID = ISNULL(TBookBill.JGoodsID, TFirmBill.JGoodsID) " & _
           "              LEFT OUTER JOIN TGoodsAuxAtt TGoodsAuxAtt1 ON TGoodsAuxAtt1.JID = ISNULL(TBookBill.JAuxAttID1, TFirmBill.JAuxAttID1) " & _
           "             LEFT OUTER JOIN TGoodsAuxAtt TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = ISNULL(TBookBill.JAuxAttID2, TFirmBill.JAuxAttID2) " & _
           "           LEFT OUTER JOIN TBrand ON TGoods.JBrandID = TBrand.JID ) as TInventCompare   "
        PRunTransCmd(sql)


        bl2 = PSelectDSWithTrans("sysobjects", " where name = 'CGoodsStock2'").Tables(0).Rows.Count > 0
        If bl2 = True Then
            sql = " Drop proc CGoodsStock2"
            PRunTransCmd(sql)
        End If

        sql = " create  PROCEDURE CGoodsStock2 " & _
                 "                (	@sEndDate varchar(30)='2007-12-31', " & _
                 "                     @sFields varchar(1000)='* ', " & _
                 "                     @sCon varchar(1000)='',   " & _
                 "                     @iStockID int =0" & _
                 "              ) " & _
                 "                as  " & _
                 "                 DECLARE @SQL     VARCHAR(7000)  " & _
                 "                 declare @iPara6  int" & _
                 "                 declare @iPara7  int " & _
                 "                 " & _
                 "                 IF EXISTS (SELECT name FROM tempdb..sysobjects " & _
                 "                     WHERE id = object_id('tempdb..#tmpGoodsStock')) " & _
                 "                  DROP table #tmpGoodsStock " & _
                 "                 begin " & _
                 "                  set @iPara6= (select JPara from TSystemPara where JID=41006 )*100 " & _
                 "                  set @iPara7= (select JPara from TSystemPara where JID=41007)   " & _
                 "                   " & _
                 "             select JDeptID,JStockID,JGoodsID,JCurOutQty=sum(JCurOutQty),JStockQty=sum(JStockQty), " & _
                 "                           JNowQty=sum(JNowQty),JKeepQty=sum(JKeepQty),JEnsendQty=sum(JEnsendQty)   into #tmpGoodsStock     " & _
                 "                           from ( " & _
                 "                       select JDeptID,JStockID,JGoodsID,JCurOutQty=0.0,JStockQty=JOpenQty,JNowQty=JOpenQty, " & _
                 "                               JKeepQty=0.0,JEnsendQty=JOpenQty " & _
                 "                               from TStockAcc     where JStockID=@iStockID" & _
                 "                     union all " & _
                 "                               select TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOGrid.JGoodsID, " & _
                 "                               JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara " & _
                 "                                from TSystemPara where JID=41006)*100+@iPara7 " & _
                 "                               then case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108) " & _
                 "                               then 0.0 else case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end end else 0.0 end, " & _
                 "                               JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara " & _
                 "                                from TSystemPara where JID=41006)*100+@iPara7 " & _
                 "                               then case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108) " & _
                 "                               then case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end " & _
                 "                          else -case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end end else 0.0 end, " & _
                 "                               JNowQty=case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108) " & _
                 "                               then case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end " & _
                 "                          else -case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end end, " & _
                 "                               JKeepQty=0.0, " & _
                 "                               JEnsendQty=case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108) " & _
                 "                               then case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end " & _
                 "                          else -case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end end " & _
                 "                               from TStockIOBill  " & _
                 "                               left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" & _
                 "                               where TStockIOBill.JUseID>=0 and (TStockIOBill.JBillType  " & _
                 "                               in (1102,1103,1104,1106,1108,1202,1203,1204,1205,1216,1206,1208)  " & _
                 "                               or (TStockIOBill.JBillType in (1101,1199,1201,1299) and TStockIOBill.JDeptID  " & _
                 "                               in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0))) " & _
                 "                               and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)  " & _
                 "                               in (@iPara6" & _
                 "                               +@iPara7," & _
                 "                               @iPara6" & _
                 "                               +@iPara7+case when @iPara7=12 then 89 else 1 end)  " & _
                 "                               and TStockIOBill.JPurchSaleMethod not in (4002,5002) and TStockIOBill.JBillDate<@sEndDate" & _
                 "                              and JStockID=@iStockID" & _
                 "                         union all " & _
                 "                               select JDeptID=TStockIOBill.JSecondDeptID,JStockID=TStockIOBill.JMoveInStockID, " & _
                 "                               TStockIOGrid.JGoodsID,JCurOutQty=0.0, " & _
                 "                               JStockQty=case year(JBillDate)*100+month(JBillDate)  " & _
                 "                               when @iPara6" & _
                 "                               +@iPara7" & _
                 "                               then case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end else 0.0 end, " & _
                 "                               JNowQty=case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end, " & _
                 "                        JKeepQty=0.0,JEnsendQty=case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end " & _
                 "                               from TStockIOBill  " & _
                 "                               left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" & _
                 "                               where TStockIOBill.JBillType in (1205,1216) and TStockIOBill.JUseID>=0" & _
                 "                               and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)  " & _
                 "                               in (@iPara6" & _
                 "                               +@iPara7," & _
                 "                               @iPara6" & _
                 "                               +@iPara7+case when @iPara7=12 then 89 else 1 end)" & _
                 "                              and TStockIOBill.JBillDate<@sEndDate  " & _
                 "                                 and JMoveInStockID=@iStockID" & _
                 "                        union all  " & _
                 "                             select TConstructionBill.JDeptID,TConstructionBill.JStockID,TConstructionBill.JGoodsID, " & _
                 "                               JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara  " & _
                 "                                from TSystemPara where JID=41006)*100+@iPara7 " & _
                 "                               then case when TConstructionBill.JBillType in (1110) then 0.0  " & _
                 "                                else TConstructionBill.JStrucQty end else 0.0 end, " & _
                 "                               JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara  " & _
                 "                                from TSystemPara where JID=41006)*100+@iPara7 " & _
                 "                               then case when TConstructionBill.JBillType in (1110) then TConstructionBill.JStrucQty  " & _
                 "                                else -TConstructionBill.JStrucQty end else 0.0 end, " & _
                 "                               JNowQty=case when TConstructionBill.JBillType in (1110) then TConstructionBill.JStrucQty  " & _
                 "                                else -TConstructionBill.JStrucQty end,  " & _
                 "                               JKeepQty=0.0,  " & _
                 "                               JEnsendQty=case when TConstructionBill.JBillType in (1110) then TConstructionBill.JStrucQty  " & _
                 "                                else -TConstructionBill.JStrucQty end " & _
                 "                               from TConstructionBill  " & _
                 "                               where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210) " & _
                 "                                and year(TConstructionBill.JBillDate)*100+month(TConstructionBill.JBillDate)  " & _
                 "                               in (@iPara6" & _
                 "                               +@iPara7," & _
                 "                               @iPara6" & _
                 "                               +@iPara7+case when @iPara7=12 then 89 else 1 end)" & _
                 "                              and TConstructionBill.JBillDate<@sEndDate  " & _
                 "                                 and JStockID=@iStockID" & _
                 "                     union all" & _
                 "                            select TStock.JDeptID,TConstructionGrid.JStockID,TConstructionGrid.JGoodsID, " & _
                 "                               JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara from TSystemPara  " & _
                 "                                where JID=41006)*100+@iPara7 " & _
                 "                               then case when TConstructionBill.JBillType in (1210) then 0.0  " & _
                 "                                else TConstructionGrid.JGridQty end else 0.0 end, " & _
                 "                               JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara from TSystemPara  " & _
                 "                                where JID=41006)*100+@iPara7 " & _
                 "                               then case when TConstructionBill.JBillType in (1210) then TConstructionGrid.JGridQty  " & _
                 "                                else -TConstructionGrid.JGridQty end else 0.0 end, " & _
                 "                               JNowQty=case when TConstructionBill.JBillType in (1210) then TConstructionGrid.JGridQty  " & _
                 "                                else -TConstructionGrid.JGridQty end,  " & _
                 "                               JKeepQty=0.0,  " & _
                 "                               JEnsendQty=case when TConstructionBill.JBillType in (1210) then TConstructionGrid.JGridQty  " & _
                 "                                else -TConstructionGrid.JGridQty end" & _
                 "                               from TConstructionGrid " & _
                 "                              left outer join TConstructionBill on TConstructionBill.JID=TConstructionGrid.JBillID " & _
                 "                              left outer join TStock on TStock.JID=TConstructionGrid.JStockID " & _
                 "                               where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210) " & _
                 "                                and year(TConstructionBill.JBillDate)*100+month(TConstructionBill.JBillDate)  " & _
                 "                               in (@iPara6" & _
                 "                               +@iPara7," & _
                 "                               @iPara6" & _
                 "                               +@iPara7+case when @iPara7=12 then 89 else 1 end)" & _
                 "                            and TConstructionBill.JBillDate<@sEndDate   " & _
                 "                                  and TConstructionGrid.JStockID=@iStockID" & _
                 "                              union all" & _
                 "                              select TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOGrid.JGoodsID, " & _
                 "                               JCurOutQty=0.0,JStockQty=0.0,JNowQty=0.0,JKeepQty=0.0, " & _
                 "                               JEnsendQty=-case when case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate " & _
                 "                               else tStockIOGrid.JGridQty end-isnull(VStockOutBill.JGridQty,0)<0 then 0  " & _
                 "                                else case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate " & _
                 "                               else tStockIOGrid.JGridQty end-isnull(VStockOutBill.JGridQty,0) end " & _
                 "                               from TStockIOBill  " & _
                 "                               left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" & _
                 "                               left outer join (select TStockIOBill.JUseID,TStockIOGrid.JGoodsID, " & _
                 "                               JGridQty=sum(case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else tStockIOGrid.JGridQty end) " & _
                 "                               from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" & _
                 "                               group by TStockIOBill.JUseID,TStockIOGrid.JGoodsID,TStockIOBill.JBillType" & _
                 "                               Having TStockIOBill.JBillType=1202)   " & _
                 "                               as VStockOutBill " & _
                 "                               on VStockOutBill.JUseID=TStockIOBill.JID and VStockOutBill.JGoodsID=TStockIOGrid.JGoodsID" & _
                 "                               where TStockIOBill.JBillType in (1201) and TStockIOBill.JUseID>=0" & _
                 "                               and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1)" & _
                 "                              and TStockIOBill.JBillDate<@sEndDate   " & _
                 "                                 and JStockID=@iStockID" & _
                 "                            union all" & _
                 "                               select TStock.JDeptID,TPosBill.JStockID,TPosGrid.JGoodsID, " & _
                 "                               JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara  " & _
                 "                                from TSystemPara where JID=41006)*100+@iPara7 " & _
                 "                               then case TPosGrid.JMultiUnitID when 0 then TPosGrid.JGridQty  " & _
                 "                                else TPosGrid.JGridQty*TPosGrid.JTransRate end else 0.0 end, " & _
                 "                               JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara  " & _
                 "                                from TSystemPara where JID=41006)*100+@iPara7 " & _
                 "                               then case TPosGrid.JMultiUnitID when 0 then -TPosGrid.JGridQty  " & _
                 "                                else -TPosGrid.JGridQty*TPosGrid.JTransRate end else 0.0 end, " & _
                 "                               JNowQty=case TPosGrid.JMultiUnitID when 0 then -TPosGrid.JGridQty  " & _
                 "                                else -TPosGrid.JGridQty*TPosGrid.JTransRate end,  " & _
                 "                               JKeepQty=0.0,  " & _
                 "                               JEnsendQty=case TPosGrid.JMultiUnitID when 0 then -TPosGrid.JGridQty  " & _
                 "                                else -TPosGrid.JGridQty*TPosGrid.JTransRate end " & _
                 "                               from TPosBill  " & _
                 "                               left outer join TPosGrid on TPosGrid.JBillID=TPosBill.JID " & _
                 "                               left outer join TStock on TPosBill.JStockID=TStock.JID " & _
                 "                               where year(TPosBill.JBillDate)*100+month(TPosBill.JBillDate)  " & _
                 "                               >=@iPara6" & _
                 "                               +@iPara7 and TPosBill.JBillDate<@sEndDate" & _
                 "                              and JStockID=@iStockID" & _
                 "                              union all" & _
                 "                               select TStock.JDeptID,TPosBillHist.JStockID,TPosGridHist.JGoodsID, " & _
                 "                               JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara  " & _
                 "                                from TSystemPara where JID=41006)*100+@iPara7 " & _
                 "                               then case TPosGridHist.JMultiUnitID when 0 then TPosGridHist.JGridQty  " & _
                 "                                else TPosGridHist.JGridQty*TPosGridHist.JTransRate end else 0.0 end, " & _
                 "                               JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara  " & _
                 "                                from TSystemPara where JID=41006)*100+@iPara7 " & _
                 "                               then case TPosGridHist.JMultiUnitID when 0 then -TPosGridHist.JGridQty  " & _
                 "                                else -TPosGridHist.JGridQty*TPosGridHist.JTransRate end else 0.0 end, " & _
                 "                               JNowQty=case TPosGridHist.JMultiUnitID when 0 then -TPosGridHist.JGridQty  " & _
                 "                                else -TPosGridHist.JGridQty*TPosGridHist.JTransRate end,  " & _
                 "                               JKeepQty=0.0,  " & _
                 "                               JEnsendQty=case TPosGridHist.JMultiUnitID when 0 then -TPosGridHist.JGridQty  " & _
                 "                                else -TPosGridHist.JGridQty*TPosGridHist.JTransRate end " & _
                 "                               from TPosBillHist  " & _
                 "                               left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID " & _
                 "                               left outer join TStock on TPosBillHist.JStockID=TStock.JID " & _
                 "                               where year(TPosBillHist.JBillDate)*100+month(TPosBillHist.JBillDate)  " & _
                 "                               >=@iPara6" & _
                 "                               +@iPara7" & _
                 "                               and TPosBillHist.JBillDate<@sEndDate" & _
                 "                               and JStockID=@iStockID" & _
                 "                              union all " & _
                 "                             select TOrderBill.JDeptID,TOrderBill.JStockID,TOrderGrid.JGoodsID,JCurOutQty=0.0, " & _
                 "                               JStockQty=0.0,JNowQty=0.0,JKeepQty=case when JMultiunitID >0 then TOrderGrid.JGridQty*JTransRate else TOrderGrid.JGridQty end, " & _
                 "                        JEnsendQty=-case when JMultiunitID >0 then TOrderGrid.JGridQty*JTransRate else TOrderGrid.JGridQty end " & _
                 "                               from TOrderBill  " & _
                 "                               left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID" & _
                 "                               where TOrderBill.JUseID>=0 and TOrderBill.JBillType=1310 and TOrderBill.JKeepID=1" & _
                 "                               and TOrderBill.JBillDate<@sEndDate  " & _
                 "                                 and JStockID=@iStockID" & _
                 "                              union all" & _
                 "                               select VSaleContractBill.JDeptID,JStockID=0,VSaleContractBill.JGoodsID, " & _
                 "                               JCurOutQty=0.0,JStockQty=0.0,JNowQty=0.0,JKeepQty=0.0, " & _
                 "                               JEnsendQty=case when VSaleContractBill.JGridQty<isnull(VSaleBill.JGridQty,0.0) then 0.0  " & _
                 "                               else -(VSaleContractBill.JGridQty-isnull(VSaleBill.JGridQty,0.0)) end  " & _
                 "                               from  " & _
                 "                                    (select TContractBill.JID,TContractBill.JBillType,TContractBill.JDeptID, " & _
                 "                                   TContractGrid.JGoodsID,JGridQty=sum(case when JMultiunitID >0 then TContractGrid.JGridQty*JTransRate else TContractGrid.JGridQty end)  " & _
                 "                                   from TContractBill  " & _
                 "                                    left outer join TContractGrid on TContractGrid.JBillID=TContractBill.JID " & _
                 "                                   where TContractBill.JBillType=1309 and TContractBill.JUseID>=0 and TContractBill.JChkrID>0 " & _
                 "                                    and TContractBill.JBillDate<@sEndDate  " & _
                 "                                    group by TContractBill.JID,TContractBill.JBillType,TContractBill.JDeptID,TContractGrid.JGoodsID)  " & _
                 "                              as VSaleContractBill " & _
                 "                               left outer join " & _
                 "                                    (select TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID, " & _
                 "                                   JGridQty=sum(case when JMultiunitID >0 then TStockIOGrid.JGridQty*JTransRate else TStockIOGrid.JGridQty end) " & _
                 "                                   from TStockIOBill  " & _
                 "                                    left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                 "                                   where TStockIOBill.JBillType = 1201 and TStockIOBill.JUseBillType=1309 and TStockIOBill.JUseID>0 " & _
                 "                                    group by TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID)  " & _
                 "                              as VSaleBill " & _
                 "                               on VSaleBill.JUseID=VSaleContractBill.JID and VSaleBill.JUseBillType=VSaleContractBill.JBillType  " & _
                 "                                and VSaleBill.JGoodsID=VSaleContractBill.JGoodsID   " & _
                 "                      )   " & _
                 "                            as TGoodsStock" & _
                 "                        group by JDeptID,JStockID,JGoodsID	 " & _
                 "      					   end" & _
                 "               set @SQL=   'select' + @sFields +  ' from (select #tmpGoodsStock.JDeptID,#tmpGoodsStock.JStockID,TGoods.JClassID, " & _
                 "                          #tmpGoodsStock.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit, " & _
                 "                          #tmpGoodsStock.JStockQty,#tmpGoodsStock.JNowQty,#tmpGoodsStock.JEnsendQty,TGoods.JNoUse ,JMainProductsMark" & _
                 "                        from #tmpGoodsStock  " & _
                 "                          left outer join TGoods on #tmpGoodsStock.JGoodsID=TGoods.JID) as A '+ @sCon " & _
                 "               exec(@SQL)    "
        PRunTransCmd(sql)

    End Sub


End Class
