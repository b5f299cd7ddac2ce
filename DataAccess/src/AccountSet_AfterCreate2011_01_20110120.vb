' Applies one batch of SQL Server schema changes from a single private method. It redefines a
' posting view for point-of-sale cost carry-over, a member-card integral balance procedure, three
' bill browse views and four carry-out status views, and creates two more status views. Each T-SQL
' text is built in the shared strSql variable and sent on its own through PRunTransCmd, so each
' statement is issued only after the previous call returns. The only read is a PSelectDSWithTrans
' lookup in sysobjects for a generated default-constraint name. That constraint must be dropped
' before the JIntegral column of TIntegralInfo1 can change type.
Partial Public Class AccountSet

    ''' <summary>
    ''' Statements run strictly in the order written and the method takes no arguments. Every ALTER
    ''' assumes its view, procedure or table already exists, along with objects they read, such as
    ''' TSystemPara and VSaleCostPrice. VInStockSaleStatus and VAuxInStockSaleStatus are issued with
    ''' CREATE VIEW, which SQL Server rejects when a view of that name exists, so those two steps
    ''' require the views to be absent.
    ''' </summary>
    Private Sub PAfterCreate2011_01_20110120()
        ' Holds the sysobjects lookup result. Only its first table is read, and only after
        ' checking that a DataSet actually came back.
        Dim ds As DataSet
        ' Reused for every statement. Each plain assignment starts a new statement; the "strSql =
        ' strSql &" forms further down only extend the statement currently being built.
        Dim strSql As String = ""
        ' Redefines VAccGridForPosCost as two UNION ALL halves over the same POS bill and line
        ' joins. Each sold line gets a debit row (JDCID 1, account from JAccID5) and a credit row
        ' (JDCID -1, account from JAccID) from TAccForBillTrans entries with JFunctionID 306001,
        ' matched on the department's JIndieDeptID and the goods class. The amount is base-unit
        ' quantity times VSaleCostPrice.JCostPrice for the bill's year, month, stock department
        ' and goods, divided by one plus the TSystemPara 41037 text, then rounded to two places.
        ' Example: 3 × rate 12 = 36; 36 × 5.00 / 1.17 = 153.846, stored as 153.85.
        strSql = "alter view VAccGridForPosCost " & _
            "            as  select TPosGridHist.JID, " & _
            "            JMemo=CONVERT(char(10),TPosBillHist.JBillDate,102) + TDepartment.JClassName  + " & _
            "            '销售结转成本' + rtrim(convert(char(10),TPosBillHist.JMachineID)) + " & _
            "         '[' + rtrim(convert(char(10),TPosBillHist.JSequenceID))+ ']', " & _
            "          TPosGridHist.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
            "              JDebitAmt=round(isnull(isnull( " & _
            "          case when TPosGridHist.JMultiUnitID >0 then TPosGridHist.JGridQty*TPosGridHist.JTransRate  " & _
            "            else TPosGridHist.JGridQty  end,0.0)* VSaleCostPrice.JCostPrice/  " & _
            "            (1+convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))),0.0),2), " & _
            "              JDebitQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else " & _
            "       case when TPosGridHist.JMultiUnitID >0 then TPosGridHist.JGridQty*TPosGridHist.JTransRate  " & _
            "            else TPosGridHist.JGridQty  end end, " & _
            "              JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',JSettlementDate=null, " & _
            "              JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty " & _
            "              where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0) " & _
            "              when 0 then 0 else TStock.JDeptID  end,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1 " & _
            "              from TPosBillHist " & _
            "              left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID " & _
            "              left outer join TGoods on TGoods.JID=TPosGridHist.JGoodsID " & _
            "              left outer join TStock on TStock.JID=TPosBillHist.JStockID  " & _
            "            left outer join TDepartment on TDepartment.JID=TStock.JDeptID   " & _
            "   left outer join  " & _
            "                 (select JDeptID,JItemID,JAccID=JAccID5 from TAccForBillTrans where JFunctionID=306001) " & _
            "              as TmpAccForBillTrans  " & _
            "               on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID " & _
            "              left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0) " & _
            "              left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TPosBillHist.JBillDate) " & _
            "              and VSaleCostPrice.JMonth=month(TPosBillHist.JBillDate)" & _
            " and VSaleCostPrice.JDeptID=TStock.JDeptID " & _
            "                and VSaleCostPrice.JGoodsID=TPosGridHist.JGoodsID " & _
            "    union all " & _
            "              select TPosGridHist.JID, " & _
            "            JMemo=CONVERT(char(10),TPosBillHist.JBillDate,102) + TDepartment.JClassName  + " & _
            "            '销售结转成本' + rtrim(convert(char(10),TPosBillHist.JMachineID)) + " & _
            "         '[' + rtrim(convert(char(10),TPosBillHist.JSequenceID))+ ']', " & _
            "          TPosGridHist.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
            "              JDebitAmt=0.0,JDebitQty=0.0, " & _
            "            JCreditAmt=round(isnull(isnull( " & _
            "       case when TPosGridHist.JMultiUnitID >0 then TPosGridHist.JGridQty*TPosGridHist.JTransRate  " & _
            "            else TPosGridHist.JGridQty  end,0.0)* VSaleCostPrice.JCostPrice/  " & _
            "            (1+convert(decimal(18,6),(select JParaText from tsystempara where JID=41037))),0.0),2), " & _
            "              JCreditQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else " & _
            "       case when TPosGridHist.JMultiUnitID >0 then TPosGridHist.JGridQty*TPosGridHist.JTransRate  " & _
            "            else TPosGridHist.JGridQty  end end, " & _
            "            JSettlementID=0,JSheetNumber='',JSettlementDate=null, " & _
            "              JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1 " & _
            "              from TPosBillHist " & _
            "              left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID " & _
            "              left outer join TGoods on TGoods.JID=TPosGridHist.JGoodsID " & _
            "              left outer join TStock on TStock.JID=TPosBillHist.JStockID  " & _
            "            left outer join TDepartment on TDepartment.JID=TStock.JDeptID  " & _
            "  left outer join  " & _
            "                 (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001) " & _
            "              as TmpAccForBillTrans  " & _
            "               on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID " & _
            "              left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0) " & _
            "              left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TPosBillHist.JBillDate) " & _
            "              and VSaleCostPrice.JMonth=month(TPosBillHist.JBillDate)" & _
            " and VSaleCostPrice.JDeptID=TStock.JDeptID " & _
            "                and VSaleCostPrice.JGoodsID=TPosGridHist.JGoodsID " & _
            "    "
        ' Null handling in the view works as follows. A missing account mapping gives JAccID 0. A
        ' line without a cost price row makes the product null, and the outer isnull turns it into
        ' 0.0. Quantity columns are filled only when the TAccount row has a nonzero JQtyMarkID,
        ' otherwise 0.0. On the debit row, JAuxDeptID is the stock's department only if the
        ' account has a TAccountAuxiliaty row with JAuxiliatyID 1; the credit row always uses 0.
        ' JMemo joins the style-102 bill date, department name, a fixed text, machine ID and
        ' bracketed sequence ID.
        PRunTransCmd(strSql)

        ' Redefines CMembercardIntegralBalance, which builds a query string and runs it with EXEC.
        ' @BalanceType 0 compares periods with "=" and any other value with ">=". A period is
        ' year*100+month, checked against TSystemPara rows 41006 and 41007 combined the same way:
        ' a March 2011 bill gives 201103, and values 2011 and 3 give 201103, so it matches under
        ' both modes. An empty @CardID drops the card filter. Otherwise its text is pasted
        ' directly after "in", so it must carry its own parentheses, for example "(5,8)".
        strSql = "alter proc CMembercardIntegralBalance(@BalanceType INT =1,@sFields varchar(8000)=' * ',@CardID VARCHAR(8000)='',@iGroupby int=0) " & _
                    "  as " & _
             " SET NOCOUNT ON " & _
             " DECLARE @Con VARCHAR(1000) " & _
             " DECLARE @Con2 VARCHAR(50) " & _
             " DECLARE @Con3 VARCHAR(8000) " & _
             " DECLARE @Con4 VARCHAR(8000) " & _
             " DECLARE @Con5 VARCHAR(8000) " & _
             " DECLARE @sql VARCHAR(8000) " & _
             " IF  @BalanceType=0  " & _
               " SET @Con2='='                  " & _
             " ELSE   " & _
               " set @Con2='>='" & _
             " IF len(@CardID)=0  " & _
             "  BEGIN " & _
             "    SET @Con3=''                    " & _
             "    SET @Con4=' where 1=1 ' " & _
             "    SET @Con5=' where 1=1 ' " & _
             "  END " & _
             " ELSE   " & _
             "  BEGIN " & _
             "    SET @Con3=' and JMemberCardID in ' + @CardID " & _
             "    SET @Con4=' where JMemberCardID in ' + @CardID " & _
             "    SET @Con5=' where JID in ' + @CardID " & _
             "  END" & _
             " SET @Con=' Where (year(JBillDate)*100+MONTH(JBillDate)) '+@Con2 +'  " & _
             "  ((SELECT JPara FROM TSystemPara WHERE JID=41006)*100+ (SELECT JPara FROM TSystemPara WHERE JID=41007)) ' " & _
      "if @iGroupby=0" & _
      " begin" & _
             " SET @sql= " & _
                 " 'Select '+@sFields+' from  " & _
                   " (SELECT JEmpCode,JEmpName,JMemberCardID,JYearCustomAmt=sum(a.JYearCustomAmt)+sum(a.JCustomAmt), " & _
                 " JCustomAmt=sum(a.JCustomAmt),JYearInQty=SUM(a.JYearInQty)+SUM(a.JCurrentInQty), " & _
                 " JYearOutQty=SUM(a.JYearOutQty)+SUM(a.JCurrentOutQty), " & _
                 " SUM(a.JOpenQty) AS JOpenQty, " & _
                 " SUM(a.JCurrentInQty) AS JCurrentInQty, SUM(a.JCurrentOutQty) AS JCurrentOutQty,      " & _
                   " SUM(a.JOpenQty) + SUM(a.JCurrentInQty) - SUM(a.JCurrentOutQty) AS JEndQty,JConsumeCount=sum(a.JConsumeCount)      " & _
                 " FROM (" & _
                 " SELECT JYear=year(JSendOutDate),JMonth=Month(JSendOutDate),JID as JMemberCardID,JYearCustomAmt=JYearConsumeAmt,JCustomAmt=0.0,JYearInQty=0.0,JYearOutQty=0.0,JOpenQty, JCurrentInQty = 0.0, JCurrentOutQty = 0.0,       " & _
                   "   JEndQty = 0.0,JConsumeCount=0.0" & _
                   "  FROM TMemberCard  '+@Con5+ ' and year(JSendOutDate)*100+Month(JSendOutDate) '+@Con2 +'(SELECT JPara FROM TSystemPara WHERE JID=41006)*100+ " & _
                   " (SELECT JPara FROM TSystemPara WHERE JID=41007)" & _
                   "  and JID not in (Select JMemberCardID from TMemberCardAcc)" & _
                   "  union all " & _
                   "  SELECT JYear,JMonth,JMemberCardID,JYearCustomAmt,JCustomAmt=0.0,JYearInQty,JYearOutQty,JOpenQty, JCurrentInQty = 0.0, JCurrentOutQty = 0.0,       " & _
                   "   JEndQty = 0.0,JConsumeCount" & _
                   "  FROM TMemberCardAcc '+ @Con4+'" & _
                 " UNION ALL" & _
                 " SELECT JYear=year(JBillDate),JMonth=month(JBillDate),JMemberCardID,JYearCustomAmt=0.0, JCustomAmt=JBillAmt,JYearInQty=0.0,JYearOutQty=0.0,JOpenQty = 0.0," & _
                 "   JCurrentInQty, JCurrentOutQty, JEndQty = 0.0,JConsumeCount" & _
                   " FROM VMemberCardIntegralIOList '+@Con+ @Con3 +'" & _
                 " ) as a" & _
                 " left outer join TMemberCard m on a.JMemberCardID=m.JID       " & _
                   "  GROUP BY JEmpCode,JEmpName,JMemberCardID" & _
                   " ) as b '" & _
      " end " & _
        "else if @iGroupby=1" & _
      " begin" & _
             " SET @sql= " & _
                 " 'Select '+@sFields+' from  " & _
                   " (SELECT JYear,JMonth,JEmpCode,JEmpName,JMemberCardID,JYearCustomAmt=sum(a.JYearCustomAmt)+sum(a.JCustomAmt), " & _
                 " JCustomAmt=sum(a.JCustomAmt),JYearInQty=SUM(a.JYearInQty)+SUM(a.JCurrentInQty), " & _
                 " JYearOutQty=SUM(a.JYearOutQty)+SUM(a.JCurrentOutQty), " & _
                 " SUM(a.JOpenQty) AS JOpenQty, " & _
                 " SUM(a.JCurrentInQty) AS JCurrentInQty, SUM(a.JCurrentOutQty) AS JCurrentOutQty,      " & _
                   " SUM(a.JOpenQty) + SUM(a.JCurrentInQty) - SUM(a.JCurrentOutQty) AS JEndQty,JConsumeCount=sum(a.JConsumeCount)      " & _
                 " FROM (" & _
                 " SELECT JYear=year(JSendOutDate),JMonth=Month(JSendOutDate),JID as JMemberCardID,JYearCustomAmt=JYearConsumeAmt,JCustomAmt=0.0,JYearInQty=0.0,JYearOutQty=0.0,JOpenQty, JCurrentInQty = 0.0, JCurrentOutQty = 0.0,       " & _
                   "   JEndQty = 0.0,JConsumeCount=0.0" & _
                   "  FROM TMemberCard  '+@Con5 + ' and year(JSendOutDate)*100+Month(JSendOutDate) '+@Con2 +'(SELECT JPara FROM TSystemPara WHERE JID=41006)*100+ " & _
                   " (SELECT JPara FROM TSystemPara WHERE JID=41007)" & _
                   "  and JID not in (Select JMemberCardID from TMemberCardAcc)" & _
                   "  union all " & _
                   "  SELECT JYear,JMonth,JMemberCardID,JYearCustomAmt,JCustomAmt=0.0,JYearInQty,JYearOutQty,JOpenQty, JCurrentInQty = 0.0, JCurrentOutQty = 0.0,       " & _
                   "   JEndQty = 0.0,JConsumeCount" & _
                   "  FROM TMemberCardAcc '+ @Con4+'" & _
                 " UNION ALL" & _
                 " SELECT JYear=year(JBillDate),JMonth=month(JBillDate),JMemberCardID,JYearCustomAmt=0.0, JCustomAmt=JBillAmt,JYearInQty=0.0,JYearOutQty=0.0,JOpenQty = 0.0," & _
                 "   JCurrentInQty, JCurrentOutQty, JEndQty = 0.0,JConsumeCount" & _
                   " FROM VMemberCardIntegralIOList '+@Con+ @Con3 +'" & _
                 " ) as a" & _
                 " left outer join TMemberCard m on a.JMemberCardID=m.JID       " & _
                   "  GROUP BY  JYear,JMonth,JEmpCode,JEmpName,JMemberCardID" & _
                   " ) as b '" & _
      " end " & _
     "  " & vbTab & "                             " & _
             " exec (@sql) "
        ' The procedure unions three sources per card. First, cards issued in the period that have
        ' no TMemberCardAcc row, using their JOpenQty and JYearConsumeAmt. Second, every
        ' TMemberCardAcc row, with no period filter. Third, VMemberCardIntegralIOList movements in
        ' the period, with JBillAmt as the current amount. Sums are per card with the card's
        ' JEmpCode and JEmpName; JEndQty is opening plus in minus out, and the yearly totals add
        ' the current figures. @iGroupby 1 also groups by JYear and JMonth; for any other value
        ' @sql is never assigned. @sFields is the outer select list.
        PRunTransCmd(strSql)
        ' Runs CUpDateMemberLevel without parameters, immediately after the balance procedure has
        ' been redefined.
        strSql = "exec CUpDateMemberLevel"
        ' Goes through the same PRunTransCmd path as the schema statements, so it takes its place
        ' in the same fixed sequence.
        PRunTransCmd(strSql)

        ' Looks for a default constraint on TIntegralInfo1 whose name begins
        ' DF__TIntegral__JInte__. Such generated names end in a server-chosen suffix, so the exact
        ' name has to be read from sysobjects rather than written into the script. In LIKE, each
        ' underscore matches any single character, so the pattern also accepts names that differ
        ' at those positions.
        ds = PSelectDSWithTrans("sysobjects", " where name like 'DF__TIntegral__JInte__%' AND parent_obj IN(SELECT ID FROM sysobjects  WHERE [name]='TIntegralInfo1')")
        ' When no DataSet comes back, the drop is skipped and the column change below still runs.
        If Not ds Is Nothing Then
            ' Zero rows means no matching default exists, so there is nothing to remove before the
            ' type change.
            If ds.Tables(0).Rows.Count > 0 Then
                ' Only the first matching row is used; any further matching constraints are left
                ' in place. The Item value is converted to String implicitly.
                Dim OBJ As String = ds.Tables(0).Rows(0).Item("name")
                ' Doubling each "]" and wrapping the name in brackets keeps the fetched name a
                ' single quoted identifier inside the ALTER TABLE text. The Exists guard repeats
                ' the name-pattern test on the server at the moment the statement runs.
                strSql = " if Exists (select * from sysobjects where name like 'DF__TIntegral__JInte__%') alter table TIntegralInfo1 drop constraint " & "[" & OBJ.Replace("]", "]]") & "]"
                ' Must come before the ALTER COLUMN below, because SQL Server refuses to change a
                ' column's type while a default constraint is bound to it.
                PRunTransCmd(strSql)
            End If
        End If
        ' Changes JIntegral to decimal(18, 6) only when both the table and that column exist, so
        ' databases without them pass through without error. The default dropped above is not
        ' re-created anywhere in this method.
        strSql = "if exists (Select * From sysobjects where name ='TIntegralInfo1') " & _
                    "If Exists (SELECT * FROM syscolumns WHERE name = 'JIntegral' and id = (Select id From sysobjects where name ='TIntegralInfo1')) " & _
                    "ALTER TABLE TIntegralInfo1 ALTER COLUMN JIntegral decimal(18, 6) "
        ' Reordering this call ahead of the constraint drop would attempt the type change while
        ' the default is still bound.
        PRunTransCmd(strSql)

        ' Redefines VSOrderCarryOutStatus. Each line of a non-voided (JUseID <> -1) TOrderBill of
        ' type 1302 is matched with the summed quantity of TStockIOBill type 1201 lines that
        ' reference JUseBillType 1302 with the same goods and JMultiUnitID. A grid JUseID of zero
        ' or less is mapped through ABS(JUseID / 10) before matching; with integer IDs, -12345
        ' becomes 1234. Unit price is line amount over quantity, rounded to six places, or 0 when
        ' quantity is 0. JCarryOut1Amt uses NULLIF so a zero quantity gives 0 instead of a
        ' division error.
        strSql = "ALTER VIEW VSOrderCarryOutStatus " & _
                "                AS" & _
                " SELECT OB.JID," & _
                "       OB.JGridID," & _
                "       OB.JBillType," & _
                "       OB.JBillDate," & _
                "       OB.JBillCode," & _
                "       OB.JDeptID," & _
                "       JDeptCode = ISNULL(TDepartment.JClassCode, ''),    " & _
                "   JDeptName = ISNULL(TDepartment.JClassName, ''),   " & _
                "   OB.JStockID,       " & _
                " JStockCode = TStock.JClassCode,          " & _
                " JStockName = TStock.JClassName,   " & _
                "  OB.JHandleID,           " & _
                "     JHandleName = ISNULL(TEmployee.JEmpName, '')," & _
                "       OB.JChkrID,     " & _
                "  OB.JSupClientID,           " & _
                " JSupClientCode = ISNULL(TSupClient.JSupClientCode, ''),      " & _
                "    JSupClientName = ISNULL(TSupClient.JSupClientName, ''),  " & _
                "     JUseBillType = ISNULL(S_B.JBillType, 0)," & _
                "       TGoods.JClassID,    " & _
                "   OB.JGoodsID,       " & _
                " TGoods.JGoodsCode,     " & _
                "   TGoods.JGoodsName," & _
                "       TGoods.JBarCode," & _
                "       TGoods.JModel,     " & _
                "   JUnit = CASE OB.JMultiUnitID                  " & _
                "   WHEN 0   THEN TGoods.JUnit                 " & _
                "    ELSE ISNULL(TMultiUnit.JUnit, '')   " & _
                " End,      " & _
                " OB.JMultiUnitID,   " & _
                " OB.JMultiUnitText,  " & _
                " ob.JTransRate," & _
                "JBillColorName," & _
                " JColorName = CASE                    " & _
                " WHEN TGoods.JColorID = 0 THEN ''                                 " & _
                " ELSE TGoodsAuxAtt.JClassName                    END," & _
                " OB.JGridQty,           " & _
                " JGridPrice = CONVERT(  " & _
                " DECIMAL(18, 6),   " & _
                "CASE OB.JGridQty                   " & _
                "WHEN 0 THEN 0 ELSE ROUND(OB.JGridAmt/OB.JGridQty,6)    END       )," & _
                "  OB.JDiscRate, " & _
                "   OB.JGridAmt,          " & _
                "JCarryOutQty = ISNULL(S_B.JGridQty, 0.0)," & _
                "       JCarryOut1Amt = ISNULL(S_B.JGridQty, 0.0) * ISNULL(ROUND(OB.JGridAmt/NULLIF(OB.JGridQty, 0),6), 0),  " & _
                " JBalanceQty = CASE       " & _
                "                    WHEN OB.JGridQty > ISNULL(S_B.JGridQty, 0.0) THEN       " & _
                "                         OB.JGridQty       " & _
                " -ISNULL(S_B.JGridQty, 0.0)     " & _
                " ELSE 0 End," & _
                "  JBalanceAmt = CASE     " & _
                "                    WHEN OB.JGridQty > ISNULL(S_B.JGridQty, 0.0) THEN    " & _
                "                         OB.JGridAmt     " & _
                " -ISNULL(S_B.JGridQty, 0.0) * ISNULL(ROUND(OB.JGridAmt/OB.JGridQty,6), 0)  " & _
                " ELSE 0 End," & _
                "  JCarryOutID = CASE       " & _
                "                    WHEN OB.JGridQty > ISNULL(S_B.JGridQty, 0) THEN 0  " & _
                " ELSE 1               End," & _
                "  JCarryOutStatus = CASE    " & _
                "                        WHEN OB.JGridQty > ISNULL(S_B.JGridQty, 0)      " & _
                "                              THEN 0          ELSE 1        " & _
                "  End," & _
                "  JCarryOutStatusTxt = CASE " & _
                "                        WHEN OB.JGridQty > ISNULL(S_B.JGridQty, 0)     " & _
                "                              THEN '未完成'    ELSE '完成'  " & _
                "    End,  " & _
                "  JUseAuxID = CASE " & _
                "                        WHEN (JAuxClassID1 > 0 or JAuxClassID2 > 0  or JUseAuxID > 0)  " & _
                "                             THEN 1      ELSE 0  " & _
                " End,      " & _
                " OB.JReceivingInform" & _
                " FROM   (" & _
                "            SELECT b.JID," & _
                "                   b.JBillType," & _
                "                   b.JBillDate," & _
                "                   b.JBillCode," & _
                "                   b.JDeptID," & _
                "                   b.JStockID," & _
                "                   JHandleID," & _
                "                   b.JChkrID," & _
                "                   b.JSupClientID," & _
                "                   g.JID AS JGridID," & _
                "                   g.JGoodsID," & _
                "                   g.JGridQty," & _
                "                   JGridPrice," & _
                "                   g.JGridAmt," & _
                "                   JBillColorName=JColorName," & _
                "                   g.JMultiUnitID," & _
                "                   g.JMultiUnitText," & _
                "                   g.JTransRate," & _
                "                   JDiscRate," & _
                "                   g.JReceivingInform" & _
                "            FROM   TOrderBill b" & _
                "                   LEFT OUTER JOIN TOrderGrid g" & _
                "                        ON  g.JBillID = b.JID" & _
                "            WHERE  b.JBillType = 1302" & _
                "                   AND b.JUseID <> -1" & _
                "        ) AS OB" & _
                "        LEFT OUTER JOIN (" & _
                "                 SELECT b.JBillType," & _
                "                        g.JUseBillType," & _
                "                        JUseID = CASE" & _
                "                                      WHEN g.JUseID > 0 THEN g.JUseID" & _
                "                                      ELSE ABS(g.JUseID / 10)" & _
                "                                 END," & _
                "                        g.JGoodsID," & _
                "                        g.JMultiUnitID," & _
                "                        JGridQty = SUM(g.JGridQty)" & _
                "                 FROM   TStockIOBill b" & _
                "                        LEFT OUTER JOIN TStockIOGrid g" & _
                "                             ON  g.JBillID = b.JID" & _
                "                 WHERE  b.JBillType = 1201" & _
                "                        AND g.JUseBillType = 1302" & _
                "                        AND b.JUseID <> -1" & _
                "                 GROUP BY" & _
                "                        b.JBillType," & _
                "                        g.JUseBillType," & _
                "                        CASE " & _
                "                             WHEN g.JUseID > 0 THEN g.JUseID" & _
                "                             ELSE ABS(g.JUseID / 10)" & _
                "                        END," & _
                "                        g.JGoodsID," & _
                "                        g.JMultiUnitID" & _
                "             ) AS S_B" & _
                "             ON  S_B.JUseID = OB.JGridID" & _
                "             AND S_B.JUseBillType = OB.JBillType" & _
                "             AND S_B.JGoodsID = OB.JGoodsID" & _
                "             AND S_B.JMultiUnitID = OB.JMultiUnitID" & _
                "        LEFT OUTER JOIN TDepartment " & _
                "             ON  TDepartment.JID = OB.JDeptID" & _
                "        LEFT OUTER JOIN TSupClient " & _
                "             ON  TSupClient.JID = OB.JSupClientID" & _
                "        LEFT OUTER JOIN TGoods " & _
                "             ON  TGoods.JID = OB.JGoodsID" & _
                "        LEFT OUTER JOIN TGoodsAuxAtt" & _
                "             ON  TGoodsAuxAtt.JID = TGoods.JColorID" & _
                "        LEFT OUTER JOIN TStock " & _
                "             ON  TStock.JID = OB.JStockID" & _
                "        LEFT OUTER JOIN TEmployee " & _
                "             ON  TEmployee.JID = OB.JHandleID" & _
                "        LEFT OUTER JOIN TMultiUnit " & _
                "             ON  TMultiUnit.JID = OB.JMultiUnitID "
        ' Worked case: 10 ordered for an amount of 250 gives a price of 25. With 4 delivered,
        ' JCarryOutQty is 4, JCarryOut1Amt 100, JBalanceQty 6, JBalanceAmt 150, and JCarryOutID
        ' and JCarryOutStatus are 0 with the '未完成' text. Once deliveries reach or pass 10, both
        ' balances become 0, the two flags become 1 and the text becomes '完成'. JUseAuxID is 1 when
        ' JAuxClassID1, JAuxClassID2 or JUseAuxID is positive. JUseBillType holds the delivering
        ' bill type, or 0 when nothing was delivered.
        PRunTransCmd(strSql)

        ' Redefines VPOrderCarryOutStatus with the same columns and status rules as the 1302 view,
        ' for TOrderBill type 1301, adding each line's JTaxRate. Deliveries come from TStockIOBill
        ' types 1101, 1102 and 1108 whose lines reference type 1301. The delivery subquery also
        ' groups by delivering bill type, so an order line served under more than one of those
        ' types appears once per type. Each such row carries only that type's quantity and
        ' balance.
        strSql = "ALTER VIEW VPOrderCarryOutStatus " & _
                 "              AS      SELECT OB.JID," & _
                   "       OB.JGridID," & _
                   "       OB.JBillType," & _
                   "       OB.JBillDate," & _
                   "       OB.JBillCode," & _
                   "       OB.JDeptID," & _
                   "       JDeptCode = ISNULL(TDepartment.JClassCode, ''),    " & _
                   "   JDeptName = ISNULL(TDepartment.JClassName, ''),   " & _
                   "   OB.JStockID,       " & _
                   " JStockCode = TStock.JClassCode,          " & _
                   " JStockName = TStock.JClassName,   " & _
                   "  OB.JHandleID,           " & _
                   "     JHandleName = ISNULL(TEmployee.JEmpName, '')," & _
                   "       OB.JChkrID,     " & _
                   "  OB.JSupClientID,           " & _
                   " JSupClientCode = ISNULL(TSupClient.JSupClientCode, ''),      " & _
                   "    JSupClientName = ISNULL(TSupClient.JSupClientName, ''),  " & _
                   "     JUseBillType = ISNULL(S_B.JBillType, 0)," & _
                   "       TGoods.JClassID,    " & _
                   "   OB.JGoodsID,       " & _
                   " TGoods.JGoodsCode,     " & _
                   "   TGoods.JGoodsName," & _
                   "       TGoods.JBarCode," & _
                   "       TGoods.JModel,     " & _
                   "   JUnit = CASE OB.JMultiUnitID                  " & _
                   "   WHEN 0   THEN TGoods.JUnit                 " & _
                   "    ELSE ISNULL(TMultiUnit.JUnit, '')   " & _
                   " End,      " & _
                   " OB.JMultiUnitID,   " & _
                   " OB.JMultiUnitText,  " & _
                   " ob.JTransRate," & _
                   "JBillColorName," & _
                   " JColorName = CASE                    " & _
                   " WHEN TGoods.JColorID = 0 THEN ''                                 " & _
                   " ELSE TGoodsAuxAtt.JClassName                    END," & _
                   " OB.JGridQty,           " & _
                   " JGridPrice = CONVERT(  " & _
                   " DECIMAL(18, 6),   " & _
                   "CASE OB.JGridQty                   " & _
                   "WHEN 0 THEN 0 ELSE ROUND(OB.JGridAmt/OB.JGridQty,6)    END       )," & _
                   "  OB.JDiscRate," & _
                   "  OB.JTaxRate," & _
                   "   OB.JGridAmt,          " & _
                   "JCarryOutQty = ISNULL(S_B.JGridQty, 0.0)," & _
                   "       JCarryOut1Amt = ISNULL(S_B.JGridQty, 0.0) * ISNULL(ROUND(OB.JGridAmt/NULLIF(OB.JGridQty, 0),6), 0),  " & _
                   " JBalanceQty = CASE       " & _
                   "                    WHEN OB.JGridQty > ISNULL(S_B.JGridQty, 0.0) THEN       " & _
                   "                         OB.JGridQty       " & _
                   " -ISNULL(S_B.JGridQty, 0.0)     " & _
                   " ELSE 0 End," & _
                   "  JBalanceAmt = CASE     " & _
                   "                    WHEN OB.JGridQty > ISNULL(S_B.JGridQty, 0.0) THEN    " & _
                   "                         OB.JGridAmt     " & _
                   " -ISNULL(S_B.JGridQty, 0.0) * ISNULL(ROUND(OB.JGridAmt/OB.JGridQty,6), 0)  " & _
                   " ELSE 0 End," & _
                   "  JCarryOutID = CASE       " & _
                   "                    WHEN OB.JGridQty > ISNULL(S_B.JGridQty, 0) THEN 0  " & _
                   " ELSE 1               End," & _
                   "  JCarryOutStatus = CASE    " & _
                   "                        WHEN OB.JGridQty > ISNULL(S_B.JGridQty, 0)      " & _
                   "                              THEN 0          ELSE 1        " & _
                   "  End," & _
                   "  JCarryOutStatusTxt = CASE " & _
                   "                        WHEN OB.JGridQty > ISNULL(S_B.JGridQty, 0)     " & _
                   "                              THEN '未完成'    ELSE '完成'  " & _
                   "    End,  " & _
                   "  JUseAuxID = CASE " & _
                   "                        WHEN (JAuxClassID1 > 0 or JAuxClassID2 > 0  or JUseAuxID > 0)  " & _
                   "                             THEN 1      ELSE 0  " & _
                   " End,      " & _
                   " OB.JReceivingInform" & _
                   " FROM   (" & _
                   "            SELECT b.JID," & _
                   "                   b.JBillType," & _
                   "                   b.JBillDate," & _
                   "                   b.JBillCode," & _
                   "                   b.JDeptID," & _
                   "                   b.JStockID," & _
                   "                   JHandleID," & _
                   "                   b.JChkrID," & _
                   "                   b.JSupClientID," & _
                   "                   g.JID AS JGridID," & _
                   "                   g.JGoodsID," & _
                   "                   g.JGridQty," & _
                   "                   JGridPrice," & _
                   "                   g.JGridAmt," & _
                   "                   JBillColorName=JColorName," & _
                   "                   g.JMultiUnitID," & _
                   "                   g.JMultiUnitText," & _
                   "                   g.JTransRate," & _
                   "                   JDiscRate," & _
                   "                   g.JTaxRate," & _
                   "                   g.JReceivingInform" & _
                   "            FROM   TOrderBill b" & _
                   "                   LEFT OUTER JOIN TOrderGrid g" & _
                   "                        ON  g.JBillID = b.JID" & _
                   "            WHERE  b.JBillType = 1301" & _
                   "                   AND b.JUseID <> -1" & _
                   "        ) AS OB" & _
                   "        LEFT OUTER JOIN (" & _
                   "                 SELECT b.JBillType," & _
                   "                        g.JUseBillType," & _
                   "                        JUseID = CASE" & _
                   "                                      WHEN g.JUseID > 0 THEN g.JUseID" & _
                   "                                      ELSE ABS(g.JUseID / 10)" & _
                   "                                 END," & _
                   "                        g.JGoodsID," & _
                   "                        g.JMultiUnitID," & _
                   "                        JGridQty = SUM(g.JGridQty)" & _
                   "                 FROM   TStockIOBill b" & _
                   "                        LEFT OUTER JOIN TStockIOGrid g" & _
                   "                             ON  g.JBillID = b.JID" & _
                   "                 WHERE  b.JBillType IN (1101, 1102, 1108)" & _
                   "                        AND g.JUseBillType = 1301" & _
                   "                        AND b.JUseID <> -1" & _
                   "                 GROUP BY" & _
                   "                        b.JBillType," & _
                   "                        g.JUseBillType," & _
                   "                        CASE " & _
                   "                             WHEN g.JUseID > 0 THEN g.JUseID" & _
                   "                             ELSE ABS(g.JUseID / 10)" & _
                   "                        END," & _
                   "                        g.JGoodsID," & _
                   "                        g.JMultiUnitID" & _
                   "             ) AS S_B" & _
                   "             ON  S_B.JUseID = OB.JGridID" & _
                   "             AND S_B.JUseBillType = OB.JBillType" & _
                   "             AND S_B.JGoodsID = OB.JGoodsID" & _
                   "             AND S_B.JMultiUnitID = OB.JMultiUnitID" & _
                   "        LEFT OUTER JOIN TDepartment " & _
                   "             ON  TDepartment.JID = OB.JDeptID" & _
                   "        LEFT OUTER JOIN TSupClient " & _
                   "             ON  TSupClient.JID = OB.JSupClientID" & _
                   "        LEFT OUTER JOIN TGoods " & _
                   "             ON  TGoods.JID = OB.JGoodsID" & _
                   "        LEFT OUTER JOIN TGoodsAuxAtt" & _
                   "             ON  TGoodsAuxAtt.JID = TGoods.JColorID" & _
                   "        LEFT OUTER JOIN TStock " & _
                   "             ON  TStock.JID = OB.JStockID" & _
                   "        LEFT OUTER JOIN TEmployee " & _
                   "             ON  TEmployee.JID = OB.JHandleID" & _
                   "        LEFT OUTER JOIN TMultiUnit " & _
                   "             ON  TMultiUnit.JID = OB.JMultiUnitID  "
        ' ALTER VIEW replaces the view's query text while SQL Server keeps the permissions already
        ' granted on it.
        PRunTransCmd(strSql)

        ' Redefines VStockIOBillBrow, one row per TStockIOBill for list screens. JBillCode becomes
        ' "code/custom" when the trimmed custom code is nonblank, so "A001" with "X9" shows
        ' "A001/X9". JGridQty is a correlated sum over the bill's TStockIOGrid lines and is null
        ' when there are none. Name columns are '' when the matching ID is 0. JRelationFrom takes
        ' the source bill code from TOrderBill, another TStockIOBill, TInventTableBill or
        ' TContractBill, according to which list of JUseBillType values contains the bill's type,
        ' and is '' otherwise.
        strSql = "ALTER View VStockIOBillBrow " & _
                 "    as  " & _
                 " select                 " & _
                 " b.JID,b.JBillType,b.JBillDate,               " & _
                 " JBillCode=case when  len(rtrim(ltrim(isnull(b.JCustomBillCode,''))))>0 then b.JBillCode+'/'+b.JCustomBillCode else b.JBillCode end,       " & _
                 " b.JSupClientID," & _
                 " JSupClientClassID=isnull(TSupClient.JClassID,0),       " & _
                 " JSupClientClassName = isnull(TBasicSort.JClassName,''),    " & _
                 "               JSupClientName = case b.JSupClientID when 0 then '' else TSupClient.JSupClientName end,             " & _
                 " JGridQty=(select sum(JGridQty) from TStockIOGrid where TStockIOGrid.JBillID = b.JID)," & _
                 "              b.JBillAmt,    b.JHandleID,                  JEmpName =case b.JHandleID   " & _
                 " when 0 then ''   " & _
                 " else TEmployee.JEmpName end,     " & _
                 " b.JHandleID2,  " & _
                 " JEmpName2 = CASE b.JHandleID2 " & _
                 "  WHEN 0 THEN '' " & _
                 "  ELSE t.JEmpName END, " & _
                 "  b.JDeptID,JDeptName =case b.JDeptID when 0 then '' else TDepartment.JClassName end,               " & _
                 " b.JStockID,JStockName =case b.JStockID when 0 then '' else TStock.JClassName end,                  " & _
                 " b.JMoveInStockID,                 " & _
                 " JMoveInStockName =case b.JMoveInStockID when 0 then '' else TStockMove.JClassName end,                " & _
                 " b.JOperType,b.JPurchSaleMethod,b.JGridType,                 " & _
                 " b.JSecondDeptID,b.JClientDisc,                " & _
                 " JSecondDeptName=case b.JSecondDeptID when 0 then '' else TDeptMove.JClassName end,               " & _
                 " b.JTransportID,                  " & _
                 " JTransportName=case b.JTransportID when 0 then '' else JTransport.JSupClientName end,            " & _
                 " b.JEscrowAmt,              " & _
                 " b.JUseID,                " & _
                 " b.JUseBillType,         " & _
                 " JRelationFrom =isnull(case when b.JUseBillType in (1301,1302,1303,1310,1304) then TOrderBill.JBillCode          " & _
                 " when b.JUseBillType in (1101,1299,1201,1199,1205,1203,1103,1102,1202,1104,1204,1106,1206,1108,1208,1109,1209) then TStockIOBillRela.JBillCode          " & _
                 " when b.JUseBillType in (1403) then TInventTableBill.JBillCode          " & _
                 " when b.JUseBillType in (1309,1311) then TContractBill.JBillCode end,''),         " & _
                 " JUseState=case when b.JChkrID>0 then '已审' when b.JChkrID=0 then case when b.JUseID=-1 then '作废' else '' end end,         " & _
                 " b.JInputrID,JInputrName=TUser.JUserName,                 " & _
                 " b.JChkrID, JChkrName = case b.JChkrID When 0 then '' else TUserChkrID.JUserName end,               " & _
                 " b.JRedKey,b.JMobile,b.JReceiverID,b.JMemo,       " & _
                 " JPayCollID=case when b.JTransPortID>0  then 1              " & _
                 " when isnull(tpaygrid.JUseID,0)>0 then  1              " & _
                 " when  isnull(t1201collect.JBillID,0)>0 then 1          " & _
                 " when  isnull(t1302collect.JID,0)>0 then 1            " & _
                 " else 0 end ,       " & _
                 " JPayCollName = case when case when b.JTransPortID>0  then 1        " & _
                 "		  when isnull(tpaygrid.JUseID,0)>0 then  1        	  " & _
                 "		  when  isnull(t1201collect.JBillID,0)>0 then 1   	  " & _
                 "		  when  isnull(t1302collect.JID,0)>0 then 1     	  " & _
                 "		  else 0 END 	  >0 then  	  	 " & _
                 " CASE WHEN b.JBillType IN (1101,1299,1106) THEN '已付款'  	  	      " & _
                 "         WHEN b.JBillType IN (1201,1199,1206) THEN '已收款'  	  	      " & _
                 " else '' 	      END " & _
                 " else  " & _
                 " CASE WHEN b.JBillType IN (1101,1299,1106) THEN '未付款'  	  	      " & _
                 "         WHEN b.JBillType IN (1201,1199,1206) THEN '未收款'  	  	      " & _
                 " else '' 	      END " & _
                 " end, " & _
                 "       JAccBillCode=CASE WHEN b.jaccjid>0 then tbc.JClassCode +'-'+convert(varchar(10),tb.JBillCode) ELSE '' "
        ' Continues the same statement. JUseState is '已审' when JChkrID is positive; when JChkrID
        ' is 0 it is '作废' if JUseID is -1, otherwise ''; a negative JChkrID gives null. JPayCollID
        ' is 1 when any of these holds: a transport ID is set, a tpaycollectgrid row references
        ' this bill and type, a type-1201 tprecollect row names it, or it is a 1201 bill
        ' fulfilling lines of a 1302 order that has a TPreCollect row. JPayCollName maps that flag
        ' to a literal text for types 1101/1299/1106 or 1201/1199/1206, and '' for other types.
        strSql = strSql & _
                "    END, " & _
                 "       JAccCostBillCode=CASE WHEN b.JACCCostJID>0 then tbc2.JClassCode +'-'+convert(varchar(10),tb2.JBillCode) ELSE '' "
        ' JAccBillCode and JAccCostBillCode join the accounting bill class code, a dash and the
        ' accounting bill number; class "R" with bill 27 gives "R-27". Each is '' when its link ID
        ' is 0 or less. A link to a missing TAccBill row leaves the class and number null, so the
        ' concatenation is null and the bill row itself is kept. Grouping in the tpaycollectgrid
        ' and tprecollect subqueries stops those two joins from repeating a bill.
        strSql = strSql & _
                "    END " & _
                 "     From TStockIOBill b  " & _
                 "  LEFT OUTER JOIN TEmployee on b.JHandleID = TEmployee.JID  " & _
                 " LEFT OUTER JOIN TEmployee t ON b.JHandleID2 = t.JID  " & _
                 " LEFT OUTER JOIN TDepartment on b.JDeptID = TDepartment.JID               " & _
                 "   LEFT OUTER JOIN TStock on b.JStockID = TStock.JID               " & _
                 "   LEFT OUTER JOIN TStock as TStockMove on b.JMoveInStockID = TStockMove.JID               " & _
                 "   LEFT OUTER JOIN TDepartment as TDeptMove on b.JSecondDeptID = TDeptMove.JID               " & _
                 "   LEFT OUTER JOIN TUser on b.JInputrID = TUser.JID               " & _
                 "   LEFT OUTER JOIN TUser as TUserChkrID on b.JChkrID = TUserChkrID.JID               " & _
                 "   LEFT OUTER JOIN TSupClient on b.JSupClientID = TSupClient.JID         " & _
                 "  LEFT OUTER JOIN TSupClient as JTransport on b.JTransportID = JTransport.JID        " & _
                 "  LEFT OUTER JOIN TOrderBill on b.JUseID = TOrderBill.JID and b.JUseBillType = TOrderBill.JBillType     " & _
                 "      LEFT OUTER JOIN TStockIOBill as TStockIOBillRela on b.JUseID = TStockIOBillRela.JID and b.JUseBillType = TStockIOBillRela.JBillType       " & _
                 "       LEFT OUTER JOIN TContractBill on b.JUseID = TContractBill.JID and b.JUseBillType = TContractBill.JBillType       " & _
                 "       LEFT OUTER JOIN TInventTableBill on b.JUseID = TInventTableBill.JID and b.JUseBillType = TInventTableBill.JBillType   " & _
                 "   LEFT OUTER JOIN TBasicSort on TSupClient.JClassID=TBasicSort.JID " & _
                 "     left outer join  " & _
                 " (select juseid,JUseBillType from tpaycollectgrid  " & _
                 "    where JUseBillType IN (1201,1199,1101,1299,1106,1206) group by juseid,JUseBillType)   " & _
                 "  as tpaygrid on tpaygrid.JUseID = b.JID AND tpaygrid.JUseBillType = b.JBillType  " & _
                 "      left outer join " & _
                 "   (select jbillid from tprecollect where jbilltype=1201 group by jbillid) " & _
                 "   as t1201collect on t1201collect.JBillID = b.JID " & _
                 " LEFT OUTER JOIN      " & _
                 "   (select jid from TStockIOBill    " & _
                 "   where jbilltype=1201 AND JUseID <>-1  " & _
                 "   AND JID IN (SELECT jbillid FROM TStockIOGrid    " & _
                 "                 WHERE JUseBillType=1302   " & _
                 "                 AND juseid IN (select jid from tordergrid where jbillid IN (SELECT jbillid FROM TPreCollect WHERE JBillType=1302))" & _
                 vbTab & vbTab & vbTab & vbTab & ")  " & _
                 "   )   " & _
                 "   as t1302collect on t1302collect.JID = b.JID " & _
                 " LEFT OUTER JOIN TAccBill tb ON tb.JID=b.JAccJID" & _
                 " LEFT OUTER JOIN TAccBill tb2 ON tb2.JID=b.JACCCostJID" & _
                 " LEFT OUTER JOIN TAccBillClass tbc on tb.JBillType=tbc.jid" & _
                 " LEFT OUTER JOIN TAccBillClass tbc2 on tb2.JBillType=tbc2.jid "
        ' The three pieces of strSql go to the server together as one ALTER VIEW statement.
        PRunTransCmd(strSql)

        ' Redefines VAdjBillBrow over TAdjBill, applying the same custom-code suffix and
        ' blank-for-zero name rules as the stock IO browse, with JGridQty summed from TAdjGrid.
        ' JUseState here reflects only voiding: '作废' when JUseID is -1 and '' otherwise, whatever
        ' the checker ID.
        strSql = "alter View VAdjBillBrow  " & _
               "  as select      " & _
                 " b.JID,      " & _
                 " b.JBillType,     " & _
                 " b.JBillDate,     " & _
                 " JBillCode=case when  len(rtrim(ltrim(isnull(b.JCustomBillCode,''))))>0 then b.JBillCode+'/'+b.JCustomBillCode else " & _
                   " b.JBillCode end ,  " & _
                 "   b.JSupClientID,     " & _
                 " JSupClientName = case b.JSupClientID when 0 then '' else TSupClient.JSupClientName end,  " & _
                 " JGridQty=(select sum(JGridQty) from TAdjGrid where TAdjGrid.JBillID = b.JID),  " & _
                 " b.JBillAmt,     " & _
                 " b.JHandleID,     " & _
                 " JEmpName =case b.JHandleID when 0 then '' else TEmployee.JEmpName end,      " & _
                 " b.JDeptID,     " & _
                 " JDeptName =case b.JDeptID when 0 then '' else TDepartment.JClassName end,     " & _
                 " b.JInputrID,     " & _
                 " JInputrName=TUser.JUserName,     " & _
                 " b.JChkrID,     " & _
                 " JChkrName = case b.JChkrID When 0 then '' else TUserChkrID.JUserName end,     " & _
                 " b.JUseID,     " & _
                 " b.JMemo,    " & _
                 " JUseState=case b.JUseID when -1 then '作废' else '' end, " & _
                 "JAccBillCode=CASE WHEN b.jaccjid>0 then tbc.JClassCode +'-'+convert(varchar(10),tb.JBillCode) ELSE '' "
        ' JAccCostBillCode is the constant '' here, while JAccBillCode is built from the TAccBill
        ' row linked through JAccJID.
        strSql = strSql & _
                " END, JAccCostBillCode=''" & _
                 " From TAdjBill b  LEFT OUTER JOIN TEmployee on b.JHandleID = TEmployee.JID    " & _
                 " LEFT OUTER JOIN TDepartment on b.JDeptID = TDepartment.JID     " & _
                 " LEFT OUTER JOIN TUser on b.JInputrID = TUser.JID    " & _
                 " LEFT OUTER JOIN TUser as TUserChkrID on b.JChkrID = TUserChkrID.JID    " & _
                 " LEFT OUTER JOIN TSupClient on b.JSupClientID = TSupClient.JID " & _
                 " LEFT OUTER JOIN TAccBill tb ON tb.JID=b.JAccJID" & _
                 " LEFT OUTER JOIN TAccBillClass tbc on tb.JBillType=tbc.jid "
        ' Sends the two-part VAdjBillBrow text as one statement.
        PRunTransCmd(strSql)

        ' Redefines VConstructionBillBrow over TConstructionBill and TConstructionGrid, adding the
        ' stock name. It keeps the blank-for-zero names and the void-only JUseState rule of the
        ' adjustment browse. JBillCode is shown as stored, with no custom-code suffix.
        strSql = "alter View VConstructionBillBrow " & _
                 "  as SELECT b.JID, b.JBillType,    b.JBillDate, b.JBillCode,    " & _
                 "JGridQty=(select sum(JGridQty) from TConstructionGrid where JBillID = b.JID),   " & _
                 " b.JBillAmt, b.JHandleID,   " & _
                 " CASE b.JHandleID WHEN 0 THEN ''" & _
                 " ELSE TEmployee.JEmpName END AS  " & _
                 " JEmpName, b.JDeptID,   " & _
                 " CASE b.JDeptID WHEN 0 THEN '' " & _
                 " ELSE TDepartment.JClassName END  " & _
                 " AS JDeptName, b.JStockID,   " & _
                 " CASE b.JStockID WHEN 0 THEN '' ELSE TStock.JClassName" & _
                 " END AS JStockName,  " & _
                 " b.JUseID,  " & _
                 " CASE b.JUseID WHEN - 1 THEN '作废' ELSE '' END AS " & _
                 "  JUseState,   b.JInputrID, TUser.JUserName AS JInputrName,   " & _
                 " b.JChkrID,   CASE b.JChkrID WHEN 0 THEN '' " & _
                 " ELSE TUserChkrID.JUserName END AS  " & _
                 " JChkrName, b.JMemo, JAccBillCode=CASE WHEN b.jaccjid>0 then tbc.JClassCode +'-'+convert(varchar(10),tb.JBillCode) ELSE '' "
        ' JAccBillCode follows the same class-dash-number rule, and JAccCostBillCode is ''. The
        ' earlier "WHEN - 1" is read by SQL Server as -1, so a voided bill still gets '作废'.
        strSql = strSql & _
                "    END, " & _
                 "       JAccCostBillCode=''" & _
                 "   FROM TConstructionBill b LEFT OUTER JOIN " & _
                 " TEmployee ON b.JHandleID = TEmployee.JID" & _
                 "    LEFT OUTER JOIN TDepartment ON b.JDeptID = TDepartment.JID " & _
                 " LEFT OUTER JOIN TStock ON b.JStockID = TStock.JID " & _
                 " LEFT OUTER JOIN TUser ON b.JInputrID = TUser.JID   " & _
                 "LEFT OUTER JOIN TUser TUserChkrID ON b.JChkrID = TUserChkrID.JID" & _
                 " LEFT OUTER JOIN TAccBill tb ON tb.JID=b.JAccJID" & _
                 " LEFT OUTER JOIN TAccBillClass tbc on tb.JBillType=tbc.jid "
        ' Sends the VConstructionBillBrow text as a single statement.
        PRunTransCmd(strSql)

        ' Redefines VInStockPurchStatus. Source rows are non-voided (JUseID >= 0) lines of type
        ' 1101 bills with JPurchSaleMethod 4002 and a positive JSecondDeptID. They are matched
        ' with summed quantities from type 1102 lines that reference type 1101 with a positive
        ' JUseID, the same goods and the same unit. The sign of the quantity sets the direction.
        ' At zero or above, balance is ordered minus carried, and the line is finished once
        ' carried reaches it. Below zero, balance is carried minus ordered, and the line is
        ' finished once ordered is no longer below carried.
        strSql = "alter VIEW VInStockPurchStatus         " & _
                "   as   " & _
                " select OB.JID,JBillID=OB.JID,OB.JGridID,   OB.JBillType,OB.JRedKey,OB.JBillDate,         " & _
                " OB.JBillCode,OB.JDeptID,JDeptName=TDepartment.JClassName,   OB.JStockID,         " & _
                " JStockName=TStock.JClassName,   OB.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''),           " & _
                " JSupClientName=isnull(TSupClient.JSupClientName,''),   OB.JHandleID,JHandleName=isnull(TEmployee.JEmpName,''),OB.JChkrID," & vbTab & "   OB.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode,         " & _
                " TGoods.JGoodsName,TGoods.JModel,      " & _
                "  JUnit=case OB.JMultiUnitID when 0 then TGoods.JUnit else  TMultiUnit.JUnit  end,      " & _
                " OB.JMultiUnitID,   OB.JMultiUnitText,   OB.JTransRate,   OB.JDiscRate,        " & _
                "  OB.JGridQty,         " & _
                " OB.JGridPrice,OB.JTaxRate,   JCarryOutQty=isnull(S_B.JGridQty,0),         " & _
                " JBalanceQty=case when OB.JGridQty>=0 then OB.JGridQty-isnull(S_B.JGridQty,0)   " & _
                "                 else isnull(S_B.JGridQty,0)-OB.JGridQty  " & _
                "              end, " & _
                "  JCarryOutID=case when OB.JGridQty>=0 then case when OB.JGridQty>isnull(S_B.JGridQty,0) THEN 0 ELSE 1 END  " & _
                "                   else case when OB.JGridQty < isnull(S_B.JGridQty,0) THEN 0 ELSE 1 end end," & _
                "   JCarryOutStatus=case when OB.JGridQty>=0 then case when OB.JGridQty>isnull(S_B.JGridQty,0) THEN 0 ELSE 1 END  " & _
                "                   else case when OB.JGridQty < isnull(S_B.JGridQty,0) THEN 0 ELSE 1 end end," & _
                "   JCarryOutStatusTxt=case when OB.JGridQty>=0 then case when OB.JGridQty>isnull(S_B.JGridQty,0) THEN '未完成' ELSE '完成' END " & _
                "      else case when OB.JGridQty < isnull(S_B.JGridQty,0) THEN '未完成' ELSE '完成' end " & _
                "   END," & _
                "   JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 END  " & _
                "           from    " & _
                "       (  " & _
                "         select b.JID,g.JID as JGridID,b.JBillType,b.JRedKey,b.JBillDate, " & _
                "             b.JBillCode,b.JDeptID,b.JStockID,b.JChkrID,b.JSupClientID,b.JHandleID, " & _
                "             g.JGoodsID,g.JGridQty, " & _
                "             g.JMultiUnitID,g.JMultiUnitText,g.JTransRate,g.JDiscRate, " & _
                "          g.JGridPrice,g.JTaxRate " & _
                "             from TStockIOBill b  " & _
                "             left outer join TStockIOGrid g on g.JBillID=b.JID   " & _
                "              where b.JBillType=1101 and JPurchSaleMethod =4002 " & _
                "       and JSecondDeptID>0 and b.JUseID>=0  " & _
                "    )     " & _
                "     as OB     " & _
                "     left outer join  " & _
                "         (select b.JBillType,g.JUseBillType,  " & _
                "      JUseID=case when g.JUseID>0 then g.JUseID else abs(g.JUseID/10) end, " & _
                "      g.JGoodsID,g.JMultiUnitID, " & _
                "             JGridQty=sum(g.JGridQty) " & _
                "             from TStockIOBill b   " & _
                "             left outer join TStockIOGrid g on g.JBillID=b.JID  " & _
                "      where b.JBillType =1102 and g.JUseBillType=1101 and g.JUseID>0 " & _
                "             group by b.JBillType,g.JUseID,g.JUseBillType,g.JGoodsID,g.JMultiUnitID " & _
                "            )     " & _
                "     as S_B   " & _
                "    on S_B.JUseID=OB.JGridID  " & _
                "     and  S_B.JUseBillType=OB.JBillType and S_B.JGoodsID=OB.JGoodsID   " & _
                "     AND S_B.JMultiUnitID=OB.JMultiUnitID     " & _
                "     left outer join TStock on TStock.JID=OB.JStockID    " & _
                "     left outer join TDepartment on TDepartment.JID=OB.JDeptID   " & _
                "      left outer join TGoods on TGoods.JID=OB.JGoodsID    " & _
                "     LEFT outer join TMultiUnit on TMultiUnit.JID=OB.JMultiUnitID " & _
                " left outer join TSupClient on TSupClient.JID=OB.JSupClientID " & _
                " left outer join TEmployee on TEmployee.JID=OB.JHandleID " & _
                "   "
        ' Example: a quantity of -5 with -2 carried gives a balance of 3 and status 0; with -5
        ' carried, the balance is 0 and status 1. The subquery keeps only positive JUseID values,
        ' so its ABS(JUseID/10) branch never applies, and it groups by JUseID as stored. JUnit
        ' falls back to TGoods.JUnit only when JMultiUnitID is 0; if the TMultiUnit row is
        ' missing, JUnit is null.
        PRunTransCmd(strSql)

        ' Redefines VAuxLFlowSBillCarryOutStatus at auxiliary-attribute level. It takes each
        ' TStockIOGridAux row of a non-voided bill that is either type 1201 with JPurchSaleMethod
        ' 5001 or type 1199, in a department whose TDeptPara 7007 value is 1. Each row is tied to
        ' its grid line by goods and JOrderID = JGridOrderID. Delivered quantities are summed from
        ' type 1202 aux rows whose grid lines reference 1201 or 1199. They are matched on grid ID,
        ' bill type, goods and both aux attribute IDs.
        strSql = "alter VIEW VAuxLFlowSBillCarryOutStatus " & _
            "    as   " & _
            " select S_O.JID,JBillID=S_O.JID,S_O.JGridID,   S_O.JBillType,S_O.JBillDate,S_O.JBillCode,S_O.JDeptID,    " & _
            " JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,''),    " & _
            " S_O.JStockID,S_O.JHandleID,  " & _
            " S_O.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''),    " & _
            " JSupClientName=isnull(TSupClient.JSupClientName,''),   TGoods.JClassID,S_O.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,    " & _
            " TGoods.JModel,TGoods.JUnit,  " & _
            " S_O.JAuxAttID1,  " & _
            " JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''),    " & _
            " JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),   " & _
            "   S_O.JAuxAttID2,    " & _
            " JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''), " & _
            "  JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''),    " & _
            " S_O.JAuxQty,  " & _
            "  JCarryOutQty=isnull(S_B.JAuxQty,0.0),    " & _
            "  JBalanceQty=case S_O.JBillType  " & _
            " when 1201 then S_O.JAuxQty-isnull(S_B.JAuxQty,0.0)   " & _
            "   when 1199 then isnull(S_B.JAuxQty,0.0)-S_O.JAuxQty end,    " & _
            " JCarryOutID=case S_O.JBillType when 1201 then    " & _
            " case when S_O.JAuxQty>isnull(S_B.JAuxQty,0.0) then 0 else 1 end     " & _
            "  when 1199 then case when S_O.JAuxQty<isnull(S_B.JAuxQty,0.0) then 0 else 1 end end,    " & _
            " JCarryOutStatus=case S_O.JBillType when 1201 then    " & _
            " case when S_O.JAuxQty>isnull(S_B.JAuxQty,0.0) then 0 else 1 end     " & _
            "  when 1199 then case when S_O.JAuxQty<isnull(S_B.JAuxQty,0.0) then 0 else 1 end end, " & _
            "   " & _
            "JCarryOutStatusTxt=case S_O.JBillType when 1201 then    " & _
            " case when S_O.JAuxQty>isnull(S_B.JAuxQty,0.0) then '未完成' else '完成' end     " & _
            "  when 1199 then case when S_O.JAuxQty<isnull(S_B.JAuxQty,0.0) then '未完成' else '完成' end end    " & _
            " from     " & _
            " (select b.JID,JGridID=g.JID,b.JBillType,b.JBillDate,b.JBillCode,    " & _
            " b.JDeptID,b.JStockID,b.JHandleID,b.JSupClientID,    " & _
            " x.JGoodsID,x.JAuxAttID1,x.JAuxAttID2,x.JAuxQty  " & _
            " from TStockIOGridAux x     " & _
            " left outer join TStockIOBill b on x.JBillID=b.JID  " & _
            "  left outer join TStockIOGrid g on g.JBillID=b.JID  " & _
            "  AND g.JGoodsID=x.jgoodsid AND g.JOrderID =x.JGridOrderID     " & _
            "    where ((b.JBillType=1201 and b.JPurchSaleMethod=5001) or b.JBillType=1199)   " & _
            "  and b.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) and b.JUseID>=0    " & _
            " )     " & _
            " as S_O     " & _
            " left outer join      " & _
            " (select g.JID,b.JBillType,g.JUseBillType,g.JUseID,  " & _
            " x.JGoodsID,x.JAuxAttID1,x.JAuxAttID2,    " & _
            " JAuxQty=sum(x.JAuxQty)     " & _
            " from TStockIOBill b    " & _
            " left outer join TStockIOGridAux x on x.JBillID=b.JID  " & _
            "  left outer join TStockIOGrid g on g.JBillID=b.JID  " & _
            "  AND g.JGoodsID=x.jgoodsid AND g.JOrderID =x.JGridOrderID     " & _
            "     where b.JBillType=1202 and g.JUseBillType in (1201,1199)    " & _
            " and b.JUseID<>-1    group by g.JID,b.JBillType,g.JUseBillType,g.JUseID, " & _
            "  x.JGoodsID,x.JAuxAttID1,x.JAuxAttID2)     as S_B    " & _
            "  on S_B.JUseID=S_O.JGridID and S_B.JUseBillType=S_O.JBillType AND S_B.JGoodsID=S_O.JGoodsID    " & _
            "  and S_B.JAuxAttID1=S_O.JAuxAttID1 and S_B.JAuxAttID2=S_O.JAuxAttID2    " & _
            " left outer join TDepartment on TDepartment.JID=S_O.JDeptID   " & _
            "  left outer join TSupClient on TSupClient.JID=S_O.JSupClientID   " & _
            "  left outer join TGoods on TGoods.JID=S_O.JGoodsID   " & _
            "  left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on S_O.JAuxAttID1=TGoodsAuxAtt1.JID  " & _
            "   left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on S_O.JAuxAttID2=TGoodsAuxAtt2.JID   " & _
            " "
        ' Here direction depends on bill type, not sign. For 1201, balance is ordered minus
        ' delivered and the line stays open while ordered exceeds delivered. For 1199, balance is
        ' delivered minus ordered and the line stays open while ordered is below delivered.
        ' Example: 1201 with 8 ordered and 3 delivered gives 5 and status 0; 1199 with -8 ordered
        ' and -3 delivered also gives 5 and 0. Other types would produce nulls, but the source
        ' filter admits only these two.
        PRunTransCmd(strSql)

        ' Creates VInStockSaleStatus, the sales counterpart of VInStockPurchStatus, with identical
        ' columns and sign rules. Source rows are type 1201 lines with JPurchSaleMethod 5002 and a
        ' positive JSecondDeptID. They are carried by type 1202 lines that reference 1201 with a
        ' positive JUseID. Being CREATE VIEW, this statement needs the view to be absent
        ' beforehand.
        strSql = "Create VIEW VInStockSaleStatus         " & _
            "   as   " & _
            " select OB.JID,JBillID=OB.JID,OB.JGridID,   OB.JBillType,OB.JRedKey,OB.JBillDate,         " & _
            " OB.JBillCode,OB.JDeptID,JDeptName=TDepartment.JClassName,   OB.JStockID,         " & _
            " JStockName=TStock.JClassName,   OB.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''),           " & _
            " JSupClientName=isnull(TSupClient.JSupClientName,''),   OB.JHandleID,JHandleName=isnull(TEmployee.JEmpName,''),OB.JChkrID," & vbTab & "   OB.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode,         " & _
            " TGoods.JGoodsName,TGoods.JModel,      " & _
            "  JUnit=case OB.JMultiUnitID when 0 then TGoods.JUnit else  TMultiUnit.JUnit  end,      " & _
            " OB.JMultiUnitID,   OB.JMultiUnitText,   OB.JTransRate,   OB.JDiscRate,        " & _
            "  OB.JGridQty,         " & _
            " OB.JGridPrice,OB.JTaxRate,   JCarryOutQty=isnull(S_B.JGridQty,0),         " & _
            " JBalanceQty=case when OB.JGridQty>=0 then OB.JGridQty-isnull(S_B.JGridQty,0)   " & _
            "                 else isnull(S_B.JGridQty,0)-OB.JGridQty  " & _
            "              end, " & _
            "  JCarryOutID=case when OB.JGridQty>=0 then case when OB.JGridQty>isnull(S_B.JGridQty,0) THEN 0 ELSE 1 END  " & _
            "                   else case when OB.JGridQty < isnull(S_B.JGridQty,0) THEN 0 ELSE 1 end end," & _
            "   JCarryOutStatus=case when OB.JGridQty>=0 then case when OB.JGridQty>isnull(S_B.JGridQty,0) THEN 0 ELSE 1 END  " & _
            "                   else case when OB.JGridQty < isnull(S_B.JGridQty,0) THEN 0 ELSE 1 end end," & _
            "   JCarryOutStatusTxt=case when OB.JGridQty>=0 then case when OB.JGridQty>isnull(S_B.JGridQty,0) THEN '未完成' ELSE '完成' END " & _
            "      else case when OB.JGridQty < isnull(S_B.JGridQty,0) THEN '未完成' ELSE '完成' end " & _
            "   END," & _
            "   JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 END  " & _
            "           from    " & _
            "       (  " & _
            "         select b.JID,g.JID as JGridID,b.JBillType,b.JRedKey,b.JBillDate, " & _
            "             b.JBillCode,b.JDeptID,b.JStockID,b.JChkrID,b.JSupClientID,b.JHandleID, " & _
            "             g.JGoodsID,g.JGridQty, " & _
            "             g.JMultiUnitID,g.JMultiUnitText,g.JTransRate,g.JDiscRate, " & _
            "          g.JGridPrice,g.JTaxRate " & _
            "             from TStockIOBill b  " & _
            "             left outer join TStockIOGrid g on g.JBillID=b.JID   " & _
            "              where b.JBillType=1201 and JPurchSaleMethod =5002 " & _
            "       and JSecondDeptID>0 and b.JUseID>=0  " & _
            "    )     " & _
            "     as OB     " & _
            "     left outer join  " & _
            "         (select b.JBillType,g.JUseBillType,  " & _
            "      JUseID=case when g.JUseID>0 then g.JUseID else abs(g.JUseID/10) end, " & _
            "      g.JGoodsID,g.JMultiUnitID, " & _
            "             JGridQty=sum(g.JGridQty) " & _
            "             from TStockIOBill b   " & _
            "             left outer join TStockIOGrid g on g.JBillID=b.JID  " & _
            "      where b.JBillType =1202 and g.JUseBillType=1201 and g.JUseID>0 " & _
            "             group by b.JBillType,g.JUseID,g.JUseBillType,g.JGoodsID,g.JMultiUnitID " & _
            "            )     " & _
            "     as S_B   " & _
            "    on S_B.JUseID=OB.JGridID  " & _
            "     and  S_B.JUseBillType=OB.JBillType and S_B.JGoodsID=OB.JGoodsID   " & _
            "     AND S_B.JMultiUnitID=OB.JMultiUnitID     " & _
            "     left outer join TStock on TStock.JID=OB.JStockID    " & _
            "     left outer join TDepartment on TDepartment.JID=OB.JDeptID   " & _
            "      left outer join TGoods on TGoods.JID=OB.JGoodsID    " & _
            "     LEFT outer join TMultiUnit on TMultiUnit.JID=OB.JMultiUnitID " & _
            " left outer join TSupClient on TSupClient.JID=OB.JSupClientID " & _
            " left outer join TEmployee on TEmployee.JID=OB.JHandleID " & _
            "     "
        ' Carried quantity is a sum, so several 1202 lines against one source line add up: 2 and 3
        ' against 5 ordered give a balance of 0 and status 1.
        PRunTransCmd(strSql)

        ' Creates VAuxInStockSaleStatus, the aux-attribute version of the sales status view. Each
        ' TStockIOGridAux row of a non-voided 1201 bill with a positive JSecondDeptID is included,
        ' with no JPurchSaleMethod filter. These are compared with summed aux quantities from 1202
        ' bills whose bill-level JUseBillType is 1201. Matching uses grid ID, bill type, goods and
        ' both aux attribute IDs. Status follows the sign rule of VInStockSaleStatus, and
        ' JUseBillType is the delivering bill type or 0.
        strSql = "Create VIEW VAuxInStockSaleStatus  " & _
            "        as    " & _
            " select S_O.JID,JBillID=S_O.JID,S_O.JGridID,S_O.JBillType,S_O.JBillDate,  " & _
            " S_O.JBillCode,S_O.JDeptID,JDeptCode=isnull(TDepartment.JClassCode,''), " & _
            "    JDeptName=isnull(TDepartment.JClassName,''),  " & _
            " S_O.JStockID,  " & _
            " JStockName=TStock.JClassName,  " & _
            " S_O.JHandleID,  " & _
            " S_O.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''), " & _
            "    JSupClientName=isnull(TSupClient.JSupClientName,''),JUseBillType=isnull(S_B.JBillType,0),  " & _
            " TGoods.JClassID,  " & _
            " S_O.JGoodsID,  " & _
            " TGoods.JGoodsCode,TGoods.JGoodsName,   " & _
            "  TGoods.JModel,TGoods.JUnit,  " & _
            " S_O.JAuxAttID1,JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,'') , " & _
            "     JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''),  " & _
            " S_O.JAuxAttID2,JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''), " & _
            "    JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''),  " & _
            " S_O.JAuxQty,  " & _
            " JCarryOutQty=isnull(S_B.JAuxQty,0), " & _
            "    JBalanceQty=case when S_O.JAuxQty>=0 then S_O.JAuxQty-isnull(S_B.JAuxQty,0) " & _
            "                else isnull(S_B.JAuxQty,0)-S_O.JAuxQty " & _
            "             end, " & _
            "     JCarryOutID=case when S_O.JAuxQty>=0 then case when S_O.JAuxQty>isnull(S_B.JAuxQty,0) THEN 0 ELSE 1 END " & _
            "                 else case when S_O.JAuxQty < isnull(S_B.JAuxQty,0) THEN 0 ELSE 1 end end," & _
            "   JCarryOutStatus=case when S_O.JAuxQty>=0 then case when S_O.JAuxQty>isnull(S_B.JAuxQty,0) THEN 0 ELSE 1 END  " & _
            "                   else case when S_O.JAuxQty < isnull(S_B.JAuxQty,0) THEN 0 ELSE 1 end end," & _
            vbTab & vbTab & vbTab & vbTab & vbTab & "  " & _
            " JCarryOutStatusTxt=case when S_O.JAuxQty>=0 then case when S_O.JAuxQty>isnull(S_B.JAuxQty,0) THEN '未完成' ELSE '完成' END " & _
            "                   else case when S_O.JAuxQty < isnull(S_B.JAuxQty,0) THEN '未完成' ELSE '完成' end end,   " & _
            " S_O.JChkrID,  " & _
            " JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 end   " & _
            "        " & _
            " from    " & _
            " (select b.JID,JGridID=g.JID,b.JBillType,b.JBillDate,   " & _
            " b.JBillCode,b.JDeptID,b.JSupClientID,b.JChkrID,JStockID,JHandleID,   " & _
            " b.JUseID,x.JGoodsID,     " & _
            "  x.JAuxAttID1,x.JAuxAttID2,x.JAuxQty     " & _
            "  from TStockIOGridAux x   " & _
            "  left outer join TStockIOBill b on x.JBillID=b.JID  " & _
            "  left outer join TStockIOGrid g on g.JBillID=b.JID   AND g.JGoodsID=x.jgoodsid AND g.JOrderID =x.JGridOrderID      " & _
            "  WHERE b.JBillType=1201 and JSecondDeptID>0 and b.JUseID>=0    " & _
            " )     " & _
            " as S_O     " & _
            " left outer join      " & _
            "  (select g.JID,b.JBillType,g.JUseID,g.JUseBillType,x.JGoodsID, " & _
            "    x.JAuxAttID1,x.JAuxAttID2,JAuxQty=sum(x.JAuxQty)  " & _
            "    from TStockIOGridAux x  " & _
            "    left outer join TStockIOBill b on x.JBillID=b.JID  " & _
            "  left outer join TStockIOGrid g on g.JBillID=b.JID   AND g.JGoodsID=x.jgoodsid AND g.JOrderID =x.JGridOrderID     " & _
            "   " & _
            "     where b.JBillType =1202 and b.JUseBillType=1201 and b.JUseID<>-1   " & _
            " group by g.JID,b.JBillType,g.JUseID,g.JUseBillType,x.JGoodsID,  " & _
            "     x.JAuxAttID1,x.JAuxAttID2   " & _
            "     )     as S_B      on S_B.JUseID=S_O.JGridID and S_B.JUseBillType=S_O.JBillType " & _
            "  AND S_B.JGoodsID=S_O.JGoodsID     " & _
            " and S_B.JAuxAttID1=S_O.JAuxAttID1 and S_B.JAuxAttID2=S_O.JAuxAttID2 " & _
            "    left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=S_O.JAuxAttID1   " & _
            "   left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=S_O.JAuxAttID2  " & _
            "   left outer join TDepartment on TDepartment.JID=S_O.JDeptID  " & _
            "   left outer join TSupClient on TSupClient.JID=S_O.JSupClientID  " & _
            "   left outer join TGoods on TGoods.JID=S_O.JGoodsID  " & _
            "   left outer join TStock on TStock.JID=S_O.JStockID " & _
            " "
        ' Both the source and the delivery subqueries reach grid lines through goods and JOrderID
        ' = JGridOrderID. An aux row whose grid line cannot be found therefore keeps a null
        ' JGridID and can match no delivery, so it shows its full quantity as the balance.
        PRunTransCmd(strSql)

    End Sub


End Class
