Partial Public Class AccountSet
#Region "建立优化版业务单据-直接得到最大库存"

  ''' <summary>
  ''' Steps run in order. VGoodsSuitList needs TGoodsSuitList from the step before it, and the
  ''' altered views must already exist.
  ''' </summary>
  Private Sub PAfterCreate2010_1_20100125()
      ' sSql is reused for every statement, and each one is passed to PRunTransCmd before the next
      ' is built, so the database changes happen in the order written. Only VIncorporateRepairBill
      ' and TGoodsSuitList are checked for before they are created. Every other ALTER TABLE ADD,
      ' CREATE VIEW and INSERT here expects its column, view or row not to be present yet. The two
      ' ALTER VIEW statements expect their views to exist already.
      Dim sSql As String = ""

      ''bw单据打印表中添加报告单所对应的业务类型【基本信息】
      sSql = "alter table tuserreportbill add JReportType int default 0 "
      ' Because of the default, later inserts that leave JReportType out get 0. Together with the
      ' update below, every row then holds 0 until other code stores a report type.
      PRunTransCmd(sSql)
      ' A nullable column added with a default leaves existing rows NULL, and this update sets
      ' them to 0. It is a separate command because a batch cannot reference a column that the
      ' same batch adds.
      sSql = "update tuserreportbill set JReportType=0 "
      ' The update has no WHERE clause, so it rewrites every row of tuserreportbill, including
      ' rows inserted after the ALTER that already hold 0.
      PRunTransCmd(sSql)


      '视图【库存表视图】
      sSql = "create view VAccGridBrow " & _
          "as " & _
          "select  " & _
          " taccbill.JID,taccbill.JDeptID,JAccID,tdepartment.JClassCode,tdepartment.JClassName,JBillDate,JBillCode, " & _
          " taccgrid.JMemo,JAccCode,JAccName,JDebitQty=case JDebitQty when 0 then null else JDebitQty end, " & _
          " JCreditQty=case JCreditQty when 0 then null else JCreditQty end, " & _
          " JDebitAmt=case JDebitAmt when 0 then null else JDebitAmt end, " & _
          " JCreditAmt=case JCreditAmt when 0 then null else JCreditAmt end, " & _
          " JBillType,JBillTypeName=TAccBillClass.JClassName, " & _
          " JInputrID,JInputrName=tinputer.JUserName,JChkrID,JChkrName=isnull(TChker.JUserName,''), " & _
          " JMakerID,JMakerName=isnull(TMaker.JUserName,''), " & _
          " JClipPages=case JClipPages when 0 then null else JClipPages end, " & _
          " JSettlementName=isnull(TSettlement.JClassName,''), JSettlementDate,JDCName=case when JDebitQty<>0 or JDebitAmt<>0 then '借' else '贷' end, " & _
          " JDCID=case when JDebitQty<>0 or JDebitAmt<>0 then 1 else -1 end, " & _
          " JPrice=case when JDebitQty<>0 then JDebitAmt/JDebitQty " & _
          " when JCreditQty<>0 then JCreditAmt/JCreditQty else null end " & _
          "from taccgrid " & _
          " left outer join taccbill on taccbill.jid=taccgrid.jbillid " & _
          " left outer join tdepartment on tdepartment.jid=taccbill.JDeptID " & _
          " left outer join taccount on taccount.jid=taccgrid.jaccid " & _
          " left outer join TAccBillClass on TAccBillClass.jid=taccbill.JBillType " & _
          " left outer join tuser as tinputer on tinputer.jid=taccbill.JInputrID " & _
          " left outer join tuser as TChker on TChker.JID=taccbill.JChkrID " & _
          " left outer join tuser as TMaker on TMaker.JID=taccbill.JMakerID " & _
          " left outer join TSettlement on TSettlement.JID=taccgrid.JSettlementID "
      ' Zero quantities and amounts become NULL so they show as blank. JDCID is 1 when debit qty
      ' or amount is nonzero and -1 otherwise, so an all-zero row counts as credit.
      PRunTransCmd(sSql)

      'VIncorporateRepairBill
      If PSelectDSWithTrans("sysobjects", " where name = 'VIncorporateRepairBill'").Tables(0).Rows.Count > 0 Then
          ' CREATE VIEW fails when the name already exists, hence the drop. The sysobjects test
          ' matches by name only, whatever the object type.
          sSql = " Drop view VIncorporateRepairBill"
          ' The test above counts the rows that PSelectDSWithTrans returns for the name filter,
          ' and any row at all leads to this drop. The drop runs as its own command before the
          ' create, so the create below rebuilds the view each time this step runs. VAccGridBrow,
          ' created earlier, has no such check.
          PRunTransCmd(sSql)
      End If
      ' Each output row is one grid line, so a bill appears once for every qualifying grid row.
      ' JID is the bill's ID and JGridJID is the line's ID. JUnit takes the goods' base unit when
      ' JMultiUnitID is 0. Otherwise it takes the multi-unit row's unit, or '' when that row is
      ' missing. For example, JMultiUnitID 5 with no TMultiUnit row 5 gives ''. JCountState reads
      ' the line's own JUseID3, while the NOT IN filter tests the bill's JID. So a line can show
      ' '已合并' even though its bill is still listed.
      sSql = "create view VIncorporateRepairBill as     select b.JID,g.JBillID,g.JID as JGridJID,JBillDate,JBillCode,JDeptID,JDeptName=TDepartment.JClassName,JBillType,JStockID, " & _
               "         JSecondDeptID,JSecondDeptName=TDept2.JClassName,            g.JGoodsID,JGoodsCode,JGoodsName,JModel, " & _
               "            JUnit=case when g.JMultiUnitID=0 then TGoods.JUnit else isnull(TMultiUnit.JUnit,'') end, " & _
               "           JGridQty,JChkrQty,JDiscRate,            JGridPrice,JGridAmt,JMultiUnitID,JMultiUnitText,g.JTransRate,g.JUseID3, g.JUseBillType3, " & _
               "         JCountState=case when JUseID3 >0 then '已合并' else '未合并' end     from TOrderBill b     left outer join TOrderGrid g on b.JID=g.JBillID     left outer join TDepartment on b.JDeptID=TDepartment.JID     left outer join TDepartment as TDept2 on b.JSecondDeptID=TDept2.JID     LEFT OUTER JOIN TGoods ON g.JGoodsID = TGoods.JID      left outer join TMultiUnit on TMultiUnit.JID=g.JMultiUnitID     where JBillType =1303 and b.JUseID<>-1 and JChkrID>0 and g.JChkrQty <> 0 " & _
                 "  and b.JID not in (select JUseID3 from TOrderGrid where JUseID3 >0 group by JUseID3)  and b.JGoodsConfirmID=0"
      ' The view keeps type 1303 bills that are not -1 in JUseID, have JChkrID>0 and
      ' JGoodsConfirmID 0, and that no grid row points to through JUseID3. Filtering on
      ' g.JChkrQty makes the grid join act as an inner join, so bills without a nonzero checked
      ' row do not appear.
      PRunTransCmd(sSql)

      'TGoodsSuitList 
      sSql = "IF EXISTS (SELECT Name FROM sysobjects  WHERE name = 'TGoodsSuitList') " & _
              "     DROP TABLE TGoodsSuitList  " & _
              " CREATE TABLE TGoodsSuitList " & _
              " (	JID INT IDENTITY(1, 1) PRIMARY KEY , " & _
              "       JSuitID int DEFAULT 0,  	     JGoodsID int DEFAULT 0,  	    JGridQty DECIMAL(18, 6) DEFAULT 0,         JGridPrice DECIMAL(18, 6) DEFAULT 0,          JGridAmt DECIMAL(18, 4) DEFAULT 0,          JGroupID int DEFAULT 0,          JDefaultID int DEFAULT 0 )"
      ' The drop and the create run in one batch, so running this step again discards every
      ' bundle row. JGridAmt keeps 4 decimals while qty and price keep 6.
      PRunTransCmd(sSql)
      'VGoodsSuitList
      sSql = " create view VGoodsSuitList  " & _
          " as " & _
          "   select TGoodsSuitList.JID,JSuitID,JGoodsID,JGoodsCode,JGoodsName,JBarcode,JModel,JUnit,JClassID, " & _
          "   JGridQty,JPointSalePrice,JGridPrice,JGridAmt,JGroupID,JDefaultID from     TGoodsSuitList" & _
          " left outer join TGoods    " & _
          " on  TGoodsSuitList.JGoodsID=TGoods.JID  "
      ' This view must be created after TGoodsSuitList. The left join keeps bundle lines whose
      ' goods row is missing, with NULL goods fields.
      PRunTransCmd(sSql)

      'TPosGrid、TPosGridHist增加字段 JSuitID(对应套组表中的JSuitID)
      sSql = "	alter table tPosGrid add JSuitID int default 0"
      ' JSuitID is added to tPosGrid here and to tPosGridHist below with the same type and
      ' default, so the two tables gain the same column.
      PRunTransCmd(sSql)
      ' Same rule as above: existing POS grid rows would otherwise keep NULL in JSuitID.
      sSql = "update tposgrid set jsuitid=0 "
      ' This update is a separate command from the ALTER above. It rewrites every row of tPosGrid.
      PRunTransCmd(sSql)
      ' The history table gets the same add-then-update pair, in the same order, after the live
      ' table.
      sSql = "alter table tPosGridHist add JSuitID int default 0"
      PRunTransCmd(sSql)
      ' Same for the history table.
      sSql = "update tposgridhist set jsuitid=0 "
      ' After this command, every existing row in both POS grid tables holds 0 in JSuitID, the
      ' same value TGoodsSuitList.JSuitID gets by default. The tbodycol inserts that follow rely
      ' on the forms 61601, 61602, 61519 and 61521 not already having rows at these positions.
      PRunTransCmd(sSql)

      '修改单据表体-[应收帐明款单] 增加字段 默认宽度为30
      sSql = "insert tbodycol values(61601,7,'JCustomBillCode','自定义编号','',30,0,0,0,105) " + _
              "insert tbodycol values(61601,8,'JMemo','备注','',30,0,0,0,105) " + _
              "insert tbodycol values(61601,9,'JMemo2','备注2','',30,0,0,0,105) " + _
               "insert tbodycol values(61602,7,'JCustomBillCode','自定义编号','',30,0,0,0,105) " + _
              "insert tbodycol values(61602,8,'JMemo','备注','',30,0,0,0,105) " + _
              "insert tbodycol values(61602,9,'JMemo2','备注2','',30,0,0,0,105) " + _
               "insert tbodycol values(61519,7,'JCustomBillCode','自定义编号','',30,0,0,0,105) " + _
              "insert tbodycol values(61519,8,'JMemo','备注','',30,0,0,0,105) " + _
              "insert tbodycol values(61519,9,'JMemo2','备注2','',30,0,0,0,105) " + _
              "insert tbodycol values(61521,30,'JCustomBillCode','自定义编号','',30,0,0,0,105) " + _
              "insert tbodycol values(61521,35,'JMemo','备注','',30,0,0,0,105) " + _
              "insert tbodycol values(61521,40,'JMemo2','备注2','',30,0,0,0,105) "
      ' tbodycol values are positional, so their order must follow the table's column order.
      ' 61521 uses positions 30, 35 and 40, while the other forms use 7 to 9.
      PRunTransCmd(sSql)

      ''修改视图【应收款列表】、【应付款列表】，增加字段【JCustomBillCode】
      sSql = "  alter  View VAccPayRecList   " & _
             "                          as select   " & _
              "                             TAccRecList.JID,   " & _
              "                            TAccRecList.JBillType,   " & _
              "                               TAccRecList.JSecondDeptID,TAccRecList.JBillDate,TAccRecList.JBillCode,JCustomBillCode,   " & _
              "                     TAccRecList.JDeptID,   " & _
              "                       JDeptCode=TDepartMent.JClassCode,   " & _
              "                         JDeptName=TDepartMent.JClassName,   " & _
              "                       TAccRecList.JSupClientID,   " & _
              "                        JSupClientCode=isnull(TSupClient2.JSupClientCode,''),   " & _
              "                      JSupClientName=isnull(TSupClient2.JSupClientName,''),   " & _
              "                            JMemo=TAccRecList.JMemo, JMemo2,   " & _
              "                          JSummary='['+isnull(TBillInfo.JName,'零售单据')+']'+isnull('['+TSupClient.JSupClientName+']','')   " & _
              "                             +isnull('['+TEmployee.JEmpName+']','')+TAccRecList.JMemo,   " & _
              "                             TAccRecList.JCurrentInAmt,TAccRecList.JCurrentOutAmt,JBalanceAmt=0.0   " & _
              "                       from   " & _
              "                           (select JID,JDeptID,JSupClientID=case when TStockIOBill.JBillType in (1106,1206) then 0 else JSupClientID end,   " & _
              "                                     JSecondDeptID=case when TStockIOBill.JBillType in (1106,1206) then JSecondDeptID else 0 end,JBillDate,JBillCode,JCustomBillCode,TStockIOBill.JBillType,   " & _
              "                                 JHandleID,JClientID=JTransportID,JMemo,JMemo2=JClientAddr,   " & _
              "                               JCurrentInAmt=case TStockIOBill.JBillType when 1106 then -JBillAmt else JBillAmt end,   " & _
              "                                 JCurrentOutAmt=case TStockIOBill.JBillType when 1106 then -JEscrowAmt   " & _
              "                                                                      when 1201 then isnull(TPreCollect.JPreCollectAmt,0)+ JEscrowAmt   " & _
              "                                                              else JEscrowAmt end   " & _
              "                                  from TStockIOBill   " & _
              "                                   left outer join   " & _
              "                       (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect group by JBillID,JBillType)   " & _
              "                         as TPreCollect  " & _
              "                     	on TStockIOBill.JID =TPreCollect.JBillID and TStockIOBill.JBillType =TPreCollect.JBillType   " & _
              "                           where JUseID>=0 and TStockIOBill.JBillType in (1101,1299,1106,1109,1201,1199,1206,1209)   " & _
              "                        union all    " & _
              "                                 select JID,JDeptID,JSupClientID=JTransportID,JSecondDeptID,JBillDate,JBillCode,JCustomBillCode,   " & _
              "                                 JBillType,JHandleID,JClientID=JSupClientID,JMemo,JMemo2=JClientAddr,   " & _
              "                                    JCurrentInAmt=case   " & _
              "                                      when JBillType in (1101,1299) then JExpensesAmt   " & _
              "                                       when JBillType in (1201,1199,1206) then JEscrowAmt   " & _
              "                                       when JBillType in (1106) then -JEscrowAmt end,   " & _
              "                  JCurrentOutAmt=0.0   " & _
              "                                from TStockIOBill   " & _
              "                                  where JUseID>=0 and JBillType in (1101,1299,1106,1201,1199,1206) and JTransportID>0   " & _
              "                           union all   " & _
              "                                 select JID,JDeptID,JSupClientID,JSecondDeptID=0,JBillDate,JBillCode,JCustomBillCode,JBillType,JHandleID,   " & _
              "                                 JClientID=0,JMemo,JMemo2='',JCurrentInAmt=JBillAmt,JCurrentOutAmt=0.0   " & _
              "                                  from TAdjBill   " & _
              "                                  where JUseID>=0 and JBillType in (1404,1402)   " & _
              "                            union all   " & _
              "                                 select JID=0,TStock.JDeptID,TPosBill.JSupClientID,JSecondDeptID=0,TPosBill.JBillDate,   " & _
              "                                 JBillCode=cast(TPosBill.JSequenceID as varchar(20)),JCustomBillCode='',JBillType=1207,TPosBill.JHandleID,   " & _
              "                                 JClientID=0,TPosBill.JMemo,JMemo2='',JCurrentInAmt=TPosBill.JBillAmt,JCurrentOutAmt=0.0   " & _
              "                                  from TPosBill   " & _
              "                                  left outer join TStock on TStock.JID=TPosBill.JStockID   " & _
              "                                where TPosBill.JSupClientID>0   " & _
              "                           union all   " & _
              "                                 select JID=0,TStock.JDeptID,TPosBillHist.JSupClientID,JSecondDeptID=0,TPosBillHist.JBillDate,   " & _
              "                                 JBillCode=cast(TPosBillHist.JSequenceID as varchar(20)),JCustomBillCode='',JBillType=1207,TPosBillHist.JHandleID,   " & _
              "                                 JClientID=0,TPosBillHist.JMemo,JMemo2='',JCurrentInAmt=TPosBillHist.JBillAmt,JCurrentOutAmt=0.0   " & _
              "                                   from TPosBillHist   " & _
              "                                  left outer join TStock on TStock.JID=TPosBillHist.JStockID   " & _
              "                                  where TPosBillHist.JSupClientID>0   " & _
              "                            union all   " & _
              "                                 select JID,JDeptID,JSupClientID=case when JBillType in (1507,1508) then 0 else JSupClientID end,   " & _
              "                                 JSecondDeptID=case when JBillType in (1507,1508) then JSupClientID else 0 end,   " & _
              "                   JBillDate,JBillCode,JCustomBillCode='',JBillType,JHandleID,JClientID=0,JMemo,JMemo2='',   " & _
              "                JCurrentInAmt=case  " & _
              "                                     when JBillType =1502 and JBillAmt <0 then -JBillAmt   " & _
              "                                     else 0.0 end,   " & _
              "                                 JCurrentOutAmt=case when JBillType =1507 then -JBillAmt   " & _
              "                                       when JBillType =1502 then   " & _
              "                                           case  " & _
              "                                             when JBillAmt >0 then JBillAmt else 0.0 end   " & _
              "                                         else JBillAmt end   " & _
              "                                 from TPayCollectBill   " & _
              "                                  where JUseID>=0 and JBillType in (1501,1502,1507,1508)   " & _
              "                     union all   " & _
              "                                 select torderbill.JID,JDeptID,JSupClientID,JSecondDeptID =0,JBillDate,JBillCode,JCustomBillCode='',torderbill.JBillType,   " & _
              "                                 JHandleID,JClientID=0,JMemo,JMemo2='', " & _
              "       JCurrentInAmt=0.0,   " & _
              "                                JCurrentOutAmt=JPreCollectAmt  " & _
              "  	from (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect where JBillType =1302   " & _
              "                          group by JBillID,JBillType) as TPreCollect  " & _
              "  	left outer join torderbill   " & _
              "  	on TOrderBill.JID =TPreCollect.JBillID and TOrderBill.JBillType =TPreCollect.JBillType  " & _
              "                        where JUseID <>-1  " & _
              "  )   as TAccRecList    " & _
              "                          left outer join TBillInfo on TAccRecList.JBillType=TBillInfo.JID   " & _
              "                          left outer join TEmployee on TEmployee.JID=TAccRecList.JHandleID   " & _
              "                          left outer join TSupClient on TSupClient.JID=TAccRecList.JClientID   " & _
              "                  left outer join TSupClient as TSupClient2 on TSupClient2.JID=TAccRecList.JSupClientID  " & _
              "                left outer join TDepartMent on TDepartMent.JID=TAccRecList.JDeptID    "
      ' ALTER VIEW needs the view to exist and replaces its whole definition, so every branch is
      ' restated here. CPayRecListForCG sums this view per client and month, so any change to
      ' these in/out rules changes that report.
      PRunTransCmd(sSql)

      ' Both altered views share the same outer shape: a UNION ALL of per-source rows, joined by
      ' ID to TBillInfo, TEmployee, TSupClient and TDepartMent. JSummary is built as '[' bill
      ' name, or '零售单据' when TBillInfo has no row, ']', then '[client]' and '[employee]' only when
      ' those exist, then the memo. For example, bill name X, no client, employee E and memo M
      ' give "[X][E]M". Under SQL Server's default null concatenation, a NULL memo makes the whole
      ' JSummary NULL. POS rows carry JID 0, type 1207, and JSequenceID as their bill code. For a
      ' 1201 bill with escrow 100 and prepayments of 30 and 20, the out amount is 150. In
      ' VAccPayRecList, a 1502 payment of -50 gives in 50 and out 0, and one of 80 gives out 80.
      ' Here, -50 gives out -50.
      sSql = " alter  View VAccRecList   " & _
               "                                  as select   " & _
               "                                  TAccRecList.JID,   " & _
               "                                 TAccRecList.JBillType,   " & _
               "                                    TAccRecList.JSecondDeptID,TAccRecList.JBillDate,TAccRecList.JBillCode, JCustomBillCode,   " & _
               "                         TAccRecList.JDeptID,   " & _
               "                            JDeptCode=TDepartMent.JClassCode,   " & _
               "                              JDeptName=TDepartMent.JClassName,   " & _
               "                            TAccRecList.JSupClientID,   " & _
               "                             JSupClientCode=TSupClient2.JSupClientCode,   " & _
               "                           JSupClientName=TSupClient2.JSupClientName,   " & _
               "                                 JMemo=TAccRecList.JMemo, JMemo2,   " & _
               "                                 JSummary='['+isnull(TBillInfo.JName,'零售单据')+']'+isnull('['+TSupClient.JSupClientName+']','')   " & _
               "                                  +isnull('['+TEmployee.JEmpName+']','')+TAccRecList.JMemo,   " & _
               "                                  TAccRecList.JCurrentInAmt,TAccRecList.JCurrentOutAmt,JBalanceAmt=0.0   " & _
               "                          from   " & _
               "                                     (   " & _
               "                       select JID,JDeptID,JSupClientID,JSecondDeptID,JBillDate,JBillCode,JCustomBillCode,TStockIOBill.JBillType,   " & _
               "                                      JHandleID,JClientID=JTransportID,JMemo,JMemo2=JClientAddr,   " & _
               "                                         JCurrentInAmt=case TStockIOBill.JBillType when 1106 then -JBillAmt else JBillAmt end,   " & _
               "                                      JCurrentOutAmt=case TStockIOBill.JBillType when 1106 then -JEscrowAmt   " & _
               "                                                                           when 1201 then isnull(TPreCollect.JPreCollectAmt,0)+ JEscrowAmt else JEscrowAmt end   " & _
               "                                       from TStockIOBill   " & _
               "                                        left outer join (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect group by JBillID,JBillType) as TPreCollect  " & _
               "                       		on TStockIOBill.JID =TPreCollect.JBillID and TStockIOBill.JBillType =TPreCollect.JBillType   " & _
               "                                where JUseID>=0 and TStockIOBill.JBillType in (1106,1201,1199,1206,1209)   " & _
               "                                union all   " & _
               "                                      select JID,JDeptID,JSupClientID=JTransportID,JSecondDeptID,JBillDate,JBillCode,JCustomBillCode,   " & _
               "                                     JBillType,JHandleID,JClientID=JSupClientID,JMemo, JMemo2=JClientAddr,   " & _
               "                                        JCurrentInAmt=case JBillType when 1106 then -JEscrowAmt else JEscrowAmt end,JCurrentOutAmt=0.0   " & _
               "                                      from TStockIOBill   " & _
               "                                       where JUseID>=0 and JBillType in (1106,1201,1199,1206,1209) and JTransportID>0   " & _
               "                                union all   " & _
               "                                      select JID,JDeptID,JSupClientID,JSecondDeptID=0,JBillDate,JBillCode,JCustomBillCode,JBillType,JHandleID,   " & _
               "                                      JClientID=0,JMemo,JMemo2='',JCurrentInAmt=JBillAmt,JCurrentOutAmt=0.0   " & _
               "                                       from TAdjBill   " & _
               "                                       where JUseID>=0 and JBillType=1402   " & _
               "                               union all   " & _
               "                                      select JID=0,TStock.JDeptID,TPosBill.JSupClientID,JSecondDeptID=0,TPosBill.JBillDate,   " & _
               "                                      JBillCode=cast(TPosBill.JSequenceID as varchar(20)),JCustomBillCode='',JBillType=1207,TPosBill.JHandleID,   " & _
               "                                      JClientID=0,TPosBill.JMemo,JMemo2='',JCurrentInAmt=TPosBill.JBillAmt,JCurrentOutAmt=0.0   " & _
               "                                       from TPosBill   " & _
               "                                       left outer join TStock on TStock.JID=TPosBill.JStockID   " & _
               "                                     where TPosBill.JSupClientID>0   " & _
               "                                    union all   " & _
               "                                      select JID=0,TStock.JDeptID,TPosBillHist.JSupClientID,JSecondDeptID=0,TPosBillHist.JBillDate,   " & _
               "                                      JBillCode=cast(TPosBillHist.JSequenceID as varchar(20)),JCustomBillCode='',JBillType=1207,TPosBillHist.JHandleID,   " & _
               "                                      JClientID=0,TPosBillHist.JMemo,JMemo2='',JCurrentInAmt=TPosBillHist.JBillAmt,JCurrentOutAmt=0.0   " & _
               "                                        from TPosBillHist   " & _
               "                                       left outer join TStock on TStock.JID=TPosBillHist.JStockID   " & _
               "                                       where TPosBillHist.JSupClientID>0   " & _
               "                                 union all   " & _
               "                                      select JID,JDeptID,JSupClientID,   " & _
               "                                      JSecondDeptID=case JBillType when 1502 then 0 else JSupClientID end,   " & _
               "                                      JBillDate,JBillCode,JCustomBillCode='',JBillType,JHandleID,JClientID=0,JMemo,JMemo2='',JCurrentInAmt=0.0,   " & _
               "                                      JCurrentOutAmt=case JBillType when 1507 then -JBillAmt else JBillAmt end   " & _
               "                                      from TPayCollectBill   " & _
               "                                       where JUseID>=0 and JBillType in (1502,1507,1508)   " & _
               "                            union all   " & _
               "                                      select torderbill.JID,JDeptID,JSupClientID,JSecondDeptID =0,JBillDate,JBillCode,JCustomBillCode='',torderbill.JBillType,   " & _
               "                                      JHandleID,JClientID=0,JMemo,JMemo2='',  " & _
               "                                 JCurrentInAmt=0.0,   " & _
               "                                      JCurrentOutAmt=JPreCollectAmt  " & _
               "   	from (select JBillID,JBillType,sum(JPreCollectAmt) as JPreCollectAmt from TPreCollect where JBillType =1302  " & _
               "                              group by JBillID,JBillType) as TPreCollect  " & _
               "   	left outer join torderbill  " & _
               "   	on TOrderBill.JID =TPreCollect.JBillID and TOrderBill.JBillType =TPreCollect.JBillType   " & _
               "                               where JUseID <>-1  " & _
               "                       ) as TAccRecList   " & _
               "                              left outer join TBillInfo on TAccRecList.JBillType=TBillInfo.JID   " & _
               "                              left outer join TEmployee on TEmployee.JID=TAccRecList.JHandleID   " & _
               "                              left outer join TSupClient on TSupClient.JID=TAccRecList.JClientID   " & _
               "                      left outer join TSupClient as TSupClient2 on TSupClient2.JID=TAccRecList.JSupClientID   " & _
               "                    left outer join TDepartMent on TDepartMent.JID=TAccRecList.JDeptID    "
      ' VAccRecList keeps fewer TStockIOBill types and does not swap the client for 1106 and
      ' 1206. Its second branch takes the escrow for all five types, negated for 1106, and
      ' TAdjBill is limited to 1402. TPayCollectBill never contributes an in amount, and 1502
      ' stays out even when negative. Client code and name are NULL when no client matches.
      PRunTransCmd(sSql)

      ''添加多账期报表菜单【详情】
      sSql = "insert tuserfunc values(1,30902,35010) " & _
             " insert tusergroupfunc values(1,30902,35010) "
      ' The same values go into both the user and the group function tables.
      PRunTransCmd(sSql)
  End Sub
  '多欠期往来报表  单位欠期
  Private Sub PAfterCreate2010_1_20100128()
      ' The procedure reads VAccPayRecList, so this step relies on the view as altered in
      ' PAfterCreate2010_1_20100125 and must run after it.
      Dim sSql As String

      ''单位欠期表【查询单位欠期】存储过程修改：过滤条件添加部门条件
      sSql = "create proc CPayRecListForCG(@iYear int,@iMonth int ,@sSupClietCondition varchar(8000)='',@sDeptCondition varchar(8000)='') as  " & _
              "declare @iBeginAccYM int   " & _
              "if  exists(select top 1 JID from TPayCollectAcchist ) 	begin        " & _
              "select @iBeginAccYM =min(JYear*100+JMonth) from TPayCollectAcchist  	end else  	begin       " & _
              " select @iBeginAccYM =min(JYear*100+JMonth) from TPayCollectAcc  	end declare @sLeftOuterTables varchar(8000) " & _
              "declare @sFields varchar(8000)   " & _
              "declare @sOpenFields varchar(8000)   " & _
              "declare @sEndFileds  varchar(8000)   " & _
              "declare @sTmpFields  varchar(8000)   " & _
              "set @sLeftOuterTables=''   " & _
              "set @sFields=''   " & _
              "set @sOpenFields=''   " & _
              "set @sEndFileds=''   " & _
              "set @sTmpFields=''   " & _
              "declare @iTmpYear int   " & _
              "declare @iTmpMonth int   " & _
              "set @iTmpYear=@iYear   " & _
              "set @iTmpMonth=@iMonth   " & _
              "declare @iLoop int   " & _
              "set @iLoop =1   " & _
              "while @iLoop<7   " & _
              "begin          " & _
              "if @iBeginAccYM>@iTmpYear*100+@iTmpMonth         break    " & _
              "  set @sLeftOuterTables= ' left outer join  						  (select JSupClientID,J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'InAmt=sum(JCurrentInAmt),J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'OutAmt=sum(JCurrentOutAmt) 						  from VAccPayRecList 						  where year(jbilldate)=' +convert(varchar(10),@iTmpYear)+ ' and month(jbilldate)='+ convert(varchar(10),@iTmpMonth)+ @sDeptCondition +' 						  group by JSupClientID 						  ) as LT'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ ' on LT'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ '.JSupClientID=tsupclient.JID '  						  + @sLeftOuterTables  " & _
              "       if @iLoop=1       " & _
              "     begin          " & _
              "     set @sFields=@sFields+   'J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'InAmt=' + 'isnull(J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'InAmt,0)'   +',J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'OutAmt=isnull(J'+   convert(varchar(10),@iTmpYear*100+@iTmpMonth)   +'OutAmt,0),JMissAmt=0.0'                 " & _
              "         set @sEndFileds=@sEndFileds+'isnull(J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'InAmt,0)-' +'isnull(J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'OutAmt,0)+'             end         " & _
              "  else           begin             set @sFields='J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'InAmt=isnull(J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'InAmt,0),' + @sFields             " & _
              "  set @sOpenFields = @sOpenFields +'-isnull(J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'OutAmt,0)'             " & _
              "  set @sEndFileds=@sEndFileds+'isnull(J'+ convert(varchar(10),@iTmpYear*100+@iTmpMonth)+ 'InAmt,0)+'            end        " & _
              "       if (@iBeginAccYM=@iTmpYear*100+@iTmpMonth) or @iLoop=6           begin 				declare @sOpenTable varchar(20)" & _
              "  				if  exists(select top 1 JID from TPayCollectAcchist where JYear=@iTmpYear and JMonth=@iTmpMonth )" & _
              "  					set @sOpenTable='TPayCollectAcchist'  				 else  					set @sOpenTable='TPayCollectAcc'  " & _
              " 				set @sLeftOuterTables= ' left outer join 					( 					select JSupClientID,JOpenAmt=sum(JOpenAmt) from  ' + @sOpenTable +'  					" & _
              "    where JYear=' +convert(varchar(10),@iTmpYear)+ ' and JMonth='+ convert(varchar(10),@iTmpMonth)+ @sDeptCondition +'  					group by JSupClientID 					) " & _
              "   as TOpenTable on TOpenTable.JSupClientID=tsupclient.JID '           + @sLeftOuterTables                set @sEndFileds='JEndAmt=isnull(JOpenAmt,0)'+ @sOpenFields+'+'+@sEndFileds+'0'                set @sOpenFields='JOpenAmt=isnull(JOpenAmt,0)'+ @sOpenFields             " & _
              "   end" & _
              " 	if @iTmpMonth=1 " & _
              " 	  begin          set @iTmpYear=@iTmpYear-1        " & _
              "  set @iTmpMonth=12       end 	else 	  begin      " & _
              "   set @iTmpYear=@iTmpYear         " & _
              "  set @iTmpMonth=@iTmpMonth-1       end " & _
              " 	set @iLoop=@iLoop+1" & _
              " end" & _
              " declare @sSqlText varchar(8000)" & _
              "" & _
              "if len(@sOpenFields)=0 " & _
              " set @sOpenFields='JOpenAmt=0'" & _
              " if len(@sFields)=0 " & _
              " set @sFields='JMissAmt=0'" & _
              " if len(@sEndFileds)=0 " & _
              " set @sEndFileds='JEndAmt=0'" & _
              "" & _
              "set @sSupClietCondition=' where jfunctionid=30700 and  JNoUse>=0  and jid in " & _
              "(select jsupplyid from tsupplydept where jid>0 ' + @sDeptCondition + ') '  " & _
              "       + @sSupClietCondition " & _
              "" & _
              "set @sSqlText='select tsupclient.JID,JSupClientCode,JSupClientName,' + @sOpenFields + ',' + @sFields+ ','+ @sEndFileds + ' from tsupclient '            + @sLeftOuterTables+' ' + @sSupClietCondition " & _
              "exec(@sSqlText) "
      ' CPayRecListForCG walks back from @iYear/@iMonth over at most six months. Starting at
      ' month 2 it visits months 2 and 1, then months 12, 11, 10 and 9 of the year before. It
      ' stops early at the first month older than the earliest month in TPayCollectAcchist, or
      ' in TPayCollectAcc when the history table has no rows.
      PRunTransCmd(sSql)

      '增加单位欠款表功能为
      sSql = "insert tuserfunc values(1,61530,35050) " + _
              "insert tuserfunc values(1,61530,35060) " + _
              "insert tuserfunc values(1,61530,35051) " + _
              "insert tusergroupfunc values(1,61530,35050) " + _
              "insert tusergroupfunc values(1,61530,35060) " + _
              "insert tusergroupfunc values(1,61530,35051) " + _
              "insert tpagesetup values(61530,'A4',0,150,150,200,200) " + _
              "insert tbodycol values(61530,1,'JSupClientCode','单位编码','',20,1,1,0,50) " + _
              "insert tbodycol values(61530,2,'JSupClientName','单位名称','',30,1,1,0,40) " + _
          "insert tbodycol values(61530,3,'JEndAmt','期末余额','',30,1,1,0,40) "
      ' The fixed columns registered for 61530 must match names that CPayRecListForCG returns.
      ' The per-month column names change with the requested month and are not registered here.
      PRunTransCmd(sSql)
  End Sub
#End Region

End Class
