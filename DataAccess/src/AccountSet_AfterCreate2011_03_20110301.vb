Partial Public Class AccountSet

#Region " Private Members "
    Private Sub PAfterCreate2011_03_20110301()
        Dim strSql As String = ""
        strSql = "alter view VAccGridForShortage     as select JID=0,JMemo='',JBillID=TStockIOBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),       " & _
                    "JDebitAmt=sum(round(isnull(case when TStockIOGrid.JMultiUnitID>0 then                " & _
                    "TStockIOGrid.JGridQty*TStockIOGrid.JTransRate else TStockIOGrid.JGridQty end,0.0)*isnull(VSaleCostPrice.JCostPrice,0.0),2)),       " & _
                    "JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',       " & _
                    "JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1       " & _
                    "from TStockIOBill       " & _
                    "left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID       " & _
                    "left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID       " & _
                    "left outer join         " & _
                    "(select JDeptID,JAccID from TAccForBillTrans where JFunctionID=120402)       " & _
                    "as TmpAccForBillTrans        " & _
                    "on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID       " & _
                    "left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)       " & _
                    "and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate) and VSaleCostPrice.JDeptID=TStockIOBill.JDeptID        " & _
                    "and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID       " & _
                    "where TStockIOBill.JBillType=1204 and TStockIOBill.JUseID>=0 and TStockIOBill.JAccBillID=0       " & _
                    "group by TStockIOBill.JID,isnull(TmpAccForBillTrans.JAccID,0)     " & _
                    "union all       " & _
                    "select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),       " & _
                    "JDebitAmt=0.0,JDebitQty=0.0,       " & _
                    "JCreditAmt=convert(decimal(18,6),round(isnull(case when TStockIOGrid.JMultiUnitID>0 then                " & _
                    "TStockIOGrid.JGridQty*TStockIOGrid.JTransRate else TStockIOGrid.JGridQty end,0.0)*isnull(VSaleCostPrice.JCostPrice,0.0),2)),       " & _
                    "JCreditQty=convert(decimal(18,6),case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else                 " & _
                    "case when TStockIOGrid.JMultiUnitID >0 then TStockIOGrid.JGridQty*TStockIOGrid.JTransRate else TStockIOGrid.JGridQty  end end),         " & _
                    "JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1       " & _
                    "from TStockIOBill       " & _
                    "left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID       " & _
                    "left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID       " & _
                    "left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID       " & _
                    "left outer join          " & _
                    "(select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)       " & _
                    "as TmpAccForBillTrans        " & _
                    "on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID       " & _
                    "left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)       " & _
                    "left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)       " & _
                    "and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate) and VSaleCostPrice.JDeptID=TStockIOBill.JDeptID        " & _
                    "and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID       " & _
                    "where  TStockIOBill.JBillType=1204 and TStockIOBill.JUseID>=0 and TStockIOBill.JAccBillID=0  "
        PRunTransCmd(strSql)
        strSql = "alter view VAccGridForOut       as select JID=0,JMemo='',JBillID=TStockIOBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),         " & _
                    "JDebitAmt=sum(round(isnull(case when TStockIOGrid.JMultiUnitID>0 then                " & _
                    "TStockIOGrid.JGridQty*TStockIOGrid.JTransRate else TStockIOGrid.JGridQty end,0.0)*isnull(VSaleCostPrice.JCostPrice,0.0),2)),         " & _
                    "JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,         " & _
                    "JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,         " & _
                    "JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty          " & _
                    "where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=3),0)          " & _
                    "when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=1         " & _
                    "from TStockIOBill         " & _
                    "left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID         " & _
                    "left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID         " & _
                    "left outer join           " & _
                    "(select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=301602)         " & _
                    "as TmpAccForBillTrans          " & _
                    "on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TStockIOBill.JOperType         " & _
                    "left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)         " & _
                    "and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate) and VSaleCostPrice.JDeptID=TStockIOBill.JDeptID          " & _
                    "and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID         " & _
                    "where  TStockIOBill.JBillType=1202  and TStockIOBill.JUseID>=0         " & _
                    "and not (TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1)          " & _
                    "and TStockIOBill.JOperType=4)         " & _
                    "group by TStockIOBill.JID,isnull(TmpAccForBillTrans.JAccID,0),TStockIOBill.JSupClientID       " & _
                    "union all         " & _
                    "select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),         " & _
                    "JDebitAmt=0.0,JDebitQty=0.0,         " & _
                    "JCreditAmt=convert(decimal(18,6),round(isnull(case when TStockIOGrid.JMultiUnitID>0 then                " & _
                    "TStockIOGrid.JGridQty*TStockIOGrid.JTransRate else TStockIOGrid.JGridQty end,0.0)*isnull(VSaleCostPrice.JCostPrice,0.0),2)),         " & _
                    "JCreditQty=convert(decimal(18,6),case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else                 " & _
                    "case when TStockIOGrid.JMultiUnitID >0 then TStockIOGrid.JGridQty*TStockIOGrid.JTransRate else TStockIOGrid.JGridQty  end end),         " & _
                    "JSettlementID=0,JSheetNumber='',JSettlementDate=null,         " & _
                    "JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1         " & _
                    "from TStockIOBill         " & _
                    "left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID         " & _
                    "left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID         " & _
                    "left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID         " & _
                    "left outer join            " & _
                    "(select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)         " & _
                    "as TmpAccForBillTrans          " & _
                    "on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID         " & _
                    "left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)         " & _
                    "left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)         " & _
                    "and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate) and VSaleCostPrice.JDeptID=TStockIOBill.JDeptID          " & _
                    "and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID         " & _
                    "where  TStockIOBill.JBillType=1202  and TStockIOBill.JUseID>=0         " & _
                    "and not (TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1)          " & _
                    "and TStockIOBill.JOperType=4)   "
        PRunTransCmd(strSql)
        strSql = "alter PROC CUpdatePriceCarryMonth   AS    DECLARE @Year INT   DECLARE @Month INT   " & _
                  "SELECT @Year=JPara FROM TSystemPara WHERE JID =41006   " & _
                  "SELECT @Month=JPara FROM TSystemPara WHERE JID =41007   " & _
                  "UPDATE TStockIOGrid    " & _
                  "SET JGridPrice = case when JMultiunitID >0 then JTransRate* isnull(c.JCostPrice,0)          " & _
                  "ELSE isnull(c.JCostPrice,0)END ,  " & _
                  "JGridAmt = case when JMultiunitID >0 then JGridQty *JTransRate* isnull(c.JCostPrice,0)          " & _
                  "ELSE JGridQty * isnull(c.JCostPrice,0)END   " & _
                  "FROM TStockIOGrid g    " & _
                  "LEFT OUTER JOIN TStockIOBill b ON b.JID=g.JBillID    " & _
                  "LEFT OUTER JOIN TCurCostPrice c ON c.JDeptID=b.JDeptID AND c.JGoodsID=g.JGoodsID    " & _
                  "WHERE (year(JBillDate)*100 + month(JBillDate))= (@Year * 100 + @Month)      " & _
                  "and b.JUseID >= 0 and JBillType in (1203,1202,1204,1205,1103)     " & _
                  "UPDATE TStockIOBill SET JBillAmt =JGridAmt    " & _
                  "FROM TStockIOBill b   " & _
                  "LEFT OUTER JOIN    " & _
                  "(SELECT JBillid,SUM(JGridAmt) AS JGridAmt     " & _
                  "FROM TStockIOGrid     " & _
                  "GROUP BY jbillid   " & _
                  ") g ON b.JID=g.JBillID   " & _
                  "WHERE (year(JBillDate)*100 + month(JBillDate))= (@Year * 100 + @Month)     " & _
                  "and b.JUseID >= 0 and JBillType in (1203,1202,1204,1205,1103)  " & _
                  "UPDATE TConstructiongrid    " & _
                  "SET JGridPrice =isnull(c.JCostPrice,0), " & _
                  "JGridAmt =JGridQty * isnull(c.JCostPrice,0)   " & _
                  "FROM TConstructiongrid g    " & _
                  "LEFT OUTER JOIN TConstructionBill b ON b.JID=g.JBillID LEFT OUTER JOIN TStock s ON s.JID=g.JStockID    " & _
                  "LEFT OUTER JOIN TCurCostPrice c ON c.JDeptID=s.JDeptID AND c.JGoodsID=g.JGoodsID    " & _
                  "WHERE (year(JBillDate)*100 + month(JBillDate))= (@Year * 100 + @Month)      " & _
                  "and b.JUseID >= 0 and JBillType in (1110)     " & _
                  "UPDATE TConstructionBill SET JBillAmt =JGridAmt    " & _
                  "FROM TConstructionBill b   " & _
                  "LEFT OUTER JOIN    " & _
                  "(SELECT JBillid,SUM(JGridAmt) AS JGridAmt     " & _
                  "FROM TConstructiongrid     " & _
                  "GROUP BY jbillid   " & _
                  ") g ON b.JID=g.JBillID   " & _
                  "WHERE (year(JBillDate)*100 + month(JBillDate))= (@Year * 100 + @Month)     " & _
                  "and b.JUseID >= 0 and JBillType in (1110)  "
        PRunTransCmd(strSql)
        strSql = "alter view VLocalTranStockList    as   " & _
                  "select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode,TStockIOBill.JBillType,    " & _
                  "TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JSecondDeptID,JMoveInStockID,   " & _
                  "TGoods.JClassID, TStockIOGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,   " & _
                  "TGoods.JUnit,  TStockIOGrid.JGridQty, " & _
                  "JGridAmt=round(case when TStockIOGrid.JMultiUnitID > 0 then  " & _
                  vbTab & "                TStockIOGrid.JGridQty*TStockIOGrid.JTransRate  " & _
                  vbTab & "                *isnull(VSaleCostPrice.JCostPrice,0) " & _
                  vbTab & "                ELSE " & _
                  vbTab & "                TStockIOGrid.JGridQty*isnull(VSaleCostPrice.JCostPrice,0)                " & _
                  "end,          " & _
                  "2),   " & _
                  "TStockIOBill.JHandleID,    " & _
                  "JHandleName=ISNULL(TEmployee.JEmpName,''),   " & _
                  "JMemo=TStockIOBill.JMemo + space(1) +  TStockIOGrid.JMemo   " & _
                  "from TStockIOBill    " & _
                  "left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID    " & _
                  "left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)         " & _
                  "and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate) and VSaleCostPrice.JDeptID=TStockIOBill.JDeptID         " & _
                  "and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID    " & _
                  "left outer join TEmployee on TEmployee.JID=TStockIOBill.JHandleID   " & _
                  "left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID   " & _
                  "where TStockIOBill.JBillType in (1205) and TStockIOBill.JUseID <>-1  "
        PRunTransCmd(strSql)
        strSql = " alter proc CInventBillState    " & _
                  vbTab & "(@sCondition varchar(8000)='',@iIsDetaileReport int=0)   " & _
                  vbTab & "as          " & _
                  "set nocount on   " & _
                  vbTab & vbTab & "select top 0 JBillDate=convert(datetime,'2009-12-17 16:11:00'),JDeptID=convert(int,0),           " & _
                  "JStockID=convert(int,0),JClassCode=convert(varchar(60),''),   " & _
                  vbTab & vbTab & "JClassName=convert(varchar(200),''),JBillCode=convert(varchar(60),''),JGoodsID=convert(int,0),           " & _
                  "JGoodsCode=convert(varchar(200),''),JGoodsName=convert(varchar(500),''),   " & _
                  vbTab & vbTab & "JModel=convert(varchar(200),''),JUnit=convert(varchar(60),''),JMultiUnit=convert(varchar(200),''),           " & _
                  "JGridQty=convert(decimal(18,6),0),JGridPrice=convert(decimal(18,6),0),JSaleAmt=convert(decimal(18,6),0),   " & _
                  vbTab & vbTab & "JCostAmt=convert(decimal(18,6),0),JMemo=convert(varchar(120),''),JID=convert(int,0),JBillType=convert(int,0)           " & _
                  "into #TempTB     " & _
                  "insert #TempTB     " & _
                  "exec('   " & _
                  vbTab & "declare @iCurYM int   " & _
                  vbTab & "select @iCurYM=sum(case jid when 41006 then jpara*100 else jpara end) from tsystempara where jid in (41006,41007)   " & _
                  vbTab & "select JBillDate,tstockiobill.JDeptID,JStockID,   " & _
                  vbTab & "TDepartment.JClassCode,TDepartment.JClassName,JBillCode,   " & _
                  vbTab & "tstockiogrid.JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JMultiUnit,   " & _
                  vbTab & "JGridQty=sum(case when JMultiUnitID>0 then JGridQty*tstockiogrid.JTransRate else JGridQty end),   " & _
                  vbTab & "JGridPrice=case sum(case when JMultiUnitID>0 then JGridQty*tstockiogrid.JTransRate else JGridQty end)   " & _
                  vbTab & vbTab & vbTab & vbTab & "when 0 then 0    " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & "   else   " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & "   sum(   " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  case JBillType when 1104 then JGridPrice    " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " else   " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "case when year(JBillDate)*100+month(JBillDate)>=@iCurYM then vcurcostprice.JCostPrice    " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " else JGridPrice    " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " end    " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " end   " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  * case when JMultiUnitID>0 then JGridQty*tstockiogrid.JTransRate else JGridQty end   " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " )   " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "/sum(case when JMultiUnitID>0 then JGridQty*tstockiogrid.JTransRate else JGridQty end)   " & _
                  vbTab & vbTab & vbTab & vbTab & " end,   " & _
                  vbTab & "JSaleAmt=sum(case when JMultiUnitID>0 then JGridQty*tstockiogrid.JTransRate else JGridQty end)*TGoods.JPointSalePrice,   " & _
                  vbTab & "JCostAmt=sum(   " & _
                  vbTab & vbTab & vbTab & vbTab & "  case JBillType when 1104  " & _
                  vbTab & vbTab & vbTab & vbTab & "                 then JGridPrice *JGridQty   " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " else   " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " case when year(JBillDate)*100+month(JBillDate)>=@iCurYM  " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "     then vcurcostprice.JCostPrice*case when JMultiUnitID>0 then JGridQty*tstockiogrid.JTransRate else JGridQty end     " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " else JGridQty*JGridPrice    " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " end    " & _
                  vbTab & vbTab & vbTab & vbTab & "  end  " & _
                  vbTab & vbTab & vbTab & vbTab & " ),   " & _
                  vbTab & "tstockiogrid.JMemo,JBillID as JID,JBillType   " & _
                  vbTab & "from tstockiogrid   " & _
                  vbTab & "left outer join TGoods on TGoods.JID=tstockiogrid.JGoodsID   " & _
                  vbTab & "left outer join tstockiobill on tstockiobill.JID=tstockiogrid.JBillID   " & _
                  vbTab & "left outer join (select JGoodsID as JGoodsJID,JTransRate,JMultiunit from TAuxMultiUnit) TAuxMultiUnit on  TAuxMultiUnit.JGoodsJID=tstockiogrid.JGoodsID      " & _
                  vbTab & "left outer join TDepartment on TDepartment.JID=tstockiobill.JDeptID   " & _
                  vbTab & "left outer join (select JDeptID as JDeptJID,JGoodsID as JGoodsJID,JCostPrice from vcurcostprice) as vcurcostprice on vcurcostprice.JGoodsJID=tstockiogrid.JGoodsID                               " & _
                  "and vcurcostprice.JDeptJID=tstockiobill.JDeptID       " & _
                  "' + @sCondition + ' and tstockiobill.JUseID<> -1   " & _
                  vbTab & "group by tstockiogrid.JGoodsID,JGoodsCode,JGoodsName,JModel,JUnit,JMultiUnit,TGoods.JPointSalePrice,    " & _
                  vbTab & "tstockiobill.JDeptID,JStockID,JBillDate,TDepartment.JClassCode,TDepartment.JClassName,JBillCode,tstockiogrid.JMemo,   " & _
                  vbTab & "JGridPrice,vcurcostprice.JCostPrice,JBillID,JBillType      " & _
                  "')    " & _
                  "if @iIsDetaileReport=0   " & _
                  vbTab & "select JGoodsID,JDeptID,JClassCode,JClassName,JGoodsCode,JGoodsName,JModel,JUnit,JMultiUnit,   " & _
                  vbTab & "JGridQty=sum(JGridQty),JAuxStockText='',JSaleAmt=sum(JSaleAmt),JCostAmt=sum(JCostAmt)   " & _
                  vbTab & "from #TempTB   " & _
                  vbTab & "group by JGoodsID,JDeptID,JClassCode,JClassName,JGoodsCode,JGoodsName,JModel,JUnit,JMultiUnit   " & _
                  "else   " & _
                  vbTab & "select JID,JBillType,JGoodsID,JDeptID,JClassCode,JClassName,JBillDate,JBillCode,JGoodsCode,JGoodsName,JModel,JUnit,   " & _
                  vbTab & "JGridQty=sum(JGridQty),JGridPrice,JSaleAmt=sum(JSaleAmt),JCostAmt=sum(JCostAmt),JMemo   " & _
                  vbTab & "from #TempTB   " & _
                  vbTab & "group by JGoodsID,JDeptID,JClassCode,JClassName,JGoodsCode,JGoodsName,JModel,JUnit,JBillDate,                " & _
                  "JGridPrice,JMemo,JBillCode, JID,JBillType       " & _
                  "order by JBillDate  "
        PRunTransCmd(strSql)

        strSql = "ALTER VIEW VPosBill  " & _
                  vbTab & vbTab & "  AS  " & _
                  vbTab & vbTab & "  SELECT TPosBillGather.JID,  " & _
                  vbTab & vbTab & "         TPosBillGather.JBillDate,  " & _
                  vbTab & vbTab & "         TPosBillGather.JSequenceID,  " & _
                  vbTab & vbTab & "         TDepartment.JID AS JDeptID,  " & _
                  vbTab & vbTab & "         TDepartment.JClassCode AS JDeptCode,  " & _
                  vbTab & vbTab & "         TDepartment.JClassName AS JDeptName,  " & _
                  vbTab & vbTab & "         TPosBillGather.JStockID,  " & _
                  vbTab & vbTab & "         TStock.JClassCode AS JStockCode,  " & _
                  vbTab & vbTab & "         TStock.JClassName AS JStockName,  " & _
                  vbTab & vbTab & "         TPosBillGather.JMachineID,  " & _
                  vbTab & vbTab & "         TPosBillGather.JInputrID,  " & _
                  vbTab & vbTab & "         TUser.JUserCode,  " & _
                  vbTab & vbTab & "         TUser.JUserName,  " & _
                  vbTab & vbTab & "         TPosBillGather.JCustomID,  " & _
                  vbTab & vbTab & "         ISNULL(TMemberCard.JEmpCode, '') AS JCustomCode,  " & _
                  vbTab & vbTab & "         ISNULL(TMemberCard.JEmpName, '') AS JCustomName,  " & _
                  vbTab & vbTab & "         ISNULL(TPosBillGather.JHandleID, 0) AS JHandleID,  " & _
                  vbTab & vbTab & "         ISNULL(TEmployee.JEmpCode, '') AS JHandleCode,  " & _
                  vbTab & vbTab & "         ISNULL(TEmployee.JEmpName, '') AS JHandleName,  " & _
                  vbTab & vbTab & "         TPosBillGather.JTeamCode,  " & _
                  vbTab & vbTab & "         TPosBillGather.JMemo,  " & _
                  vbTab & vbTab & "         TPosBillGather.JBillAmt,  " & _
                  vbTab & vbTab & "         ROUND(  " & _
                  vbTab & vbTab & "             TPosBillGather.JBillAmt * TPosBillGather.JCommissionRate,  " & _
                  vbTab & vbTab & "             2  " & _
                  vbTab & vbTab & "         ) AS JCommissionAmt,  " & _
                  vbTab & vbTab & "         TPosBillGather.JSupclientID,  " & _
                  vbTab & vbTab & "         TPosBillGather.JSaleType,  " & _
                  vbTab & vbTab & "         CASE TPosBillGather.JSaleType  " & _
                  vbTab & vbTab & "              WHEN 0 THEN '售货'  " & _
                  vbTab & vbTab & "              WHEN 1 THEN '售卡'  " & _
                  vbTab & vbTab & "              WHEN 2 THEN '充值'  " & _
                  vbTab & vbTab & "              ELSE ''  " & _
                  vbTab & vbTab & "         END AS JSaleName,  " & _
                  vbTab & vbTab & "         TPosBillGather.JBillAmt - ROUND(  " & _
                  vbTab & vbTab & "             TPosBillGather.JBillAmt * TPosBillGather.JCommissionRate,  " & _
                  vbTab & vbTab & "             2  " & _
                  vbTab & vbTab & "         ) AS JActualAmt,  " & _
                  vbTab & vbTab & "         TPosBillGather.JGridType,  " & _
                  vbTab & vbTab & "         TPosBillGather.JWithdrawID  " & _
                  vbTab & vbTab & "  FROM   (                     " & _
                  "SELECT JID,JBillDate,JSequenceID,JStockID,JMachineID, JInputrID, JCustomID,                           " & _
                  "JHandleID,JTeamCode, JCommissionRate,JMemo,sum(JBillAmt) as JBillAmt,   " & _
                  vbTab & vbTab & "                    JGridType,JWithdrawID, JSupclientID,  JSaleType = 0 from( " & _
                  vbTab & vbTab & "             SELECT b.JID,  " & _
                  vbTab & vbTab & "                    JBillDate,  " & _
                  vbTab & vbTab & "                    CONVERT(VARCHAR(20), JSequenceID) AS JSequenceID,  " & _
                  vbTab & vbTab & "                    JStockID,  " & _
                  vbTab & vbTab & "                    JMachineID,  " & _
                  vbTab & vbTab & "                    JInputrID,  " & _
                  vbTab & vbTab & "                    JCustomID,  " & _
                  vbTab & vbTab & "                    CASE   " & _
                  vbTab & vbTab & "                         WHEN g.JHandleID > 0 THEN g.JHandleID  " & _
                  vbTab & vbTab & "                         ELSE b.JHandleID  " & _
                  vbTab & vbTab & "                    END AS JHandleID,  " & _
                  vbTab & vbTab & "                    JTeamCode,  " & _
                  vbTab & vbTab & "                    JCommissionRate,  " & _
                  vbTab & vbTab & "                    JMemo,  " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "JBillAmt =g.JGridAmt, " & _
                  vbTab & vbTab & "                    JGridType,  " & _
                  vbTab & vbTab & "                    JWithdrawID,  " & _
                  vbTab & vbTab & "                    b.JSupclientID,  " & _
                  vbTab & vbTab & "                    JSaleType = 0  " & _
                  vbTab & vbTab & "             FROM   TPosBill b  " & _
                  vbTab & vbTab & "                    LEFT OUTER JOIN tposgrid g  " & _
                  vbTab & vbTab & "                         ON  b.JID = g.JBillID  " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & " UNION ALL  " & _
                  vbTab & vbTab & "             SELECT JID = b.JBillID,  " & _
                  vbTab & vbTab & "                    JBillDate,  " & _
                  vbTab & vbTab & "                    CONVERT(VARCHAR(20), JSequenceID) AS JSequenceID,  " & _
                  vbTab & vbTab & "                    JStockID,  " & _
                  vbTab & vbTab & "                    JMachineID,  " & _
                  vbTab & vbTab & "                    JInputrID,  " & _
                  vbTab & vbTab & "                    JCustomID,  " & _
                  vbTab & vbTab & "                    CASE   " & _
                  vbTab & vbTab & "                         WHEN g.JHandleID > 0 THEN g.JHandleID  " & _
                  vbTab & vbTab & "                         ELSE b.JHandleID  " & _
                  vbTab & vbTab & "                    END AS JHandleID,  " & _
                  vbTab & vbTab & "                    JTeamCode,  " & _
                  vbTab & vbTab & "                    JCommissionRate,  " & _
                  vbTab & vbTab & "                    JMemo,  " & _
                  vbTab & vbTab & "                    JBillAmt =g.JGridAmt, " & _
                  vbTab & vbTab & "                    JGridType,  " & _
                  vbTab & vbTab & "                    JWithdrawID,  " & _
                  vbTab & vbTab & "                    b.JSupclientID,  " & _
                  vbTab & vbTab & "                    JSaleType = 0  " & _
                  vbTab & vbTab & "             FROM   TPosBillHist b  " & _
                  vbTab & vbTab & "                    LEFT OUTER JOIN tposgridhist g  " & _
                  vbTab & vbTab & "                         ON  b.JBillID = g.JBillID                        " & _
                  ") as TPosBilllist                             " & _
                  "group by JID,JBillDate,JSequenceID,JStockID,JMachineID, JInputrID, JCustomID,                           " & _
                  "JHandleID,JTeamCode, JCommissionRate,JMemo, JGridType,JWithdrawID, JSupclientID                       " & _
                  "UNION ALL  " & _
                  vbTab & vbTab & "             SELECT TSaveCardSaleBill.JID,  " & _
                  vbTab & vbTab & "                    JBillDate,  " & _
                  vbTab & vbTab & "                    JSequenceID = JBillCode,  " & _
                  vbTab & vbTab & "                    TStock.JID AS JStockID,  " & _
                  vbTab & vbTab & "                    JMachineID = 0,  " & _
                  vbTab & vbTab & "                    JInputrID,  " & _
                  vbTab & vbTab & "                    JCustomID = 0,  " & _
                  vbTab & vbTab & "                    JHandleID,  " & _
                  vbTab & vbTab & "                    JTeamCode = '',  " & _
                  vbTab & vbTab & "                    1 -(JDiscRate / 100) AS JCommissionRate,  " & _
                  vbTab & vbTab & "                    JMemo,  " & _
                  vbTab & vbTab & "                    JBillAmt,  " & _
                  vbTab & vbTab & "                    JGridType = 0,  " & _
                  vbTab & vbTab & "                    JWithdrawID = 0,  " & _
                  vbTab & vbTab & "                    JSupclientID = 0,  " & _
                  vbTab & vbTab & "                    JSaleType = 1  " & _
                  vbTab & vbTab & "             FROM   TSaveCardSaleBill  " & _
                  vbTab & vbTab & "                    LEFT OUTER JOIN (select JDeptID,max(JID) as JID from TStock group by JDeptID  ) as tstock " & _
                  vbTab & vbTab & "                         ON  TStock.JDeptID = TSaveCardSaleBill.JDeptID   " & _
                  vbTab & vbTab & "             UNION ALL    " & _
                  vbTab & vbTab & "             SELECT TSaveBill.JID,  " & _
                  vbTab & vbTab & "                    JBIllDate,  " & _
                  vbTab & vbTab & "                    JSequenceID = JBillCode,  " & _
                  vbTab & vbTab & "                    TStock.JID AS JStockID,  " & _
                  vbTab & vbTab & "                    JMachineID = 0,  " & _
                  vbTab & vbTab & "                    JInputrID,  " & _
                  vbTab & vbTab & "                    JCustomID = 0,  " & _
                  vbTab & vbTab & "                    JHandleID,  " & _
                  vbTab & vbTab & "                    JTeamCode = '',  " & _
                  vbTab & vbTab & "                    (1 -JDiscRate) AS JCommissionRate,  " & _
                  vbTab & vbTab & "                    Jmemo,  " & _
                  vbTab & vbTab & "                    JBillAmt,  " & _
                  vbTab & vbTab & "                    JGridType = 0,  " & _
                  vbTab & vbTab & "                    JWithdrawID = 0,  " & _
                  vbTab & vbTab & "                    JSupclientID = 0,  " & _
                  vbTab & vbTab & "                    JSaleType = 2  " & _
                  vbTab & vbTab & "             FROM   TSaveBill  " & _
                  vbTab & vbTab & "                    LEFT OUTER JOIN (select JDeptID,max(JID) as JID from TStock group by JDeptID  ) as tstock " & _
                  vbTab & vbTab & "                         ON  TStock.JDeptID = TSaveBill.JDeptID  " & _
                  vbTab & vbTab & "         ) TPosBillGather  " & _
                  vbTab & vbTab & "         LEFT OUTER JOIN TStock  " & _
                  vbTab & vbTab & "              ON  TPosBillGather.JStockID = TStock.JID  " & _
                  vbTab & vbTab & "         LEFT OUTER JOIN TDepartment  " & _
                  vbTab & vbTab & "              ON  TStock.JDeptID = TDepartment.JID  " & _
                  vbTab & vbTab & "         LEFT OUTER JOIN TUser  " & _
                  vbTab & vbTab & "              ON  TPosBillGather.JInputrID = TUser.JID  " & _
                  vbTab & vbTab & "         LEFT OUTER JOIN TMemberCard  " & _
                  vbTab & vbTab & "              ON  TPosBillGather.JCustomID = TMemberCard.JID  " & _
                  vbTab & vbTab & "         LEFT OUTER JOIN TEmployee  " & _
                  vbTab & vbTab & "              ON  TEmployee.JID = TPosBillGather.JHandleID  "
        PRunTransCmd(strSql)
        strSql = "CREATE TABLE TCheckBill ( " & _
                  "JID               int IDENTITY(1,1), " & _
                  "JDeptID           INT DEFAULT 0, " & _
                  "JBillType         INT DEFAULT 0, " & _
                  "JCheckCode        VARCHAR(100), " & _
                  "JBillDate         SMALLDATETIME, " & _
                  "JInputID          INT DEFAULT 0, " & _
                  "JBankID           int  default 0 , " & _
                  "JHandleID         INT DEFAULT 0, " & _
                  "JTakeDate         VARCHAR(20) DEFAULT '', " & _
                  "JUseful           VARCHAR(200) DEFAULT '', " & _
                  "JLimitAmt         DECIMAL(18,4) DEFAULT 0 , " & _
                  "JbeforehandDate   VARCHAR(20) DEFAULT '', " & _
                  "JBackDate         VARCHAR(20) DEFAULT '', " & _
                  "JHandleID2        INT DEFAULT 0, " & _
                  "JPayAmt           DECIMAL(18,4) DEFAULT 0 , " & _
                  "JStateID          INT DEFAULT 0, " & _
                  "JCheckOut         INT DEFAULT 0, " & _
                  "JMemo             Varchar(200) DEFAULT ''                   " & _
                  "PRIMARY KEY (JID)  ) "
        PRunTransCmd(strSql)

        strSql = "CREATE VIEW VCheckBill  AS  " & _
                 "SELECT TCheckBill.JID,        " & _
                 "TCheckBill.JStateID,       " & _
                 "JStateType =CASE TCheckBill.JStateID " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WHEN -1 THEN '已作废'                         " & _
                 "WHEN 0 THEN '未使用'                         " & _
                 "WHEN 1 THEN '已领用'                         " & _
                 "WHEN 2 THEN '已支付'                         " & _
                 "ELSE ''                    " & _
                 "END,        " & _
                 "TCheckBill.JCheckOut,        " & _
                 "JCheckOutes = CASE TCheckBill.JCheckOut                         " & _
                 "WHEN 0 THEN '未核销'                         " & _
                 "WHEN 1 THEN '已核销'                         " & _
                 "ELSE ''                    " & _
                 "END,         " & _
                 "TCheckBill.JDeptID,        " & _
                 "JDeptName = CASE TCheckBill.JDeptID                         " & _
                 "WHEN 0 THEN ''                         " & _
                 "ELSE TDepartment.JClassName                    " & _
                 "END,        " & _
                 "TCheckBill.JBankID,        " & _
                 "JBankCode = CASE TCheckBill.JBankID                        " & _
                 "WHEN 0 THEN ''                        " & _
                 "ELSE TBank.JBankCode                   " & _
                 "END,        " & _
                 "JSimpName = CASE TCheckBill.JBankID                        " & _
                 "WHEN 0 THEN ''                        " & _
                 "ELSE TBank.JSimpName                   " & _
                 "END,        " & _
                 "JBankNameAndCode = CASE TCheckBill.JBankID                        " & _
                 "WHEN 0 THEN ''                        " & _
                 "ELSE TBank.JSimpName + '-' + TBank.JBankCode                   " & _
                 "END,        " & _
                 "TCheckBill.JCheckCode,        " & _
                 "TCheckBill.JLimitAmt,        " & _
                 "TCheckBill.JPayAmt,        " & _
                 "TCheckBill.JBillType,        " & _
                 "TCheckBill.JBillDate,        " & _
                 "TCheckBill.JInputID,        " & _
                 "JUserName = CASE TCheckBill.JInputID                        " & _
                 "WHEN 0 THEN ''                        " & _
                 "ELSE TUser.JUserName                   " & _
                 "END,        " & _
                 "JUserCode = CASE TCheckBill.JInputID                        " & _
                 "WHEN 0 THEN ''                        " & _
                 "ELSE TUser.JUserCode                   " & _
                 "END,        " & _
                 "TCheckBill.JHandleID,        " & _
                 "JEmpName = CASE TCheckBill.JHandleID                        " & _
                 "WHEN 0 THEN ''                        " & _
                 "ELSE TEmployee.JEmpName                   " & _
                 "END,        " & _
                 "TCheckBill.JHandleID2,        " & _
                 "JEmpName2 = CASE TCheckBill.JHandleID2                         " & _
                 "WHEN 0 THEN ''                         " & _
                 "ELSE te.JEmpName                    " & _
                 "END,               " & _
                 "TCheckBill.JTakeDate,        " & _
                 "TCheckBill.JbeforehandDate,               " & _
                 "TCheckBill.JBackDate,        " & _
                 "TCheckBill.JUseful,        " & _
                 "TCheckBill.JMemo " & _
                 "FROM   TCheckBill        " & _
                 "LEFT JOIN TDepartment             " & _
                 "ON  TDepartment.JID = TCheckBill.JDeptID        " & _
                 "LEFT JOIN TUser " & vbTab & vbTab & vbTab & "ON TUser.JID = TCheckBill.JInputID        " & _
                 "LEFT JOIN TBank " & vbTab & vbTab & vbTab & "ON TBank.JID = TCheckBill.JBankID        " & _
                 "LEFT JOIN TEmployee             " & _
                 "ON  TCheckBill.JHandleID = TEmployee.jid        " & _
                 "LEFT JOIN TEmployee AS te             " & _
                 "ON  TCheckBill.JHandleID2 = te.jid "
        PRunTransCmd(strSql)


        strSql = "INSERT INTO TUserFunc VALUES  (1,20047,35010) "
        PRunTransCmd(strSql)
        strSql = "INSERT INTO tusergroupfunc VALUES   (1,20047,35010) "
        PRunTransCmd(strSql)

        strSql = "ALTER PROCEDURE CSaleStatus(     " & _
                "@sMachineCode  VARCHAR(100) = '1',     " & _
                "@iGroupID      INT = 1,     " & _
                "@sFields       VARCHAR(8000),     " & _
                "@sCon          VARCHAR(8000) = ' where JStockID=1',     " & _
                "@sOrderCon     VARCHAR(8000) = '',     " & _
                "@iNeedCost     INT = 1,     " & _
                "@iCostMethod   INT = 0,     " & _
                "@sDeptID       VARCHAR(8000) = '',     " & _
                "@sGoodsID      VARCHAR(8000) = '',     " & _
                "@sBeginYM      INT,     " & _
                "@sEndYM        INT ) AS " & _
                vbTab & "SET NOCOUNT ON " & _
                vbTab & "IF @iCostMethod = 0 " & _
                vbTab & "    IF @iNeedCost = 0 " & _
                vbTab & "    BEGIN " & _
                vbTab & "        SELECT * INTO #SaleStatus " & _
                vbTab & "        FROM   ( " & _
                vbTab & "                   SELECT VSaleStatus.*, " & _
                vbTab & "                          TAuxMultiUnit.JMultiUnit " & _
                vbTab & "                   FROM   VSaleStatus " & _
                vbTab & "                          LEFT OUTER JOIN TAuxMultiUnit " & _
                vbTab & "                               ON  TAuxMultiUnit.JGoodsID = VSaleStatus.JGoodsID " & _
                vbTab & "               ) AS a " & _
                vbTab & "         " & _
                vbTab & "        EXEC ( " & _
                vbTab & "                 'select ' + @sFields + ' from #SaleStatus ' + @sCon + @sOrderCon " & _
                vbTab & "             ) " & _
                vbTab & "    END " & _
                vbTab & "    ELSE " & _
                vbTab & "    BEGIN " & _
                vbTab & "        DECLARE @sAuxField  VARCHAR(8000) " & _
                vbTab & "        DECLARE @sAuxTable  VARCHAR(8000) " & _
                vbTab & "        SET @sAuxField = '' " & _
                vbTab & "        SET @sAuxTable = '' " & _
                vbTab & "        DECLARE @sql              VARCHAR(8000) " & _
                vbTab & "        DECLARE @sCostPriceTable  VARCHAR(100) " & _
                vbTab & "        SET @sCostPriceTable = 'tmp' + @sMachineCode + 'CostPrice' " & _
                vbTab & "        EXEC CCostPriceForAvg @sMachineCode = @sMachineCode, " & _
                vbTab & "             @sDeptID = @sDeptID, " & _
                vbTab & "             @sGoodsID = @sGoodsID, " & _
                vbTab & "             @sBeginYM = @sBeginYM, " & _
                vbTab & "             @sEndYM = @sEndYM " & _
                vbTab & "         " & _
                vbTab & "        IF @iGroupID = 6 " & _
                vbTab & "        BEGIN " & _
                vbTab & "            SET @sAuxField =  " & _
                vbTab & "                'JAuxQty=isnull(JAuxQty,JSaleQty), JAuxSaleAmt=(case s.JSaleQty when 0 then 0 else s.JSaleAmt/s.JSaleQty end)* isnull(JAuxQty,JSaleQty) , JAuxGridAmt=isnull(JAuxQty,JSaleQty)*s.JSalePrice, JAuxTaxAmt=(case s.JSaleQty when 0 then 0 else s.JSaleTax/s.JSaleQty end)*isnull(JAuxQty,JSaleQty), JAuxCostAmt=round(case s.JPurchSaleMethod when 5002 then s.JCostPrice else isnull(' + @sCostPriceTable +  " & _
                vbTab & "                '.JCostPrice,0.0) end * isnull(JAuxQty,JSaleQty),2), JAuxGPAmt=(case s.JSaleQty when 0 then 0 else s.JSaleAmt/s.JSaleQty end)* isnull(JAuxQty,JSaleQty) -round(case s.JPurchSaleMethod when 5002 then s.JCostPrice else isnull(' + @sCostPriceTable +  " & _
                vbTab & "                '.JCostPrice,0.0) end * isnull(JAuxQty,JSaleQty),2), JAuxAttID1=isnull(JAuxAttID1,0), JAuxAttID2=isnull(JAuxAttID2,0),JClassName1=isnull(JClassName1,''''),JClassName2=isnull(JClassName2,''''), JClassCode1=isnull(JClassCode1,''''),JClassCode2=isnull(JClassCode2,''''), ' " & _
                vbTab & "             " & _
                vbTab & "            SET @sAuxTable =  " & _
                vbTab & "                ' left outer join vstockiogridaux on vstockiogridaux.jbillid=s.jid and vstockiogridaux.jgoodsid=s.jgoodsid and vstockiogridaux.JGridOrderID=s.JOrderID ' " & _
                vbTab & "        END " & _
                vbTab & "         " & _
                vbTab & "        SET @sql = 'select ' + @sFields +  " & _
                vbTab & "            ' from ( select s.JID,s.JBillDate,s.JBillCode, s.JBillType, s.JRedkey,s.JDeptID, s.JStockID, s.JStockCode, s.JStockName, s.JDeptCode, s.JDeptName, s.JSecondDeptID, s.JSecondDeptCode,s.JSecondDeptName, s.JHandleID,s.JHandleCode,s.JHandleName, s.JAreaID, s.JAreaCode,s.JAreaName, s.JSupClientClassID,s.JSupClientID, s.JSupClientCode,s.JSupClientName, s.JSecondDeptType, s.JMemo, s.JClassID,s.JClassCode,s.JClassName, s.JGoodsID,s.JGoodsCode,s.JGoodsName, s.JColorID,s.JColorName,s.JPurchSaleMethod, s.JModel, s.JUnit,s.JSeasonID, s.JBrandID,s.JBrandCode,s.JBrandName,s.JSex, s.JPlace, ' + @sAuxField +  " & _
                vbTab & "            ' s.JSaleQty,JSaleQuantityPercent=0.0, s.JSaleAmt, s.JSaleTax, JSaleAmountPercent=0.0, s.JGridAmt, s.JClrAmt, JCostPrice=case s.JPurchSaleMethod when 5002 then s.JCostPrice else isnull(' + @sCostPriceTable +  " & _
                vbTab & "            '.JCostPrice,0.0) end, JCostAmt=round(case s.JPurchSaleMethod when 5002 then s.JCostPrice else isnull(' + @sCostPriceTable +  " & _
                vbTab & "            '.JCostPrice,0.0) end * s.JSaleQty,2), JGPAmt=s.JSaleAmt-round(case s.JPurchSaleMethod when 5002 then s.JCostPrice else isnull(' + @sCostPriceTable +  " & _
                vbTab & "            '.JCostPrice,0.0) end * s.JSaleQty,2), JGPPercent=0.0,JSingleGPPercent=0.0,s.JSupplierID,s.JSupplyType, s.JSupplierCode,s.JSupplierName,s.JGridType,JMultiUnit from VSaleStatus s left outer join TAuxMultiUnit on TAuxMultiUnit.JGoodsID=s.JGoodsID left outer join ' + @sCostPriceTable + ' on year(s.JBillDate) =' + @sCostPriceTable + '.JYear and month(s.JBillDate) =' + @sCostPriceTable + '.JMonth and s.jdeptid =' + @sCostPriceTable + '.jdeptid and s.jgoodsid =' + " & _
                vbTab & "            @sCostPriceTable + '.jgoodsid ' + @sAuxTable + ' ) as a ' " & _
                vbTab & "            + @sCon + @sOrderCon " & _
                vbTab & "         " & _
                vbTab & "        exec (@sql) " & _
                vbTab & "    END " & _
                vbTab & "ELSE " & _
                vbTab & "BEGIN " & _
                vbTab & "    SELECT * INTO #VSaleStatus " & _
                vbTab & "    FROM   ( " & _
                vbTab & "               SELECT VSaleStatus.*, " & _
                vbTab & "                      TAuxMultiUnit.JMultiUnit " & _
                vbTab & "               FROM   VSaleStatus " & _
                vbTab & "                      LEFT OUTER JOIN TAuxMultiUnit " & _
                vbTab & "                           ON  TAuxMultiUnit.JGoodsID = VSaleStatus.JGoodsID " & _
                vbTab & "           ) AS a " & _
                vbTab & "     " & _
                vbTab & "    EXEC ( " & _
                vbTab & "             'select ' + @sFields + ' from #VSaleStatus ' + @sCon + @sOrderCon " & _
                vbTab & "         ) " & _
                vbTab & "END   "
        PRunTransCmd(strSql)


        strSql = "alter view VCurClientBillList   as  " & _
                  "select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode,TStockIOBill.JBillType,   " & _
                  "TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JSecondDeptID,   " & _
                  "JSecondStockID=TStockIOBill.JMoveInStockID,TStockIOGrid.JGoodsID,TStockIOGrid.JBatchCode,   " & _
                  "TStockIOGrid.JExpirationDaten,   " & _
                  "JCurrentInQty=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106)    " & _
                  "then case when TStockIOGrid.JMultiunitID >0 then TStockIOGrid.JGridQty* TStockIOGrid.JTransRate else TStockIOGrid.JGridQty end else 0.0 end,   " & _
                  "JCurrentOutQty=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,1201,1206)    " & _
                  "then case when TStockIOGrid.JMultiunitID >0 then TStockIOGrid.JGridQty* TStockIOGrid.JTransRate else TStockIOGrid.JGridQty end else 0.0 end,   " & _
                  "JUseID=TStockIOBill.JInputrID,TStockIOBill.JChkrID,   " & _
                  "JSupClientID=case when TStockIOBill.JBillType in (1106,1206) then TStockIOBill.JSecondDeptID    " & _
                  "else TStockIOBill.JSupClientID end,TStockIOBill.JHandleID,TStockIOBill.JMemo   " & _
                  "from TStockIOBill   " & _
                  "left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID   " & _
                  "where year(JBillDate)=(select JPara from TSystemPara where JID=41006)   " & _
                  "and month(JBillDate)=(select JPara from TSystemPara where JID=41007)   " & _
                  "and TStockIOBill.JUseID>=0 and (TStockIOBill.JBillType in (1102,1104,1106,1401,1108,1202,   " & _
                  "1203,1204,1205,1206,1208) or (TStockIOBill.JBillType in (1101,1299,1199,1201)    " & _
                  "and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))   " & _
                  "and TStockIOBill.JPurchSaleMethod not in (4002,5002)   " & _
                  "union all   " & _
                  "select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode,   " & _
                  "JBillType=case TStockIOBill.JBillType when 1205 then 1107 else TStockIOBill.JBillType end,   " & _
                  "JDeptID=case TStockIOBill.JBillType when 1103 then TStockIOBill.JDeptID    " & _
                  "else TStockIOBill.JSecondDeptID end,   " & _
                  "JStockID=case  TStockIOBill.JBillType when 1103 then TStockIOBill.JStockID    " & _
                  "else TStockIOBill.JMoveInStockID end,   " & _
                  "JSecondDeptID=case TStockIOBill.JBillType when 1103 then TStockIOBill.JSecondDeptID    " & _
                  "else TStockIOBill.JDeptID end,   " & _
                  "JSecondStockID=case TStockIOBill.JBillType when 1103 then TStockIOBill.JMoveInStockID    " & _
                  "else TStockIOBill.JStockID end,   " & _
                  "TStockIOGrid.JGoodsID,TStockIOGrid.JBatchCode,TStockIOGrid.JExpirationDaten,   " & _
                  "JCurrentInQty=case when TStockIOGrid.JMultiunitID >0 then TStockIOGrid.JGridQty* TStockIOGrid.JTransRate else TStockIOGrid.JGridQty end,JCurrentOutQty=0.0,JUseID=TStockIOBill.JInputrID,   " & _
                  "TStockIOBill.JChkrID,TStockIOBill.JSupClientID,TStockIOBill.JHandleID,TStockIOBill.JMemo   " & _
                  "from TStockIOBill   " & _
                  "left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID   " & _
                  "where year(JBillDate)=(select JPara from TSystemPara where JID=41006)   " & _
                  "and month(JBillDate)=(select JPara from TSystemPara where JID=41007)   " & _
                  "and TStockIOBill.JUseID>=0 and JBillType in (1103,1205)   " & _
                  "union all   " & _
                  "select TConstructionBill.JID,TConstructionBill.JBillDate,TConstructionBill.JBillCode,   " & _
                  "TConstructionBill.JBillType,TConstructionBill.JDeptID,TConstructionBill.JStockID,   " & _
                  "JSecondDeptID=0,JSecondStockID=0,TConstructionBill.JGoodsID,JBatchCode='',JExpirationDaten='',   " & _
                  "JCurrentInQty=case TConstructionBill.JBillType when 1110 then TConstructionBill.JStrucQty else 0.0 end,   " & _
                  "JCurrentOutQty=case TConstructionBill.JBillType when 1210 then TConstructionBill.JStrucQty else 0.0 end,   " & _
                  "TConstructionBill.JUseID,TConstructionBill.JChkrID,JSupClientID=0,   " & _
                  "TConstructionBill.JHandleID,TConstructionBill.JMemo   " & _
                  "from TConstructionBill   " & _
                  "where year(JBillDate)=(select JPara from TSystemPara where JID=41006)   " & _
                  "and month(JBillDate)=(select JPara from TSystemPara where JID=41007)   " & _
                  "and TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210)   " & _
                  "union all   " & _
                  "select TConstructionBill.JID,TConstructionBill.JBillDate,TConstructionBill.JBillCode,   " & _
                  "JBillType=case TConstructionBill.JBillType when 1110 then 1211 when 1210 then 1111 else 0 end,   " & _
                  "TStock.JDeptID,TConstructionGrid.JStockID,JSecondDeptID=0,JSecondStockID=0,   " & _
                  "TConstructionGrid.JGoodsID,JBatchCode='',JExpirationDaten='',   " & _
                  "JCurrentInQty=case TConstructionBill.JBillType when 1210 then TConstructionGrid.JGridQty else 0.0 end,   " & _
                  "JCurrentOutQty=case TConstructionBill.JBillType when 1110 then TConstructionGrid.JGridQty else 0.0 end,   " & _
                  "TConstructionBill.JUseID,TConstructionBill.JChkrID,JSupClientID=0,   " & _
                  "TConstructionBill.JHandleID,TConstructionGrid.JMemo   " & _
                  "from TConstructionGrid   " & _
                  "left outer join TConstructionBill on TConstructionGrid.JBillID=TConstructionBill.JID   " & _
                  "left outer join TStock on TStock.JID=TConstructionGrid.JStockID   " & _
                  "where year(JBillDate)=(select JPara from TSystemPara where JID=41006)   " & _
                  "and month(JBillDate)=(select JPara from TSystemPara where JID=41007)   " & _
                  "and TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210)   "
        PRunTransCmd(strSql)
        strSql = " insert into TUserFunc values (1,61909,35060) " & _
                 "insert into TUserFunc values (1,61909,35050) " & _
                 "insert into tusergroupfunc values (1,61909,35050) " & _
                 "insert into tusergroupfunc values (1,61909,35060) "
        PRunTransCmd(strSql)
        strSql = "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)   " & _
                   "select 61909,10,'JGoodsCode','货品编码','货品编码',25,1,1,4,0     " & _
                   "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)   " & _
                   "select 61909,20,'JGoodsName','货品名称','货品名称',50,1,1,1,0     " & _
                   "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)   " & _
                   "select 61909,30,'JModel','规格','规格',20,1,1,1,0     " & _
                   "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)   " & _
                   "select 61909,40,'JAuxAttName1','颜色','颜色',25,1,1,1,0     " & _
                   "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)   " & _
                   "select 61909,50,'JAuxAttName2','尺码','尺码',25,1,1,4,0    " & _
                   "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)   " & _
                   "select 61909,60,'JTotalSaleQty','销售总量','销售总量',25,1,1,7,0  "
        PRunTransCmd(strSql)

        strSql = "Create PROC CPosInfoForVer6           ( @sMachineCode VARCHAR(100) = '1',           " & _
                 "@sDateCon VARCHAR(300) ,         " & _
                 "@UserID VARCHAR(100)  )         " & _
                 "AS           " & _
                 "set nocount on             " & _
                 vbTab & "DECLARE @sBuildTable VARCHAR(200)            " & _
                 vbTab & "DECLARE @sSql VARCHAR (8000)           " & _
                 vbTab & "SET @sBuildTable = 'tmp1' + @sMachineCode + 'PosInfoForVer6'            " & _
                 vbTab & "           " & _
                 vbTab & "exec('           " & _
                 vbTab & "SELECT * INTO '+ @sBuildTable +'           " & _
                 vbTab & "FROM   (           " & _
                 vbTab & "           SELECT TPosGrid.JGoodsID,           " & _
                 vbTab & "                  TGoods.JGoodsCode,           " & _
                 vbTab & "                  TGoods.JGoodsName,           " & _
                 vbTab & "                   SUM( TPosGrid.JGridQty) AS JGridQty,           " & _
                 vbTab & "                  TPosGrid.JAuxAttID1,           " & _
                 vbTab & "                  TPosGrid.JAuxAttID2,           " & _
                 vbTab & "                  TStock.JDeptID           " & _
                 vbTab & "           FROM   TPosGrid           " & _
                 vbTab & "                  LEFT OUTER JOIN TPosBill           " & _
                 vbTab & "                       ON  TPosGrid.JBillID = TPosBill.JID           " & _
                 vbTab & "                  LEFT OUTER JOIN TGoods           " & _
                 vbTab & "                       ON  TPosGrid.JGoodsID = TGoods.JID           " & _
                 vbTab & "                  LEFT OUTER JOIN TStock           " & _
                 vbTab & "                       ON  TPosBill.JStockID = TStock.JID           " & _
                 vbTab & "           WHERE  TPosGrid. JBillID IN (SELECT jid           " & _
                 vbTab & "                                        FROM   TPosBill           " & _
                 vbTab & "                                        WHERE  JStockID IN (SELECT jbillid           " & _
                 vbTab & "                                            FROM   TPosBillhist           " & _
                 vbTab & "                                            WHERE  JStockID IN (SELECT jid  FROM   TStock           " & _
                 vbTab & "                                                                WHERE   JDeptID IN (SELECT   jdeptid  FROM  VUserDeptFunc   WHERE  JUserID = '+ @UserID +')) '+ @sDateCon+'))            " & _
                 "GROUP BY TPosGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TPosGrid.JAuxAttID1,TPosGrid.JAuxAttID2,TStock.JDeptID           " & _
                 vbTab & "           UNION ALL           " & _
                 vbTab & "           SELECT TPosGridhist.JGoodsID,           " & _
                 vbTab & "                  TGoods.JGoodsCode,           " & _
                 vbTab & "                  TGoods.JGoodsName,           " & _
                 vbTab & "                   SUM( TPosGridhist.JGridQty) AS JGridQty,           " & _
                 vbTab & "                  TPosGridhist.JAuxAttID1,           " & _
                 vbTab & "                  TPosGridhist.JAuxAttID2,           " & _
                 vbTab & "                  TStock.JDeptID           " & _
                 vbTab & "           FROM   TPosGridhist           " & _
                 vbTab & "                  LEFT OUTER JOIN TPosBillhist           " & _
                 vbTab & "                       ON  TPosGridhist.JBillID = TPosBillhist.JBillID           " & _
                 vbTab & "                  LEFT OUTER JOIN TGoods           " & _
                 vbTab & "                       ON  TPosGridhist.JGoodsID = TGoods.JID           " & _
                 vbTab & "                  LEFT OUTER JOIN TStock           " & _
                 vbTab & "                       ON  TPosBillhist.JStockID = TStock.JID           " & _
                 vbTab & "           WHERE  TPosGridhist. JBillID IN (SELECT jbillid           " & _
                 vbTab & "                                            FROM   TPosBillhist           " & _
                 vbTab & "                                            WHERE  JStockID IN (SELECT jid  FROM   TStock           " & _
                 vbTab & "                                                                WHERE   JDeptID IN (SELECT   jdeptid  FROM  VUserDeptFunc   WHERE  JUserID = '+ @UserID +')) '+ @sDateCon+')           " & _
                 "GROUP BY TPosGridhist.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TPosGridhist.JAuxAttID1,TPosGridhist.JAuxAttID2,TStock.JDeptID ) AS a')           " & _
                 "SET @sSql='Select JGoodsID,JGoodsCode,JGoodsName,JGridQty,JAuxAttID1,JAuxAttID2,JDeptID from '+ @sBuildTable +'  DROP TABLE '+ @sBuildTable +''               " & _
                 "EXEC (@sSql)   "
        PRunTransCmd(strSql)
        strSql = "insert into TUserFunc values (1,61926,35060)    " & _
                 "insert into TUserFunc values (1,61926,35050)    " & _
                 "insert into tusergroupfunc values (1,61926,35060)     " & _
                 "insert into tusergroupfunc values (1,61926,35050) "
        PRunTransCmd(strSql)
        strSql = " insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                 "select 61926,10,'JCardCode','会员卡号','会员卡号',35,1,1,1,0           " & _
                 "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                 "select 61926,20,'JCardName','姓名','姓名',20,1,1,4,0           " & _
                 "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                 "select 61926,30,'JDeptName','所属机构','所属机构',20,1,1,4,0            " & _
                 "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                 "select 61926,40,'JClassName','所属分类','所属分类',20,1,1,4,0          " & _
                 "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                 "select 61926,50,'JCurrentInQty','本期增加','本期增加',20,1,1,7,0          " & _
                 "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                 "select 61926,60,'JCurrentOutQty','本期减少','本期减少',20,1,1,7,0  "
        PRunTransCmd(strSql)
        strSql = "insert into TUserFunc values (1,61927,35060)    " & _
                 "insert into TUserFunc values (1,61927,35050)    " & _
                 "insert into tusergroupfunc values (1,61927,35060)    " & _
                 "insert into tusergroupfunc values (1,61927,35050) "
        PRunTransCmd(strSql)
        strSql = " insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                 "select 61927,10,'JCardCode','会员卡号','会员卡号',35,1,1,1,0           " & _
                 "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                 "select 61927,20,'JCardName','姓名','姓名',20,1,1,4,0           " & _
                 "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                 "select 61927,30,'JDeptName','所属机构','所属机构',20,1,1,4,0            " & _
                 "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                 "select 61927,40,'JClassName','所属分类','所属分类',20,1,1,4,0          " & _
                 "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                 "select 61927,50,'JCurrentInAmt','本期增加','本期增加',20,1,1,7,0          " & _
                 "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                 "select 61927,60,'JCurrentOutAmt','本期减少','本期减少',20,1,1,7,0  "
        PRunTransCmd(strSql)

        strSql = "alter VIEW VMemberCardValueIOList AS  " & _
                 "SELECT IOList.*,JDeptCode=isnull(d.JClassCode,''),JDeptName=isnull(d.JClassName,''), " & _
                 "JCardCode=isnull(m.JEmpCode,''),JCardName=isnull(m.JEmpName,''),JCardClassID , " & _
                 "JCardClassName=isnull(c.JClassName,''),JEmpCode=ISNULL(e.JEmpCode,''), JEmpName=ISNULL(e.JEmpName,''),JUserCode=ISNULL(u.JUserCode,''),JUserName=ISNULL(u.JUserName,'')" & vbTab & " " & _
                 "FROM " & vbTab & " " & _
                 "(" & vbTab & _
                 "SELECT JID,JBillCode,JBillDate,JDeptID,JBillType,JMemberCardID=JSaveCardID,JCurrentInAmt=JBillAmt,JCurrentOutAmt=0.0, " & vbTab & _
                 "JHandleID,JInputrID,JMemo,JSummary ='充值'  " & vbTab & _
                 "FROM TSaveBill WHERE  JCardType = 2 AND JUseID >=0     " & _
                 "UNION ALL  " & vbTab & _
                 "SELECT b.JID,JBillCode=cast(JSequenceID AS varchar(20)),JBillDate,JDeptID,JBillType=1207,JMemberCardID=JSaveCardID,JCurrentInAmt=0.0, " & vbTab & _
                 "JCurrentOutAmt=JCollectAmt,JHandleID,JInputrID,JMemo,JSummary ='消费'  " & vbTab & _
                 "from TPosCollectGrid g " & vbTab & _
                 "LEFT OUTER JOIN TPosBill b ON b.JID=g.JBillID " & vbTab & _
                 "LEFT OUTER JOIN TStock  ON b.JStockID=TStock.JID   " & vbTab & _
                 "WHERE JSettlementID = (SELECT JID FROM TPosSettlement WHERE JMarkID = 5)     " & _
                 "UNION ALL  " & vbTab & _
                 "SELECT JID=b.JBillID,JBillCode=cast(JSequenceID AS varchar(20)),JBillDate,JDeptID,JBillType=1207,JMemberCardID=JSaveCardID,JCurrentInAmt=0.0, " & vbTab & _
                 "JCurrentOutAmt=JCollectAmt,JHandleID,JInputrID,JMemo,JSummary ='消费'  " & vbTab & _
                 "from TPosCollectGridHist g " & vbTab & _
                 "LEFT OUTER JOIN TPosBillHist b ON b.JBillID=g.JBillID " & vbTab & _
                 "LEFT OUTER JOIN TStock  ON b.JStockID=TStock.JID   " & vbTab & _
                 "WHERE JSettlementID = (SELECT JID FROM TPosSettlement WHERE JMarkID = 5)     " & _
                 "UNION ALL " & vbTab & _
                 "SELECT JID,JBillCode='',JBillDate,JDeptID,JBillType,JMemberCardID=JCustomID,JCurrentInAmt=0.0,JCurrentOutAmt=JConsumeAmt, " & vbTab & _
                 "JHandleID=0,JInputrID,JMemo,JSummary ='消费'  " & vbTab & _
                 "FROM TMemberConsumeBill WHERE  JCardType = 0 AND JPayType=0" & vbTab & "     " & _
                 "UNION ALL " & vbTab & _
                 "SELECT JID,JBillCode,JBillDate,JDeptID=0,JBillType=0,JMemberCardID,JCurrentInAmt=JSaveValue,JCurrentOutAmt=0.0, " & vbTab & _
                 "JHandleID=0,JInputrID,JMemo,JSummary ='积分转储值额'  " & vbTab & _
                 "FROM TIntegralToSaveValueBill  " & _
                 ") AS IOList " & vbTab & _
                 " LEFT OUTER JOIN TDepartment d ON IOList.JDeptID=d.JID " & _
                 "LEFT OUTER JOIN TMemberCard m ON IOList.JMemberCardID=m.JID " & _
                 "LEFT OUTER JOIN TMemberCardClass c ON m.JCardClassID=c.JID " & _
                 "LEFT OUTER JOIN TEmployee e ON IOList.JHandleID=e.JID " & _
                 "LEFT OUTER JOIN TUser u ON IOList.JInputrID=u.JID "
        PRunTransCmd(strSql)

        strSql = "alter PROC CCostPriceToTable   " & _
                  "@DeptID VARCHAR(20)='0'           " & _
                  "AS             " & _
                  "DECLARE @sCon VARCHAR(1000)              " & _
                  "IF @DeptID='0'                 " & _
                  "SET @sCon=''               " & _
                  "ELSE             " & _
                  vbTab & " SET @sCon=' AND jdeptid='+@DeptID" & vbTab & "           " & _
                  "DELETE TCurCostPrice            " & _
                  vbTab & " INSERT INTO TCurCostPrice           " & _
                  "EXEC('SELECT JYear,JMonth,JIndieDeptID,jdeptid,JGoodsID,JCostPrice FROM VCurCostPrice WHERE JCostPrice<>0 '+ @sCon) "
        PRunTransCmd(strSql)

        strSql = "Create PROC CReSetCostPrice            " & _
                  "@NewPrice VARCHAR(20),           " & _
                  "@DeptID VARCHAR(20),         " & _
                  "@Date  VARCHAR(30),         " & _
                  "@PriceDeptID VARCHAR(20),         " & _
                  "@BillType VARCHAR(20)           " & _
                  "AS            " & _
                  "BEGIN           " & _
                  vbTab & "DECLARE @sql VARCHAR(8000)           " & _
                  vbTab & "IF @NewPrice <>''           " & _
                  vbTab & "  BEGIN            " & _
                  vbTab & "      set @sql= '           " & _
                  vbTab & "  " & vbTab & "  UPDATE TStockIOGrid                      " & _
                  "SET    JCostPrice = '+ @NewPrice +'                      " & _
                  "FROM   TStockIOGrid                      " & _
                  "LEFT OUTER JOIN TGoods                       " & _
                  "ON  JGoodsID = TGoods.JID                       " & _
                  "WHERE  TStockIOGrid.jbillid IN (SELECT jid                                                          " & _
                  "FROM   TStockIOBill                                                          " & _
                  "WHERE  TStockIOBill.JDeptID ='+@DeptID+'                                                                " & _
                  "AND TStockIOBill.JBillType ='+@BillType+' AND TStockIOBill.JPurchSaleMethod=5002 and JUseID>=0 and year(JBillDate)*100+month(JBillDate)='+@Date+')'                                                                                                                                    " & _
                  "exec sp_sqlexec @sql                                     " & _
                  vbTab & "           " & _
                  vbTab & "   END           " & _
                  vbTab & "ELSE           " & _
                  vbTab & "   BEGIN           " & _
                  vbTab & "    EXEC CCostPriceToTable @PriceDeptID         " & _
                  vbTab & "   " & vbTab & "SET @sql='           " & _
                  vbTab & vbTab & "  UPDATE TStockIOGrid                     " & _
                  "SET    TStockIOGrid.JCostPrice = TCurCostPrice.JCostPrice                      " & _
                  "FROM   TStockIOGrid                      " & _
                  "LEFT OUTER JOIN TCurCostPrice                       " & _
                  "ON  TStockIOGrid.JGoodsID = TCurCostPrice.JGoodsID                         " & _
                  "WHERE  TStockIOGrid.jbillid IN (SELECT jid                                                          " & _
                  "FROM   TStockIOBill                                                          " & _
                  "WHERE  TStockIOBill.JDeptID ='+@DeptID+'                                                                " & _
                  "AND TStockIOBill.JBillType ='+@BillType+' AND TStockIOBill.JPurchSaleMethod=5002 and JUseID>=0 and year(JBillDate)*100+month(JBillDate)='+@Date+')'                                                                  " & _
                  "exec sp_sqlexec @sql             " & _
                  vbTab & "   END           " & _
                  "END "
        PRunTransCmd(strSql)


        strSql = " insert into TUserFunc values (1,20048,35010) " & _
                  "insert into tusergroupfunc values (1,20048,35010) "
        PRunTransCmd(strSql)

        strSql = "ALTER VIEW VCurPosBillList       " & _
                  "AS  SELECT TmpCurPosBillList.JID,        " & _
                  "TmpCurPosBillList.JBillDate,        " & _
                  "JBillCode = TmpCurPosBillList.JSequenceID,        " & _
                  "TStock.JDeptID,        " & _
                  "TmpCurPosBillList.JStockID,        " & _
                  "JStockCode = TStock.JClassCode,        " & _
                  "JStockName = TStock.JClassName,        " & _
                  "TmpCurPosBillList.JMachineID,        " & _
                  "TGoods.JClassID,        " & _
                  "TmpCurPosBillList.JGoodsID,        " & _
                  "TGoods.JGoodsCode,        " & _
                  "TGoods.JGoodsName,        " & _
                  "TGoods.JModel,        " & _
                  "TGoods.JUnit,        " & _
                  "TGoods.JSeasonID,        " & _
                  "TGoods.JBrandID,        " & _
                  "TGoods.JSex,        " & _
                  "TGoods.JPlace,        " & _
                  "TmpCurPosBillList.JAuxAttID1,        " & _
                  "TmpCurPosBillList.JAuxAttID2,        " & _
                  "TGoods.JPointSalePrice,        " & _
                  "JGridQty,        " & _
                  "JGridPrice = CASE JGridQty                               " & _
                  "WHEN 0 THEN 0                               " & _
                  "ELSE                                    " & _
                  "round(TmpCurPosBillList.JGridAmt /TmpCurPosBillList.JGridQty,6)                     " & _
                  "END,        " & _
                  "JGridAmt = CASE TmpCurPosBillList.JGridQty                        " & _
                  "WHEN 0 THEN 0.0                        " & _
                  "ELSE TmpCurPosBillList.JGridAmt                   " & _
                  "END,        " & _
                  "TmpCurPosBillList.JInputrID,        " & _
                  "TmpCurPosBillList.JCustomID,        " & _
                  "TmpCurPosBillList.JHandleID,        " & _
                  "JSupplierID = TGoods.JSupClientID,        " & _
                  "TGoods.JSupplyType,        " & _
                  "TmpCurPosBillList.JTaxRate,        " & _
                  "TmpCurPosBillList.JGridType,        " & _
                  "TGoods.JMainProductsMark " & _
                  "FROM   (            " & _
                  "SELECT TPosBill.JID,                   " & _
                  "TPosBill.JBillDate,                   " & _
                  "TPosBill.JSequenceID,                   " & _
                  "TPosBill.JStockID,                   " & _
                  "TPosBill.JMachineID,                   " & _
                  "TPosBill.JInputrID,                   " & _
                  "TPosBill.JCustomID,                   " & _
                  "TPosBill.JHandleID,                   " & _
                  "TPosBill.JMemo,                   " & _
                  "TPosGrid.JGoodsID,                   " & _
                  "TPosGrid.JAuxAttID1,                   " & _
                  "TPosGrid.JAuxAttID2,                   " & _
                  "TPosGrid.JMultiUnitID,                   " & _
                  "TPosGrid.JPointSalePrice,                   " & _
                  "JGridQty = CASE                                    " & _
                  "WHEN tposgrid.jtransrate = 0 THEN TPosGrid.JGridQty                                   " & _
                  "ELSE TPosGrid.JGridQty *                                                                                " & _
                  "tposgrid.jtransrate                              " & _
                  "END,                   " & _
                  "TPosGrid.JGridAmt,                   " & _
                  "TPosGrid.JTaxRate,                   " & _
                  "TPosBill.JGridType            " & _
                  "FROM   TPosBill                   " & _
                  "LEFT OUTER JOIN TPosGrid                        " & _
                  "ON  TPosGrid.JBillID = TPosBill.JID            " & _
                  "WHERE  YEAR(TPosBill.JBillDate) = (                       " & _
                  "SELECT JPara                       " & _
                  "FROM   TSystemPara                       " & _
                  "WHERE  JID = 41006                   " & _
                  ")                   " & _
                  "AND MONTH(TPosBill.JBillDate) = (                           " & _
                  "SELECT JPara                           " & _
                  "FROM   TSystemPara                           " & _
                  "WHERE  JID = 41007                       " & _
                  ")             " & _
                  "UNION ALL                " & _
                  "SELECT JID = TPosBillHist.JBillID,                   " & _
                  "TPosBillHist.JBillDate,                   " & _
                  "TPosBillHist.JSequenceID,                   " & _
                  "TPosBillHist.JStockID,                   " & _
                  "TPosBillHist.JMachineID,                   " & _
                  "TPosBillHist.JInputrID,                   " & _
                  "TPosBillHist.JCustomID,                   " & _
                  "TPosBillHist.JHandleID,                   " & _
                  "TPosBillHist.JMemo,                   " & _
                  "TPosGridHist.JGoodsID,                   " & _
                  "TPosGridHist.JAuxAttID1,                   " & _
                  "TPosGridHist.JAuxAttID2,                   " & _
                  "TPosGridHist.JMultiUnitID,                   " & _
                  "TPosGridHist.JPointSalePrice,                   " & _
                  "JGridQty = CASE                                    " & _
                  "WHEN TPosGridHist.jtransrate = 0 THEN                                         " & _
                  "TPosGridHist.JGridQty                                   " & _
                  "ELSE TPosGridHist.JGridQty *                                                                                " & _
                  "TPosGridHist.jtransrate                              " & _
                  "END,                   " & _
                  "TPosGridHist.JGridAmt,                   " & _
                  "TPosGridHist.JTaxRate,                   " & _
                  "TPosBillHist.JGridType            " & _
                  "FROM   TPosBillHist                   " & _
                  "LEFT OUTER JOIN TPosGridHist                        " & _
                  "ON  TPosGridHist.JBillID = TPosBillHist.JBillID            " & _
                  "WHERE  YEAR(TPosBillHist.JBillDate) = (                       " & _
                  "SELECT JPara                       " & _
                  "FROM   TSystemPara                       " & _
                  "WHERE  JID = 41006                   " & _
                  ")                   " & _
                  "AND MONTH(TPosBillHist.JBillDate) = (                           " & _
                  "SELECT JPara                           " & _
                  "FROM   TSystemPara                           " & _
                  "WHERE  JID = 41007                       " & _
                  ")        " & _
                  ") AS TmpCurPosBillList        " & _
                  "LEFT OUTER JOIN TStock             " & _
                  "ON  TStock.JID = TmpCurPosBillList.JStockID        " & _
                  "LEFT OUTER JOIN TGoods             " & _
                  "ON  TGoods.JID = TmpCurPosBillList.JGoodsID        " & _
                  "LEFT OUTER JOIN TMultiUnit             " & _
                  "ON  TMultiUnit.JID = TmpCurPosBillList.JMultiUnitID             " & _
                  "AND TMultiUnit.JGoodsID = TmpCurPosBillList.JGoodsID "
        PRunTransCmd(strSql)

        strSql = "CREATE TABLE TUnitBankDaily (JID int IDENTITY(1,1), JDeptID INT DEFAULT 0, JBankID INT DEFAULT 0, JBillDate SMALLDATETIME, JBillTypeStr VARCHAR(50) DEFAULT '', JMemo VARCHAR(60) DEFAULT '', JSettlementID INT DEFAULT 0, JSheetNumber VARCHAR(30), JHanderID INT DEFAULT 0, JDebitAmt DECIMAL(18,4),  JCreditAmt DECIMAL(18,4), JSettlementDate VARCHAR(30),  JloadType int default 0,  JMarkID INT DEFAULT 0,  JContrastID INT DEFAULT 0, PRIMARY KEY (JID) ) "
        PRunTransCmd(strSql)
        strSql = "CREATE TABLE TBankStatement (JID int IDENTITY(1,1), JDeptID INT DEFAULT 0, JBankID INT DEFAULT 0, JBillDate SMALLDATETIME, JSettlementID INT DEFAULT 0,JSettlementDate VARCHAR(30), JMemo VARCHAR(60),JHanderID int default 0, JSheetNumber VARCHAR(30), JDebitAmt DECIMAL(18,4),  JCreditAmt DECIMAL(18,4),  JloadType int default 0,  JMarkID INT DEFAULT 0, PRIMARY KEY (JID) ) "
        PRunTransCmd(strSql)
        strSql = "CREATE TABLE TCasherSettleResult (JID int IDENTITY(1,1), JDeptID INT DEFAULT 0, JBankID INT DEFAULT 0, JCasherSettleDaten DATETIME, JCasherSettleAmt DECIMAL(18,4) DEFAULT 0, JBankSettleDaten DATETIME,JBankSettleAmt DECIMAL(18,4) DEFAULT 0, JAccountSettleDaten  DATETIME, JAccountSettleAmt DECIMAL(18,4) DEFAULT 0, JInitID INT DEFAULT 0,PRIMARY KEY (JID) ) "
        PRunTransCmd(strSql)

        strSql = " insert into TUserFunc values (1,11792,35010)  " & _
                 "insert into tusergroupfunc values (1,11792,35010) "
        PRunTransCmd(strSql)

        strSql = "  insert into TUserFunc values (1,11786,35010)   " & _
                 "insert into tusergroupfunc values (1,11786,35010) "
        PRunTransCmd(strSql)
        strSql = "  insert into TUserFunc values (1,11787,35010)  " & _
                 "insert into tusergroupfunc values (1,11787,35010) "
        PRunTransCmd(strSql)

        strSql = " insert into TUserFunc values (1,11789,35010)   " & _
                 "insert into tusergroupfunc values (1,11789,35010) "
        PRunTransCmd(strSql)
        strSql = "  insert into TUserFunc values (1,11790,35010)   " & _
                 "insert into tusergroupfunc values (1,11790,35010) "
        PRunTransCmd(strSql)
        strSql = "  insert into TUserFunc values (1,11791,35010)   " & _
                 "insert into tusergroupfunc values (1,11791,35010) "
        PRunTransCmd(strSql)

        strSql = "insert into TUserFunc values (1,11794,35010)  " & _
                "insert into tusergroupfunc values (1,11794,35010) "
        PRunTransCmd(strSql)

        strSql = "create VIEW VUnitBankDaily AS " & _
                  "SELECT TUnitBankDaily.JBillDate, TUnitBankDaily.JMemo, TUnitBankDaily.JSheetNumber, TUnitBankDaily.JBilltypestr, TUnitBankDaily.JDebitAmt, " & _
                  "TUnitBankDaily.JCreditAmt, TBank.JBankCode,    " & _
                "JSettlementName=isnull(TSettlement.JClassName,''),     " & _
                "JHanderName=CASE WHEN JHanderID=0 THEN ''ELSE TEmployee.JEmpName END,        " & _
                "TUnitBankDaily.JDeptID,        " & _
                "TUnitBankDaily.JHanderID,        " & _
                "TUnitBankDaily.JSettlementDate,        " & _
                "TUnitBankDaily.JBankID,        " & _
                "TUnitBankDaily.JSettlementID,        " & _
                "JDate=CONVERT(VARCHAR(10) ,DATEPART(year, JBillDate))+'-'+ CONVERT(VARCHAR(10) ,DATEPART (MONTH, JBillDate))+'-'+ CONVERT(VARCHAR(10) ,DATEPART(DAY, JBillDate)),        " & _
                "TUnitBankDaily.JID,            " & _
                "TUnitBankDaily .JMarkID,            " & _
                "TUnitBankDaily .JloadType,            " & _
                "TUnitBankDaily. JContrastID " & _
                "FROM   TDepartment        " & _
                "INNER JOIN TUnitBankDaily             " & _
                "ON  TDepartment.JID = TUnitBankDaily.JDeptID        " & _
                "LEFT OUTER JOIN TSettlement             " & _
                "ON  TUnitBankDaily.JSettlementID = TSettlement.JID        " & _
                "INNER JOIN TBank             " & _
                "ON  TUnitBankDaily.JBankID = TBank.JID        " & _
                "LEFT OUTER JOIN TEmployee             " & _
                "ON  TUnitBankDaily.JHanderID = TEmployee.JID "
        PRunTransCmd(strSql)


        strSql = "       insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                  "select 11787,10,'JBillDate','日期','日期',25,1,1,4,0           " & _
                  "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                  "select 11787,20,'JMemo','摘要','摘要',50,1,1,1,0           " & _
                  "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                  "select 11787,30,'JBillTypeStr','凭证字号','凭证字号',20,1,1,1,0            " & _
                  "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                  "select 11787,40,'JBankCode','银行科目','银行科目',20,1,1,4,0             " & _
                  "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                  "select 11787,50,'JSheetNumber','票据号','票据号',25,1,1,1,0             " & _
                  "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                  "select 11787,60,'JSettlementName','结算方式','结算方式',20,1,1,4,0             " & _
                  "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                  "select 11787,61,'JHanderName','经手人','经手人',25,1,1,4,0             " & _
                  "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                  "select 11787,70,'JDebitAmt','借方金额','借方金额',25,1,1,7,0             " & _
                  "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                  "select 11787,80,'JCreditAmt','贷方金额','贷方金额',20,1,1,7,0     "
        PRunTransCmd(strSql)

        strSql = "       insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                  "select 11785,10,'JBillDate','日期','日期',25,1,1,4,0             " & _
                  "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                  "select 11785,20,'JMemo','摘要','摘要',50,1,1,1,0             " & _
                  "insert TBodyCol  (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                  "select 11785,30,'JBillTypeStr','凭证字号','凭证字号',20,1,1,1,0             " & _
                  "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                  "select 11785,40,'JSheetNumber','票据号','票据号',25,1,1,1,0             " & _
                  "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                  "select 11785,50,'JHanderName','经手人','经手人',25,1,1,4,0             " & _
                  "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                  "select 11785,60,'JDebitAmt','借方金额','借方金额',25,1,1,7,0             " & _
                  "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                  "select 11785,70,'JCreditAmt','贷方金额','贷方金额',20,1,1,7,0     "
        PRunTransCmd(strSql)

        strSql = " insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                          "select 11789,10,'JBillDate','日期','日期',25,1,1,4,0             " & _
                          "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                          "select 11789,20,'JMemo','摘要','摘要',50,1,1,1,0             " & _
                          "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                          "select 11789,21,'JBankName','银行账户','银行账户',25,1,1,1,0             " & _
                          "insert TBodyCol(JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                          "select 11789,30,'JSettlementName','结算方式','结算方式',20,1,1,4,0             " & _
                          "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                          "select 11789,40,'JSheetNumber','结算号','结算号',25,1,1,1,0                " & _
                          "INSERT TBODYCOL (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                          "select 11789,50,'JDebitAmt','借方金额','借方金额',25,1,1,7,0             " & _
                          "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                          "select 11789,60,'JCreditAmt','贷方金额','贷方金额',20,1,1,7,0     "
        PRunTransCmd(strSql)

        strSql = " insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
           "select 11793,10,'JBillDate','日期','日期',25,1,1,4,0             " & _
           "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
           "select 11793,20,'JMemo','摘要','摘要',50,1,1,1,0             " & _
           "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
           "select 11793,30,'JSheetNumber','结算号','结算号',25,1,1,1,0                " & _
           "INSERT TBODYCOL (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
           "select 11793,40,'JDebitAmt','借方金额','借方金额',25,1,1,7,0             " & _
           "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
           "select 11793,50,'JCreditAmt','贷方金额','贷方金额',20,1,1,7,0     "
        PRunTransCmd(strSql)

        strSql = "        insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                       "select 11792,20,'JBankName','账户名','账户名',40,1,1,1,0             " & _
                       "insert TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith)           " & _
                       "select 11792,30,'JCasherSettleAmt','期初','期初',40,1,1,7,0     "
        PRunTransCmd(strSql)

        strSql = "create VIEW VBankStatement AS  " & _
        "SELECT TBankStatement.JBillDate,        " & _
        "TBankStatement.JMemo,        " & _
        "TBankStatement.JSheetNumber,        " & _
        "TBankStatement.JDebitAmt,        " & _
        "TBankStatement.JCreditAmt,         " & _
        "TSettlement.JClassName AS JSettlementName,        " & _
        "TBank.JBankName,         " & _
        "JDate=CONVERT(VARCHAR(10) ,DATEPART(year, JBillDate))+'-'+ CONVERT(VARCHAR(10) ,DATEPART(MONTH,JBillDate))+'-'+ CONVERT(VARCHAR(10) ,DATEPART(DAY, JBillDate)),         " & _
        "JHanderName=CASE WHEN JHanderID=0 THEN ''ELSE TEmployee.JEmpName END,        " & _
        "TBankStatement.JDeptID,        " & _
        "TBankStatement.JBankID,        " & _
        "TBankStatement.JSettlementID,        " & _
        "TBankStatement.JHanderID,        " & _
        "TBankStatement.JSettlementDate,        " & _
        "TBankStatement.JMarkID,        " & _
        "TBankStatement.JloadType,        " & _
        "TBankStatement.JID " & _
        "FROM   TBankStatement       " & _
        "left OUTER JOIN TDepartment             " & _
        "ON  TBankStatement.JDeptID = TDepartment.JID        " & _
        "left OUTER JOIN TSettlement             " & _
        "ON  TBankStatement.JSettlementID = TSettlement.JID       " & _
        "left OUTER JOIN TBank             " & _
        "ON  TBankStatement.JBankID = TBank.JID        " & _
        "left OUTER JOIN TEmployee             " & _
        "ON  TBankStatement.JHanderID = TEmployee.JID "
        PRunTransCmd(strSql)

        strSql = "create VIEW VCasherSettleResult AS  " & _
            "SELECT TCasherSettleResult.JID,        " & _
            "TCasherSettleResult.JDeptID,        " & _
            "TCasherSettleResult.JBankID,        " & _
            "TCasherSettleResult.JInitID,        " & _
            "TBank.JBankName,JCasherSettleDaten,JAccountSettleDaten,JAccountSettleAmt,             " & _
            "TCasherSettleResult.JCasherSettleAmt,        " & _
            "TCasherSettleResult.JBankSettleAmt,          " & _
            "JDate= CASE WHEN TCasherSettleResult.JCasherSettleDaten<>'' THEN TCasherSettleResult.JCasherSettleDaten         " & _
            "WHEN TCasherSettleResult.JBanksettleDaten<>'' THEN  TCasherSettleResult.JBanksettleDaten END,        " & _
            "TCasherSettleResult.JBanksettleDaten  " & _
            "FROM   TCasherSettleResult        " & _
            "INNER JOIN TDepartment             " & _
            "ON  TCasherSettleResult.JDeptID = TDepartment.JID        " & _
            "INNER JOIN TBank             " & _
            "ON  TCasherSettleResult.JBankID = TBank.JID " & _
            "WHERE TCasherSettleResult.JInitID=1 "
        PRunTransCmd(strSql)

        strSql = "create VIEW VContrastBankDaily as " & _
           "SELECT JBillDate,        " & _
           "JBillTypeStr,        " & _
           "JSheetNumber,        " & _
           "JDCName=CASE WHEN VUnitBankDaily.JDebitAmt <> 0 THEN '借'                    " & _
           "WHEN VUnitBankDaily.JCreditAmt <> 0 THEN '贷'                    " & _
           "ELSE '平'                    " & _
           "END ,               " & _
           "JAmt = CASE WHEN VUnitBankDaily.JDebitAmt <> 0 THEN abs(VUnitBankDaily.JDebitAmt)                    " & _
           "WHEN VUnitBankDaily.JCreditAmt <> 0 THEN abs(VUnitBankDaily.JCreditAmt)                    " & _
           "ELSE 0               " & _
           "END,        " & _
           "JMarkStr=CASE WHEN VUnitBankDaily.JMarkID =1 THEN '○'                    " & _
           "WHEN VUnitBankDaily.JMarkID=2 THEN '√'                    " & _
           "ELSE ''               " & _
           "END,          " & _
           "JSettlementName,        " & _
           "JMemo,        " & _
           "JMarkID,        " & _
           "JDeptID,        " & _
           "JBankID,        " & _
           "JSettlementID ,        " & _
           "JContrastID,        " & _
           "JID " & _
           "FROM   VUnitBankDaily  "
        PRunTransCmd(strSql)

        strSql = "create VIEW VContrastBankStatement AS  " & _
           "SELECT JBillDate,        " & _
           "JSheetNumber,        " & _
           "JDCName=CASE WHEN VBankStatement.JDebitAmt <> 0 THEN '借'                    " & _
           "WHEN VBankStatement.JCreditAmt <> 0 THEN '贷'                   " & _
           "ELSE '平'                   " & _
           "END ,       " & _
           "JAmt = CASE                     " & _
           "WHEN VBankStatement.JDebitAmt <> 0 THEN abs(VBankStatement.JDebitAmt)                    " & _
           "WHEN VBankStatement.JCreditAmt <> 0 THEN abs(VBankStatement.JCreditAmt)                    " & _
           "ELSE 0               " & _
           "END,         " & _
           "JMarkStr=CASE WHEN VBankStatement.JMarkID =1 THEN '○'                    " & _
           "WHEN VBankStatement.JMarkID=2 THEN '√'                    " & _
           "ELSE ''               " & _
           "END,               " & _
           "JSettlementName,               " & _
           "JMemo,               " & _
           "JSettlementID ,               " & _
           "JID,               " & _
           "JDeptID,               " & _
           "JBankID,               " & _
           "JMarkID " & _
           "FROM   VBankStatement "
        PRunTransCmd(strSql)

        strSql = "INSERT INTO TopBottom VALUES(11787,0,'出纳日记账','出 纳 日 记 账',170,12,1,1,'JAccName' ) " & _
                "INSERT INTO TopBottom VALUES(11787,10,'打印日期','打 印 日 期：',170,20,1,1,'JPrintTime' ) " & _
                "INSERT INTO TopBottom VALUES(11789,0,'银行对账单','银 行 对 账 单',170,12,1,1,'JAccName' ) " & _
                "INSERT INTO TopBottom VALUES(11789,10,'打印日期','打 印 日 期：',170,20,1,1,'JPrintTime' ) "
        PRunTransCmd(strSql)

        strSql = " ALTER VIEW VGoodsIOSList   " & _
                 "AS    " & _
                 "SELECT TGoodsIOSList.JID,         " & _
                 "TGoodsIOSList.JBillDate,         " & _
                 "TGoodsIOSList.JBillCode,         " & _
                 "TGoodsIOSList.JBillType,         " & _
                 "TStock.JDeptID,         " & _
                 "TGoodsIOSList.JStockID,         " & _
                 "TGoods.JClassID,         " & _
                 "TGoodsIOSList.JGoodsID,         " & _
                 "TGoods.JGoodsCode,         " & _
                 "TGoods.JGoodsName,         " & _
                 "JColorName = ISNULL(TGoods.JGoodsAttribute, ''),         " & _
                 "TGoods.JModel,         " & _
                 "TGoods.JUnit,         " & _
                 "TGoodsIOSList.JCurrentInQty,         " & _
                 "TGoodsIOSList.JCurrentInPrice,         " & _
                 "TGoodsIOSList.JCurrentInAmt,         " & _
                 "TGoodsIOSList.JCurrentOutQty,         " & _
                 "TGoodsIOSList.JCurrentOutPrice,         " & _
                 "TGoodsIOSList.JCurrentOutAmt,         " & _
                 "TGoodsIOSList.JUseID,         " & _
                 "TGoodsIOSList.JChkrID,         " & _
                 "TGoodsIOSList.JSupClientID,         " & _
                 "JMemo = TGoodsIOSList.JMemo,         " & _
                 "TGoodsIOSList.JOperType,         " & _
                 "TGoods.JNoUse,         " & _
                 "JSummary = '[' + CASE TGoodsIOSList.JBillType                               " & _
                 "WHEN 1207 THEN '零售单据'                               " & _
                 "WHEN 1107 THEN '转仓单'                               " & _
                 "WHEN 1116 THEN '变价调拨单'                               " & _
                 "WHEN 1111 THEN '拆卸单'                               " & _
                 "WHEN 1211 THEN '组装单'                               " & _
                 "ELSE TBillInfo.JName                          " & _
                 "END + ']'         " & _
                 "+ CASE                 " & _
                 "WHEN TGoodsIOSList.JBillType IN (1101, 1102, 1299, 1108, 1201, 1202,1199, 1208) THEN CASE TGoodsIOSList.JSupClientID      " & _
                 "WHEN 0 THEN ''      " & _
                 "ELSE '[' +      " & _
                 "TSupClient.JSupClientName    + ']'   " & _
                 "END                " & _
                 "WHEN TGoodsIOSList.JBillType IN (1106, 1206) THEN CASE TGoodsIOSList.JSupClientID                                                                       " & _
                 "WHEN 0 THEN ''                                                                       " & _
                 "ELSE '[' + TDepartment.JClassName + ']'                                                                  " & _
                 "END                " & _
                 "WHEN TGoodsIOSList.JBillType = 1103 THEN CASE TGoodsIOSList.JSecondDeptID                                                              " & _
                 "WHEN 0 THEN ''                                                              " & _
                 "ELSE '[从' + TSecondDept.JClassName + '调入]'                                                         " & _
                 "END                " & _
                 "WHEN TGoodsIOSList.JBillType = 1203 THEN CASE TGoodsIOSList.JSecondDeptID                                                              " & _
                 "WHEN 0 THEN ''                                                              " & _
                 "ELSE '[调出到' + TSecondDept.JClassName + ']'                                                         " & _
                 "END                " & _
                 "WHEN TGoodsIOSList.JBillType IN (1107, 1116) THEN '[从' + TSecondStock.JClassName + '转入' + TStock.JClassName                     " & _
                 "+ ']'                " & _
                 "WHEN TGoodsIOSList.JBillType = 1205 THEN '[从' + TStock.JClassName + '转入' + TSecondStock.JClassName +                      " & _
                 "']'                " & _
                 "ELSE ''           " & _
                 "END + CASE TGoodsIOSList.JHandleID                      " & _
                 "WHEN 0 THEN ''                      " & _
                 "ELSE '[' + TEmployee.JEmpName + ']'                 " & _
                 "END         + TGoodsIOSList.JMemo   " & _
                 "FROM   (             " & _
                 "SELECT TStockIOBill.JID,                    " & _
                 "TStockIOBill.JBillDate,                    " & _
                 "TStockIOBill.JBillCode,                    " & _
                 "TStockIOBill.JBillType,                    " & _
                 "JDeptID= case when jbilltype=1401 then tstock.jdeptid else TStockIOBill.JDeptID end ,                    " & _
                 "JStockID = CASE                                     " & _
                 "WHEN JBillType = 1401 THEN JGridStockID                                    " & _
                 "ELSE TStockIOBill.JStockID                               " & _
                 "END,                    " & _
                 "TStockIOBill.JSecondDeptID,                    " & _
                 "JSecondStockID = TStockIOBill.JMoveInStockID,                    " & _
                 "TStockIOGrid.JGoodsID,                    " & _
                 "JCurrentInQty = CASE                                          " & _
                 "WHEN TStockIOBill.JBillType IN (1102, 1104,1108, 1101, 1299, 1106) THEN                                               " & _
                 "TStockIOGrid.JGridQty                                         " & _
                 "ELSE 0.0                                    " & _
                 "END,                    " & _
                 "JCurrentInPrice = CASE                                            " & _
                 "WHEN TStockIOBill.JBillType IN (1102, 1104,1108, 1101, 1299, 1106) THEN                                                 " & _
                 "TStockIOGrid.JGridPrice / (1 + TStockIOGrid.JTaxRate) * TStockIOGrid.JDiscRate                                                 " & _
                 "+                                                " & _
                 "CASE TStockIOGrid.JGridQty                                                     " & _
                 "WHEN 0 THEN 0.0                                                     " & _
                 "ELSE TStockIOGrid.JSharedFeeAmt / TStockIOGrid.JGridQty                                                " & _
                 "END                                           " & _
                 "ELSE 0.0                                      " & _
                 "END,                    " & _
                 "JCurrentInAmt = CASE                                          " & _
                 "WHEN TStockIOBill.JBillType IN (1102, 1104, 1108, 1101, 1299, 1106, 1401) THEN                                               " & _
                 "ROUND(TStockIOGrid.JGridAmt / (1 +TStockIOGrid.JTaxRate), 2) + TStockIOGrid.JSharedFeeAmt                                         " & _
                 "ELSE 0.0                                    " & _
                 "END,                    " & _
                 "JCurrentOutQty = CASE                                           " & _
                 "WHEN TStockIOBill.JBillType IN (1202, 1203,1204, 1205, 1208, 1199, 1201, 1206, 1216) THEN                                                " & _
                 "TStockIOGrid.JGridQty                                          " & _
                 "ELSE 0.0                                     " & _
                 "END,                    " & _
                 "JCurrentOutPrice = CASE                                             " & _
                 "WHEN TStockIOBill.JBillType IN (1202, 1203, 1204, 1205, 1208, 1199, 1201, 1206, 1216) THEN                                                  " & _
                 "TStockIOGrid.JGridPrice / (1 + TStockIOGrid.JTaxRate) * TStockIOGrid.JDiscRate                                            " & _
                 "ELSE 0.0                                       " & _
                 "END,                    " & _
                 "JCurrentOutAmt = CASE                                           " & _
                 "WHEN TStockIOBill.JBillType IN (1202, 1203, 1204, 1205, 1208, 1199, 1201, 1206, 1216) THEN                                                " & _
                 "ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2)                                          " & _
                 "ELSE 0.0                                     " & _
                 "END,                    " & _
                 "JUseID = TStockIOBill.JUseID,                    " & _
                 "TStockIOBill.JChkrID,                    " & _
                 "JSupClientID = CASE                                         " & _
                 "WHEN TStockIOBill.JBillType IN (1106, 1206)THEN TStockIOBill.JSecondDeptID                                        " & _
                 "ELSE TStockIOBill.JSupClientID                                   " & _
                 "END,                    " & _
                 "TStockIOBill.JHandleID,                    " & _
                 "TStockIOBill.JMemo,                    " & _
                 "TStockIOBill.JOperType             " & _
                 "FROM   TStockIOBill                    " & _
                 "LEFT OUTER JOIN (                             " & _
                 "SELECT JID,                                    " & _
                 "JGridStockID,                                    " & _
                 "JBillID,                                    " & _
                 "JGoodsID,                                    " & _
                 "JGridQty = CASE                                                     " & _
                 "WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate                                                    " & _
                 "ELSE JGridQty                                               " & _
                 "END,                                    " & _
                 "JGridAmt,                                    " & _
                 "JGridPrice = CASE                                                       " & _
                 "WHEN JMultiUnitID > 0                             " & _
                 "AND JTransRate > 0 THEN JGridPrice / JTransRate ELSE JGridPrice END,                             " & _
                 "JOldPrice,                             " & _
                 "JCostPrice,                             " & _
                 "JTaxRate,                             " & _
                 "JDiscRate,                             " & _
                 "JUseID,                             " & _
                 "JUseBillType,                             " & _
                 "JMemo,                             " & _
                 "JClrPrice,                             " & _
                 "JOrderID,                             " & _
                 "JBatchCode,                             " & _
                 "JProductiveDaten,                             " & _
                 "JExpirationDaten,                             " & _
                 "JSharedFeeAmt,                             " & _
                 "JStockOutQty,                             " & _
                 "JIsPresent,                             " & _
                 "JSetID,                             " & _
                 "JExchangeRate,                             " & _
                 "JFCurrencyPrice,                             " & _
                 "JFCurrencyAmt,                             " & _
                 "JPointSalePrice,                             " & _
                 "JMultiUnitID,                             " & _
                 "JMultiUnitText,                             " & _
                 "JTransRate FROM TStockIOGrid                         " & _
                 ") AS TStockIOGrid                         " & _
                 "ON  TStockIOGrid.JBillID = TStockIOBill.JID                          " & _
                 "left outer join tstock on tstock.jid=jgridstockid            " & _
                 "WHERE  TStockIOBill.JUseID >= 0                    " & _
                 "AND (                            " & _
                 "TStockIOBill.JBillType IN (1102, 1104, 1106, 1401, 1108, 1202, 1203, 1204, 1205, 1206, 1208,                                                       " & _
                 "1216)                            " & _
                 "OR (                                   " & _
                 "TStockIOBill.JBillType IN (1101, 1299, 1199, 1201)                                   " & _
                 "AND TStockIOBill.JDeptID IN (SELECT JDeptID                                                                " & _
                 "FROM   TDeptPara                                                                " & _
                 "WHERE  JParaID = 7007                                                                       " & _
                 "AND JPara = 0)                               " & _
                 ")                        " & _
                 ")                    " & _
                 "AND TStockIOBill.JPurchSaleMethod NOT IN (4002, 5002)             " & _
                 "UNION ALL             " & _
                 "SELECT TStockIOBill.JID,                    " & _
                 "TStockIOBill.JBillDate,                    " & _
                 "TStockIOBill.JBillCode,                    " & _
                 "JBillType = CASE TStockIOBill.JBillType                                     " & _
                 "WHEN 1205 THEN 1107                                     " & _
                 "WHEN 1216 THEN 1116                                     " & _
                 "ELSE TStockIOBill.JBillType                                " & _
                 "END,                    " & _
                 "JDeptID = CASE TStockIOBill.JBillType                                   " & _
                 "WHEN 1103 THEN TStockIOBill.JDeptID                                   " & _
                 "ELSE TStockIOBill.JSecondDeptID                              " & _
                 "END,                    " & _
                 "JStockID = CASE TStockIOBill.JBillType                                    " & _
                 "WHEN 1103 THEN TStockIOBill.JStockID                                    " & _
                 "ELSE TStockIOBill.JMoveInStockID                               " & _
                 "END,                    " & _
                 "JSecondDeptID = CASE TStockIOBill.JBillType                                         " & _
                 "WHEN 1103 THEN TStockIOBill.JSecondDeptID                                         " & _
                 "ELSE TStockIOBill.JDeptID                                    " & _
                 "END,                    " & _
                 "JSecondStockID = CASE TStockIOBill.JBillType                                          " & _
                 "WHEN 1103 THEN TStockIOBill.JMoveInStockID                                          " & _
                 "ELSE TStockIOBill.JStockID                                     " & _
                 "END,                    " & _
                 "TStockIOGrid.JGoodsID,                    " & _
                 "JCurrentInQty = TStockIOGrid.JGridQty,                    " & _
                 "JCurrentInPrice = CASE TStockIOBill.JBillType                                           " & _
                 "WHEN 1216 THEN TStockIOGrid.JGridPrice                                           " & _
                 "ELSE ISNULL(VSaleCostPrice.JCostPrice, 0)                                      " & _
                 "END,                    " & _
                 "JCurrentInAmt = CASE TStockIOBill.JBillType                                         " & _
                 "WHEN 1216 THEN TStockIOGrid.JGridAmt                                         " & _
                 "ELSE ROUND(                                                  " & _
                 "TStockIOGrid.JGridQty * ISNULL(VSaleCostPrice.JCostPrice, 0),                                                  " & _
                 "2                                              " & _
                 ")                                    " & _
                 "END,                    " & _
                 "JCurrentOutQty = 0.0,                    " & _
                 "JCurrentOutPrice = 0.0,                    " & _
                 "JCurrentOutAmt = 0.0,                    " & _
                 "JUseID = TStockIOBill.JUseID,                    " & _
                 "TStockIOBill.JChkrID,                    " & _
                 "TStockIOBill.JSupClientID,                    " & _
                 "TStockIOBill.JHandleID,                    " & _
                 "TStockIOBill.JMemo,                    " & _
                 "TStockIOBill.JOperType             " & _
                 "FROM   TStockIOBill                    " & _
                 "LEFT OUTER JOIN (                             " & _
                 "SELECT JID,                                    " & _
                 "JBillID,                                    " & _
                 "JGoodsID,                                    " & _
                 "JGridQty = CASE                                                     " & _
                 "WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate                                                    " & _
                 "ELSE JGridQty                                               " & _
                 "END,                                    " & _
                 "JGridAmt,                                    " & _
                 "JGridPrice = CASE                                                       " & _
                 "WHEN JMultiUnitID > 0 AND JTransRate > 0 THEN JGridPrice / JTransRate                                                      " & _
                 "ELSE JGridPrice                                                 " & _
                 "END,                             " & _
                 "JOldPrice,                             " & _
                 "JCostPrice,                             " & _
                 "JTaxRate,                             " & _
                 "JDiscRate,                             " & _
                 "JUseID,                             " & _
                 "JUseBillType,                             " & _
                 "JMemo,                             " & _
                 "JClrPrice,                             " & _
                 "JOrderID,                             " & _
                 "JBatchCode,                             " & _
                 "JProductiveDaten,                             " & _
                 "JExpirationDaten,                             " & _
                 "JSharedFeeAmt,                             " & _
                 "JStockOutQty,                             " & _
                 "JIsPresent,                             " & _
                 "JSetID,                             " & _
                 "JExchangeRate,                             " & _
                 "JFCurrencyPrice,                             " & _
                 "JFCurrencyAmt,                             " & _
                 "JPointSalePrice,                             " & _
                 "JMultiUnitID,                             " & _
                 "JMultiUnitText,                             " & _
                 "JTransRate FROM TStockIOGrid                         " & _
                 ") AS TStockIOGrid                         " & _
                 "ON  TStockIOGrid.JBillID = TStockIOBill.JID                    " & _
                 "LEFT OUTER JOIN VSaleCostPrice                         " & _
                 "ON  VSaleCostPrice.JYear = YEAR(TStockIOBill.JBillDate)                         " & _
                 "AND VSaleCostPrice.JMonth = MONTH(TStockIOBill.JBillDate)                         " & _
                 "AND VSaleCostPrice.JDeptID = CASE TStockIOBill.JBillType                                                           " & _
                 "WHEN 1103 THEN TStockIOBill.JSecondDeptID                                                           " & _
                 "ELSE TStockIOBill.JDeptID                                                      " & _
                 "END                         " & _
                 "AND VSaleCostPrice.JGoodsID = TStockIOGrid.JGoodsID             " & _
                 "WHERE  TStockIOBill.JUseID >= 0                    " & _
                 "AND JBillType IN (1103, 1205, 1216)             " & _
                 "UNION ALL             " & _
                 "SELECT TConstructionBill.JID,                    " & _
                 "TConstructionBill.JBillDate,                    " & _
                 "TConstructionBill.JBillCode,                    " & _
                 "TConstructionBill.JBillType,                    " & _
                 "TConstructionBill.JDeptID,                    " & _
                 "TConstructionBill.JStockID,                    " & _
                 "JSecondDeptID = 0,                    " & _
                 "JSecondStockID = 0,                    " & _
                 "TConstructionBill.JGoodsID,                    " & _
                 "JCurrentInQty = CASE TConstructionBill.JBillType                                         " & _
                 "WHEN 1110 THEN TConstructionBill.JStrucQty                                         " & _
                 "ELSE 0.0                                    " & _
                 "END,                    " & _
                 "JCurrentInPrice = CASE TConstructionBill.JBillType                                           " & _
                 "WHEN 1110 THEN CASE                                             " & _
                 "WHEN TConstructionBill.JStrucQty <> 0 THEN TConstructionBill.JBillAmt / TConstructionBill.JStrucQty                                                               " & _
                 "ELSE 0.0                                                          " & _
                 "END                                           " & _
                 "ELSE 0.0                                      " & _
                 "END,                    " & _
                 "JCurrentInAmt = CASE TConstructionBill.JBillType                                         " & _
                 "WHEN 1110 THEN TConstructionBill.JBillAmt                                         " & _
                 "ELSE 0.0                                    " & _
                 "END,                    " & _
                 "JCurrentOutQty = CASE TConstructionBill.JBillType                                          " & _
                 "WHEN 1210 THEN TConstructionBill.JStrucQty                                          " & _
                 "ELSE 0.0                                     " & _
                 "END,                    " & _
                 "JCurrentOutPrice = CASE TConstructionBill.JBillType                                            " & _
                 "WHEN 1210 THEN CASE                                         " & _
                 "WHEN TConstructionBill.JStrucQty <> 0 THEN TConstructionBill.JBillAmt / TConstructionBill.JStrucQty                                                                " & _
                 "ELSE 0.0                                                           " & _
                 "END                                            " & _
                 "ELSE 0.0                                       " & _
                 "END,                    " & _
                 "JCurrentOutAmt = CASE TConstructionBill.JBillType                                          " & _
                 "WHEN 1210 THEN TConstructionBill.JBillAmt                                          " & _
                 "ELSE 0.0                                     " & _
                 "END,                    " & _
                 "TConstructionBill.JUseID,                    " & _
                 "TConstructionBill.JChkrID,                    " & _
                 "JSupClientID = 0,                    " & _
                 "TConstructionBill.JHandleID,                    " & _
                 "TConstructionBill.JMemo,                    " & _
                 "JOperType = 0             " & _
                 "FROM   TConstructionBill             " & _
                 "WHERE  TConstructionBill.JUseID >= 0                    " & _
                 "AND TConstructionBill.JBillType IN (1110, 1210)             " & _
                 "UNION ALL             " & _
                 "SELECT TConstructionBill.JID,                    " & _
                 "TConstructionBill.JBillDate,                    " & _
                 "TConstructionBill.JBillCode,                    " & _
                 "JBillType = CASE TConstructionBill.JBillType                                     " & _
                 "WHEN 1110 THEN 1211                                     " & _
                 "WHEN 1210 THEN 1111                                     " & _
                 "ELSE 0                                " & _
                 "END,                    " & _
                 "TStock.JDeptID,                    " & _
                 "TConstructionGrid.JStockID,                    " & _
                 "JSecondDeptID = 0,                    " & _
                 "JSecondStockID = 0,                    " & _
                 "TConstructionGrid.JGoodsID,                    " & _
                 "JCurrentInQty = CASE TConstructionBill.JBillType                                         " & _
                 "WHEN 1210 THEN TConstructionGrid.JGridQty                                         " & _
                 "ELSE 0.0                                    " & _
                 "END,                    " & _
                 "JCurrentInPrice = CASE TConstructionBill.JBillType                                           " & _
                 "WHEN 1210 THEN TConstructionGrid.JGridPrice                                           " & _
                 "ELSE 0.0                                      " & _
                 "END,                    " & _
                 "JCurrentInAmt = CASE TConstructionBill.JBillType                                         " & _
                 "WHEN 1210 THEN TConstructionGrid.JGridAmt                                         " & _
                 "ELSE 0.0                                    " & _
                 "END,                    " & _
                 "JCurrentOutQty = CASE TConstructionBill.JBillType                                          " & _
                 "WHEN 1110 THEN TConstructionGrid.JGridQty                                          " & _
                 "ELSE 0.0                                     " & _
                 "END,                    " & _
                 "JCurrentOutPrice = CASE TConstructionBill.JBillType                                            " & _
                 "WHEN 1110 THEN TConstructionGrid.JGridPrice                                            " & _
                 "ELSE 0.0                                       " & _
                 "END,                    " & _
                 "JCurrentOutAmt = CASE TConstructionBill.JBillType                                          " & _
                 "WHEN 1110 THEN TConstructionGrid.JGridAmt                                          " & _
                 "ELSE 0.0                                     " & _
                 "END,                    " & _
                 "TConstructionBill.JUseID,                    " & _
                 "TConstructionBill.JChkrID,                    " & _
                 "JSupClientID = 0,                    " & _
                 "TConstructionBill.JHandleID,                    " & _
                 "TConstructionGrid.JMemo,                    " & _
                 "JOperType = 0             " & _
                 "FROM   TConstructionGrid                    " & _
                 "LEFT OUTER JOIN TConstructionBill                         " & _
                 "ON  TConstructionGrid.JBillID = TConstructionBill.JID                    " & _
                 "LEFT OUTER JOIN TStock                         " & _
                 "ON  TStock.JID = TConstructionGrid.JStockID             " & _
                 "WHERE  TConstructionBill.JUseID >= 0                    " & _
                 "AND TConstructionBill.JBillType IN (1110, 1210)             " & _
                 "UNION ALL             " & _
                 "SELECT JID = 0,                    " & _
                 "JBillDate = CONVERT(CHAR(20), JBillDate, 120),                    " & _
                 "JBillCode = '',                    " & _
                 "JBillType = 1207,                    " & _
                 "JDeptID,                    " & _
                 "JStockID,                    " & _
                 "JSecondDeptID = 0,                    " & _
                 "JSecondStockID = 0,                    " & _
                 "JGoodsID,                    " & _
                 "JCurrentInQty = 0.0,                    " & _
                 "JCurrentInPrice = 0.0,                    " & _
                 "JCurrentInAmt = 0.0,                    " & _
                 "JCurrentOutQty = SUM(JGridQty),                    " & _
                 "JCurrentOutPrice = CASE SUM(JGridQty)                                            " & _
                 "WHEN 0 THEN 0                                            " & _
                 "ELSE SUM(JGridAmt) / SUM(JGridQty)                                       " & _
                 "END,                    " & _
                 "JCurrentOutAmt = SUM(JGridAmt),                    " & _
                 "JUseID = 0,                    " & _
                 "JChkrID = 0,                    " & _
                 "JSupClientID = 0,                    " & _
                 "JHandleID = 0,                    " & _
                 "JMemo = '',                    " & _
                 "JOperType = 0             " & _
                 "FROM   VPosBillList             " & _
                 "GROUP BY                    " & _
                 "CONVERT(CHAR(20), JBillDate, 120),                    " & _
                 "JDeptID,                    " & _
                 "JStockID,                    " & _
                 "JGoodsID             " & _
                 "UNION ALL             " & _
                 "SELECT TAdjBill.JID,                    " & _
                 "TAdjBill.JBillDate,                    " & _
                 "TAdjBill.JBillCode,                    " & _
                 "TAdjBill.JBillType,                    " & _
                 "TAdjBill.JDeptID,                    " & _
                 "TAdjBill.JStockID,                    " & _
                 "JSecondDeptID = 0,                    " & _
                 "JSecondStockID = 0,                    " & _
                 "TAdjGrid.JGoodsID,                    " & _
                 "JCurrentInQty = 0.0,                    " & _
                 "JCurrentInPrice = 0.0,                    " & _
                 "JCurrentInAmt = TAdjGrid.JGridAmt,                    " & _
                 "JCurrentOutQty = 0.0,                    " & _
                 "JCurrentOutPrice = 0.0,                    " & _
                 "JCurrentOutAmt = 0.0,                    " & _
                 "JUseID = TAdjBill.JUseID,                    " & _
                 "TAdjBill.JChkrID,                    " & _
                 "TAdjBill.JSupClientID,                    " & _
                 "TAdjBill.JHandleID,                    " & _
                 "TAdjBill.JMemo,                    " & _
                 "JOperType = 0             " & _
                 "FROM   TAdjBill                    " & _
                 "LEFT OUTER JOIN (                             " & _
                 "SELECT JID,                                    " & _
                 "JBillID,                                    " & _
                 "JGoodsID,                                    " & _
                 "JSaleQty,                                    " & _
                 "JGridQty = CASE                                                     " & _
                 "WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate                                                    " & _
                 "ELSE JGridQty                                               " & _
                 "END,                                    " & _
                 "JGridAmt,                                    " & _
                 "JGridPrice = CASE                                                       " & _
                 "WHEN JMultiUnitID > 0                             " & _
                 "AND JTransRate > 0 THEN JGridPrice / JTransRate ELSE JGridPrice END,                             " & _
                 "JOldPrice,                             " & _
                 "JUseID,                             " & _
                 "JOrderID,                             " & _
                 "JMultiUnitID,                             " & _
                 "JMultiUnitText,                             " & _
                 "JTransRate                             " & _
                 "FROM TAdjGrid                         " & _
                 ") AS TAdjGrid                         " & _
                 "ON  TAdjGrid.JBillID = TAdjBill.JID             " & _
                 "WHERE  TAdjBill.JUseID >= 0                    " & _
                 "AND TAdjBill.JBillType = 1404                    " & _
                 "AND TAdjBill.JInventType = 1         " & _
                 ") AS TGoodsIOSList         " & _
                 "LEFT OUTER JOIN TGoods              " & _
                 "ON  TGoods.JID = TGoodsIOSList.JGoodsID         " & _
                 "LEFT OUTER JOIN TBillInfo              " & _
                 "ON  TGoodsIOSList.JBillType = TBillInfo.JID         " & _
                 "LEFT OUTER JOIN TSupClient              " & _
                 "ON  TSupClient.JID = TGoodsIOSList.JSupClientID         " & _
                 "LEFT OUTER JOIN TDepartment              " & _
                 "ON  TDepartment.JID = TGoodsIOSList.JSupClientID         " & _
                 "LEFT OUTER JOIN TEmployee              " & _
                 "ON  TEmployee.JID = TGoodsIOSList.JHandleID         " & _
                 "LEFT OUTER JOIN TDepartment AS TSecondDept              " & _
                 "ON  TSecondDept.JID = TGoodsIOSList.JSecondDeptID         " & _
                 "LEFT OUTER JOIN TStock              " & _
                 "ON  TStock.JID = TGoodsIOSList.JStockID         " & _
                 "LEFT OUTER JOIN TStock AS TSecondStock              " & _
                 "ON  TSecondStock.JID = TGoodsIOSList.JSecondStockID         " & _
                 "LEFT OUTER JOIN (SELECT * FROM TGoodsAuxAtt WHERE JFunctionID = 30020) TGoodsAuxAtt              " & _
                 "ON  TGoodsAuxAtt.JID = TGoods.JColorID   " & _
                 "WHERE  TGoods.JMainProductsMark BETWEEN 0 AND 9   "
        PRunTransCmd(strSql)

        strSql = "alter VIEW VInStockSaleStatus          as    " & _
                  "select OB.JID,JBillID=OB.JID,OB.JGridID,   " & _
                  "OB.JBillType,OB.JRedKey,OB.JBillDate,          " & _
                  "OB.JBillCode,OB.JDeptID,JDeptName=TDepartment.JClassName,   " & _
                  "OB.JStockID,          " & _
                  "JStockName=TStock.JClassName,   " & _
                  "OB.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''),            " & _
                  "JSupClientName=isnull(TSupClient.JSupClientName,''),   " & _
                  "OB.JHandleID,JHandleName=isnull(TEmployee.JEmpName,''),OB.JChkrID," & vbTab & "   " & _
                  "OB.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode,          " & _
                  "TGoods.JGoodsName,TGoods.JModel,       " & _
                  "JUnit=case OB.JMultiUnitID when 0 then TGoods.JUnit else  TMultiUnit.JUnit  end,       " & _
                  "OB.JMultiUnitID,   OB.JMultiUnitText,   OB.JTransRate,   OB.JDiscRate,         " & _
                  "OB.JGridQty,          " & _
                  "OB.JGridPrice,OB.JTaxRate,   " & _
                  "JCarryOutQty=isnull(S_B.JGridQty,0),          " & _
                  "JBalanceQty=case when OB.JGridQty>=0 then OB.JGridQty-isnull(S_B.JGridQty,0)                    " & _
                  "else isnull(S_B.JGridQty,0)-OB.JGridQty                " & _
                  "end,        " & _
                  "JCarryOutID=case when OB.JGridQty>=0 then case when OB.JGridQty>isnull(S_B.JGridQty,0) THEN 0 ELSE 1 END                     " & _
                  "else case when OB.JGridQty < isnull(S_B.JGridQty,0) THEN 0 ELSE 1 end end,    " & _
                  "JCarryOutStatus=case when OB.JGridQty>=0 then case when OB.JGridQty>isnull(S_B.JGridQty,0) THEN 0 ELSE 1 END                     " & _
                  "else case when OB.JGridQty < isnull(S_B.JGridQty,0) THEN 0 ELSE 1 end end,    " & _
                  "JCarryOutStatusTxt=case when OB.JGridQty>=0 then case when OB.JGridQty>isnull(S_B.JGridQty,0) THEN '未完成' ELSE '完成' END                     " & _
                  "else case when OB.JGridQty < isnull(S_B.JGridQty,0) THEN '未完成' ELSE '完成' end    " & _
                  "END,   " & _
                  "JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 END          " & _
                  "from          " & _
                  "(            " & _
                  "select b.JID,g.JID as JGridID,b.JBillType,b.JRedKey,b.JBillDate,              " & _
                  "b.JBillCode,b.JDeptID,b.JStockID,b.JChkrID,b.JSupClientID,b.JHandleID,              " & _
                  "g.JGoodsID,g.JGridQty,              " & _
                  "g.JMultiUnitID,g.JMultiUnitText,g.JTransRate,g.JDiscRate,           " & _
                  "g.JGridPrice,g.JTaxRate              " & _
                  "from TStockIOBill b              " & _
                  "left outer join TStockIOGrid g on g.JBillID=b.JID               " & _
                  "where b.JBillType=1201 and JPurchSaleMethod =5002         " & _
                  "and b.JUseID>=0         " & _
                  ")          " & _
                  "as OB          " & _
                  "left outer join               " & _
                  "(select b.JBillType,g.JUseBillType,       JUseID=case when g.JUseID>0 then g.JUseID else abs(g.JUseID/10) end,       g.JGoodsID,g.JMultiUnitID,              " & _
                  "JGridQty=sum(g.JGridQty)              from TStockIOBill b               " & _
                  "left outer join TStockIOGrid g on g.JBillID=b.JID       " & _
                  "where b.JBillType =1202 and g.JUseBillType=1201 and g.JUseID>0              " & _
                  "group by b.JBillType,g.JUseID,g.JUseBillType,g.JGoodsID,g.JMultiUnitID             " & _
                  ")          " & _
                  "as S_B        on S_B.JUseID=OB.JGridID       and  S_B.JUseBillType=OB.JBillType and S_B.JGoodsID=OB.JGoodsID        " & _
                  "AND S_B.JMultiUnitID=OB.JMultiUnitID          " & _
                  "left outer join TStock on TStock.JID=OB.JStockID          " & _
                  "left outer join TDepartment on TDepartment.JID=OB.JDeptID          " & _
                  "left outer join TGoods on TGoods.JID=OB.JGoodsID         " & _
                  "LEFT outer join TMultiUnit on TMultiUnit.JID=OB.JMultiUnitID     " & _
                  "left outer join TSupClient on TSupClient.JID=OB.JSupClientID     " & _
                  "left outer join TEmployee on TEmployee.JID=OB.JHandleID     "
        PRunTransCmd(strSql)

        strSql = "alter PROC CBatchSetSupplyDept           " & _
                  vbTab & "@SupClassID VARCHAR(1000) = '',           " & _
                  vbTab & "@DeptID VARCHAR(1000),         " & _
                  vbTab & "@FunctionID VARCHAR(10)         " & _
                  "AS           " & _
                  "SET NOCOUNT ON           " & _
                  "SET TRANSACTION ISOLATION LEVEL SERIALIZABLE           " & _
                  "BEGIN TRAN InsertSupplyDept           " & _
                  vbTab & "DECLARE @SQL VARCHAR(3000)           " & _
                  vbTab & "SET @SQL =  'INSERT TSupplyDept           " & _
                  vbTab & vbTab & "SELECT SupClient, Department           " & _
                  vbTab & vbTab & vbTab & "FROM (SELECT s.JID SupClient, d.JID Department           " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "FROM TSupClient s, TDepartment d           " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE s.JFunctionID = '" & vbTab & "+ @FunctionID         " & _
                  vbTab & "IF LTRIM(RTRIM(@SupClassID)) != ''           " & _
                  vbTab & vbTab & "SET @SQL = @SQL + ' AND s.JClassID IN (' + @SupClassID + ') '           " & _
                  vbTab & "SET @SQL = @SQL + 'AND d.JID IN (' + @DeptID + ')           " & _
                  vbTab & vbTab & vbTab & vbTab & vbTab & ") sd           " & _
                  vbTab & vbTab & vbTab & vbTab & "WHERE CONVERT(VARCHAR(50), SupClient) + ''/'' + CONVERT(VARCHAR(50), Department)          " & _
                  vbTab & vbTab & vbTab & vbTab & "NOT IN (SELECT CONVERT(VARCHAR(50), JSupplyID) + ''/'' + CONVERT(VARCHAR(50), JDeptID) FROM TSupplyDept)'           " & _
                  vbTab & "EXEC (@SQL)           " & _
                  vbTab & "IF @@ERROR != 0           " & _
                  vbTab & vbTab & "GOTO Error           " & _
                  vbTab & "COMMIT TRAN InsertSupplyDept           " & _
                  vbTab & "SET TRANSACTION ISOLATION LEVEL READ COMMITTED           " & _
                  vbTab & "RETURN 1           " & _
                  "Error:           " & _
                  vbTab & "ROLLBACK TRAN InsertSupplyDept           " & _
                  vbTab & "SET TRANSACTION ISOLATION LEVEL READ COMMITTED           " & _
                  vbTab & "RETURN 0  "
        PRunTransCmd(strSql)

        strSql = "alter VIEW VPosGrid AS   " & _
                 "SELECT TPosGrid.JID,        " & _
                 "TPosGrid.JBillID,        " & _
                 "TPosGrid.JGoodsID,        " & _
                 "TGoods.JGoodsCode,        " & _
                 "TGoods.JGoodsName,        " & _
                 "JProductCode = ISNULL(TPosGrid.JProductCode, ''),        " & _
                 "TGoods.JModel,        " & _
                 "TGoods.JUnit,        " & _
                 "TGoods.JBarCode,         " & _
                 "CASE TPosGrid.JGridQty WHEN 0 THEN 0 ELSE ROUND(TPosGrid.JGridAmt / TPosGrid.JGridQty, 2) END AS JGridPrice,        " & _
                 "TPosGrid.JGridQty,        " & _
                 "TPosGrid.JGridAmt " & _
                 "FROM   TPosGrid        " & _
                 "LEFT OUTER JOIN TGoods             " & _
                 "ON  TPosGrid.JGoodsID = TGoods.JID "
        PRunTransCmd(strSql)


        strSql = "alter PROC CPosInfoForVer6                     " & _
                    "( @sMachineCode VARCHAR(100) = '1',                     " & _
                    "@sDateCon VARCHAR(300) ,                   " & _
                    "@UserID VARCHAR(100)  )                   " & _
                    "AS                     " & _
                    "set nocount on                       " & _
                    vbTab & "DECLARE @sBuildTable VARCHAR(200)                      " & _
                    vbTab & "DECLARE @sSql VARCHAR (8000)                     " & _
                    vbTab & "SET @sBuildTable = 'tmp1' + @sMachineCode + 'PosInfoForVer6'                      " & _
                    vbTab & "exec('                     " & _
                    vbTab & "SELECT * INTO '+ @sBuildTable +'                     " & _
                    vbTab & "FROM   (                     " & _
                    vbTab & "           SELECT TPosGrid.JGoodsID,                     " & _
                    vbTab & "                  TGoods.JGoodsCode,                     " & _
                    vbTab & "                  TGoods.JGoodsName,                     " & _
                    vbTab & "                   SUM( TPosGrid.JGridQty) AS JGridQty,                  " & _
                    vbTab & "                  TGoods.JModel,                                       " & _
                    "TGoods.JUnit,                                       " & _
                    "JAuxAttName1=TGoodsAuxAtt.JClassName,                                       " & _
                    "JAuxAttName2=SizeAux.JClassName,                 " & _
                    vbTab & "                  TPosGrid.JAuxAttID1,                     " & _
                    vbTab & "                  TPosGrid.JAuxAttID2,                     " & _
                    vbTab & "                  TStock.JDeptID                     " & _
                    vbTab & "           FROM   TPosGrid                     " & _
                    vbTab & "                  LEFT OUTER JOIN TPosBill                     " & _
                    vbTab & "                       ON  TPosGrid.JBillID = TPosBill.JID                     " & _
                    vbTab & "                  LEFT OUTER JOIN TGoods                     " & _
                    vbTab & "                       ON  TPosGrid.JGoodsID = TGoods.JID                     " & _
                    vbTab & "                  LEFT OUTER JOIN TGoodsAuxAtt  " & _
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   ON  TPosGrid.JAuxAttID1=TGoodsAuxAtt.JID " & _
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  LEFT OUTER JOIN TGoodsAuxAtt SizeAux " & _
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   ON TPosGrid.JAuxAttID2 =SizeAux.JID                 " & _
                    vbTab & "                  LEFT OUTER JOIN TStock                     " & _
                    vbTab & "                       ON  TPosBill.JStockID = TStock.JID                     " & _
                    vbTab & "           WHERE  TPosGrid. JBillID IN (SELECT jid                     " & _
                    vbTab & "                                        FROM   TPosBill                     " & _
                    vbTab & "                                        WHERE  JStockID IN (SELECT jid  FROM   TStock                     " & _
                    vbTab & "                                                                WHERE   JDeptID IN (SELECT   jdeptid  FROM  VUserDeptFunc   WHERE  JUserID = '+ @UserID +')) '+ @sDateCon+')                     " & _
                    "GROUP BY TPosGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TPosGrid.JAuxAttID1,TPosGrid.JAuxAttID2,TStock.JDeptID , TGoods.JModel ,TGoods.JUnit,TGoodsAuxAtt.JClassName,SizeAux.JClassName                 " & _
                    vbTab & "           UNION ALL                     " & _
                    vbTab & "           SELECT TPosGridhist.JGoodsID,                     " & _
                    vbTab & "                  TGoods.JGoodsCode,                     " & _
                    vbTab & "                  TGoods.JGoodsName,                     " & _
                    vbTab & "                   SUM( TPosGridhist.JGridQty) AS JGridQty,                   " & _
                    vbTab & "                  TGoods.JModel,                                       " & _
                    "TGoods.JUnit,                                       " & _
                    "JAuxAttName1=TGoodsAuxAtt.JClassName,                                       " & _
                    "JAuxAttName2=SizeAux.JClassName,                      " & _
                    vbTab & "                  TPosGridhist.JAuxAttID1,                     " & _
                    vbTab & "                  TPosGridhist.JAuxAttID2,                     " & _
                    vbTab & "                  TStock.JDeptID                     " & _
                    vbTab & "           FROM   TPosGridhist                     " & _
                    vbTab & "                  LEFT OUTER JOIN TPosBillhist                     " & _
                    vbTab & "                       ON  TPosGridhist.JBillID = TPosBillhist.JBillID                     " & _
                    vbTab & "                  LEFT OUTER JOIN TGoods                     " & _
                    vbTab & "                       ON  TPosGridhist.JGoodsID = TGoods.JID                     " & _
                    vbTab & "                   LEFT OUTER JOIN TGoodsAuxAtt  " & _
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   ON  TPosGridhist.JAuxAttID1=TGoodsAuxAtt.JID " & _
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  LEFT OUTER JOIN TGoodsAuxAtt SizeAux " & _
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   ON TPosGridHist.JAuxAttID2 =SizeAux.JID                 " & _
                    vbTab & "                  LEFT OUTER JOIN TStock                     " & _
                    vbTab & "                       ON  TPosBillhist.JStockID = TStock.JID                     " & _
                    vbTab & "           WHERE  TPosGridhist. JBillID IN (SELECT jbillid                     " & _
                    vbTab & "                                            FROM   TPosBillhist                     " & _
                    vbTab & "                                            WHERE  JStockID IN (SELECT jid  FROM   TStock                     " & _
                    vbTab & "                                                                WHERE   JDeptID IN (SELECT   jdeptid  FROM  VUserDeptFunc   WHERE  JUserID = '+ @UserID +')) '+ @sDateCon+')                     " & _
                    "GROUP BY TPosGridhist.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TPosGridhist.JAuxAttID1,TPosGridhist.JAuxAttID2,TStock.JDeptID , TGoods.JModel ,TGoods.JUnit,TGoodsAuxAtt.JClassName,SizeAux.JClassName) AS a')                     " & _
                    "SET @sSql='Select JGoodsID,JGoodsCode,JGoodsName,JGridQty,JModel,JUnit,JAuxAttName1,JAuxAttName2,JAuxAttID1,JAuxAttID2,JDeptID from '+ @sBuildTable +'  DROP TABLE '+ @sBuildTable +''                         " & _
                    "EXEC (@sSql) "
        PRunTransCmd(strSql)

    End Sub

#End Region

End Class
