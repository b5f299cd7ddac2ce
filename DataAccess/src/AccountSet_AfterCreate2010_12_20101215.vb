Partial Public Class AccountSet

    Private Sub PAfterCreate2010_12_20101215()

        Dim sSql As String = ""

        '//入库 (不含退货)未完成出库量
        sSql = "alter VIEW VLFlowPurchStatus2 " & _
        "        as " & _
        " select OB.JID,OB.JGridID,OB.JBillType, OB.JRedKey,OB.JBillDate," & _
        "        OB.JBillCode, OB.JDeptID,JDeptName=TDepartment.JClassName, OB.JStockID," & _
        "        JStockName=TStock.JClassName, OB.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''), " & _
        "         JSupClientName=isnull(TSupClient.JSupClientName,''),JUseBillType=isnull(S_B.JBillType,0), " & _
        " OB.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode," & _
        "        TGoods.JGoodsName,TGoods.JModel, " & _
        "  JUnit =case OB.JMultiUnitID when 0 then TGoods.JUnit else TMultiUnit.JUnit end, " & _
        "  OB.JMultiUnitID,OB.JMultiUnitText,OB.JTransRate, " & _
        "  OB.JGridQty," & _
        "        OB.JGridPrice,OB.JTaxRate,JCarryOutQty=isnull(S_B.JGridQty,0)," & _
        "        JBalanceQty=case when OB.JGridQty>0 then " & _
        "case when OB.JGridQty>isnull(S_B.JGridQty,0) " & _
        "          " & vbTab & "then OB.JGridQty-isnull(S_B.JGridQty,0) else 0 end else " & _
        "        " & vbTab & "case when OB.JGridQty<isnull(S_B.JGridQty,0) " & _
        "         " & vbTab & "then OB.JGridQty-isnull(S_B.JGridQty,0) else 0 end end, " & _
        "  JCarryOutID=case when OB.JGridQty>0 then        " & _
        " " & vbTab & "             case when OB.JGridQty>isnull(S_B.JGridQty,0) then 0 else 1 end  " & _
        vbTab & "        else         " & _
        " " & vbTab & "             case when OB.JGridQty<isnull(S_B.JGridQty,0) then 0 else 1 end             " & _
        " END, JCarryOutStatus=case when OB.JGridQty>0 then        " & _
        " " & vbTab & "case when OB.JGridQty>isnull(S_B.JGridQty,0) then 0 else 1 end else         " & _
        " " & vbTab & "case when OB.JGridQty<isnull(S_B.JGridQty,0) then 0 else 1 end END, JCarryOutStatusTxt=case when OB.JGridQty>0 then        " & _
        " " & vbTab & "case when OB.JGridQty>isnull(S_B.JGridQty,0) then '未完成' else '完成' end else         " & _
        " " & vbTab & "case when OB.JGridQty<isnull(S_B.JGridQty,0) then '未完成' else '完成' end END," & _
        vbTab & " JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 " & _
        "END, ob.JChkrID" & vbTab & "        " & _
        " from   (" & _
        "  select b.JID,b.JBillType,g.JID as JGridID,JRedKey=1,b.JBillDate, " & _
        "b.JBillCode,b.JDeptID,b.JStockID,b.JUseID,b.JChkrID, b.JSupClientID, " & _
        "g.JGoodsID,      g.JMultiUnitID,g.JMultiUnitText,g.JTransRate," & _
        "      g.JGridQty,g.JGridPrice,g.JGridAmt,g.JTaxRate            " & _
        "from TStockIOBill b     " & _
        "       left outer join TStockIOGrid g on g.JBillID=b.JID     " & _
        "            WHERE b.JBillType=1299 and b.JUseID<>-1            " & _
        " and b.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1)   )        " & _
        " as OB        " & _
        " left outer join             " & _
        " (select b.JBillType,g.JUseBillType, " & _
        " " & vbTab & "JUseID=case when g.JUseID>0 then g.JUseID else abs(g.JUseID/10) end, " & _
        " " & vbTab & "g.JGoodsID,g.JMultiUnitID,         " & _
        " " & vbTab & "JGridQty=sum(g.JGridQty)              " & _
        "  from TStockIOBill b            " & _
        " left outer join TStockIOGrid g on g.JBillID=b.JID " & _
        "  WHERE b.JBillType in (1102) and g.JUseBillType=1299 and b.JUseID <>-1     " & _
        "  group by b.JBillType,g.JUseBillType, " & _
        " " & vbTab & "case when g.JUseID>0 then g.JUseID else abs(g.JUseID/10) end, " & _
        " " & vbTab & "g.JGoodsID,g.JMultiUnitID     " & _
        " ) AS  S_B       " & _
        " on S_B.JUseID=OB.JGridID and  S_B.JUseBillType=OB.JBillType and " & _
        " " & vbTab & "S_B.JGoodsID=OB.JGoodsID AND S_B.JMultiUnitID=OB.JMultiUnitID          " & _
        " left outer join TStock on TStock.JID=OB.JStockID        " & _
        " left outer join TDepartment on TDepartment.JID=OB.JDeptID        " & _
        " left outer join TGoods on TGoods.JID=OB.JGoodsID     " & _
        " left outer join TMultiUnit on TMultiUnit.JID=OB.JMultiUnitID  " & _
        " left outer join TSupClient on TSupClient.JID=OB.JSupClientID      "

        PRunTransCmd(sSql)

        '//辅助入库未完成出库量
        sSql = "alter VIEW VAuxLFlowPurchStatus2     " & _
        "AS " & _
        " select S_O.JID,JBillID=S_O.JID,S_O.JGridID,S_O.JBillType,S_O.JBillDate, " & _
        " S_O.JBillCode,S_O.JDeptID,JDeptCode=isnull(TDepartment.JClassCode,''),  " & _
        " JDeptName=isnull(TDepartment.JClassName,''),S_O.JStockID,S_O.JHandleID,  " & _
        " S_O.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''),  " & _
        " JSupClientName=isnull(TSupClient.JSupClientName,''),JUseBillType=isnull(S_B.JBillType,0),  " & _
        " TGoods.JClassID,S_O.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,  " & _
        " TGoods.JModel,TGoods.JUnit, S_O.JAuxAttID1, " & _
        " JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''),  " & _
        " JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''), S_O.JAuxAttID2,  " & _
        " JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''), " & _
        "JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''),  " & _
        " S_O.JAuxQty, JCarryOutQty=isnull(S_B.JAuxQty,0), " & _
        "    JBalanceQty=case when S_O.JAuxQty>0 then " & _
        "case when S_O.JAuxQty>isnull(S_B.JAuxQty,0) " & _
        "          " & vbTab & "then S_O.JAuxQty-isnull(S_B.JAuxQty,0) else 0 end else " & _
        "        " & vbTab & "case when S_O.JAuxQty<isnull(S_B.JAuxQty,0) " & _
        "          " & vbTab & "then S_O.JAuxQty-isnull(S_B.JAuxQty,0) else 0 end end,  " & _
        " JCarryOutID" & vbTab & "=case when S_O.JAuxQty>0 then        " & _
        " " & vbTab & "             case when S_O.JAuxQty>isnull(S_B.JAuxQty,0) then 0 else 1 end  " & _
        vbTab & "        else         " & _
        " " & vbTab & "             case when S_O.JAuxQty<isnull(S_B.JAuxQty,0) then 0 else 1 end             " & _
        " END, JCarryOutStatus=case when S_O.JAuxQty>0 then        " & _
        " " & vbTab & "             case when S_O.JAuxQty>isnull(S_B.JAuxQty,0) then 0 else 1 end  " & _
        vbTab & "        else         " & _
        " " & vbTab & "             case when S_O.JAuxQty<isnull(S_B.JAuxQty,0) then 0 else 1 end             " & _
        " END, JCarryOutStatusTxt=case when S_O.JAuxQty>0 then        " & _
        " " & vbTab & "             case when S_O.JAuxQty>isnull(S_B.JAuxQty,0) then '未完成' else '完成' end  " & _
        vbTab & "        else         " & _
        " " & vbTab & "             case when S_O.JAuxQty<isnull(S_B.JAuxQty,0) then '未完成' else '完成' end             " & _
        " END, S_O.JChkrID        " & _
        " from  (" & vbTab & "select b.JID,JGridID=g.JID,b.JBillType,b.JBillDate,JRedKey,  " & _
        " " & vbTab & "b.JBillCode,b.JDeptID,b.JStockID,JHandleID,b.JSupClientID,b.JChkrID,  " & _
        " " & vbTab & "x.JGoodsID,x.JAuxAttID1,x.JAuxAttID2,JAuxQty=x.JAuxQty         " & _
        " from TStockIOGridAux x   " & _
        " " & vbTab & "left outer join TStockIOBill b on x.JBillID=b.JID" & _
        " " & vbTab & "left outer join TStockIOGrid g on g.JBillID=b.JID " & _
        " " & vbTab & "  AND g.JGoodsID=x.jgoodsid AND g.JOrderID =x.JGridOrderID         " & _
        " WHERE b.JBillType=1299 and b.JDeptID         " & _
        " in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) and b.JUseID<>-1 " & _
        " )     as S_O    " & _
        " left outer join         " & _
        " (select g.JID,b.JBillType,g.JUseBillType,g.JUseID,x.JGoodsID,  " & _
        " " & vbTab & "x.JAuxAttID1,x.JAuxAttID2,JAuxQty=sum(x.JAuxQty)  " & _
        " " & vbTab & "from TStockIOGridAux x   " & _
        " " & vbTab & "left outer join TStockIOBill b on x.JBillID=b.JID" & _
        " " & vbTab & "left outer join TStockIOGrid g on g.JBillID=b.JID " & _
        " " & vbTab & "  AND g.JGoodsID=x.jgoodsid AND g.JOrderID =x.JGridOrderID   " & _
        " " & vbTab & " WHERE b.JBillType in (1102) and g.JUseBillType=1299 and b.JUseID<> -1  " & _
        vbTab & "group by g.jid,b.JBillType,g.JUseBillType,g.JUseID,  " & _
        " " & vbTab & "x.JGoodsID,x.JAuxAttID1,x.JAuxAttID2       " & _
        " )  as S_B   " & _
        " on S_B.JUseID=S_O.JGridID and S_B.JUseBillType=S_O.JBillType AND S_B.JGoodsID=S_O.JGoodsID    " & _
        vbTab & "and S_B.JAuxAttID1=S_O.JAuxAttID1 and S_B.JAuxAttID2=S_O.JAuxAttID2  " & _
        " left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=S_O.JAuxAttID1    " & _
        " left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=S_O.JAuxAttID2  " & _
        " left outer join TDepartment on TDepartment.JID=S_O.JDeptID  " & _
        " left outer join TSupClient on TSupClient.JID=S_O.JSupClientID  " & _
        " left outer join TGoods on TGoods.JID=S_O.JGoodsID " & _
        " "

        PRunTransCmd(sSql)

        '//零售办货管理中的未完成出库量
        sSql = "alter VIEW VLFlowStockInCarryOutStatus  " & _
        "    as select VOutBill.JID,VOutBill.JGridID,VOutBill.JBillType,VOutBill.JBillDate,VOutBill.JBillCode,  " & _
        " VOutBill.JDeptID,JDeptCode=isnull(TDepartment.JClassCode,''),   " & _
        " JDeptName=isnull(TDepartment.JClassName,''), VOutBill.JStockID,  " & _
        " JStockCode=TStock.JClassCode, JStockName=TStock.JClassName,VOutBill.JHandleID,   " & _
        " VOutBill.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''),   " & _
        " JSupClientName=isnull(TSupClient.JSupClientName,''),VOutBill.JRedKey, " & _
        " TGoods.JClassID,VOutBill.JGoodsID,TGoods.JGoodsCode,TGoods.JBarCode,TGoods.JGoodsName,   " & _
        " TGoods.JModel, JUnit=case VOutBill.JMultiUnitID when 0 then TGoods.JUnit else ISNULL(TMultiUnit.JUnit,'') " & _
        " end, VOutBill.JMultiUnitID,  VOutBill.JMultiUnitText, " & _
        "VOutBill.JTransRate, VOutBill.JDiscRate, VOutBill.JGridPrice, " & _
        "VOutBill.JGridQty, JCarryOutQty=isnull(VInBill.JGridQty,0.0),   " & _
        "    JBalanceQty=case when VOutBill.JGridQty>0 then " & _
        "case when VOutBill.JGridQty>isnull(VInBill.JGridQty,0) " & _
        "          " & vbTab & "then VOutBill.JGridQty-isnull(VInBill.JGridQty,0) else 0 end else " & _
        "        " & vbTab & "case when VOutBill.JGridQty<isnull(VInBill.JGridQty,0) " & _
        "          " & vbTab & "then VOutBill.JGridQty-isnull(VInBill.JGridQty,0) else 0 end end,  " & _
        "   JCarryOutID=case when VOutBill.JGridQty>0 then        " & _
        " " & vbTab & "             case when VOutBill.JGridQty>isnull(VInBill.JGridQty,0) then 0 else 1 end  " & _
        vbTab & "        else         " & _
        " " & vbTab & "             case when VOutBill.JGridQty<isnull(VInBill.JGridQty,0) then 0 else 1 end             " & _
        " END,  JCarryOutStatus=case when VOutBill.JGridQty>0 then        " & _
        " " & vbTab & "             case when VOutBill.JGridQty>isnull(VInBill.JGridQty,0) then 0 else 1 end  " & _
        vbTab & "        else         " & _
        " " & vbTab & "             case when VOutBill.JGridQty<isnull(VInBill.JGridQty,0) then 0 else 1 end             " & _
        " END,    " & _
        " JCarryOutStatusTxt=case when VOutBill.JGridQty>0 then        " & _
        " " & vbTab & "             case when VOutBill.JGridQty>isnull(VInBill.JGridQty,0) then '未完成' else '完成' end  " & _
        vbTab & "        else         " & _
        " " & vbTab & "             case when VOutBill.JGridQty<isnull(VInBill.JGridQty,0) then '未完成' else '完成' end             " & _
        " END, " & _
        " JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 end     " & _
        " from        " & vbTab & _
        "(select b.JID,g.JID as JGridID,b.JBillType,b.JBillDate,    " & _
        " " & vbTab & "b.JBillCode,b.JDeptID,b.JStockID,b.JHandleID,b.JSupClientID,b.JRedKey,    " & _
        " " & vbTab & "g.JGoodsID,g.JMultiUnitID,g.JTransRate,g.JDiscRate,g.JMultiUnitText, " & _
        vbTab & "g.JGridQty,g.JGridPrice,g.JPointsalePrice,b.JMemo    " & _
        " " & vbTab & "from TStockIOBill b     " & _
        " " & vbTab & "left outer join TStockIOGrid g on g.JBillID=b.JID    " & _
        " " & vbTab & "where b.JBillType=1102 and b.JUseID<>-1 and b.JDeptID         " & _
        " in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1))       as VOutBill     " & _
        "  left outer join        " & vbTab & _
        "(select JUseID=case when g.JUseID>0 then g.JUseID else abs(g.JUseID/10) end, " & _
        vbTab & "g.JUseBillType,g.JGoodsID,g.JMultiUnitID,JGridQty=sum(g.JGridQty)    " & _
        " " & vbTab & "from TStockIOBill b       " & _
        vbTab & "left outer join TStockIOGrid g on g.JBillID=b.JID     " & _
        vbTab & "where b.JBillType in (1101,1299) and g.JUseBillType=1102 and b.JUseID<>-1    " & _
        " " & vbTab & "group by case when g.JUseID>0 then g.JUseID else abs(g.JUseID/10) end, " & _
        vbTab & "g.JUseBillType,g.JGoodsID,g.JMultiUnitID)       as VInBill      " & _
        "on VInBill.JUseID=VOutBill.JGridID and VInBill.JUseBillType=VOutBill.JBillType   " & _
        " and VInBill.JGoodsID=VOutBill.JGoodsID and VInBill.JMultiUnitID=VOutBill.JMultiUnitID     " & _
        " left outer join TDepartment on TDepartment.JID=VOutBill.JDeptID      " & _
        " left outer join TSupClient on TSupClient.JID=VOutBill.JSupClientID      " & _
        " left outer join TGoods on TGoods.JID=VOutBill.JGoodsID  " & _
        " left outer join TStock on TStock.JID=VOutBill.JStockID " & _
        " LEFT outer join TMultiUnit on TMultiUnit.JID=VOutBill.JMultiUnitID  "

        PRunTransCmd(sSql)

        '//辅助零售办货的未完成出库量
        sSql = "alter VIEW VAuxLFlowStockInCarryOutStatus  " & _
        "as  select S_O.JID,JBillID=S_O.JID,S_O.JGridID,S_O.JBillType,S_O.JBillDate,S_O.JBillCode,  " & _
        " S_O.JDeptID, JDeptCode=isnull(TDepartment.JClassCode,''),  " & _
        " JDeptName=isnull(TDepartment.JClassName,''), S_O.JStockID,S_O.JHandleID,  " & _
        " S_O.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''),  " & _
        " JSupClientName=isnull(TSupClient.JSupClientName,''), TGoods.JClassID, " & _
        " S_O.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,   " & _
        " TGoods.JModel,TGoods.JUnit, S_O.JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''),  " & _
        " JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''), S_O.JAuxAttID2,  " & _
        " JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''),JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''),  " & _
        " S_O.JAuxQty, JCarryOutQty=isnull(S_B.JAuxQty,0.0),  " & _
        " JBalanceQty=case when S_O.JAuxQty>0 then " & _
        "case when S_O.JAuxQty>isnull(S_B.JAuxQty,0) " & _
        "          " & vbTab & "then S_O.JAuxQty-isnull(S_B.JAuxQty,0) else 0 end else " & _
        "        " & vbTab & "case when S_O.JAuxQty<isnull(S_B.JAuxQty,0) " & _
        "          " & vbTab & "then S_O.JAuxQty-isnull(S_B.JAuxQty,0) else 0 end end,  " & _
        " JCarryOutID" & vbTab & "=case when S_O.JAuxQty>0 then        " & _
        " " & vbTab & "             case when S_O.JAuxQty>isnull(S_B.JAuxQty,0) then 0 else 1 end  " & _
        vbTab & "        else         " & _
        " " & vbTab & "             case when S_O.JAuxQty<isnull(S_B.JAuxQty,0) then 0 else 1 end             " & _
        " END, JCarryOutStatus=case when S_O.JAuxQty>0 then        " & _
        " " & vbTab & "             case when S_O.JAuxQty>isnull(S_B.JAuxQty,0) then 0 else 1 end  " & _
        vbTab & "        else         " & _
        " " & vbTab & "             case when S_O.JAuxQty<isnull(S_B.JAuxQty,0) then 0 else 1 end             " & _
        " END, JCarryOutStatusTxt=case when S_O.JAuxQty>0 then        " & _
        " " & vbTab & "             case when S_O.JAuxQty>isnull(S_B.JAuxQty,0) then '未完成' else '完成' end  " & _
        vbTab & "        else         " & _
        " " & vbTab & "             case when S_O.JAuxQty<isnull(S_B.JAuxQty,0) then '未完成' else '完成' end             " & _
        " END" & _
        " from    " & _
        vbTab & "(select b.JID,JGridID=g.JID,b.JBillType,b.JRedKey,b.JBillDate,  " & _
        " " & vbTab & "b.JBillCode,b.JDeptID,b.JStockID,JHandleID,b.JSupClientID,  " & _
        " " & vbTab & "x.JGoodsID,x.JAuxAttID1,x.JAuxAttID2,x.JAuxQty " & _
        " " & vbTab & "from TStockIOGridAux x  " & _
        " " & vbTab & "left outer join TStockIOBill b  on x.JBillID=b.JID  " & _
        " " & vbTab & "left outer join TStockIOGrid g on g.JBillID=b.JID " & _
        " " & vbTab & "  AND g.JGoodsID=x.jgoodsid AND g.JOrderID =x.JGridOrderID " & _
        " " & vbTab & "where b.JBillType=1102 and b.JDeptID   " & _
        " " & vbTab & "in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) and b.JUseID<>-1  " & _
        " " & vbTab & ")   as S_O  " & _
        " left outer join   " & _
        " " & vbTab & "(select g.JID,b.JBillType,g.JUseBillType,g.JUseID,x.JGoodsID,x.JAuxAttID1,  " & _
        " " & vbTab & "x.JAuxAttID2,JAuxQty=sum(x.JAuxQty)  " & _
        " " & vbTab & "from TStockIOGridAux x  " & _
        " " & vbTab & "left outer join TStockIOBill b  on x.JBillID=b.JID  " & _
        " " & vbTab & "left outer join TStockIOGrid g on g.JBillID=b.JID " & _
        " " & vbTab & "  AND g.JGoodsID=x.jgoodsid AND g.JOrderID =x.JGridOrderID " & _
        " " & vbTab & "where b.JBillType in (1101,1299) and b.JUseBillType=1102 and b.JUseID<>-1  " & _
        " " & vbTab & "group by g.JID,b.JBillType,g.JUseBillType,g.JUseID,x.JGoodsID,x.JAuxAttID1,x.JAuxAttID2)  " & _
        " as S_B   " & _
        " on S_B.JUseID=S_O.JGridID and S_B.JUseBillType=S_O.JBillType AND S_B.JGoodsID=S_O.JGoodsID   " & _
        " " & vbTab & "and S_B.JAuxAttID1=S_O.JAuxAttID1 and S_B.JAuxAttID2=S_O.JAuxAttID2 " & _
        " left outer join TDepartment on TDepartment.JID=S_O.JDeptID   " & _
        " left outer join TSupClient on TSupClient.JID=S_O.JSupClientID   " & _
        " left outer join TGoods on TGoods.JID=S_O.JGoodsID  " & _
        " left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on S_O.JAuxAttID1=TGoodsAuxAtt1.JID  " & _
        " left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on S_O.JAuxAttID2=TGoodsAuxAtt2.JID "


        PRunTransCmd(sSql)

        '//批发/零售销售 2009-02-03 把JGridQty,JAuxQty 改成多单位后为基本单位数量
        sSql = "alter VIEW VInSBillCarryOutStatus " & _
        " as select R_B.JID,R_B.JGridID,R_B.JBillType,R_B.JBillDate,R_B.JBillCode,R_B.JDeptID,   " & _
        " JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,''),  " & _
        " R_B.JStockID,R_B.JHandleID, R_B.JSecondDeptID,JSecondDeptCode=isnull(TSecondDepartment.JClassCode,''),  " & _
        " JSecondDeptName=isnull(TSecondDepartment.JClassName,''), TGoods.JClassID," & _
        " R_B.JGoodsID,TGoods.JGoodsCode,TGoods.JBarCode,TGoods.JGoodsName,  " & _
        " TGoods.JModel, JUnit=case R_B.JMultiUnitID when 0 then TGoods.JUnit else ISNULL(TMultiUnit.JUnit,'') " & _
        " end, R_B.JMultiUnitID,  R_B.JMultiUnitText,   " & _
        " R_B.JTransRate, R_B.JGridPrice, R_B.JDiscRate," & _
        " R_B.JGridAmt, R_B.JGridQty, JCarryOutQty=isnull(VS_B.JGridQty,0.0),  " & _
        " JBalanceQty=case when R_B.JGridQty>0 then " & _
        " case when R_B.JGridQty>isnull(VS_B.JGridQty,0) " & _
        "          " & vbTab & "then R_B.JGridQty-isnull(VS_B.JGridQty,0) else 0 end else " & _
        "        " & vbTab & "case when R_B.JGridQty<isnull(VS_B.JGridQty,0) " & _
        "          " & vbTab & "then R_B.JGridQty-isnull(VS_B.JGridQty,0) else 0 end end,  " & _
        "  JCarryOutID=case when R_B.JGridQty>0 then        " & _
        " " & vbTab & "             case when R_B.JGridQty>isnull(VS_B.JGridQty,0) then 0 else 1 end  " & _
        vbTab & "        else         " & _
        " " & vbTab & "             case when R_B.JGridQty<isnull(VS_B.JGridQty,0) then 0 else 1 end             " & _
        " END,  JCarryOutStatus=case when R_B.JGridQty>0 then        " & _
        " " & vbTab & "             case when R_B.JGridQty>isnull(VS_B.JGridQty,0) then 0 else 1 end  " & _
        vbTab & "        else         " & _
        " " & vbTab & "             case when R_B.JGridQty<isnull(VS_B.JGridQty,0) then 0 else 1 end             " & _
        " END,     " & _
        " JCarryOutStatusTxt=case when R_B.JGridQty>0 then        " & _
        " " & vbTab & "             case when R_B.JGridQty>isnull(VS_B.JGridQty,0) then '未完成' else '完成' end  " & _
        vbTab & "        else         " & _
        " " & vbTab & "             case when R_B.JGridQty<isnull(VS_B.JGridQty,0) then '未完成' else '完成' end             " & _
        " END,  JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 end   " & _
        " from    " & _
        vbTab & "(select b.JID,g.JID as JGridID,b.JBillType,b.JBillDate,b.JBillCode,  " & _
        " " & vbTab & "b.JDeptID,b.JStockID,b.JSecondDeptID,b.JHandleID,b.JChkrID, " & _
        " " & vbTab & "b.JRedkey,g.JGoodsID,g.JMultiUnitID,g.JMultiUnitText,g.JTransRate," & _
        " " & vbTab & "JGridQty,g.JGridPrice,g.JDiscRate,g.JTaxRate,g.JGridAmt  " & _
        " " & vbTab & "from TStockIOBill b   " & _
        " " & vbTab & "left outer join TStockIOGrid g on g.JBillID=b.JID  " & _
        " " & vbTab & "where b.JBillType=1206 and b.JPurchSaleMethod=5001   " & _
        " " & vbTab & "and b.JUseID>=0)   as R_B  " & _
        " left outer join   " & _
        vbTab & "(select b.JBillType,g.JUseBillType, " & vbTab & "JUseID=case when g.JUseID>0 then g.JUseID else abs(g.JUseID/10) end, " & _
        " " & vbTab & "g.JGoodsID,g.JMultiUnitID,JGridQty=sum(g.JGridQty) " & _
        " " & vbTab & "from TStockIOBill b   " & _
        " " & vbTab & "left outer join TStockIOGrid g on g.JBillID=b.JID  " & _
        " " & vbTab & "where b.JBillType=1106 and g.JUseBillType=1206  " & _
        " " & vbTab & "and b.JUseID<>-1  " & _
        " " & vbTab & "group by b.JBillType,g.JUseBillType," & _
        " " & vbTab & "case when g.JUseID>0 then g.JUseID else abs(g.JUseID/10) end,  " & _
        " " & vbTab & "g.JGoodsID,g.JMultiUnitID)  " & _
        " as VS_B  " & _
        " on VS_B.JUseID=R_B.JGridID and VS_B.JUseBillType=R_B.JBillType and " & _
        " " & vbTab & "VS_B.JGoodsID=R_B.JGoodsID AND VS_B.JMultiUnitID=R_B.JMultiUnitID    " & _
        " left outer join TDepartment on TDepartment.JID=R_B.JDeptID  " & _
        " left outer join TDepartment as TSecondDepartment  on TSecondDepartment.JID=R_B.JSecondDeptID  " & _
        " left outer join TGoods on TGoods.JID=R_B.JGoodsID " & _
        " LEFT outer join TMultiUnit on TMultiUnit.JID=R_B.JMultiUnitID " & _
        " "

        PRunTransCmd(sSql)

        '//辅助批发/零售销售
        sSql = "alter VIEW VAuxInSBillCarryOutStatus  " & _
        " as select S_O.JID,JBillID=S_O.JID,S_O.JGridID,S_O.JBillType,S_O.JBillDate,S_O.JBillCode,S_O.JDeptID,  " & _
        " JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,''),  " & _
        " S_O.JStockID,S_O.JHandleID,S_O.JSecondDeptID,JSecondDeptCode=isnull(TSecondDepartment.JClassCode,''),  " & _
        " JSecondDeptName=isnull(TSecondDepartment.JClassName,''), TGoods.JClassID,S_O.JGoodsID,  " & _
        " TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel, TGoods.JUnit, " & _
        "S_O.JAuxAttID1,  " & _
        " JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''),JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''), " & _
        "S_O.JAuxAttID2,  " & _
        " JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''),JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''),  " & _
        " S_O.JAuxQty, JCarryOutQty=isnull(S_B.JAuxQty,0.0),  " & _
        " JBalanceQty=case when S_O.JAuxQty>0 then " & _
        "case when S_O.JAuxQty>isnull(S_B.JAuxQty,0) " & _
        "          " & vbTab & "then S_O.JAuxQty-isnull(S_B.JAuxQty,0) else 0 end else " & _
        "        " & vbTab & "case when S_O.JAuxQty<isnull(S_B.JAuxQty,0) " & _
        "          " & vbTab & "then S_O.JAuxQty-isnull(S_B.JAuxQty,0) else 0 end end,  " & _
        "JCarryOutID" & vbTab & "=case when S_O.JAuxQty>0 then        " & _
        " " & vbTab & "             case when S_O.JAuxQty>isnull(S_B.JAuxQty,0) then 0 else 1 end  " & _
        vbTab & "        else         " & _
        " " & vbTab & "             case when S_O.JAuxQty<isnull(S_B.JAuxQty,0) then 0 else 1 end             " & _
        " END, JCarryOutStatus=case when S_O.JAuxQty>0 then        " & _
        " " & vbTab & "             case when S_O.JAuxQty>isnull(S_B.JAuxQty,0) then 0 else 1 end  " & _
        vbTab & "        else         " & _
        " " & vbTab & "             case when S_O.JAuxQty<isnull(S_B.JAuxQty,0) then 0 else 1 end             " & _
        " END, JCarryOutStatusTxt=case when S_O.JAuxQty>0 then        " & _
        " " & vbTab & "             case when S_O.JAuxQty>isnull(S_B.JAuxQty,0) then '未完成' else '完成' end  " & _
        vbTab & "        else         " & _
        " " & vbTab & "             case when S_O.JAuxQty<isnull(S_B.JAuxQty,0) then '未完成' else '完成' end             " & _
        " END from    " & _
        " " & vbTab & "(select b.JID,JGridID=g.JID,b.JBillType,b.JBillDate,b.JBillCode,  " & _
        " " & vbTab & "b.JDeptID,b.JStockID,b.JSecondDeptID,b.JHandleID,  " & _
        " " & vbTab & "b.JRedkey,x.JGoodsID,x.JAuxAttID1,x.JAuxAttID2,x.JAuxQty " & _
        " " & vbTab & "from TStockIOGridAux x   " & _
        " " & vbTab & "left outer join TStockIOBill b on x.JBillID=b.JID " & _
        " " & vbTab & "left outer join TStockIOGrid g on g.JBillID=b.JID " & _
        " " & vbTab & "  AND g.JGoodsID=x.jgoodsid AND g.JOrderID =x.JGridOrderID   " & _
        " " & vbTab & "where b.JBillType=1206 and b.JPurchSaleMethod=5001   " & _
        " " & vbTab & "and b.JUseID>=0)   as S_O  " & _
        " left outer join   " & _
        " " & vbTab & "(select g.JID,b.JBillType,g.JUseBillType,g.JUseID,x.JGoodsID,x.JAuxAttID1,  " & _
        " " & vbTab & "x.JAuxAttID2,JAuxQty=sum(x.JAuxQty)  " & _
        " " & vbTab & "from TStockIOBill b   " & _
        " " & vbTab & "left outer join TStockIOGridAux x on x.JBillID=b.JID " & _
        " " & vbTab & "left outer join TStockIOGrid g on g.JBillID=b.JID " & _
        " " & vbTab & "  AND g.JGoodsID=x.jgoodsid AND g.JOrderID =x.JGridOrderID   " & _
        " " & vbTab & "where b.JBillType=1106 and g.JUseBillType=1206  " & _
        " " & vbTab & "and b.JUseID<>-1  " & _
        " " & vbTab & "group by g.JID,b.JBillType,g.JUseBillType,g.JUseID," & _
        vbTab & "x.JGoodsID,x.JAuxAttID1,x.JAuxAttID2)  " & _
        " as S_B on S_B.JUseID=S_O.JGridID and S_B.JUseBillType=S_O.JBillType AND S_B.JGoodsID=S_O.JGoodsID   " & _
        " " & vbTab & "and S_B.JAuxAttID1=S_O.JAuxAttID1 and S_B.JAuxAttID2=S_O.JAuxAttID2   " & _
        "left outer join TDepartment on TDepartment.JID=S_O.JDeptID   " & _
        "left outer join TDepartment as TSecondDepartment  on TSecondDepartment.JID=S_O.JSecondDeptID  " & _
        "left outer join TGoods on TGoods.JID=S_O.JGoodsID  " & _
        "left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on S_O.JAuxAttID1=TGoodsAuxAtt1.JID   " & _
        "left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on S_O.JAuxAttID2=TGoodsAuxAtt2.JID " & _
        " "

        PRunTransCmd(sSql)

        '//描述：查询的语法       2008-05-20
        '//修改：语法出现多处错误  2008-07-02
        sSql = "alter View VSalePOSAll        " & _
        " as          " & _
        "         select JBillDate,JDeptID,JGoodsID,JBillType," & _
        " JPointSalePrice,JAuxAttID1,JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),      " & _
        "  JAuxAttID2,JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''),JStockQty,JGoodsCode,JGoodsName,JSupClientID" & _
        " from (      " & _
        "  select JBillDate,b.JDeptID,g.JGoodsID," & _
        "  JBillType,      " & _
        " JAuxAttID1=isnull(x.JAuxAttID1,0),JAuxAttID2=isnull(x.JAuxAttID2,0),            " & _
        "   JStockQty= case when JMultiUnitID>0 then" & _
        " case isnull(x.JGoodsID,0)          " & _
        "   when 0 then -g.JGridQty else -isnull(x.JAuxQty,0) end * JTransRate else " & _
        " case isnull(x.JGoodsID,0)      when 0 then -g.JGridQty else -isnull(x.JAuxQty,0) end  end         " & _
        "  from TStockIOBill  b          " & _
        "  left outer join TStockIOGrid g on g.JBillID=b.JID           " & _
        "   left outer join TStockIOGridAux x on x.JBillID=b.JID and x.JGoodsID=g.JGoodsID           " & _
        "   where b.JUseID>=0 and b.JBillType in (1101,1299)         " & _
        "  union all   " & _
        "  select JBillDate,b.JDeptID,g.JGoodsID,JBillType,      " & _
        "   JAuxAttID1=isnull(x.JAuxAttID1,0),JAuxAttID2=isnull(x.JAuxAttID2,0),            " & _
        "   JStockQty= case when JMultiUnitID>0 then" & _
        " case isnull(x.JGoodsID,0)          " & _
        "   when 0 then g.JGridQty else isnull(x.JAuxQty,0) end * JTransRate else " & _
        " case isnull(x.JGoodsID,0)      when 0 then g.JGridQty else isnull(x.JAuxQty,0) end  end         " & _
        "  from TStockIOBill  b          " & _
        "  left outer join TStockIOGrid g on g.JBillID=b.JID           " & _
        "  left outer join TStockIOGridAux x on x.JBillID=b.JID and x.JGoodsID=g.JGoodsID           " & _
        "  where b.JUseID>=0 and b.JBillType in (1201,1199)  " & _
        "     union all  " & _
        "  select JBillDate,b.JDeptID,g.JGoodsID,JBillType,     " & _
        "   JAuxAttID1=isnull(x.JAuxAttID1,0),JAuxAttID2=isnull(x.JAuxAttID2,0),            " & _
        "   JStockQty= case when JMultiUnitID>0 then" & _
        " case isnull(x.JGoodsID,0)          " & _
        "   when 0 then g.JGridQty else isnull(x.JAuxQty,0) end * JTransRate else " & _
        " case isnull(x.JGoodsID,0)      when 0 then g.JGridQty else isnull(x.JAuxQty,0) end  end         " & _
        "  from TOrderBill  b          " & _
        "  left outer join TOrderGrid g on g.JBillID=b.JID           " & _
        "  left outer join TOrderGridAux x on x.JBillID=b.JID and x.JGoodsID=g.JGoodsID           " & _
        "  where b.JUseID>=0 and b.JBillType in (1302)     " & _
        "         union all     " & _
        "     select JBillDate,JDeptID,JGoodsID,JBillType=1207," & _
        " JAuxAttID1,JAuxAttID2,JStockQty" & _
        " from " & _
        "   (      " & _
        "  select JBillDate,JStockID,JGoodsID,JAuxAttID1,JAuxAttID2,JStockQty=JGridQty from TPosBill       " & _
        "  left outer join TPosGrid on TPosBill.JID=TPosGrid.JBillID       " & _
        "  union all        " & _
        "  select JBillDate,JStockID,JGoodsID,JAuxAttID1,JAuxAttID2,JStockQty=JGridQty from TPosBillHist       " & _
        "  left outer join TPosGridHist on TPosBillHist.JBillID=TPosGridHist.JBillID       " & _
        "  ) a   " & _
        "  left outer join TStock       " & _
        "  on TStock.JID= JStockID           " & _
        "  ) as c        " & _
        " left outer join TGoods       " & _
        " on JGoodsID=TGoods.JID       " & _
        " left outer join TGoodsAuxAtt as TGoodsAuxAtt1        " & _
        " on TGoodsAuxAtt1.JID=JAuxAttID1        " & _
        " left outer join TGoodsAuxAtt as TGoodsAuxAtt2        " & _
        " on TGoodsAuxAtt2.JID=JAuxAttID2       " & _
        " where JSupClientID<>0    "

        PRunTransCmd(sSql)


        '//按数量汇总零售分布
        sSql = "alter PROCEDURE CStockDistributForVer6 " & _
        " (" & _
        "                   " & _
        "@sMachineCode varchar(100)='1'," & _
        "                   " & _
        "@iGroupID int =2  " & _
        ",    " & _
        "@sCon   varchar(1000)='',                 " & _
        " @sDeptID varchar(200)='',            " & _
        " @sStockID varchar(200)=''," & _
        "            " & _
        " @sGoodsID varchar(500)=''," & _
        "               " & _
        " @sPrice varchar(200)=''," & _
        "               " & _
        " @NeedCost int =1  " & _
        " )             " & _
        " AS" & vbTab & _
        "    SET NOCOUNT ON  " & _
        vbTab & "     declare @sTmpTable1 varchar(100)           " & _
        " declare @sTmpTable2 varchar(100)           " & _
        " declare @sTmpTable3 varchar(100)        " & _
        " declare @sTmpTable4 varchar(100)        " & _
        " declare @AddSql varchar(5000)         " & _
        " declare @AddSql2 varchar(5000)       " & _
        " declare @sSql varchar(8000)        " & _
        "SET @sTmpTable1='Tmp1' +  @sMachineCode           " & _
        " SET @sTmpTable2='Tmp2' +  @sMachineCode           " & _
        " SET @sTmpTable3='Tmp3' +  @sMachineCode          " & _
        "SET @sTmpTable4='tmp'+ @sMachineCode+'DistributFor6'    " & _
        " SET @AddSql=''            " & _
        "if len(@sPrice)>0             " & _
        " set @sPrice=','+@sPrice     " & _
        " exec('if exists(select * from sysobjects where name='''+@sTmpTable3+''') Drop Table ' + @sTmpTable3)      " & _
        "  exec('if exists(select * from sysobjects where name='''+@sTmpTable1+''') Drop Table ' + @sTmpTable1)     " & _
        "exec CStockDistributFor6 @sMachineCode,@sDeptID,@sStockID,@sGoodsID,@sPrice,@NeedCost   " & _
        " exec('select * into '+ @sTmpTable1 + ' from  ' + @sTmpTable4  + @sCon )                  " & _
        " declare @sCostStockAmt varchar(1000)               " & _
        " declare @sCostPriceField varchar(1000)               " & _
        " declare @sPriceAmt varchar(700)               " & _
        " set @sPriceAmt=''       " & _
        " if len(@sPrice)>0              " & _
        " begin    " & _
        " declare @sTmpPrice  varchar(200)      " & _
        " set @sTmpPrice=substring(@sPrice,2,len(@sPrice))       " & _
        " declare @iCharIndex int      " & _
        " set @iCharIndex=0      " & _
        " select @iCharIndex=patindex('%,%',@sTmpPrice)      " & _
        " if @iCharIndex=0            " & _
        " begin        " & _
        " set @sPriceAmt =','+@sTmpPrice + ','+ @sTmpPrice + 'Amt=sum(JStockQty)*'+ @sTmpPrice                           " & _
        " end      " & _
        " while (@iCharIndex>0)      " & _
        " begin        " & _
        " declare @sFiled varchar(100)        " & _
        " set @sFiled=''        " & _
        " select @iCharIndex=patindex('%,%',@sTmpPrice)           " & _
        " if @iCharIndex=0             " & _
        " begin                   " & _
        " set @sPriceAmt =@sPriceAmt + ',' + @sTmpPrice + ','+ @sTmpPrice + 'Amt=sum(JStockQty)*'+ @sTmpPrice                        " & _
        " end           " & _
        " else             " & _
        " begin            " & _
        " select @sFiled=substring(@sTmpPrice,1,@iCharIndex-1)            " & _
        " select @sTmpPrice =substring(@sTmpPrice,@iCharIndex+1,len(@sTmpPrice))                       " & _
        " set @sPriceAmt = @sPriceAmt + ',' +@sFiled + ','+ @sFiled + 'Amt=sum(JStockQty)*'+ @sFiled     " & vbTab & _
        "              " & _
        " end      " & _
        " end         " & _
        "end          " & _
        " if @iGroupID=1        " & _
        " begin                    " & _
        " if @NeedCost=1                   " & _
        " begin                    " & _
        " set @sCostStockAmt=',[JStockAmt''+convert(varchar(10),JDeptID)+'']=isnull(sum(case when JDeptID = ''    " & vbTab & _
        "             +convert(varchar(10),JDeptID)+'' then JStockAmt end),0)'                     " & _
        " set @sCostPriceField='JPrice=case sum(JStockQty) when 0 then 0 else sum(JStockAmt)/sum(JStockQty) end," & _
        "                                              JAmt=sum(JStockAmt),'                   " & _
        " end                " & _
        " else                   " & _
        " begin                    " & _
        " set @sCostStockAmt=''                    " & _
        " set @sCostPriceField=''                   " & _
        " end          " & _
        " declare  @aa nvarchar(4000)                    " & _
        " set @aa='declare @sTable varchar(50)    " & _
        vbTab & vbTab & "set @sTable='''+@sTmpTable1+'''    " & _
        vbTab & vbTab & "select @mySql=''''    " & _
        vbTab & vbTab & "select @mySql=@mySql+''    " & _
        vbTab & "        ,[JStockQty''+convert(varchar(10),JDeptID)+'']=isnull(sum(case when JDeptID = ''    " & _
        vbTab & "             +convert(varchar(10),JDeptID)+'' then JStockQty end),0)    " & _
        vbTab & "         ' + @sCostStockAmt + ' ''    " & _
        vbTab & vbTab & "from      " & _
        "  " & vbTab & "           '+@sTmpTable1+'     " & _
        " " & vbTab & vbTab & "group by JDeptID order by JDeptID'    " & _
        vbTab & "exec sp_executesql @aa,N'@mySql varchar(4000) output',@AddSql2 output" & _
        "                " & _
        " set @sSql='Select JGoodsID,JGoodsCode,JBarCode,JGoodsName,JModel,JUnit,  " & _
        "                        JQty=sum(JStockQty), '+ @sCostPriceField +'  " & _
        "                               JPointSalePrice," & _
        "                          JPointSaleAmt=sum(JPointSaleAmt) '+ @sPriceAmt + @AddSql2 + '  " & _
        "                         from ' + @sTmpTable1 + ' group by JGoodsID,JGoodsCode,JBarCode,JGoodsName,JModel,JUnit,JAuxAttID1,JAuxAttCode1," & _
        "                          JAuxAttName1,JPointSalePrice ' + @sPrice + ' order by JGoodsCode  " & _
        "                         drop table ' + @sTmpTable1            " & _
        " end        " & vbTab & _
        "if @iGroupID=2      " & _
        " begin                    " & _
        " if @NeedCost=1                   " & _
        " begin                    " & _
        " set @sCostStockAmt=',[JStockAmt''+convert(varchar(10),JStockID)+'']=isnull(sum(case when JStockID = ''    " & vbTab & vbTab & _
        "             +convert(varchar(10),JStockID)+'' then JStockAmt end),0)'                     " & _
        " set @sCostPriceField='JPrice=case sum(JStockQty) when 0 then 0 else sum(JStockAmt)/sum(JStockQty) end," & _
        "                                      JAmt=sum(JStockAmt),'                   " & _
        " end                " & _
        " else                   " & _
        " begin                    " & _
        " set @sCostStockAmt=''                    " & _
        " set @sCostPriceField=''                   " & _
        " end               " & _
        "exec('declare TStock_Cursor cursor for     " & _
        vbTab & "      Select JStockID from '+@sTmpTable1+' group by JStockID order by JStockID')     " & _
        vbTab & "declare @iStockID varchar(20)    " & _
        vbTab & "open TStock_Cursor    " & _
        vbTab & "fetch next from TStock_Cursor into @iStockID    " & _
        vbTab & "   while @@fetch_status=0    " & _
        vbTab & "    begin    " & _
        vbTab & "       declare  @tmpsql1 varchar(4000),@tmpsql2 varchar(4000)" & vbTab & vbTab & "  " & _
        "                         declare  @bb nvarchar(4000)  " & _
        "                         set @tmpsql1=''" & _
        "                         set @tmpsql2=''    " & _
        vbTab & vbTab & "set @bb='select @mySql=''''    " & _
        " " & vbTab & vbTab & vbTab & "select @mySql=@mySql+''    " & _
        " " & vbTab & vbTab & "        ,[JStockQty''+convert(varchar(10),jstockid)+''_''+convert(varchar(10),Jauxattid2)+'']=isnull(max(case when Jauxattid2 = ''+convert(varchar(10),Jauxattid2) +      " & _
        vbTab & vbTab & vbTab & "                      '' and JStockID = ''+convert(varchar(10),jstockid)+'' then jstockqty end),0)''    " & _
        vbTab & vbTab & vbTab & "from  '+@sTmpTable1+'      " & _
        vbTab & vbTab & vbTab & "Where JAuxAttid2<>0 and JStockID ='+@iStockID+ '     " & _
        vbTab & vbTab & vbTab & "group by jstockid,Jauxattid2,JAttOrderID order by JStockID,JAttOrderID '    " & _
        vbTab & vbTab & "exec sp_executesql @bb,N'@mySql varchar(4000) output',@tmpsql1 output     " & _
        vbTab & "           " & _
        vbTab & "        declare  @bb_2 nvarchar(4000)    " & _
        vbTab & vbTab & "set @bb_2='declare @sTable varchar(50)    " & _
        vbTab & vbTab & vbTab & "set @sTable='''+@sTmpTable1+'''    " & _
        vbTab & vbTab & vbTab & "select @mySql=''''    " & _
        vbTab & vbTab & vbTab & "select @mySql=@mySql+''    " & _
        vbTab & vbTab & "        ,[JStockQty''+convert(varchar(10),JStockID)+'']=isnull(sum(case when JStockID = ''    " & _
        vbTab & vbTab & "             +convert(varchar(10),JStockID)+'' then JStockQty end),0)    " & _
        vbTab & vbTab & "       ' + @sCostStockAmt + ' ''    " & _
        vbTab & vbTab & vbTab & "from      " & _
        "  " & vbTab & vbTab & "           '+@sTmpTable1+' where JStockID ='+@iStockID+ '     " & _
        vbTab & vbTab & vbTab & "group by JStockID order by JStockID'    " & _
        vbTab & vbTab & "exec sp_executesql @bb_2,N'@mySql varchar(4000) output',@tmpsql2 output" & _
        vbTab & "             " & _
        vbTab & "      set @AddSql=@AddSql+@tmpsql1 +@tmpsql2    " & _
        vbTab & "    " & _
        vbTab & "      fetch next from TStock_Cursor into @iStockID    " & _
        vbTab & "     end    " & _
        vbTab & "close TStock_Cursor    " & _
        vbTab & "deallocate TStock_Cursor      " & _
        "                      " & _
        "  set @sSql='Select JGoodsID,JGoodsCode,JBarCode,JGoodsName,JModel,JUnit,JAuxAttID1,JAuxAttCode1, " & _
        "                          JAuxAttName1,JQty=sum(JStockQty), " & _
        "                         ' + @sCostPriceField + ' " & _
        "                          JPointSalePrice," & _
        "                          JPointSaleAmt=sum(JPointSaleAmt)' + @sPriceAmt + @AddSql  +'" & _
        "                          from ' + @sTmpTable1 + ' group by JGoodsID,JGoodsCode,JBarCode,JGoodsName,JModel,JUnit,JAuxAttID1,JAuxAttCode1," & _
        "                          JAuxAttName1,JPointSalePrice ' + @sPrice + ' order by JGoodsCode  " & _
        "                         drop table ' + @sTmpTable1           " & _
        vbTab & "  end          " & _
        " if @iGroupID=3         " & _
        " begin                    " & _
        " if @NeedCost=1         " & _
        "                          " & _
        " begin                    " & _
        " set @sCostStockAmt=',[JStockAmt''+convert(varchar(10),JDeptID)+'']=isnull(sum(case when JDeptID = ''    " & vbTab & _
        "                            +convert(varchar(10),JDeptID)+'' then JStockAmt end),0)'                     " & _
        " set @sCostPriceField='JPrice=case sum(JStockQty) when 0 then 0 else sum(JStockAmt)/sum(JStockQty) end," & _
        "                                             JAmt=sum(JStockAmt),'                   " & _
        " end                " & _
        " else                   " & _
        " begin                    " & _
        " set @sCostStockAmt=''                    " & _
        " set @sCostPriceField=''                   " & _
        " end          " & _
        " declare  @cc nvarchar(4000)    " & _
        vbTab & "set @cc='declare @sTable varchar(50)    " & _
        vbTab & vbTab & "set @sTable='''+@sTmpTable1+'''    " & _
        vbTab & vbTab & "select @mySql=''''    " & _
        vbTab & vbTab & "select @mySql=@mySql+''    " & _
        vbTab & "        ,[JQty''+convert(varchar(10),Jauxattid2)+'']=isnull(sum(case when JAuxAttID2 = ''+convert(varchar(10),JAuxAttID2)+'' then jstockqty end),0)''    " & _
        vbTab & vbTab & "from      " & _
        "  " & vbTab & "           (select JAuxAttID2,jattorderid,sum(JStockQty) as JStockQty" & _
        " from '+@sTmpTable1+'     " & _
        " " & vbTab & "            Where JAuxAttid2<>0" & _
        "                 " & _
        vbTab & "              group by JAuxAttID2,jattorderid)     " & _
        " " & vbTab & "            as a    " & _
        vbTab & vbTab & "group by JAuxattID2,jattorderid order by JAttOrderID '    " & _
        vbTab & "exec sp_executesql @cc,N'@mySql varchar(4000) output',@AddSql output    " & _
        "          " & _
        "    declare  @dd nvarchar(4000)    " & _
        vbTab & "set @dd='declare @sTable varchar(50)    " & _
        vbTab & vbTab & "set @sTable='''+@sTmpTable1+'''    " & _
        vbTab & vbTab & "select @mySql=''''    " & _
        vbTab & vbTab & "select @mySql=@mySql+''    " & _
        vbTab & "        ,[JStockQty''+convert(varchar(10),JDeptID)+'']=isnull(sum(case when JDeptID = ''    " & _
        vbTab & "             +convert(varchar(10),JDeptID)+'' then JStockQty end),0)    " & _
        vbTab & "        ' + @sCostStockAmt + '''    " & _
        vbTab & vbTab & "from      " & _
        "  " & vbTab & "           '+@sTmpTable1+'     " & _
        " " & vbTab & vbTab & "group by JDeptID '    " & _
        vbTab & "exec sp_executesql @dd,N'@mySql varchar(4000) output',@AddSql2 output" & _
        "            " & _
        "     set @sSql='Select JGoodsID,JGoodsCode,JBarCode,JGoodsName,JModel,JUnit,JAuxAttID1,JAuxAttCode1," & _
        "                          JAuxAttName1'+ @AddSql + ',JQty=sum(JStockQty)," & _
        "                         " & _
        "                         ' + @sCostPriceField + '" & _
        "                       JPointSalePrice," & _
        "                          JPointSaleAmt=sum(JPointSaleAmt)' + @sPriceAmt + @AddSql2 + '" & _
        "                          from ' + @sTmpTable1 + ' group by JGoodsID,JGoodsCode,JBarCode,JGoodsName,JModel,JUnit,JAuxAttID1,JAuxAttCode1," & _
        "                          JAuxAttName1,JPointSalePrice ' + @sPrice + ' order by JGoodsCode " & _
        "                         drop table ' + @sTmpTable1            " & _
        " end" & _
        "     if @iGroupID=4      " & _
        " begin                    " & _
        " if @NeedCost=1         " & _
        "                          " & _
        " begin                    " & _
        " set @sCostStockAmt=',[JStockAmt''+convert(varchar(10),JDeptID)+'']=isnull(sum(case when JDeptID = ''    " & vbTab & _
        "             +convert(varchar(10),JDeptID)+'' then JStockAmt end),0)'                     " & _
        " set @sCostPriceField='JPrice=case sum(JStockQty) when 0 then 0 else sum(JStockAmt)/sum(JStockQty) end," & _
        "                                              JAmt=sum(JStockAmt),'                   " & _
        " end                " & _
        " else                   " & _
        " begin                    " & _
        " set @sCostStockAmt=''                    " & _
        " set @sCostPriceField=''                   " & _
        " end          " & _
        " declare  @ee nvarchar(4000)    " & _
        "        " & _
        " set @ee='declare @sTable varchar(50)    " & _
        vbTab & vbTab & "set @sTable='''+@sTmpTable1+'''    " & _
        vbTab & vbTab & "select @mySql=''''    " & _
        vbTab & vbTab & "select @mySql=@mySql+''    " & _
        vbTab & "        ,[JStockQty''+convert(varchar(10),JDeptID)+'']=isnull(sum(case when JDeptID = ''    " & _
        vbTab & "             +convert(varchar(10),JDeptID)+'' then JStockQty end),0)    " & _
        vbTab & "         ' + @sCostStockAmt + ' ''    " & _
        vbTab & vbTab & "from      " & _
        "  " & vbTab & "           '+@sTmpTable1+'     " & _
        " " & vbTab & vbTab & "group by JDeptID order by JDeptID'    " & _
        vbTab & "exec sp_executesql @ee,N'@mySql varchar(4000) output',@AddSql2 output" & _
        "            " & _
        " set @sSql='Select JGoodsID,JGoodsCode,JBarCode,JGoodsName,JModel,JUnit,JAuxAttID1,JAuxAttCode1,   " & _
        "                   JAuxAttName1,Jauxattid2,JauxattCode2,JauxattName2,JAuxStockText='''',  " & _
        "                         JQty=sum(JStockQty), '+ @sCostPriceField +'  " & _
        "                               JPointSalePrice," & _
        "                          JPointSaleAmt=sum(JPointSaleAmt) '+ @sPriceAmt + @AddSql2 + '  " & _
        "                         from ' + @sTmpTable1 + ' group by JGoodsID,JGoodsCode,JBarCode,JGoodsName,JModel,JUnit,JAuxAttID1,JAuxAttCode1," & _
        "                          JAuxAttName1,Jauxattid2,JauxattCode2,JauxattName2,JPointSalePrice ' + @sPrice + ' order by JGoodsCode " & _
        "                         drop table ' + @sTmpTable1             " & _
        " end      " & vbTab & _
        "   " & _
        "    " & _
        "exec(@sSql )"
        PRunTransCmd(sSql)


        '//说明：视图中新加字段，供前台界面使用
        '//修改：补充视图中字段
        '//修改信息：$080822,2008-08-22
        sSql = "alter proc CStockDistributFor6                                                 " & _
        " (@sMachineCode varchar(100)='1',@sDeptID varchar(200)='',@sStockID varchar(200)='',    " & _
        " @sGoodsID varchar(500)='', @sPrice varchar(200)='',@NeedCost int =1) " & _
        "  as    " & _
        "  set nocount on    " & _
        "  declare @sSQL varchar(3000)       " & _
        " declare @sBuildTable varchar(200)     " & _
        " declare @sFromTable varchar(200)     " & _
        " set @sBuildTable='tmp'+ @sMachineCode+'DistributFor6'    " & _
        " set @sFromTable='tmp'+ @sMachineCode+'CoreAuxGoodsStock'    " & _
        " set @sSQL='if exists(select * from sysobjects where name =''' +@sBuildTable+''')    " & _
        "  drop table '+@sBuildTable    " & _
        " exec(@sSQL)    " & _
        " exec CCoreAuxGoodsStockCost @sMachineCode,@sDeptID,@sStockID,@sGoodsID,@sFromTable,@NeedCost  " & _
        "  declare @sCostPriceField varchar(300)  " & _
        "  declare @sCostPriceGroupField varchar(300)  " & _
        "  if @NeedCost=1  " & _
        "  begin  " & _
        "  set @sCostPriceField=' JStockPrice= '+ @sFromTable +'.jcostprice,JStockAmt=sum(' + @sFromTable +'.jcostamt),'  " & _
        "  set @sCostPriceGroupField= @sFromTable +'.jcostprice,'  " & _
        "  end  " & _
        "  else  " & _
        "  begin  " & _
        "  set @sCostPriceField=''  " & _
        "  set @sCostPriceGroupField=''  " & _
        "  end  " & _
        "  set @sSQL='select '+ @sFromTable +'.JDeptID,'+ @sFromTable +'.JStockID,g.JClassID, " & _
        "             '+ @sFromTable +'.JGoodsID,g.JGoodsCode,g.JBarCode,g.JGoodsName,g.JModel, " & _
        "             g.JUnit,JSupplierID=g.JSupClientID,g.JSupplyType,g.JSeasonID, " & _
        "             g.JBrandID,g.JSex,g.JPlace,g.JAuxClassID1,g.JAuxClassID2,JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''''),            " & _
        " JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''''),JAuxAttID2,JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,'''')," & _
        "            " & _
        "  JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''''),isnull(TGoodsAuxAtt2.JAttorderID,0) as JAttorderID,g.JUseAuxID," & _
        "         g.JNoUse,            " & _
        "  JStockQty=sum('+ @sFromTable +'.jstockqty), ' + @sCostPriceField + '" & _
        "     g.JPointSalePrice,JPointSaleAmt=round(sum('+ @sFromTable +'.JStockQty*g.JPointSalePrice),2) ' + @sPrice + '  " & _
        "  into '+ @sBuildTable +  ' from '+ @sFromTable +          " & _
        "                 " & _
        " ' left outer join TGoods g on g.JID='+ @sFromTable +'.JGoodsID" & _
        "       " & _
        " left outer join TGoodsAuxAtt as TGoodsAuxAtt1        " & _
        "            " & _
        " on TGoodsAuxAtt1.JID='+ @sFromTable +'.JAuxAttID1" & _
        "        " & _
        " left outer join TGoodsAuxAtt as TGoodsAuxAtt2        " & _
        "                 " & _
        " on TGoodsAuxAtt2.JID='+ @sFromTable +'.JAuxAttID2" & _
        "       " & _
        " left outer join TStock on TStock.JID='+ @sFromTable +'.JStockID        " & _
        "      " & _
        "        where '+ @sFromTable +'.JStockID <> 0   " & _
        " and g.JMainProductsMark not between 10 and 19     " & _
        "     group by '+ @sFromTable +'.JDeptID,'+ @sFromTable +'.JStockID,g.JClassID,   " & _
        "            " & _
        " '+ @sFromTable +'.JGoodsID,g.JGoodsCode,g.JBarCode,g.JGoodsName, " & _
        "             " & _
        " g.JModel,g.JUnit,g.JSupClientID,g.JSupplyType,g.JSeasonID, " & _
        "             " & _
        " g.JBrandID,g.JSex,g.JPlace,g.JAuxClassID1,g.JAuxClassID2, " & _
        "    " & _
        " JAuxAttID1,isnull(TGoodsAuxAtt1.JClassCode,''''), isnull(TGoodsAuxAtt2.JClassCode,''''),   " & _
        "    " & _
        "  isnull(TGoodsAuxAtt1.JClassName,''''),isnull(TGoodsAuxAtt2.JClassName,''''),JAuxAttID2,TGoodsAuxAtt2.JAttorderID,   " & _
        "  " & _
        "   g.JUseAuxID, '+ @sCostPriceGroupField +'   " & _
        "          " & _
        " g.JNoUse,g.JPointSalePrice ' + @sPrice + '   " & _
        "  order by TGoodsAuxAtt2.jattorderid'    " & _
        "  exec(@sSQL)   "
        PRunTransCmd(sSql)


        '添加于2010-12-20
        '问题单:IPHONEJXC-14 修改状态视图和表格 JCarryOutQty  JBalanceQty  JCarryOutID JCarryOutStatus JCarryOutStatusTxt
        sSql = "ALTER VIEW VMultiUnit " & _
        " " & _
        " AS   " & _
        "    " & _
        "     SELECT TMultiUnit.JID, " & _
        "            TMultiUnit.JGoodsID, " & _
        "            TGoods.JGoodsCode, " & _
        "            TGoods.JGoodsName, " & _
        "            TGoods.JPYCode, " & _
        "            TGoods.JModel, " & _
        "            TMultiUnit.JUnit, " & _
        "            TGoods.JMemo,  " & _
        "          TGoods.JPlace, " & _
        "        TGoods.JClassID, " & _
        "            TGoods.JSupClientID, " & _
        "            TMultiUnit.JBarCode, " & _
        "            TMultiUnit.JPointSalePrice, " & _
        "            TMultiUnit.JSale3Price, " & _
        "            TMultiUnit.JSale4Price, " & _
        "            TMultiUnit.JSale5Price, " & _
        "            TMultiUnit.JSale6Price, " & _
        "            TMultiUnit.JSale7Price, " & _
        "            TMultiUnit.JWholesalePrice, " & _
        "            TMultiUnit.JRefCostPrice, " & _
        "            TMultiUnit.JTransRate, " & _
        "            TGoods.JNoUse, " & _
        "            TGoods.JDrawingNumber, " & _
        "            TGoods.JRetailDiscRate, " & _
        "            TGoods.JMinInPrice, " & _
        "            TGoods.JMaxInPrice, " & _
        "            TGoods.JMainProductsMark, " & _
        "            TGoods.JSupplyType, " & _
        "            TGoods.JEditDeptID,  " & _
        "            TGoods.JQualityPeriod, " & _
        "            TGoods.JAuthorisationCode, " & _
        "            TGoods.JSex AS JSexID, " & _
        "            TGoods.JBrandID, " & _
        "            TGoods.JSeasonID, " & _
        "        TGoods.JAuxClassID1 , " & _
        "            TGoods.JAuxClassID2, " & _
        "            TGoods.JUseAuxID, " & _
        "        JDefaultUnit, " & _
        "            TGoods.JShareUse, " & _
        "            JColorID  " & _
        "      FROM   TMultiUnit     " & _
        "  LEFT OUTER JOIN TGoods     " & _
        "             ON  TMultiUnit.JGoodsID = TGoods.JID     "

        PRunTransCmd(sSql)

        '显示商品和多单位
        sSql = "alter View VGoodsAndMultiUnit   " & _
        "  as    " & _
        "  select * from (" & _
        vbTab & "select TGoods.JID,JMultiUnitID=0,JBarCode,JGoodsCode,              " & _
        vbTab & "JGoodsName,JModel,JUnit,TGoods.JMemo,JClassID,JSupClientID,jbrandid,jplace,        " & _
        vbTab & "JEditDeptID,JPointSalePrice,JSale3Price,TGoods.JAuxClassID1,TGoods.JAuxClassID2,TGoods.JUseAuxID,TGoods.JTaxRate,       " & _
        vbTab & "JClassName = CASE JClassID WHEN 0 THEN '' ELSE TBasicsort.JClassName END,                 " & _
        vbTab & "JPriceAttID=isnull(TBasicSort.JPriceAttID,0),JNoUse,JDrawingNumber,TGoods.JPYCode,              " & _
        vbTab & "JRetailDiscRate,JMinInPrice,JWholeSalePrice,JSale4Price,JRefCostPrice,TGoods.JChangePrice,          " & _
        vbTab & "JSale5Price,JSale6Price,JSale7Price,JMainProductsMark,JShareUse,JTransRate=1           " & _
        vbTab & "from TGoods                 " & _
        vbTab & "left outer join TBasicSort on TBasicSort.JID=TGoods.JClassID                    " & _
        vbTab & "union all                 " & _
        vbTab & "select JID=VMultiUnit.JGoodsID,JMultiUnitID=VMultiUnit.JID,JBarCode,JGoodsCode,          " & _
        vbTab & "JGoodsName,JModel,JUnit,VMultiUnit.JMemo,                 " & _
        vbTab & "JClassID,JSupClientID,jbrandid,JPlace='',   " & vbTab & "JEditDeptID,JPointSalePrice,JSale3Price,    " & _
        vbTab & "JAuxClassID1,JAuxClassID2,JUseAuxID,JTaxRate=0,        " & _
        vbTab & "JClassName = CASE VMultiUnit.JClassID WHEN 0 THEN '' ELSE TBasicsort.JClassName END,                " & _
        vbTab & "JPriceAttID=isnull(TBasicSort.JPriceAttID,0),JNoUse,JDrawingNumber,VMultiUnit.JPYCode," & _
        vbTab & "JRetailDiscRate,JMinInPrice,JWholeSalePrice,JSale4Price,JRefCostPrice,JChangePrice=0,          " & _
        vbTab & "JSale5Price,JSale6Price,JSale7Price ,JMainProductsMark,JShareUse,JTransRate                 " & _
        vbTab & "from VMultiUnit                  " & _
        vbTab & "left outer join TBasicSort on TBasicSort.JID=VMultiUnit.JClassID" & _
        "     ) as TGoodsAndMultiUnit    "
        PRunTransCmd(sSql)


    End Sub

End Class
