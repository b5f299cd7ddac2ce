Partial Public Class AccountSet

    Private Sub PAfterCreate2010_11_20101115()
        Dim dsTmp As DataSet = PSelectDSWithTrans("tuserreportbill", "")
        Dim A As Byte()
        Dim reader As System.IO.BinaryReader
        Dim Stream As System.IO.Stream
        Stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("DataAccess.AccReport3.xls")
        reader = New System.IO.BinaryReader(Stream)
        A = reader.ReadBytes(Stream.Length)
        Stream.Close()
        reader.Close()

        Dim tmpRows() As DataRow = dsTmp.Tables(0).Select("JReportName='合并资产负债表' and JReportType=2 and JMemo='Excel样式(预置)'")
        If tmpRows.Length > 0 Then
            tmpRows(0)("JDeptID") = 0
            tmpRows(0)("JReportName") = "合并资产负债表"
            tmpRows(0)("JMemo") = "Excel样式(预置)"
            tmpRows(0)("JCode") = "C1"
            tmpRows(0)("JExcel") = A
            tmpRows(0)("JReportType") = 2
        End If

        A = Nothing
        reader = Nothing
        Stream = Nothing
        Stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("DataAccess.AccReport4.xls")
        reader = New System.IO.BinaryReader(Stream)
        A = reader.ReadBytes(Stream.Length)
        Stream.Close()
        reader.Close()
        tmpRows = dsTmp.Tables(0).Select("JReportName='合并损益表' and JReportType=2 and JMemo='Excel样式(预置)'")
        If tmpRows.Length > 0 Then
            tmpRows(0)("JDeptID") = 0
            tmpRows(0)("JReportName") = "合并损益表"
            tmpRows(0)("JMemo") = "Excel样式(预置)"
            tmpRows(0)("JCode") = "C2"
            tmpRows(0)("JExcel") = A
            tmpRows(0)("JReportType") = 2
        End If

        PUpDateTableByTrans(dsTmp, "tuserreportbill", "*", "")


        Dim strSql As String = ""
        strSql = "ALTER VIEW VPurchOrderCarryOutStatus " & _
                    " AS " & _
                    " SELECT VPurchOrderBill.JID, " & _
                    "        VPurchOrderBill.JBillType, " & _
                    "        VPurchOrderBill.JBillDate, " & _
                    "        VPurchOrderBill.JBillCode, " & _
                    "        VPurchOrderBill.JDeptID, " & _
                    "        JDeptName = ISNULL(TDepartment.JClassName, ''), " & _
                    "        VPurchOrderBill.JStockID, " & _
                    "        JStockName = ISNULL(TStock.JClassName, ''), " & _
                    "        VPurchOrderBill.JSupClientID, " & _
                    "        JSupClientName = ISNULL(TSupClient.JSupClientName, ''), " & _
                    "        JUseBillType = ISNULL(VPurchBill.JBillType, 0), " & _
                    "        VPurchOrderBill.JGoodsID, " & _
                    "        TGoods.JBarCode, " & _
                    "        TGoods.JGoodsCode, " & _
                    "        TGoods.JGoodsName, " & _
                    "        TGoods.JModel, " & _
                    "        JUnit = CASE VPurchOrderBill.JMultiUnitID " & _
                    "                     WHEN 0 THEN TGoods.JUnit " & _
                    "                     ELSE ISNULL(TMultiUnit.JUnit, '') " & _
                    "                END, " & _
                    "        VPurchOrderBill.JMultiUnitID, " & _
                    "        VPurchOrderBill.JTransRate, " & _
                    "        VPurchOrderBill.JGridQty, " & _
                    "        VPurchOrderBill.JGridPrice, " & _
                    "        VPurchOrderBill.JTaxRate, " & _
                    "        JCarryOutQty = ISNULL(VPurchBill.JGridQty, 0.0), " & _
                    "        JDiscRate, " & _
                    "        JBalanceQty = CASE " & _
                    "                            WHEN VPurchOrderBill.JGridQty > ISNULL(VPurchBill.JGridQty, 0.0) THEN " & _
                    "                                 VPurchOrderBill.JGridQty -ISNULL(VPurchBill.JGridQty, 0.0) " & _
                    "                           ELSE 0 " & _
                    "                      END, " & _
                    "        JCarryOutStatus = CASE " & _
                    "                                WHEN VPurchOrderBill.JGridQty > ISNULL(VPurchBill.JGridQty, 0) THEN " & _
                    "                                     0 " & _
                    "                               ELSE 1 " & _
                    "                          END, " & _
                    "        VPurchOrderBill.JChkrID " & _
                    " FROM   (" & _
                    "            SELECT TOrderBill.JID, " & _
                    "                   TOrderBill.JBillType, " & _
                    "                   TOrderBill.JBillDate, " & _
                    "                   TOrderBill.JBillCode, " & _
                    "                   TOrderBill.JDeptID, " & _
                    "                   TOrderBill.JStockID, " & _
                    "                   TOrderBill.JSupClientID, " & _
                    "                   TOrderGrid.JGoodsID, " & _
                    "                   JGridQty = SUM(TOrderGrid.JGridQty), " & _
                    "                   JGridPrice = CASE SUM(TOrderGrid.JGridQty) " & _
                    "                                    WHEN 0 THEN 0.0 " & _
                    "                                    ELSE ROUND(SUM(TOrderGrid.JGridAmt) / SUM(TOrderGrid.JGridQty), 6) " & _
                    "                               END, " & _
                    "                   TOrderGrid.JTaxRate, " & _
                    "                   JTransRate=case JTransRate when 0 then 1 else TOrderGrid.JTransRate end, " & _
                    "                   JDiscRate, " & _
                    "                   TOrderBill.JChkrID, " & _
                    "                   TOrderGrid.JMultiUnitID " & _
                    "            FROM   TOrderBill " & _
                    "                   LEFT OUTER JOIN TOrderGrid " & _
                    "                        ON  TOrderGrid.JBillID = TOrderBill.JID " & _
                    "            WHERE  TOrderBill.JBillType = 1301 " & _
                    "                   AND TOrderBill.JUseID >= 0 " & _
                    "            GROUP BY " & _
                    "                   TOrderBill.JID, " & _
                    "                   TOrderBill.JBillType, " & _
                    "                   TOrderBill.JBillDate, " & _
                    "                   TOrderBill.JBillCode, " & _
                    "                   JDiscRate, " & _
                    "                   TOrderBill.JDeptID, " & _
                    "                   TOrderBill.JStockID, " & _
                    "                   TOrderBill.JSupClientID, " & _
                    "                   TOrderGrid.JGoodsID, " & _
                    "                   TOrderGrid.JTaxRate, " & _
                    "                   TOrderGrid.JTransRate, " & _
                    "                   TOrderBill.JChkrID, " & _
                    "                   TOrderGrid.JMultiUnitID " & _
                    "       ) AS VPurchOrderBill " & _
                    "       LEFT OUTER JOIN (" & _
                    "                SELECT TStockIOBill.JBillType, " & _
                    "                       TStockIOBill.JUseBillType, " & _
                    "                       JUseID = CASE " & _
                    "                                      WHEN TStockIOBill.JUseID > 0 THEN " & _
                    "                                           TStockIOBill.JUseID " & _
                    "                                     ELSE ABS(TStockIOBill.JUseID / 10) " & _
                    "                                END, " & _
                    "                       TStockIOGrid.JGoodsID, " & _
                    "                       JGridQty = SUM(TStockIOGrid.JGridQty),JMultiUnitID " & _
                    "                FROM   TStockIOBill " & _
                    "                       LEFT OUTER JOIN TStockIOGrid " & _
                    "                            ON  TStockIOGrid.JBillID = TStockIOBill.JID " & _
                    "                WHERE  (" & _
                    "                           (" & _
                    "                               TStockIOBill.JBillType = 1101 " & _
                    "                               AND JDeptID IN (SELECT JDeptID " & _
                    "                                               FROM   TDeptPara " & _
                    "                                               WHERE  JParaID = 7007 " & _
                    "                                                      AND JPara = 0) " & _
                    "                           ) " & _
                    "                           OR (TStockIOBill.JBillType = 1108) " & _
                    "                           OR (" & _
                    "                                  TStockIOBill.JBillType = 1102 " & _
                    "                                  AND JDeptID IN (SELECT JDeptID " & _
                    "                                                  FROM   TDeptPara " & _
                    "                                                  WHERE  JParaID = 7007 " & _
                    "                                                         AND JPara = 1) " & _
                    "                              ) " & _
                    "                       ) " & _
                    "                       AND TStockIOBill.JUseBillType = 1301 " & _
                    "                       AND TStockIOBill.JUseID <> -1 " & _
                    "                GROUP BY " & _
                    "                       TStockIOBill.JBillType, " & _
                    "                       TStockIOBill.JUseBillType, " & _
                    "                       CASE " & _
                    "                             WHEN TStockIOBill.JUseID > 0 THEN TStockIOBill.JUseID " & _
                    "                            ELSE ABS(TStockIOBill.JUseID / 10) " & _
                    "                       END, " & _
                    "                       TStockIOGrid.JGoodsID,JMultiUnitID " & _
                    "            ) AS VPurchBill " & _
                    "            ON  VPurchBill.JUseID = VPurchOrderBill.JID " & _
                    "            AND VPurchBill.JUseBillType = VPurchOrderBill.JBillType" & _
                    "            AND VPurchBill.JGoodsID = VPurchOrderBill.JGoodsID " & _
                    "             AND VPurchBill.JMultiUnitID = VPurchOrderBill.JMultiUnitID " & _
                    "        LEFT OUTER JOIN TDepartment " & _
                    "            ON  TDepartment.JID = VPurchOrderBill.JDeptID " & _
                    "       LEFT OUTER JOIN TStock " & _
                    "            ON  TStock.JID = VPurchOrderBill.JStockID " & _
                    "       LEFT OUTER JOIN TSupClient " & _
                    "            ON  TSupClient.JID = VPurchOrderBill.JSupClientID " & _
                    "       LEFT OUTER JOIN TGoods " & _
                    "            ON  TGoods.JID = VPurchOrderBill.JGoodsID " & _
                    "       LEFT OUTER JOIN TMultiUnit " & _
                    "            ON  TMultiUnit.JID = VPurchOrderBill.JmultiUnitID "
        PRunTransCmd(strSql)

        strSql = "alter view VAccGridForPurch " & _
                     " as" & _
                     " select TStockIOGrid.JID," & _
                     "    JMemo=right(CONVERT(char(10),TStockIOBill.JBillDate,102),5) + left(TSupClient.JSupClientName,14) " & _
                     "       + case TStockIOBill.JBillType when 1101 then '采购入库' when 1299 then '采购退货' else '' end " & _
                     "      + '['  + TStockIOBill.JBillCode +']', " & _
                     "    TStockIOGrid.JBillID, " & _
                     "        JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
                     "        JDebitAmt=case isnull((select JFunctionType from TBasicsort where TBasicsort.JFunctionID=30600 " & _
                     "    and TBasicsort.JID=TmpAccForBillTrans.JItemID),0) when 1 then TStockIOGrid.JGridAmt else   " & _
                     " round(TStockIOGrid.JGridAmt/(1+convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))),2)  " & _
                     " + TStockIOGrid.JSharedFeeAmt end, " & _
                     "        JDebitQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else  " & _
                     "    case when TStockIOGrid.JMultiUnitID>0 then  " & _
                     "     TStockIOGrid.JGridQty*TStockIOGrid.JTransRate else TStockIOGrid.JGridQty end end, " & _
                     "        JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='', " & _
                     "        JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1 " & _
                     "        from TStockIOBill " & _
                     "        left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                     "        left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID " & _
                     "        left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID " & _
                     "        left outer join TSupClient on TSupClient.JID=TStockIOBill.JSupClientID     " & _
                     "    left outer join " & _
                     "           (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)        " & _
                     "    as TmpAccForBillTrans  " & _
                     "  on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID " & _
                     "        left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0) " & _
                     "        where TStockIOBill.JBillType in (1101,1299) and TStockIOBill.JUseID>=0   " & _
                     " and   TStockIOGrid.JGridAmt<>0" & _
                     " union all    " & _
                     "        select TStockIOGrid.JID,       " & _
                     "  JMemo=right(CONVERT(char(10),TStockIOBill.JBillDate,102),5) + left(TSupClient.JSupClientName,14)+       " & _
                     " case TStockIOBill.JBillType when 1101 then '采购入库' when 1299 then '采购退货' else '' end       " & _
                     "+ '['  + TStockIOBill.JBillCode +']',  " & _
                     " TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
                     "        JDebitAmt=TStockIOGrid.JGridAmt-round(TStockIOGrid.JGridAmt/ " & _
                     "      (1+convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))),2), " & _
                     "        JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='', " & _
                     "        JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0, " & _
                     "     JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " & _
                     "         where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " & _
                     "         when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=1 " & _
                     "        from TStockIOBill " & _
                     "        left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID   " & _
                     " left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID " & _
                     "       left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID " & _
                     "    left outer join TSupClient on TSupClient.JID=TStockIOBill.JSupClientID " & _
                     "       left outer join (select JDeptID,JItemID=TBasicSort.JID,JAccID=JAccID from TBasicSort, " & _
                     "     TAccForBillTrans where TAccForBillTrans.JFunctionID=217101  and TBasicSort.JFunctionID=30600)  " & _
                     "        as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID   " & _
                     "  and  TmpAccForBillTrans.JItemID=TGoods.JClassID     " & _
                     " where  TStockIOBill.JBillType in (1101,1299)  and TStockIOBill.JUseID>=0       " & _
                     "  and convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))<>0   " & _
                     " and (select JFunctionType from TBasicsort where TBasicsort.JFunctionID=30600   " & _
                     " and TBasicsort.JID=TmpAccForBillTrans.JItemID)<>1  and TStockIOGrid.JGridAmt<>0   " & _
                     " union all        " & _
                     "        select JID=0,    " & _
                     "   JMemo=right(CONVERT(char(10),TStockIOBill.JBillDate,102),5) + left(TSupClient.JSupClientName,14) " & _
                     "       + case TStockIOBill.JBillType when 1101 then '采购入库' when 1299 then '采购退货' else '' end " & _
                     "     + '['  + TStockIOBill.JBillCode +']',   JBillID=TStockIOBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
                     "        JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TStockIOBill.JBillAmt,JCreditQty=0.0, " & _
                     "        JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0, " & _
                     "        JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " & _
                     "         where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " & _
                     "         when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=-1 " & _
                     "        from TStockIOBill    " & _
                     " left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID " & _
                     "     left outer join TSupClient on TSupClient.JID=TStockIOBill.JSupClientID " & _
                     "       left outer join  " & _
                     "          (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=212101)        " & _
                     "        as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
                     " where TStockIOBill.JBillType in (1101,1299) and TStockIOBill.JUseID>=0   "
        PRunTransCmd(strSql)

        strSql = "alter PROC CMemberCardAccHist(@MachineCode varchar(100),@BeginYM VARCHAR(20), " & _
                   " @EndYM VARCHAR(20),@CardID VARCHAR(8000)='',@sSelectFields VARCHAR(8000)='*', @bPrintOut INT =1,@bSubGroup VARCHAR(20) =1) " & _
                   "   AS " & _
                   "   DECLARE @TmpName VARCHAR(100) " & _
                   "  DECLARE @TmpName2 VARCHAR(100) " & _
                   "  DECLARE @sql VARCHAR(8000) " & _
                   "  DECLARE @Cardsql VARCHAR(8000) " & _
                   "  DECLARE @Fields VARCHAR(8000) " & _
                   "  DECLARE @CurrYM VARCHAR(20) DECLARE @sOtherGroupFields VARCHAR(20) " & _
                   "  SET @TmpName='#tmp'+ @MachineCode " & _
                   "  SET @TmpName2='tempdb.dbo.temp'+ @MachineCode IF @bSubGroup=0 " & _
                   "   SET @sOtherGroupFields='' ELSE  	SET @sOtherGroupFields=',JYear,JMonth' exec('IF EXISTS(SELECT * FROM tempdb.dbo.sysobjects " & _
                   "  WHERE NAME =''temp'+@MachineCode+''') drop table ' + @TmpName2 ) " & _
                   "  SET @Fields=' JMemberCardID,JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty, " & _
                   "  JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JConsumeCount,JYearFillAmt,JOpenFillAmt,JInFillAmt, " & _
                   "  JOutFillAmt,JEndFillAmt,JOpenTimes,JCurrentInTimes,JCurrentOutTimes,JEndTimes ' " & _
                   "  SET @Cardsql ='' " & _
                   "  IF @CardID <>''  " & _
                   "     SET @Cardsql=' and JMemberCardID in '+ @CardID " & _
                   "  set @CurrYM=(SELECT JPara FROM TSystemPara " & _
                   " WHERE JID=41006 )*100+(SELECT JPara FROM TSystemPara  WHERE JID=41007)  " & _
                   "  SET @sql = " & _
                   "  'Select top 0 * INTO '+ @TmpName + ' from TMemberCardAcc" & _
                   "  if ' +@BeginYM + '>=' +@CurrYM +'   " & _
                   "    BEGIN  " & _
                   "      	Insert into '+ @TmpName +'(JMemberCardID'+@sOtherGroupFields +',JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty, " & _
                   "  JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JConsumeCount) exec CMembercardIntegralBalance @BalanceType=0, " & _
                   "  @sFields=''JMemberCardID'+@sOtherGroupFields +',JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty,JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JConsumeCount'', " & _
                   "  @CardID='''+ @CardID +''',@iGroupby='+@bSubGroup+' " & _
                   "  Insert into ' + @TmpName +'(JMemberCardID'+@sOtherGroupFields +',JYearFillAmt,JOpenFillAmt,JInFillAmt, " & _
                   "  JOutFillAmt,JEndFillAmt) exec CMembercardFillBalance @BalanceType=0,@CardID='''+ @CardID +''' ,@iGroupby ='+@bSubGroup+'  " & _
                   "    END " & _
                   "        ELSE IF '+@EndYM +'<'+ @CurrYM +' " & _
                   "        Insert into ' + @TmpName + ' Select '+@Fields+' from TMemberCardAccHist Where JYear*100+JMonth >= '+@BeginYM " & _
                   "   +'and JYear*100+JMonth <= '+@EndYM +@Cardsql +' else   " & _
                   "      BEGIN " & _
                   "   Insert into ' + @TmpName +'(JMemberCardID'+@sOtherGroupFields +',JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty, " & _
                   "  JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty) " & _
                   " exec CMembercardIntegralBalance @BalanceType=0, " & _
                   "  @sFields=''JMemberCardID'+@sOtherGroupFields +',JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty,JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JConsumeCount'', " & _
                   "  @CardID='''+ @CardID +''',@iGroupby='+@bSubGroup+'  " & _
                   "          Insert into ' + @TmpName +'(JMemberCardID'+@sOtherGroupFields +',JYearFillAmt,JOpenFillAmt,JInFillAmt, " & _
                   "  JOutFillAmt,JEndFillAmt) exec CMembercardFillBalance @BalanceType=0,@CardID='''+ @CardID +''' ,@iGroupby ='+@bSubGroup+'  " & _
                   "   Insert into ' + @TmpName +' Select '+@Fields+' from TMemberCardAccHist Where JYear*100+JMonth >='+ @BeginYM +' and JYear*100+JMonth <=' " & _
                   "   + @EndYM +@Cardsql +' 		         END   " & _
                   "     SELECT '+@sSelectFields+' into '+@TmpName2 +' from  " & _
                   "     (Select JMemberCardID,JCardCode=isnull(m.JEmpCode,''''),JCardName=isnull(m.JEmpName,''''), " & _
                   "  JCardClassID,JCardClassName=isnull(c.JClassName,''''),JDeptCode=isnull(d.JClassCode,''''),JDeptName=isnull(d.JClassName,'''')   " & _
                   "   '+@sOtherGroupFields +',JYearCustomAmt=isnull(sum(a.JYearCustomAmt),0),JCustomAmt=isnull(sum(a.JCustomAmt),0),  " & _
                   "   JYearInQty=isnull(sum(a.JYearInQty),0),JYearOutQty=isnull(sum(a.JYearOutQty),0),  " & _
                   "   JOpenQty=isnull(sum(a.JOpenQty),0),JCurrentInQty=isnull(sum(a.JCurrentInQty),0),JCurrentOutQty=isnull(sum(a.JCurrentOutQty),0),  " & _
                   "   JEndQty=isnull(sum(a.JEndQty),0),JConsumeCount=isnull(sum(a.JConsumeCount),0),  " & _
                   "   JYearFillAmt=isnull(sum(a.JYearFillAmt),0),JOpenFillAmt=isnull(sum(a.JOpenFillAmt),0),JInFillAmt=isnull(sum(a.JInFillAmt),0),  " & _
                   "   JOutFillAmt=isnull(sum(a.JOutFillAmt),0),JEndFillAmt=isnull(sum(a.JEndFillAmt),0),  " & _
                   "   JOpenTimes=isnull(SUM(a.JOpenTimes),0),  " & _
                   "   JCurrentInTimes=isnull(SUM(a.JCurrentInTimes),0),JCurrentOutTimes=isnull(SUM(a.JCurrentOutTimes),0),JEndTimes=isnull(SUM(a.JEndTimes),0)   " & _
                   "     FROM '+@TmpName + ' a   " & _
                   "     left outer Join TMemberCard m on m.JID =a.JMemberCardID   " & _
                   "    left outer Join TMemberCardClass c on c.JID =m.JCardClassID   " & _
                   "    left outer Join TDepartment d on d.JID =m.JDeptID   " & _
                   "    Group By JMemberCardID,m.JEmpCode,m.JEmpName,JCardClassID,c.JClassName,d.JClassCode,d.JClassName   " & _
                   "  '+@sOtherGroupFields +' " & _
                   "    ) b  order by JCardCode'        " & _
                   "  exec (@sql)  " & _
                   "   if @bPrintOut =1  " & _
                   "  EXEC('select * from '+@TmpName2)   "
        PRunTransCmd(strSql)

        strSql = " create proc CMemberConsume(@MachineCode varchar(100),@BeginYM VARCHAR(20), " & _
                        "  @EndYM VARCHAR(20),@CardID VARCHAR(8000)='') " & _
                        "     as  " & _
                        "    DECLARE @TmpName2 VARCHAR(100) " & _
                        "   DECLARE @sql VARCHAR(8000) " & _
                        " DECLARE @Cardsql VARCHAR(8000) " & _
                        " SET @TmpName2='tempdb.dbo.temp'+ @MachineCode " & _
                        " exec CMemberCardAccHist @MachineCode=@MachineCode,@BeginYM=@BeginYM,@EndYM=@EndYM,@CardID=@CardID, @bPrintOut=0,@bSubGroup=0" & _
                        " IF len(@CardID)=0  " & _
                        "     SET @Cardsql='' ELSE 	SET @Cardsql=' Where m.JID in '+@CardID " & _
                        " SET @sql=' SELECT m.JID, m.JDeptID, m.JEmpCode, m.JEmpName, m.JContractAddress, m.JEmail,  " & _
                        "     m.JBirthday, m.JTele, m.JMobileNumber, m.JLove, m.JMemo, " & _
                        "  m.JFillID,m.JPassword, CASE m.JCustomSex WHEN 0 THEN ''男'' ELSE ''女'' END AS JSexName,  " & _
                        "     m.JStateID, c.JClassName, c.JDiscRate,c.JintegralID, " & _
                        "  v.JYearCustomAmt AS JCustomAmt,v.JCurrentInQty, v.JEndQty,v.JConsumeCount, " & _
                        "  v.JOutFillAmt, v.JEndFillAmt    FROM TMemberCard m " & _
                        " LEFT OUTER JOIN TMemberCardClass c ON m.JCardClassID = c.JID " & _
                        " LEFT OUTER JOIN '+@TmpName2+' v ON v.JMemberCardID = m.JID '+ @Cardsql  EXEC (@sql) "
        PRunTransCmd(strSql)

        strSql = "alter PROC CMemberCardAccReport( " & _
                            "                                   @MachineCode VARCHAR(100), " & _
                            "                                   @BeginYM VARCHAR(20), " & _
                            "                                   @EndYM VARCHAR(20), " & _
                            "                                   @CardID VARCHAR(8000) = '', " & _
                            "                                   @sSelectFields VARCHAR(8000) = '*', " & _
                            "                                   @sVCondition VARCHAR(8000)='' " & _
                            "                               )  " & _
                            "          AS  " & _
                            "            DECLARE @TmpName2  VARCHAR(100) " & _
                            "         DECLARE @sql       VARCHAR(8000) " & _
                            "         DECLARE @sFields   VARCHAR(8000) " & _
                            "         SET @sFields =      'JMemberCardID, JCardCode,JCardName,JCardClassID,JCardClassName,JDeptCode,JDeptName, " & _
                            "          JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JOpenFillAmt,JInFillAmt,JOutFillAmt,JEndFillAmt,  " & _
                            "        JOpenTimes,JCurrentInTimes,JCurrentOutTimes,JEndTimes '" & _
                            " SET @TmpName2 = 'tempdb.dbo.temp' + @MachineCode  " & _
                            "         EXEC CMemberCardAccHist @MachineCode = @MachineCode, " & _
                            "     @BeginYM = @BeginYM, " & _
                            "     @EndYM = @EndYM, " & _
                            "     @CardID = @CardID, " & _
                            "     @sSelectFields = @sSelectFields, " & _
                            "     @bPrintOut = 0" & _
                            " SET @sql = 'SELECT TOP 0 ' + @sFields + ' INTO #Group FROM ' + @TmpName2 " & _
                            "    + '                 " & _
                            "     INSERT INTO #Group(' + @sFields + " & _
                            "     ')          " & _
                            " SELECT JMemberCardID,JCardCode,JCardName,JCardClassID,JCardClassName,JDeptCode,JDeptName,  " & _
                            "         JOpenQty=0.0,JCurrentInQty,JCurrentOutQty,JEndQty=0.0,JOpenFillAmt=0.0,JInFillAmt,JOutFillAmt, " & _
                            "        JEndFillAmt=0.0,JOpenTimes=0.0,JCurrentInTimes,JCurrentOutTimes,JEndTimes=0.0          " & _
                            "       FROM ' " & _
                            "    + @TmpName2 + '                     " & _
                            "            INSERT INTO #Group(' + @sFields + " & _
                            "     ')     " & _
                            "     SELECT JMemberCardID,JCardCode,JCardName,JCardClassID,JCardClassName,JDeptCode,JDeptName,   " & _
                            "        JOpenQty,JCurrentInQty=0.0,JCurrentOutQty=0.0,JEndQty=0.0,JOpenFillAmt,JInFillAmt=0.0,JOutFillAmt=0.0, " & _
                            "         JEndFillAmt=0.0,JOpenTimes,JCurrentInTimes=0.0,JCurrentOutTimes=0.0,JEndTimes=0.0          " & _
                            "       FROM ' " & _
                            "     + @TmpName2 + ' WHERE (jyear*100+JMonth)=(SELECT MIN(jyear*100+JMonth) FROM ' + @TmpName2 + " & _
                            "       ')     " & _
                            "              SELECT JMemberCardID, JCardCode,JCardName,JCardClassID,JCardClassName,JDeptCode,JDeptName,  " & _
                            "         JOpenQty=sum(JOpenQty),JCurrentInQty=sum(JCurrentInQty),JCurrentOutQty=sum(JCurrentOutQty), " & _
                            "         JEndQty=sum(JOpenQty)+sum(JCurrentInQty)-sum(JCurrentOutQty), " & _
                            "         JOpenFillAmt=sum(JOpenFillAmt),JInFillAmt=sum(JInFillAmt),JOutFillAmt=sum(JOutFillAmt), " & _
                            "        JEndFillAmt=sum(JOpenFillAmt)+sum(JInFillAmt)-sum(JOutFillAmt),  " & _
                            "       JOpenTimes=sum(JOpenTimes),JCurrentInTimes=sum(JCurrentInTimes),JCurrentOutTimes=sum(JCurrentOutTimes), " & _
                            "         JEndTimes=sum(JOpenTimes)+sum(JCurrentInTimes)-sum(JCurrentOutTimes)    " & _
                            "       from #Group    " & _
                            " '+@sVCondition +'   " & _
                            "        GROUP BY  JMemberCardID, JCardCode,JCardName,JCardClassID,JCardClassName,JDeptCode,JDeptName' " & _
                            "       exec (@sql)  "
        PRunTransCmd(strSql)

        strSql = "insert into tuserfunc values(1,30603,35010) " & _
                 "insert into tusergroupfunc values(1,30603,35010) "
        PRunTransCmd(strSql)

        strSql = "CREATE VIEW VMemberLevel AS " & _
                "SELECT TMemberLevel.JID, TMemberLevel.JFunctionID, " & _
                " CASE JFunctionID " & _
                " WHEN 1 THEN '累计消费额' " & _
                " WHEN 2 THEN '累计积分' " & _
                " ELSE '未知' " & _
                " END AS JFunctionType, " & _
                " TMemberLevel.JStandardAmt, TMemberLevel.JCardClassID, " & _
                "TMemberCardClass.JClassName AS JLevelName,TMemberLevel.JMemo " & _
                " FROM TMemberLevel  "
        strSql = strSql + " LEFT OUTER JOIN TMemberCardClass ON  TMemberCardClass.JID=TMemberLevel.JCardClassID"
        PRunTransCmd(strSql)

        strSql = "ALTER TABLE TMemberCardClass ADD JNoDiscWhenZero INT DEFAULT 0 "
        PRunTransCmd(strSql)

        strSql = "UPDATE TMemberCardClass SET JNoDiscWhenZero = 0 "
        PRunTransCmd(strSql)

        strSql = "ALTER VIEW VMembercard AS " & _
                "SELECT TMemberCard.JID, TMemberCard.JDeptID, " & _
                    " TMemberCard.JEmpCode, TMemberCard.JEmpName, TMemberCard.JTele, " & _
                    " TMemberCard.JConsumeCount, TMemberCard.JBirthday, " & _
                    " TMemberCard.JEmail, TMemberCard.JCustomAddress, " & _
                    " TMemberCard.JIdentityCode, TMemberCard.JSizeID, " & _
                    " ISNULL(TGoodsAuxAtt.JClassName, '') AS JSizeName, " & _
                    " TMemberCardClass.JDiscID," & _
                    " CASE TMemberCardClass.JDiscID" & _
                    " WHEN 0 THEN '会员折扣'" & _
                    " WHEN 1 THEN '会员价'" & _
                    " WHEN 2 THEN '消费金额折扣'" & _
                    " ELSE ''" & _
                    " END AS JDiscName, " & _
                    "  CASE TMemberCardClass.JDiscID" & _
                    "  WHEN 0 THEN TMemberCardClass.JDiscRate" & _
                    "  WHEN 2 THEN " & _
                    "  ISNULL(" & _
                    " ( SELECT TOP 1 JDiscount " & _
                    " FROM TMemCardConsumeDisc " & _
                    " WHERE JTotalConsumeAmt <= ( TMemberCard.JYearConsumeAmt + TMemberCard.JCustomAmt + ISNULL(VCustomCard.JBillAmt, 0.0) )" & _
                    " AND JFunctionID = 30060 " & _
                    " ORDER BY JTotalConsumeAmt DESC ), 1 )" & _
                    " ELSE 0" & _
                    " END AS JDiscRate," & _
                    " TMemberCard.JCardClassID," & _
                    " TMemberCardClass.JClassCode AS JCardClassCode, " & _
                    " TMemberCardClass.JClassName AS JCardClassName, " & _
                    " TMemberCardClass.JNoDiscWhenZero AS JNoDiscWhenZero, " & _
                    " TMemberCard.JYearConsumeAmt + TMemberCard.JCustomAmt + ISNULL(VCustomCard.JBillAmt, 0.0) AS JCustomAmt, " & _
                    " CASE TMemberCard.JDeptID " & _
                    " WHEN 0 THEN '' " & _
                    " ELSE TDepartment.JClassName " & _
                    "END AS JDeptName, " & _
                    " TMemberCard.JPassword, " & _
                    " JCustomSexName = CASE TMemberCard.JCustomSex " & _
                        " WHEN 0 THEN '男' " & _
                        " ELSE '女' " & _
                    " END, " & _
                    " TMemberCard.JCustomSex, " & _
                    " TMemberCard.JInputrID, TMemberCard.JMobileNumber, " & _
                    " TMemberCard.JFillID, TMemberCard.JOpenQty, TMemberCard.JOpenFillAmt, " & _
                    " TMemberCard.JInFillQty, TMemberCard.JInFillAmt, TMemberCard.JOutFillQty, " & _
                    " TMemberCard.JOutFillAmt, TMemberCard.JEndFillAmt, TMemberCard.JCardType, " & _
                    " TMemberCard.JBeginDate, TMemberCard.JEndDate, TMemberCard.JStateID, " & _
                    " TMemberCard.JBuildDate, TMemberCard.JBuildBatchCode, u.JUserName, " & _
                    " TMemberCard.JChkrID, TMemberCard.JChkDate, TMemberCard.JMemo, " & _
                    " TMemberCard.JNoUse, TMemberCard.JEndQty," & _
                    " CASE TMemberCard.JStateID " & _
                    " WHEN -3 THEN '作废' " & _
                    " WHEN -2 THEN '挂失' " & _
                    " WHEN -1 THEN '停用' " & _
                    " WHEN 0 THEN '未使用' " & _
                    " WHEN 1 THEN '领用中' " & _
                    " WHEN 2 THEN '已发放' " & _
                    " WHEN 3 THEN '已使用' " & _
                    " END AS JUseState " & _
                " FROM TMemberCard " & _
                " LEFT OUTER JOIN TMemberCardClass ON TMemberCardClass.JID = TMemberCard.JCardClassID " & _
                " LEFT OUTER JOIN " & _
                " ( SELECT JCustomID, JBillAmt = SUM(JBillAmt) " & _
                " FROM TPosBill " & _
                " WHERE JCustomID > 0 " & _
                " GROUP BY JCustomID ) VCustomCard ON VCustomCard.JCustomID = TMemberCard.JID " & _
                " LEFT OUTER JOIN TGoodsAuxAtt ON TGoodsAuxAtt.JID = TMemberCard.JSizeID " & _
                " LEFT OUTER JOIN TDepartment ON TDepartment.JID = TMemberCard.JDeptID " & _
                " LEFT OUTER JOIN TUser u ON u.JID = TMemberCard.JInputrID  "
        PRunTransCmd(strSql)

        If PSelectDSWithTrans("sysobjects", " where name = 'VAccGridBrow'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop view VAccGridBrow"

            PRunTransCmd(strSql)
        End If

        strSql = "create view VAccGridBrow as " & _
                    "select   taccbill.JID,taccbill.JDeptID,JAccID,tdepartment.JClassCode,tdepartment.JClassName,JBillDate,JBillCode," & _
                    " taccgrid.JMemo,JAccCode,JAccName,JDebitQty=case JDebitQty when 0 then null else JDebitQty end, " & _
                    " JCreditQty=case JCreditQty when 0 then null else JCreditQty end, " & _
                    " JDebitAmt=case JDebitAmt when 0 then null else JDebitAmt end, " & _
                    " JCreditAmt=case JCreditAmt when 0 then null else JCreditAmt end, " & _
                    " JBillType,JBillTypeName=TAccBillClass.JClassName, JInputrID,JInputrName=tinputer.JUserName,JChkrID,JChkrName=isnull(TChker.JUserName,''), " & _
                    "                 JMakerID,JMakerName=isnull(TMaker.JUserName,''), JClipPages=case JClipPages when 0 then null else JClipPages end," & _
                    "                  JSettlementName=isnull(TSettlement.JClassName,''), JSettlementDate,JDCName=case when JDebitQty<>0 or JDebitAmt<>0 " & _
                    "                  then '借' else '贷' end, JDCID=case when JDebitQty<>0 or JDebitAmt<>0 then 1 else -1 end, JPrice=case when JDebitQty<>0 " & _
                    "                  then JDebitAmt/JDebitQty when JCreditQty<>0 then JCreditAmt/JCreditQty else null end from taccgrid  " & _
                    "                  left outer join taccbill on taccbill.jid=taccgrid.jbillid " & _
                    "                  left outer join tdepartment on tdepartment.jid=taccbill.JDeptID " & _
                    "                  left outer join taccount on taccount.jid=taccgrid.jaccid  " & _
                    "                 left outer join TAccBillClass on TAccBillClass.jid=taccbill.JBillType " & _
                    "                  left outer join tuser as tinputer on tinputer.jid=taccbill.JInputrID " & _
                    "                  left outer join tuser as TChker on TChker.JID=taccbill.JChkrID " & _
                    "                  left outer join tuser as TMaker on TMaker.JID=taccbill.JMakerID  " & _
                    "                  left outer join TSettlement on TSettlement.JID=taccgrid.JSettlementID " & _
                    "                 Where taccbill.JUseID >= 0"
        PRunTransCmd(strSql)

        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBill'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop view VAccBill"

            PRunTransCmd(strSql)
        End If

        strSql = "Create View VAccBill as " & _
                    " select " & _
                    " TAccBill.JID, " & _
                    " TAccBill.JBillType, " & _
                    " JBillClassCode=case TAccBill.JBillType when 0 then '' else TAccBillClass.JClassCode end, " & _
                    " JBillClassName=case TAccBill.JBillType when 0 then '' else TAccBillClass.JClassName end, " & _
                    " TAccBill.JBillDate, " & _
                    " TAccBill.JDeptID, " & _
                    " JDeptCode=case TAccBill.JDeptID when 0 then '' else TDepartment.JClassCode end, " & _
                    " JDeptName=case TAccBill.JDeptID when 0 then '' else TDepartment.JClassName end, " & _
                    " TAccBill.JBillCode, " & _
                    " TAccBill.JClipPages, " & _
                    " TAccBill.JMakerID, " & _
                    " JMakerName=case TAccBill.JMakerID when 0 then '' else TUserMakerID.JUserName end, " & _
                    " TAccBill.JChkrID, " & _
                    " JChkrName=case TAccBill.JChkrID when 0 then '' else TUserChkrID.JUserName end, " & _
                    " TAccBill.JInputrID, " & _
                    " JInputrName=case TAccBill.JInputrID when 0 then '' else TUserInputrID.JUserName end, " & _
                    " TAccBill.JCashierID, " & _
                    " JCashierName=case TAccBill.JCashierID when 0 then '' else TUserCashierID.JUserName end, " & _
                    " TAccBill.JUseID,  " & _
                    " TAccBill.JAutoBillID " & _
                    " From TAccBill " & _
                    " left outer join TAccBillClass on TAccBill.JBillType=TAccBillClass.JID " & _
                    " left outer join TDepartment on TAccBill.JDeptID=TDepartMent.JID " & _
                    " left outer join  TUser as TUserMakerID on TAccBill.JMakerID=TUserMakerID.JID " & _
                    " left outer join TUser as TUserChkrID on TAccBill.JChkrID=TUserChkrID.JID " & _
                    " left outer join TUser as TUserInputrID on TAccBill.JInputrID=TUserInputrID.JID " & _
                    " left outer join TUser as TUserCashierID on TAccBill.JCashierID=TUserCashierID.JID "
        PRunTransCmd(strSql)

        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillDetailBrowse'").Tables(0).Rows.Count > 0 Then
            strSql = " Drop view VAccBillDetailBrowse"

            PRunTransCmd(strSql)
        End If

        strSql = " create View VAccBillDetailBrowse " & _
                "                                as " & _
                "                       select	TAccBill.JID, " & _
                "                        	TAccBill.JDeptID, " & _
                "                           	JDeptName =case TAccBill.JDeptID when 0 then '' else TDepartment.JClassName end, " & _
                "                            	TAccBill.JBillDate, " & _
                "                        	TAccBill.JBillType, " & _
                "                           	JBillClassCode= case TAccBill.JBillType when 0 then '' else TAccBillClass.JClassCode end, " & _
                "                        	TAccBill.JBillCode, " & _
                "                           	TAccGrid.JMemo, " & _
                "                           	TAccGrid.JAccID, " & _
                "                           	JAccName=case TAccGrid.JAccID when 0 then '' else TAccount.JAccName end, " & _
                "                      	JAuxName=substring(isnull(case  when JAuxDeptID>0  then '\'+Tmp.JClassName end ,'')+ " & _
                "                      		isnull(case when  JAuxPersonID>0  then '\'+TEmployee.JEmpName end,'') + " & _
                "                      		isnull(case when JAuxSupClientID>0 then '\'+TSupClient.JSupClientName end,'')+ " & _
                "                             isnull(case when  JAux1>0  then '\'+TAccItem.JClassName end,'')+ " & _
                "                           isnull(case when  JAux2>0  then '\'+TInnerSupClient.JClassName end,'')   " & _
                "                              ,2,100), " & _
                "                              TAccount.JDCID,  " & _
                "                             TAccGrid.JDebitAmt, " & _
                "                          	TAccGrid.JCreditAmt,   " & _
                "                             	TAccGrid.JDebitQty, " & _
                "                          	TAccGrid.JCreditQty, " & _
                "                       	JChkrChooseID=case TAccBill.JChkrID when 0 then 0 else 1 end, " & _
                "                        	JMakerChooseID=case TAccBill.JMakerID when 0 then 0 else 1 end, " & _
                "                         	TAccBill.JInputrID, " & _
                "                           	JInputrName=TUser.JUserName, " & _
                "                           	TAccBill.JChkrID, " & _
                "                        	JChkrName = case TAccBill.JChkrID When 0 then '' else TUserChkrID.JUserName end, " & _
                "                        	TAccBill.JMakerID, " & _
                "                           	JMakerName = case TAccBill.JMakerID When 0 then '' else TUserMakerID.JUserName end, " & _
                "                        	TAccBill.JCashierID, " & _
                "                          	JCashierName=case TAccBill.JCashierID when 0 then '' else TUserCashierID.JUserName end, " & _
                "                        	TAccBill.JUseID, " & _
                "                        	TAccBill.JAutoBillID, " & _
                "                        	JUseName=case TAccBill.JUseID when 0 then '' else '作废' end  " & _
                "                         From 	TAccBill   " & _
                "                       	LEFT OUTER JOIN TDepartment on TAccBill.JDeptID = TDepartment.JID   " & _
                "                         	LEFT OUTER JOIN TUser on TAccBill.JInputrID = TUser.JID  " & _
                "                        	LEFT OUTER JOIN TUser as TUserChkrID on TAccBill.JChkrID = TUserChkrID.JID  " & _
                "                        	LEFT OUTER JOIN TUser as TUserMakerID on TAccBill.JMakerID = TUserMakerID.JID  " & _
                "                        	LEFT OUTER JOIN TUser as TUserCashierID on TAccBill.JCashierID = TUserCashierID.JID  " & _
                "                        	LEFT OUTER JOIN TAccGrid on TAccBill.JID = TAccGrid.JBillID  " & _
                "                      	LEFT OUTER JOIN TAccount on TAccount.JID = TAccGrid.JAccID  " & _
                "                     	LEFT OUTER JOIN TAccBillClass on TAccBillClass.JID = TAccBill.JBillType		 " & _
                "                    	left outer join TSupClient on TAccGrid.JAuxSupClientID=TSupClient.JID  " & _
                "                      	left outer join TEmployee on TAccGrid.JAuxPersonID=TEmployee.JID  " & _
                "                      	left outer join TDepartment Tmp on TAccGrid.JAuxDeptID = Tmp.JID    " & _
                "                   	left outer join TAccItem   on TAccItem.JID = TAccGrid.JAux1  " & _
                "                      	left outer join TDepartment as TInnerSupClient on TInnerSupClient.JID=TAccGrid.JAux2  " & _
                "             	WHERE TAccBill.JUseID >=0 "
        PRunTransCmd(strSql)

        strSql = "insert into TopBottom values(1201,46,'客户代码','客户代码:',20,19,0,0,'') " & _
                "insert into TopBottom values(1199,46,'客户代码','客户代码:',20,19,0,0,'')" & _
                "insert into TopBottom values(1302,47,'客户代码','客户代码:',20,19,0,0,'')" & _
                "insert into TopBottom values(1402,47,'客户代码','客户代码:',20,19,0,0,'')"
        PRunTransCmd(strSql)

        strSql = " alter View VSalePOSAll " & _
            "            as     " & _
            "        select JBillDate,JDeptID,JGoodsID,JPointSalePrice,JAuxAttID1,JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,'')," & _
            "        JAuxAttID2,JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''),JStockQty,JGoodsCode,JGoodsName,JSupClientID from ( " & _
            "            select JBillDate,b.JDeptID,g.JGoodsID," & _
            "        JAuxAttID1=isnull(x.JAuxAttID1,0),JAuxAttID2=isnull(x.JAuxAttID2,0),      " & _
            "            JStockQty= case when JMultiUnitID>0 then case isnull(x.JGoodsID,0) " & _
            "                when 0 then -g.JGridQty else -isnull(x.JAuxQty,0) end * JTransRate else case isnull(x.JGoodsID,0) " & _
            "                when 0 then -g.JGridQty else -isnull(x.JAuxQty,0) end  end " & _
            "                from TStockIOBill  b  " & _
            "                left outer join TStockIOGrid g on g.JBillID=b.JID   " & _
            "                left outer join TStockIOGridAux x on x.JBillID=b.JID and x.JGoodsID=g.JGoodsID  " & _
            "                where b.JUseID>=0 and b.JBillType in (1101,1299) " & _
            "               union all      " & _
            "    select JBillDate,b.JDeptID,g.JGoodsID,     " & _
            "        JAuxAttID1=isnull(x.JAuxAttID1,0),JAuxAttID2=isnull(x.JAuxAttID2,0),     " & _
            "                  JStockQty= case when JMultiUnitID>0 then case isnull(x.JGoodsID,0)      " & _
            "                when 0 then g.JGridQty else isnull(x.JAuxQty,0) end * JTransRate else case isnull(x.JGoodsID,0) " & _
            "                when 0 then g.JGridQty else isnull(x.JAuxQty,0) end  end                from TStockIOBill  b  " & _
            "                 left outer join TStockIOGrid g on g.JBillID=b.JID   " & _
            "                 left outer join TStockIOGridAux x on x.JBillID=b.JID and x.JGoodsID=g.JGoodsID  " & _
            "       where b.JUseID>=0 and b.JBillType in (1201,1199)    " & _
            "                union all          " & _
            "        select JBillDate,JDeptID,JGoodsID,JAuxAttID1,JAuxAttID2,JStockQty from (        " & _
            "      select JBillDate,JStockID,JGoodsID,JAuxAttID1,JAuxAttID2,JStockQty=JGridQty from TPosBill      " & _
            "      left outer join TPosGrid on TPosBill.JID=TPosGrid.JBillID      " & _
            "           union all         " & _
            "      select JBillDate,JStockID,JGoodsID,JAuxAttID1,JAuxAttID2,JStockQty=JGridQty from TPosBillHist      " & _
            "      left outer join TPosGridHist on TPosBillHist.JBillID=TPosGridHist.JBillID         " & _
            "    ) a  left outer join TStock " & _
            "           on TStock.JID= JStockID     " & _
            "           ) as c  " & _
            "           left outer join TGoods" & _
            "           on JGoodsID=TGoods.JID" & _
            "           left outer join TGoodsAuxAtt as TGoodsAuxAtt1  " & _
            "           on TGoodsAuxAtt1.JID=JAuxAttID1 " & _
            "           left outer join TGoodsAuxAtt as TGoodsAuxAtt2 " & _
            "           on TGoodsAuxAtt2.JID=JAuxAttID2" & _
            "           where JSupClientID<>0   "
        PRunTransCmd(strSql)

        strSql = "alter proc CInventPercent(@sMachineCode varchar(50)='12345', " & _
                "   @sDeptID varchar(8000)='', " & _
                "   @sCondtion varchar(8000)='',@sBeginYM varchar(50)='', " & _
                "   @sEndYM varchar(50)='') " & _
                "      as " & _
                " declare @sCostPriceTable as varchar(50)" & _
                " declare @sSql as varchar(8000)" & _
                " declare @iYM as int" & _
                " declare @iEYM as int" & _
                " set @iYM=year(@sBeginYM)*100+month(@sBeginYM)" & _
                " set @iEYM=year(@sEndYM)*100+month(@sEndYM)" & _
                " set @sCostPriceTable='tmp'+ @sMachineCode +'CostPrice'" & _
                " exec CCostPriceForAvg @sMachineCode,@sDeptID,'','',@iYM,@iEYM" & _
                " set @sSql='select a.JDeptID,JDeptCode=JClassCode,JDeptName=JClassName,JBillInAmt,JBillOutAmt,JStockAmt=isnull(JStockAmt,0)," & _
                "  JFullPer =case when isnull(JStockAmt,0)=0 then 0 else round(JBillInAmt/JStockAmt*100,4) end," & _
                "  JDeficPer =case when isnull(JStockAmt,0)=0 then 0 else round(JBillOutAmt/JStockAmt*100,4) end" & _
                " from (" & _
                " select JDeptID,JBillInAmt=SUM(JBillInAmt),JBillOutAmt=Sum(JBillOutAmt)" & _
                " from(" & _
                " select JDeptID,JBillInAmt=case when JBillType=1104 then JBillAmt else 0 end," & _
                " JBillOutAmt=case when JBillType=1204 then JBillAmt else 0 end" & _
                " from tStockIOBill  " & _
                " '+ @sCondtion +' and JBillType in(1104,1204)" & _
                " ) AS C" & _
                " group by JDeptID" & _
                "  ) a" & _
                " left outer join(" & _
                " select tSaleBill.JDeptID,JStockAmt=sum(JGridQty * isnull(JCostPrice,0)) from" & _
                " (" & _
                " select JYear=year(JBillDate),JMonth=month(JBillDate),JDeptID,JGoodsID,JGridQty=sum(JGridQty)" & _
                " from tStockIOGrid" & _
                " left outer join tStockIOBill on tStockIOBill.JID=JBillID" & _
                " '+ @sCondtion +' and JBillType in(1201)" & _
                " group by JDeptID,JGoodsID,year(JBillDate),month(JBillDate)" & _
                " union all" & _
                " select JYear=year(JBillDate),JMonth=month(JBillDate),JDeptID,JGoodsID,JGridQty=sum(JGridQty)" & _
                " from tPosGrid" & _
                " left outer join tPosBill on JBillID=TPosBill.JID" & _
                " left outer join tstock on JStockID=TStock.JID  '+ @sCondtion +'  " & _
                " group by JDeptID,JGoodsID,year(JBillDate),month(JBillDate)" & _
                " union all" & _
                " select JYear=year(JBillDate),JMonth=month(JBillDate),JDeptID,JGoodsID,JGridQty=sum(JGridQty)" & _
                " from tPosGridHist" & _
                " left outer join tPosBillHist on tPosGridHist.JBillID=tPosBillHist.JBillID" & _
                " left outer join tstock on JStockID=TStock.JID  '+ @sCondtion +'  " & _
                " group by JDeptID,JGoodsID,year(JBillDate),month(JBillDate)" & _
                " ) tSaleBill" & _
                " left outer join '+ @sCostPriceTable +' a on tSaleBill.JYear=a.JYear and tSaleBill.JMonth=a.JMonth and tSaleBill.JDeptID=a.JDeptID" & _
                " and tSaleBill.JGoodsID=a.JGoodsID" & _
                " group by tSaleBill.JDeptID" & _
                " ) b " & _
                " on a.JDeptID=b.JDeptID" & _
                " left outer join tDepartMent " & _
                " on tdepartment.jid=a.JDeptID'" & _
                " exec( @sSql)" & _
                " exec('drop table ' + @sCostPriceTable +'') "
        PRunTransCmd(strSql)

    End Sub

End Class
