' Rebuilds four existing report views in SQL Server by putting one ALTER VIEW statement at a time
' into a local string and passing it to PRunTransCmd. The views cover how far checked purchase
' orders have been received, what is still unpaid on each bill, the rows behind a receivables
' comparison, and a ledger of receivable and payable amounts. Each statement replaces the previous
' text in the same variable, so each one must be run before the next assignment. ALTER VIEW fails
' on a view that does not exist, so these views must already be in the database.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Partial Public Class AccountSet
    ''' <summary>
    ''' Takes no input and returns nothing; it only runs four fixed SQL statements in sequence. No
    ''' Try block surrounds the calls, so an exception escaping PRunTransCmd stops the remaining
    ''' statements and leaves the later views as they were.
    ''' </summary>
    Private Sub PAfterCreate2010_11_20101110()
        ' ls_sql holds one statement at a time. The second statement, VPSClrBalance, gives each
        ' bill one or more amount rows. For a stock bill the client row carries bill amount minus
        ' escrow, and separate rows carry escrow and, for type 1101, expenses under JTransportID.
        ' Cleared amounts are the current clear, discount and expense amounts from collection
        ' grids plus prepayments, matched on bill type, bill ID and client. Example: bill 1000
        ' with escrow 200 gives a client row of 800 and a transport row of 200; 300 cleared
        ' against the client leaves a JClrBalance of 500.
        Dim ls_sql As String = ""

        '------------------------------------------update 2010.09.28-------------------------------


        ls_sql = "alter view VPOrderCarryOutStatus " & _
                 "         as " & _
                 "         SELECT VPurchOrderBill.JID, VPurchOrderBill.JBillType, VPurchOrderBill.JBillDate,  " & _
                 "                VPurchOrderBill.JBillCode, VPurchOrderBill.JDeptID,  " & _
                 "                ISNULL(dbo.TDepartment.JClassCode, '') AS JDeptCode,  " & _
                 "                ISNULL(dbo.TDepartment.JClassName, '') AS JDeptName, VPurchOrderBill.JStockID,  " & _
                 "                dbo.TStock.JClassCode AS JStockCode, dbo.TStock.JClassName AS JStockName,  " & _
                 "                VPurchOrderBill.JHandleID, ISNULL(dbo.TEmployee.JEmpName, '') AS JHandleName,  " & _
                 "                VPurchOrderBill.JChkrID, VPurchOrderBill.JSupClientID,  " & _
                 "                ISNULL(dbo.TSupClient.JSupClientCode, '') AS JSupClientCode,  " & _
                 "                ISNULL(dbo.TSupClient.JSupClientName, '') AS JSupClientName,  " & _
                 "                ISNULL(VPurchBill.JBillType, 0) AS JUseBillType, dbo.TGoods.JClassID,  " & _
                 "                VPurchOrderBill.JGoodsID, dbo.TGoods.JGoodsCode, dbo.TGoods.JGoodsName,  " & _
                 "                dbo.TGoods.JModel, dbo.TGoods.JUnit,JBillColorName , JColorName=case when TGoods.JColorID=0 then '' else TGoodsAuxAtt.JClassName end ," & _
                 "               VPurchOrderBill.JGridQty,  " & _
                 "                CASE VPurchOrderBill.JGridQty WHEN 0 THEN 0 ELSE round(VPurchOrderBill.JGridAmt  " & _
                 "                / VPurchOrderBill.JGridQty, 6) END AS JGridPrice, VPurchOrderBill.JGridAmt,  " & _
                 "                ISNULL(VPurchBill.JGridQty, 0.0) AS JCarryOutQty, ISNULL(VPurchBill.JGridQty, 0.0)  " & _
                 "                * ISNULL(ROUND(VPurchOrderBill.JGridAmt / NULLIF(VPurchOrderBill.JGridQty, 0), 6), 0)  " & _
                 "                AS JCarryOut1Amt, VPurchOrderBill.JGridQty - ISNULL(VPurchBill.JGridQty, 0.0)  " & _
                 "                AS JBalanceQty, VPurchOrderBill.JGridAmt - ISNULL(VPurchBill.JGridQty, 0.0)  " & _
                 "                * ISNULL(ROUND(VPurchOrderBill.JGridAmt / NULLIF(VPurchOrderBill.JGridQty, 0), 6), 0)  " & _
                 "                AS JBalanceAmt, CASE WHEN VPurchOrderBill.JGridQty > isnull(VPurchBill.JGridQty,  " & _
                 "                0) THEN 0 ELSE 1 END AS JCarryOutID,  " & _
                 "                CASE WHEN VPurchOrderBill.JGridQty > isnull(VPurchBill.JGridQty, 0)  " & _
                 "                THEN '未完成' ELSE '完成' END AS JCarryOutStatus,  " & _
                 "                CASE WHEN (JAuxClassID1 > 0 OR " & _
                 "               JAuxClassID2 > 0 OR " & _
                 "               JUseAuxID > 0) THEN 1 ELSE 0 END AS JUseAuxID" & _
                 "         FROM (" & _
                 "         SELECT TOrderBill.JID, TOrderBill.JBillType, TOrderBill.JBillDate,  " & _
                 "                       TOrderBill.JBillCode, TOrderBill.JDeptID, TOrderBill.JStockID, JHandleID, " & _
                 "                       TOrderBill.JChkrID, TOrderBill.JSupClientID, TOrderGrid.JGoodsID,JBillColorName = JColorName , " & _
                 "                       JGridQty = SUM(TOrderGrid.JGridQty), JGridAmt = SUM(TOrderGrid.JGridAmt) " & _
                 "                 FROM TOrderBill LEFT OUTER JOIN " & _
                 "                       TOrderGrid ON TOrderGrid.JBillID = TOrderBill.JID " & _
                 "                 WHERE TOrderBill.JBillType =1301 AND TOrderBill.JUseID <> - 1 " & _
                 "                 GROUP BY TOrderBill.JID, TOrderBill.JBillType, TOrderBill.JBillDate, " & _
                 "                       TOrderBill.JBillCode, TOrderBill.JDeptID, TOrderBill.JStockID, " & _
                 "                       TOrderBill.JHandleID, TOrderBill.JChkrID, TOrderBill.JSupClientID,JColorName, " & _
                 "                       TOrderGrid.JGoodsID) VPurchOrderBill LEFT OUTER JOIN " & _
                 "                   (SELECT TStockIOBill.JBillType, TStockIOBill.JUseBillType, JUseID =case when TStockIOBill.JUseID>0 then TStockIOBill.JUseID else abs(TStockIOBill.JUseID/10) end, " & _
                 "                         TStockIOGrid.JGoodsID, JGridQty = SUM(TStockIOGrid.JGridQty)  " & _
                 "                  FROM TStockIOBill LEFT OUTER JOIN " & _
                 "                        TStockIOGrid ON TStockIOGrid.JBillID = TStockIOBill.JID  " & _
                 "                  WHERE ((TStockIOBill.JBillType = 1101 AND JDeptID IN " & _
                 "                            (SELECT JDeptID " & _
                 "                           FROM TDeptPara " & _
                 "                           WHERE JParaID = 7007 AND JPara = 0)) OR " & _
                 "                        (TStockIOBill.JBillType = 1102 AND JDeptID IN " & _
                 "                            (SELECT JDeptID " & _
                 "                           FROM TDeptPara " & _
                 "                           WHERE JParaID = 7007 AND JPara = 1))) AND  " & _
                 "                         TStockIOBill.JUseBillType in(1301) AND TStockIOBill.JUseID <>-1  " & _
                 "                  GROUP BY TStockIOBill.JBillType, TStockIOBill.JUseBillType, " & _
                 "                         case when TStockIOBill.JUseID>0 then TStockIOBill.JUseID else abs(TStockIOBill.JUseID/10) end, TStockIOGrid.JGoodsID " & _
                 "         )  " & _
                 "          VPurchBill ON " & _
                 "                VPurchBill.JUseID = VPurchOrderBill.JID AND " & _
                 "                VPurchBill.JGoodsID = VPurchOrderBill.JGoodsID LEFT OUTER JOIN " & _
                 "               dbo.TDepartment ON " & _
                 "                dbo.TDepartment.JID = VPurchOrderBill.JDeptID LEFT OUTER JOIN " & _
                 "               dbo.TSupClient ON " & _
                 "                dbo.TSupClient.JID = VPurchOrderBill.JSupClientID LEFT OUTER JOIN " & _
                 "               dbo.TGoods ON dbo.TGoods.JID = VPurchOrderBill.JGoodsID " & _
                 "             left outer join (select JID,JClassName from TGoodsAuxAtt where JFunctionID=30020) as TGoodsAuxAtt " & _
                 "            on TGoodsAuxAtt.JID=TGoods.JColorID  " & _
                 "            LEFT OUTER JOIN " & _
                 "               dbo.TStock ON dbo.TStock.JID = VPurchOrderBill.JStockID LEFT OUTER JOIN " & _
                 "               dbo.TEmployee ON dbo.TEmployee.JID = VPurchOrderBill.JHandleID   " & _
                 "	WHERE JChkrID>0"

        ' VPOrderCarryOutStatus sums order lines per bill, goods and color. It joins them to
        ' received quantities from stock bills, whose JUseID becomes the order ID: a positive
        ' value is used as it is, and any other value becomes abs(JUseID/10), so -1230 matches
        ' order 123. Department parameter 7007 decides which stock bill type counts: JPara 0
        ' selects 1101 and JPara 1 selects 1102. A zero order quantity gives a price of 0 instead
        ' of a division error. Example: amount 100 and quantity 3 give a price of 33.333333;
        ' receiving 2 gives a received amount of 66.666666, a remaining quantity of 1 and a
        ' remaining amount of 33.333334.
        Me.PRunTransCmd(ls_sql)


        '------------------------------------------end update 2010.09.28----------------------------

        '-----------------------------------------2010.10.8--------------------------------------

    
        '当日久欠账出库金额逻辑修改-定义新的视图
        ls_sql = "alter View VPSClrBalance " & _
                                          "                 as select " & _
                                          "                 TStockIOBill.JID, " & _
                                          "              TStockIOBill.JInputrID, " & _
                                          "            TStockIOBill.JChkrID, " & _
                                          "             TStockIOBill.JHandleID, " & _
                                          "             TStockIOBill.JBillType, TStockIOBill.JBillDate,  " & _
                                          "              TStockIOBill.JBillCode,  TStockIOBill.JSupClientID,  " & _
                                          "               JSupClientName=isnull(TSupClient.JSupClientName,''), " & _
                                          "               TStockIOBill.JBillAmt,  " & _
                                          "               JClrAmt=isnull(TPayCollectClred.JClrAmt,0.0), " & _
                                          "               JClrBalance=TStockIOBill.JBillAmt-isnull(TPayCollectClred.JClrAmt,0.0),  " & _
                                          "               TStockIOBill.JDeptID,JDeptName=isnull(TDepartment.JClassName,''), " & _
                                          "               TStockIOBill.JSecondDeptID, JSecondDeptName=isnull(TSecondDept.JClassName,''), " & _
                                          "               TStockIOBill.JUseID,TStockIOBill.JMemo" & _
                                          "      from  " & _
                                          "                     	(select JID,JInputrID,JChkrID,JHandleID,JBillType,JBillDate,JBillCode, " & _
                                          "               	JSupClientID=case when JBillType in (1106,1206) then JSecondDeptID else JSupClientID end,  " & _
                                          "                    	JDeptID,JSecondDeptID,JUseID,JBillAmt=JBillAmt-JEscrowAmt ,JMemo " & _
"                                                   	  from TStockIOBill  " & _
"  " & _
                                          "                    	 where JBillType in (1201,1101,1299,1199,1106,1206,1109,1209) and JUseID>=0 " & _
                                          "                	union all  " & _
                                          "                    	select JID,JInputrID,JChkrID,JHandleID,JBillType,JBillDate,JBillCode,JSupClientID=JTransportID, JDeptID,JSecondDeptID,JUseID, " & _
                                          "                  	 JBillAmt=JEscrowAmt ,JMemo  " & _
"                                                   	from TStockIOBill  " & _
"                                                   	where JBillType in (1201,1299,1199,1106,1206,1109,1209) " & _
                                          "                	and JUseID>=0 and JTransportID>0" & _
                                          "               union all  " & _
                                          "                    	select JID,JInputrID,JChkrID,JHandleID,JBillType,JBillDate,JBillCode,JSupClientID=JTransportID, JDeptID,JSecondDeptID,JUseID, " & _
                                          "                  	 JBillAmt=JExpensesAmt   ,JMemo  " & _
"                                                	from TStockIOBill  " & _
"                                                   	where JBillType=1101" & _
                                          "               	and JUseID>=0 and JTransportID>0" & _
                                          "              	union all" & _
                                          "      		select JID,JInputrID,JChkrID,JHandleID=0,JBillType,JBillDate,JBillCode,JSupClientID,JDeptID,JSecondDeptID=0,JUseID, " & _
                                          "                 	 JBillAmt=JTotalSettleAmt-JTotalSubAmt   ,JMemo  " & _
"                                                   	from TSettleBill  " & _
"                                                    	where  JUseID>=0 " & _
                                          "                union all " & _
                                          "      		select JID,JInputrID,JChkrID,JHandleID=0,JBillType,JBillDate,JBillCode,JSupClientID,JDeptID,JSecondDeptID=0,JUseID, " & _
                                          "                 	 JBillAmt     ,JMemo" & _
                                          "              	from TAdjBill  " & _
                                          "                    	where  JBilltype in (1404,1402) and JUseID>=0" & _
                                          "            	union all " & _
                                          "            	select TPosBill.JID,JInputrID,JChkrID,TPosBill.JHandleID,TPosBill.JBillType,TPosBill.JBillDate,TPosBill.JBillCode, " & _
                                          "           	 TPosBill.JSupClientID,JDeptID=TStock.JDeptID,TPosBill.JSecondDeptID,JUseID=0, " & _
                                          "            	TPosBill.JBillAmt  ,JMemo  " & _
"              	from " & _
                                          "             	        (select JID,JMachineID,JStockID,JInputrID,JChkrID=0,JHandleID,JBillType=1207,JBillDate,JBillCode=CONVERT(varchar(20),JSequenceID), " & _
                                          "            	        JSupClientID,JDeptID=0,JSecondDeptID=0,JUseID=0,JBillAmt=JCollectAmt from TPosBill  " & _
"			 left outer join (select JBillID,JCollectAmt from tposcollectgrid  			where JSettlementID IN(select JID from TPosSettlement where JMarkID=2)) as tposcollectgrid 			on JBillID=TPosBill.JID where JSupClientID >0 " & _
                                          "         	        union all " & _
                                          "                 	        select JID=TPosBillHist.JBillID,JMachineID,JStockID,JInputrID,JChkrID=0,JHandleID,JBillType=1207,JBillDate,JBillCode=CONVERT(varchar(20),JSequenceID), " & _
                                          "            	        JSupClientID,JDeptID=0,JSecondDeptID=0,JUseID=0,JBillAmt=JCollectAmt from TPosBillHist " & _
"          left outer join (select JBillID,JCollectAmt from tposcollectgridhist  			where JSettlementID IN(select JID from TPosSettlement where JMarkID=2)) as tposcollectgridhist 			on tposcollectgridhist.JBillID=TPosBillHist.JBillID where JSupClientID >0     	        ) as TPosBill   " & _
"            	left outer join TSupClient as TSupClient on TSupClient.JID=TPosBill.JSupClientID " & _
                                          "              	left outer join TStock as TStock on TStock.JID=TPosBill.JStockID" & _
                                          "      )" & _
                                          "              	as TStockIOBill " & _
                                          "                 left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID " & _
                                          "                 left outer join TDepartment as TSecondDept on TSecondDept.JID=TStockIOBill.JSecondDeptID " & _
                                          "                 left outer join TSupClient on TSupClient.JID=TStockIOBill.JSupClientID " & _
                                          "                 left outer join " & _
                                          "                           (select a.JUseBillType,a.JUseID,a.JSupClientID, " & _
                                         "                          sum(a.JClrAmt) as JClrAmt          " & _
                                          "           	from	(select TPayCollectGrid.JUseBillType,TPayCollectGrid.JUseID,TPayCollectBill.JSupClientID, " & _
                                          "                          JClrAmt=sum(TPayCollectGrid.JCurClrAmt+TPayCollectGrid.JCurDiscAmt+TPayCollectGrid.JCurExpensesAmt)  " & _
                                          "                             from TPayCollectGrid  " & _
                                          "                             left outer join TPayCollectBill on TPayCollectBill.JID=TPayCollectGrid.JBillID " & _
                                          "                            where TPayCollectGrid.JUseBillType in (1201,1101,1299,1199,1106,1206,1109,1209,1207,1513,1514,1515,1402,1404) " & _
                                          "                       and TPayCollectGrid.JUseID>0  " & _
                                          "                             group by TPayCollectGrid.JUseBillType,TPayCollectGrid.JUseID,TPayCollectBill.JSupClientID " & _
                                          "           	union all " & _
                                          "           		(select JUseBillType=TStockIOBill.JBillType,JUseID=TStockIOBill.JID,TStockIOBill.JSupClientID, " & _
                                          "           		       JCurClrAmt=sum(JPreCollectAmt) " & _
                                          "           		from   TPreCollect " & _
                                          "           		left outer join TOrderBill on TOrderBill.JID =TPreCollect.JBillID and TOrderBill.JBillType =TPreCollect.JBillType  " & _
                                          "           		left outer join TStockIOBill on TOrderBill.JID =TStockIOBill.JUseID and TOrderBill.JBillType =TStockIOBill.JUseBillType  " & _
                                          "           		where TPreCollect.jbillType=1302 and TStockIOBill.JUseID >=0 and JBillID in (Select JUseID from TStockIOBill where JBillType =1201 and JUseID >0 and JUseBillType=1302) " & _
                                          "           		group by TStockIOBill.JBillType,TStockIOBill.JID,TStockIOBill.JSupClientID)  " & _
                                          "                         union all " & _
                                          "           		select JUseBillType=TStockIOBill.JBillType,JUseID=TStockIOBill.JID,TStockIOBill.JSupClientID, " & _
                                          "           		       JCurClrAmt=sum(JPreCollectAmt) " & _
                                          "           		from   TPreCollect " & _
                                          "           		left outer join TStockIOBill on TStockIOBill.JID =TPreCollect.JBillID and TStockIOBill.JBillType =TPreCollect.JBillType  " & _
                                          "           		where TPreCollect.jbillType=1201 and TStockIOBill.JUseID >=0 " & _
                                          "           		group by TStockIOBill.JBillType,TStockIOBill.JID,TStockIOBill.JSupClientID) as a " & _
                                          "           	group by a.JUseBillType,a.JUseID,a.JSupClientID " & _
                                          "           	) as TPayCollectClred " & _
                                          "                            on TPayCollectClred.JUseBillType=TStockIOBill.JBillType  " & _
                                          "                              and TPayCollectClred.JUseID=TStockIOBill.JID " & _
                                          "                               and TPayCollectClred.JSupClientID=TStockIOBill.JSupClientID   " & _
                                          "     "

        '------------------------------------------end update 2010.10.08----------------------------
        Me.PRunTransCmd(ls_sql)

        '----------------------------------------2010.10.13------------------------------------
        '逻辑：计算应收账款/应付账款报表时，抓取的数据来源,
        '包括新建单据抓取的数据，升级老帐时的期初数据按单位、部门；
        ls_sql = "alter  View VSaleAccCompare " & _
                                          "                      	as select " & _
                                          "                      	TSaleAccCompare.JID,TSaleAccCompare.JBillType,TSaleAccCompare.JDeptID, " & _
                                          "                      	TSaleAccCompare.JSupClientID,TSaleAccCompare.JBillDate,TSaleAccCompare.JBillCode, " & _
                                          "                      	JMemo=TSaleAccCompare.JMemo, " & _
                                          "                      	JSummary='['+TBillInfo.JName+']'+case TSaleAccCompare.JHandleID when 0 then '' " & _
"                 	   else '['+TEmployee.JEmpName+']' end+TSaleAccCompare.JMemo, " & _
                                          "                     	TSaleAccCompare.JGoodsID,JGoodsCode=case TSaleAccCompare.JGoodsID when 0 then '' else TGoods.JGoodsCode end, " & _
                                          "                      	JGoodsName=case TSaleAccCompare.JGoodsID when 0 then '' else TGoods.JGoodsName end, " & _
                                          "                      	JModel=case TSaleAccCompare.JGoodsID when 0 then '' else TGoods.JModel end, " & _
                                          "                      	JUnit=case TSaleAccCompare.JGoodsID when 0 then '' else TGoods.JUnit end, " & _
                                          "                     	TSaleAccCompare.JGoodsQty,TSaleAccCompare.JPreDescPrice,TSaleAccCompare.JGoodsPrice, " & _
                                          "                     	TSaleAccCompare.JGoodsAmt,TSaleAccCompare.JCollectAmt,JBalanceAmt=0.0 ,JUseID,JUseBillType " & _
                                          "                             	from " & _
                                          "                              	( " & _
                                              "                   select TStockIOBill.JID,TStockIOBill.JDeptID,TStockIOBill.JSupClientID, " & _
                                         "                               	  TStockIOBill.JHandleID,TStockIOBill.JMemo,TStockIOGrid.JGoodsID,TStockIOBill.JBillDate, " & _
                                         "                             	  TStockIOBill.JBillCode,TStockIOBill.JBillType,JGoodsQty=TStockIOGrid.JGridQty,  " & _
                                         "                             	  JGoodsPrice=TStockIOGrid.JGridPrice*TStockIOGrid.JDiscRate, " & _
                                         "                          JPreDescPrice=TStockIOGrid.JGridPrice," & _
                                         "                          JGoodsAmt=TStockIOGrid.JGridAmt,JCollectAmt=0.0 ,JUseID=0,JUseBillType=0 " & _
                                         "                            	  from TStockIOBill  " & _
                                         "                               	  left outer join  TStockIOGrid on TStockIOBill.JID=TStockIOGrid.JBillID " & _
                                         "                               	  where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1201,1199) " & _
                                              "                   union all  " & _
                                              "                select JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,JBillType,JGoodsQty=0.0, " & _
                                         "                               	  JGoodsPrice=0.0,JPreDescPrice=0.0,JGoodsAmt=JBillAmt,JCollectAmt=0.0  ,JUseID=0,JUseBillType=0 " & _
                                         "                                	  from TAdjBill where TAdjBill.JUseID>=0 and TAdjBill.JBillType=1402 " & _
                                         "                        union all  " & _
                                         "                  	 select TPayCollectBill.JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,JBillType,JGoodsQty=0.0,  " & _
                                         "                                JGoodsPrice=0.0,JPreDescPrice=0.0,JGoodsAmt=0.0,JCollectAmt=JBillAmt, " & _
                                         "                 JUseID=0, JUseBillType =0 " & _
                                         "                             	from TPayCollectBill " & _
                                         "                	  where TPayCollectBill.JUseID>=0 and JBillType=1502   " & _
                                              "                   union all  " & _
                                              "      	select TPosBill.JID,JDeptID=TStock.JDeptID,    " & _
                                         "            	JSupClientID,JHandleID,JMemo,JGoodsID,JBillDate,    " & _
                                         "            	JBillCode,JBillType,JGoodsQty,    " & _
                                         "            	JGoodsPrice,JPreDescPrice=JGoodsPrice,JGoodsAmt,JCollectAmt=0.0 ,JUseID,JUseBillType " & _
                                         "             	from " & _
                                         "             	(select TPosBill.JID,JBillType=1207,JStockID,TPosBill.JSupClientID,TPosBill.JHandleID,JBillDate,    " & _
                                         "            	JBillCode=CONVERT(varchar(20),JSequenceID),  " & _
                                         "            	JMemo,JGoodsID=0,JGoodsQty=0,JGoodsPrice=0,    " & _
                                         "            	JGoodsAmt=JCollectAmt,JUseID=0,JUseBillType=0  " & _
                                         "                  	 from TPosBill     " & _
                                         "              	left outer join (select JBillID,JCollectAmt from tposcollectgrid  		         where JSettlementID IN(select JID from TPosSettlement where JMarkID=2)) as tposcollectgrid 			     on tposcollectgrid.JBillID=TPosBill.JID   " & _
                   "    	where TPosBill.JSupClientID >0    " & _
                                         "            	union all  " & _
                                         "             	select TPosBillHist.JBillID,JBillType=1207,JStockID,TPosBillHist.JSupClientID,TPosBillHist.JHandleID,JBillDate,    " & _
                                         "            	JBillCode=CONVERT(varchar(20),JSequenceID),  " & _
                                         "            	JMemo,JGoodsID=0,JGoodsQty=0,JGoodsPrice=0,    " & _
                                         "            	JGoodsAmt=JCollectAmt,JUseID=0,JUseBillType=0   " & _
                                         "                  	 from TPosBillHist     " & _
                                         "              	left outer join (select JBillID,JCollectAmt from tposcollectgridhist  		         where JSettlementID IN(select JID from TPosSettlement where JMarkID=2)) as tposcollectgridhist 			     on tposcollectgridhist.JBillID=TPosBillHist.JBillID   " & _
                   "    	where TPosBillHist.JSupClientID >0    " & _
                                         "            	) as TPosBill    " & _
                                         "            	left outer join TStock on TStock.JID=TPosBill.JStockID " & _
                                         "                    union all " & _
                                         "                    select torderbill.JID,JDeptID,JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,torderbill.JBillType,  " & _
                                         "                                  JGoodsQty=0.0,JPreDescPrice=0.0,JGoodsPrice=0.0,JGoodsAmt=0.0, " & _
                                         "                               	JCollectAmt=JPreCollectAmt  ,JUseID=0,JUseBillType=0 " & _
                                         "                    	from (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect where JBillType =1302  " & _
                                         "                                  group by JBillID,JBillType) as TPreCollect   " & _
                                         "                   	left outer join torderbill    " & _
                                         "                    	on TOrderBill.JID =TPreCollect.JBillID and TOrderBill.JBillType =TPreCollect.JBillType" & _
                                         "                            Where JUseID <>-1 " & _
                                         "          	 union all   " & _
                                         "                      select TStockIOBill.JID,JDeptID,TStockIOBill.JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,TStockIOBill.JBillType,  " & _
                                         "                                  JGoodsQty=0.0,JPreDescPrice=0.0,JGoodsPrice=0.0,JGoodsAmt=0.0, " & _
                                         "                               	JCollectAmt=JPreCollectAmt ,JUseID=0,JUseBillType=0  " & _
                                         "                    	from (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect where JBillType =1201  " & _
                                         "                                  group by JBillID,JBillType) as TPreCollect   " & _
                                         "                   	left outer join TStockIOBill    " & _
                                         "                    	on TStockIOBill.JID =TPreCollect.JBillID and TStockIOBill.JBillType =TPreCollect.JBillType" & _
                                         "                            Where JUseID >=0 " & _
                                         "               	union all    " & _
                                         "                           select TStockIOBill.JID,JDeptID,TStockIOBill.JSupClientID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,TStockIOBill.JBillType,  " & _
                                         "                                  JGoodsQty=0.0,JGoodsPrice=0.0,JPreDescPrice=0.0,JGoodsAmt=0.0, " & _
                                         "                               	JCollectAmt=JEscrowAmt  ,JUseID=0,JUseBillType=0  " & _
                                         "                    	from TStockIOBill    " & _
                                         "                        Where JTransportID >0 and JUseID >=0   " & _
                                         "         	 union all   " & _
                                         "                       select TStockIOBill.JID,JDeptID,TStockIOBill.JTransportID,JHandleID,JMemo,JGoodsID=0,JBillDate,JBillCode,TStockIOBill.JBillType,  " & _
                                         "                                  JGoodsQty=0.0,JGoodsPrice=0.0,JPreDescPrice=0.0,JGoodsAmt=JEscrowAmt, " & _
                                         "                               	JCollectAmt=0.0 ,JUseID=0,JUseBillType=0  " & _
                                         "                   	from TStockIOBill   " & _
                                         "                       Where JTransportID >0 and JUseID >=0   " & _
                                         "                    	) as TSaleAccCompare " & _
                                         "                             	left outer join TGoods on TSaleAccCompare.JGoodsID=TGoods.JID  " & _
                                         "                                         left outer join TBillInfo on TSaleAccCompare.JBillType=TBillInfo.JID  " & _
                                         "                                	left outer join TEmployee on TEmployee.JID=TSaleAccCompare.JHandleID  " & _
                                         "   "

        ' In VSaleAccCompare, JCarryOutID-style status is not used. Each source feeds either
        ' JGoodsAmt (amount owed) or JCollectAmt (amount collected). Stock lines report the
        ' discounted price JGridPrice*JDiscRate alongside the list price, so price 10 at rate 0.8
        ' gives 8 and 10. Escrow appears twice: once as a collection for the bill's client and
        ' once as an owed amount for JTransportID. POS bills count only collections whose
        ' settlement has JMarkID 2, and only for a client above 0. Goods columns are blank when
        ' JGoodsID is 0. JBalanceAmt is always 0.0 in this view.
        Me.PRunTransCmd(ls_sql)

        '-------------------------------------------end updata 2010.10.13----------------------

        '-------------------------------------------------------------- 2010-11-10
        ls_sql = "alter  View VAccPayRecList                          as select " & _
                 "                         TAccRecList.JID,                          TAccRecList.JBillType,   " & _
                 "                     TAccRecList.JSecondDeptID,TAccRecList.JBillDate,TAccRecList.JBillCode,JCustomBillCode, " & _
                 "                 TAccRecList.JDeptID,  " & _
                 "                   JDeptCode=TDepartMent.JClassCode,     " & _
                 "                  JDeptName=TDepartMent.JClassName,  " & _
                 "                  TAccRecList.JSupClientID,  " & _
                 "                   JSupClientCode=isnull(TSupClient2.JSupClientCode,''),  " & _
                 "                 JSupClientName=isnull(TSupClient2.JSupClientName,''),    " & _
                 "                     JMemo=TAccRecList.JMemo, JMemo2,  " & _
                 "                     JSummary='['+isnull(TBillInfo.JName,'零售单据')+']'+isnull('['+TSupClient.JSupClientName+']','')  " & _
                 "                         +isnull('['+TEmployee.JEmpName+']','')+TAccRecList.JMemo,   " & _
                 "                   TAccRecList.JCurrentInAmt,TAccRecList.JCurrentOutAmt,JBalanceAmt=0.0" & _
                 "             	from" & _
                 "                         	(select JID,JDeptID,JSupClientID=case when TStockIOBill.JBillType in (1106,1206) " & _
                 "                 then 0 else JSupClientID end, " & _
                 "                     JSecondDeptID=case when TStockIOBill.JBillType in (1106,1206) then JSecondDeptID else 0 end,JBillDate,JBillCode,JCustomBillCode,TStockIOBill.JBillType,  " & _
                 "                           JHandleID,JClientID=JTransportID,JMemo,JMemo2=JClientAddr,   " & _
                 "                        JCurrentInAmt=case TStockIOBill.JBillType when 1106 then -JBillAmt else JBillAmt end,   " & _
                 "                           JCurrentOutAmt=case TStockIOBill.JBillType when 1106 then -JEscrowAmt     " & _
                 "                                                              when 1201 then isnull(TPreCollect.JPreCollectAmt,0)+ JEscrowAmt                                             " & _
                 "                                              else JEscrowAmt         end  " & _
                 "                          	from TStockIOBill   " & _
                 "                         left outer join  " & _
                 "                (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect group by JBillID,JBillType) " & _
                 "               as TPreCollect              on TStockIOBill.JID =TPreCollect.JBillID and TStockIOBill.JBillType =TPreCollect.JBillType     " & _
                 "                   	where JUseID>=0 and TStockIOBill.JBillType in (1101,1299,1106,1109,1201,1199,1206,1209)  " & _
                 "                	union all   " & _
                 "                           	select JID,JDeptID,JSupClientID=JTransportID,JSecondDeptID,JBillDate,JBillCode,JCustomBillCode,    " & _
                 "                           JBillType,JHandleID,JClientID=JSupClientID,JMemo,JMemo2=JClientAddr,  " & _
                 "                           	 JCurrentInAmt=case  when JBillType in (1101,1299) then JExpensesAmt   " & _
                 "                                       when JBillType in (1201,1199,1206) then JEscrowAmt   " & _
                 "                                      when JBillType in (1106) then -JEscrowAmt end,  " & _
                 "                 	    JCurrentOutAmt=0.0    " & _
                 "                       	from TStockIOBill   " & _
                 "                          	where JUseID>=0 and JBillType in (1101,1299,1106,1201,1199,1206) and JTransportID>0   " & _
                 "                     	union all    " & _
                 "                           	select JID,JDeptID,JSupClientID,JSecondDeptID=0,JBillDate,JBillCode,JCustomBillCode,JBillType,JHandleID,    " & _
                 "                           JClientID=0,JMemo,JMemo2='',JCurrentInAmt=JBillAmt,JCurrentOutAmt=0.0    " & _
                 "                           	from TAdjBill   " & _
                 "                            	where JUseID>=0 and JBillType in (1404,1402)  " & _
                 "                       union all   " & _
                 "                           	select JID=0,TStock.JDeptID,TPosBill.JSupClientID,JSecondDeptID=0,TPosBill.JBillDate,   " & _
                 "                           	JBillCode=cast(TPosBill.JSequenceID as varchar(20)),JCustomBillCode='',JBillType=1207,TPosBill.JHandleID,   " & _
                 "                          	 JClientID=0,TPosBill.JMemo,JMemo2='',JCurrentInAmt=isnull(JCollectAmt,0),JCurrentOutAmt=0.0   " & _
                 "                          	 from TPosBill            left outer join (select JBillID,JCollectAmt from tposcollectgrid  		         where JSettlementID IN(select JID from TPosSettlement where JMarkID=2)) as tposcollectgrid 			     on tposcollectgrid.JBillID=TPosBill.JID     " & _
                 "                          	left outer join TStock on TStock.JID=TPosBill.JStockID     " & _
                 "                      	where TPosBill.JSupClientID>0    " & _
                 "                     	union all   " & _
                 "                           	select JID=0,TStock.JDeptID,TPosBillHist.JSupClientID,JSecondDeptID=0,TPosBillHist.JBillDate,   " & _
                 "                           	JBillCode=cast(TPosBillHist.JSequenceID as varchar(20)),JCustomBillCode='',JBillType=1207,TPosBillHist.JHandleID,   " & _
                 "                           	JClientID=0,TPosBillHist.JMemo,JMemo2='',JCurrentInAmt=isnull(JCollectAmt,0),JCurrentOutAmt=0.0   " & _
                 "                      	 	from TPosBillHist          left outer join (select JBillID,JCollectAmt from tposcollectgridhist  	         where JSettlementID IN(select JID from TPosSettlement where JMarkID=2)) as tposcollectgridhist 		     on tposcollectgridhist.JBillID=TPosBillHist.JBillID     " & _
                 "                        	left outer join TStock on TStock.JID=TPosBillHist.JStockID            	   " & _
                 "                        	where TPosBillHist.JSupClientID>0    " & _
                 "                  	union all   " & _
                 "                           	select JID,JDeptID,JSupClientID=case when JBillType in (1507,1508) then 0 else JSupClientID end,   " & _
                 "                           	JSecondDeptID=case when JBillType in (1507,1508) then JSupClientID else 0 end,                JBillDate,JBillCode,JCustomBillCode='',JBillType,JHandleID,JClientID=0,JMemo,JMemo2='',      " & _
                 "                       JCurrentInAmt=0.0,  " & _
                 "                           JCurrentOutAmt=case when JBillType =1507 then -JBillAmt     " & _
                 "                                      else JBillAmt end    " & _
                 "                          	from TPayCollectBill    " & _
                 "                           where JUseID>=0 and JBillType in (1501,1502,1507,1508)   " & _
                 "               union all   " & _
                 "                           	select torderbill.JID,JDeptID,JSupClientID,JSecondDeptID =0,JBillDate,JBillCode,JCustomBillCode='',torderbill.JBillType,   " & _
                 "                           	JHandleID,JClientID=0,JMemo,JMemo2='',  " & _
                 "                  JCurrentInAmt=0.0,   " & _
                 "                           	JCurrentOutAmt=JPreCollectAmt  " & _
                 "              	from (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect where JBillType =1302   " & _
                 "                     	   group by JBillID,JBillType) as TPreCollect   " & _
                 "                  	left outer join torderbill    " & _
                 "                   	on TOrderBill.JID =TPreCollect.JBillID and TOrderBill.JBillType =TPreCollect.JBillType  " & _
                 "                     	 where JUseID <>-1  " & _
                 "               ) as TAccRecList " & _
                 "                       	left outer join TBillInfo on TAccRecList.JBillType=TBillInfo.JID " & _
                 "                       	left outer join TEmployee on TEmployee.JID=TAccRecList.JHandleID " & _
                 "                       	left outer join TSupClient on TSupClient.JID=TAccRecList.JClientID" & _
                 "               left outer join TSupClient as TSupClient2 on TSupClient2.JID=TAccRecList.JSupClientID  " & _
                 "             left outer join TDepartMent on TDepartMent.JID=TAccRecList.JDeptID  " & _
                 "  "

        ' VAccPayRecList puts every source into one list with an in column and an out column. For
        ' stock bills, the in column is the bill amount and the out column is escrow, both negated
        ' for type 1106; type 1201 also adds its summed prepayments to the out column. Example: a
        ' 1201 bill for 500 with escrow 50 and prepayment 100 shows in 500 and out 150. When
        ' JTransportID is above 0, the same bill gives an extra row of 50 in the in column for the
        ' transporter. Types 1106/1206 and 1507/1508 move the party into JSecondDeptID and set
        ' JSupClientID to 0. POS rows have JID 0 and fall back to the default label when TBillInfo
        ' has no match.
        Me.PRunTransCmd(ls_sql)

    End Sub
End Class
