Partial Public Class AccountSet

    Private Sub PAfterCreate2010_11_20101125()
        '2010.11.25
        Dim sqlTmp As String = ""
        sqlTmp = "ALTER TABLE TMemberCardClearIntegral ADD JBillType int"
        PrunTransCmd(sqlTmp)
        sqlTmp = "UPDATE TMemberCardClearIntegral SET JBillType=0"
        PrunTransCmd(sqlTmp)

        sqlTmp = "alter view VAccGridForExpenses " &
    "    as select TIncomeExpensesGrid.JID,JMemo='',TIncomeExpensesGrid.JBillID," &
    "JAccID=isnull(TmpAccForBillTrans.JAccID,0)," &
    "       JDebitAmt=TIncomeExpensesGrid.JGridAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0," &
    "       JSettlementID=0,JSheetNumber='',JSettlementDate=null,  " &
    " JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty" &
    "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0)" &
    "             when 0 then 0 else TIncomeExpensesBill.JDeptID end,  " &
    " JAuxPersonID=case isnull((select top 1 JID from TAccountAuxiliaty" &
    "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=2),0)" &
    "             when 0 then 0 else TIncomeExpensesBill.JHandleId END, " &
    " JAuxSupClientID=0, " &
    " JAux3 =case isnull((select top 1 JID from TAccountAuxiliaty" &
    "                where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=10),0)" &
    "             when 0 then 0 else TIncomeExpensesGrid.JClassID END," &
    " JDCID=1  " &
    "     from TIncomeExpensesBill " &
    "      left outer join TIncomeExpensesGrid on TIncomeExpensesGrid.JBillID=TIncomeExpensesBill.JID " &
    "      left outer join TDepartment on TDepartment.JID=TIncomeExpensesBill.JDeptID " &
    "      left outer join        " &
    " (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306102)      " &
    "as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID       " &
    " and TmpAccForBillTrans.JItemID=TIncomeExpensesGrid.JClassID      " &
    " where TIncomeExpensesBill.JBillType=1503 and TIncomeExpensesBill.JAccBillID=0 and TIncomeExpensesBill.JUseID>=0     union all  " &
    "     select JID=0,JMemo='',JBillID=TIncomeExpensesBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " &
    " JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TIncomeExpensesBill.JBillAmt,JCreditQty=0.0, " &
    " JSettlementID=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TIncomeExpensesBill.JSettlementID else 0 end,   " &
    " JSheetNumber=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TIncomeExpensesBill.JSheetNumber else '' end,     " &
    " JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JAux3 =0,JDCID=-1" &
    " from TIncomeExpensesBill    " &
    "     left outer join TDepartment on TDepartment.JID=TIncomeExpensesBill.JDeptID     " &
    "     left outer join        " &
    " (select JDeptID,JItemID,JAccID,JFunctionID from TAccForBillTrans where JFunctionID in (307101,307102))      " &
    "as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID       " &
    " and TmpAccForBillTrans.JItemID=TIncomeExpensesBill.JBankID      " &
    " where TIncomeExpensesBill.JBillType=1503 and TIncomeExpensesBill.JAccBillID=0 and TIncomeExpensesBill.JUseID>=0  "
        PrunTransCmd(sqlTmp)

        sqlTmp = " " &
    "   alter view VAccGridForIncome " &
    "           as select JID=0,JMemo='',JBillID=TIncomeExpensesBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " &
    "              JDebitAmt=TIncomeExpensesBill.JBillAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0, " &
    "             JSettlementID=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TIncomeExpensesBill.JSettlementID else 0 end,  " &
    "              JSheetNumber=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TIncomeExpensesBill.JSheetNumber else '' end,  " &
    "              JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JAux3=0,JDCID=1  " &
    "             from TIncomeExpensesBill    " &
    "             left outer join TDepartment on TDepartment.JID=TIncomeExpensesBill.JDeptID    " &
    "             left outer join       " &
    "              (select JDeptID,JItemID,JAccID,JFunctionID from TAccForBillTrans where JFunctionID in (307101,307102))       " &
    "             as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID      " &
    "              and TmpAccForBillTrans.JItemID=TIncomeExpensesBill.JBankID     " &
    "            where TIncomeExpensesBill.JBillType=1504 and TIncomeExpensesBill.JAccBillID=0 and TIncomeExpensesBill.JUseID>=0      " &
    "      union all   " &
    "   select TIncomeExpensesGrid.JID,JMemo='',TIncomeExpensesGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," &
    "              JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TIncomeExpensesGrid.JGridAmt,JCreditQty=0.0," &
    "              JSettlementID=0,JSheetNumber='',JSettlementDate=null," &
    "          JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty" &
    "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0)" &
    "             when 0 then 0 else TIncomeExpensesBill.JDeptID end," &
    "         JAuxPersonID=case isnull((select top 1 JID from TAccountAuxiliaty" &
    "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=2),0)" &
    "             when 0 then 0 else TIncomeExpensesBill.JHandleId END," &
    "         JAuxSupClientID=0," &
    "         JAux3 =case isnull((select top 1 JID from TAccountAuxiliaty" &
    "                where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=10),0)" &
    "             when 0 then 0 else TIncomeExpensesGrid.JClassID END," &
    "         JDCID=-1" &
    "              from TIncomeExpensesBill      " &
    "              left outer join TIncomeExpensesGrid on TIncomeExpensesGrid.JBillID=TIncomeExpensesBill.JID     " &
    "              left outer join TDepartment on TDepartment.JID=TIncomeExpensesBill.JDeptID     " &
    "              left outer join        " &
    "                (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306101)      " &
    "              as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID       " &
    "               and TmpAccForBillTrans.JItemID=TIncomeExpensesGrid.JClassID      " &
    "              where TIncomeExpensesBill.JBillType=1504 and TIncomeExpensesBill.JAccBillID=0 and TIncomeExpensesBill.JUseID>=0  "
        PrunTransCmd(sqlTmp)


        sqlTmp = "alter view VAccGridForPurchAndReturn " &
        "         " &
        "     as select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,                " &
        "             JAccID=isnull(TmpAccForBillTrans.JAccID,0),                " &
        "             JDebitAmt=convert(decimal(18,6),convert(decimal(18,4),round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+ TStockIOGrid.JSharedFeeAmt)),                " &
        "             JDebitQty=convert(decimal(18,6),case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else " &
        "                       case when TStockIOGrid.JMultiUnitID >0 then TStockIOGrid.JGridQty*TStockIOGrid.JTransRate else TStockIOGrid.JGridQty  end end)," &
        "             JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='', " &
        "             JSettlementDate=null,  " &
        "       JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty" &
        "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0) " &
        "             when 0 then 0 else TStockIOBill.JDeptID end, " &
        "         JAuxPersonID=case isnull((select top 1 JID from TAccountAuxiliaty" &
        "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=2),0)" &
        "             when 0 then 0 else TStockIOBill.JHandleID end,  " &
        "         JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty" &
        "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " &
        "                  when 0 then 0 else TStockIOBill.JSupClientID end, " &
        "         JDCID=1 " &
        "               from TStockIOBill " &
        "               left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " &
        "               left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID " &
        "               left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID    " &
        "            left outer join      " &
        "                 (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)      " &
        "               as TmpAccForBillTrans " &
        "                on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID       " &
        "               left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)      " &
        "              where TStockIOBill.JBillType in (1101,1299) and TStockIOBill.JUseID>=0  " &
        "            union all   " &
        "               select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," &
        "               JDebitAmt=convert(decimal(18,4),TStockIOGrid.JGridAmt-round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2))," &
        "               JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber=''," &
        "               JSettlementDate=null,JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty" &
        "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0) " &
        "             when 0 then 0 else TStockIOBill.JDeptID end," &
        "         JAuxPersonID=case isnull((select top 1 JID from TAccountAuxiliaty" &
        "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=2),0)" &
        "             when 0 then 0 else TStockIOBill.JHandleID end," &
        "         JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty" &
        "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " &
        "                 when 0 then 0 else TStockIOBill.JSupClientID end," &
        "         JDCID=1 " &
        "               from TStockIOBill " &
        "               left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " &
        "               left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID     " &
        "               left outer join (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=217101) " &
        "               as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID      " &
        "               where TStockIOBill.JBillType in (1101,1299)  and TStockIOBill.JUseID>=0  " &
        "              and TStockIOGrid.JTaxRate<>0 " &
        "             union all    " &
        "               select JID=0,JMemo='',JBillID=TStockIOBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " &
        "               JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TStockIOBill.JBillAmt,JCreditQty=0.0,  " &
        "               JSettlementID=0,JSheetNumber='',JSettlementDate=null," &
        "            JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty" &
        "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0) " &
        "             when 0 then 0 else TStockIOBill.JDeptID end,     " &
        "       JAuxPersonID=case isnull((select top 1 JID from TAccountAuxiliaty" &
        "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=2),0)" &
        "             when 0 then 0 else TStockIOBill.JHandleID end, " &
        "                 JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty" &
        "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " &
        "                 when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=-1 " &
        "                from TStockIOBill " &
        "                left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID       " &
        "                left outer join " &
        "                 (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=212101)" &
        "               as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " &
        "               where TStockIOBill.JBillType in (1101,1299)  and TStockIOBill.JUseID>=0   "
        PrunTransCmd(sqlTmp)

        sqlTmp = "   " &
        "   alter view VAccGridForSaleAndReturn  " &
        "              as select JID=0,JMemo='',JBillID=TStockIOBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " &
        "                 JDebitAmt=TStockIOBill.JBillAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,  " &
        "                 JSettlementID=0,JSheetNumber='',JSettlementDate=null,  " &
        "            JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty" &
        "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0) " &
        "             when 0 then 0 else TStockIOBill.JDeptID end,          " &
        "      JAuxPersonID=case isnull((select top 1 JID from TAccountAuxiliaty" &
        "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=2),0)" &
        "             when 0 then 0 else TStockIOBill.JHandleID end," &
        "                JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty" &
        "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0)" &
        "                 when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=1 " &
        "                 from TStockIOBill" &
        "                 left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" &
        "                 left outer join  " &
        "                  (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=113101) " &
        "                as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID     " &
        "                 where TStockIOBill.JBillType in (1201,1199)  and TStockIOBill.JUseID>=0   " &
        "               union all   " &
        "                 select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " &
        "                 JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=convert(decimal(18,4),round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2))," &
        "                 JCreditQty=0.0,JSettlementID=0,JSheetNumber='', " &
        "                 JSettlementDate=null,JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty" &
        "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0) " &
        "             when 0 then 0 else TStockIOBill.JDeptID end,          " &
        "      JAuxPersonID=case isnull((select top 1 JID from TAccountAuxiliaty" &
        "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=2),0)" &
        "             when 0 then 0 else TStockIOBill.JHandleID end," &
        "                 JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty" &
        "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " &
        "                  when 0 then 0 else TStockIOBill.JSupClientID end,   " &
        "       JDCID=-1 " &
        "                 from TStockIOBill  " &
        "                 left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " &
        "                 left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID  " &
        "                 left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID      " &
        "                 left outer join                  " &
        "                  (select JDeptID,JItemID,JAccID=JAccID4 from TAccForBillTrans where JFunctionID=306001)     " &
        "                 as TmpAccForBillTrans                 " &
        "                on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID        " &
        "                 left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)    " &
        "                 where TStockIOBill.JBillType in (1201,1199)  and TStockIOBill.JUseID>=0   " &
        "              union all     " &
        "                 select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " &
        "                 JDebitAmt=0.0,JDebitQty=0.0,  " &
        "                 JCreditAmt=convert(decimal(18,4),TStockIOGrid.JGridAmt-round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)), " &
        "                 JCreditQty=0.0,JSettlementID=0,JSheetNumber='',JSettlementDate=null, " &
        "                JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty" &
        "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0) " &
        "             when 0 then 0 else TStockIOBill.JDeptID end,          " &
        "      JAuxPersonID=case isnull((select top 1 JID from TAccountAuxiliaty" &
        "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=2),0)" &
        "             when 0 then 0 else TStockIOBill.JHandleID end," &
        "                 JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty" &
        "                 where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0)" &
        "                 when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=-1 " &
        "                 from TStockIOBill  " &
        "                 left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID    " &
        "                 left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID    " &
        "                 left outer join  " &
        "                  (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=217103)" &
        "                as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID     " &
        "                 where  TStockIOBill.JBillType in (1201,1199)  and TStockIOBill.JUseID>=0  " &
        "                and TStockIOGrid.JTaxRate<>0  "
        PrunTransCmd(sqlTmp)

        sqlTmp = "alter  view VAccountAcc  as       " &
        "           select TAccountAcc.JID,  " &
        "        TAccountAcc.JYear, " &
        "        TAccountAcc.JMonth, " &
        "        TAccountAcc.JDeptID," &
        "        TAccount.JClassID,       " &
        " TAccount.JDCID,       " &
        " TAccountAcc.JAccID, " &
        "        TAccountAcc.JAuxDeptID, " &
        "        JAuxDeptName=case TAccountAcc.JAuxDeptID when 0 then '' else TDepartment.JClassName end,  " &
        "                  TAccountAcc.JAuxSupClientID, " &
        "        JAuxSupClientName=case TAccountAcc.JAuxSupClientID when 0 then '' else TSupClient.JSupClientName end,   " &
        "                  TAccountAcc.JAuxPersonID, " &
        "        JAuxPersonName=case TAccountAcc.JAuxPersonID when 0 then '' else TEmployee.JEmpName end," &
        "     TAccountAcc.JAuxStockID," &
        "     JAuxStockName=case TAccountAcc.JAuxStockID when 0 then '' else TStock.JClassName end," &
        "     TAccountAcc.JAuxGoodsID," &
        "     JAuxGoodsName=case TAccountAcc.JAuxGoodsID when 0 then '' else TGoods.JGoodsName end,  " &
        "                TAccountAcc.JAuxiliatyID,	      JAux1Name=case TAccountAcc.JAux1 when 0 then '' else TAccItem.JClassName end," &
        "    TAccountAcc.JAux1," &
        " JAux2Name=case TAccountAcc.JAux2 when 0 then '' else TInnerSupClient.JClassName end," &
        "  TAccountAcc.JAux2 , JAux3Name=case TAccountAcc.JAux3 when 0 then '' else TIncomeExpenses.JClassName end," &
        "  TAccountAcc.JAux3, " &
        "     TAccountAcc.JAux4, " &
        "     TAccountAcc.JAux5, " &
        "     TAccountAcc.JOpenQty, " &
        "     TAccountAcc.JOpenAmt, " &
        "     TAccountAcc.JYearDebitQty,  " &
        "     TAccountAcc.JYearDebitAmt, " &
        "     TAccountAcc.JYearCreditQty," &
        "     TAccountAcc.JYearCreditAmt," &
        "      " &
        "     TAccountAcc.JDebitQty,  " &
        "     TAccountAcc.JDebitAmt,    " &
        "     TAccountAcc.JCreditQty,    " &
        "     TAccountAcc.JCreditAmt,    " &
        "     TAccountAcc.JYearOpenQty,    " &
        "     TAccountAcc.JYearOpenAmt,    " &
        "     TAccountAcc.JEndQty,    " &
        "     TAccountAcc.JEndAmt " &
        " " &
        "     from TAccountAcc    " &
        "     left outer join TDepartment on TAccountAcc.JAuxDeptID=TDepartment.JID    " &
        "     left outer join TSupClient on TAccountAcc.JAuxSupClientID=TSupClient.JID      " &
        "     left outer join TEmployee on TAccountAcc.JAuxPersonID=TEmployee.JID    " &
        "    left outer join TAccount on TAccountAcc.JAccID=TAccount.JID  " &
        "  left outer join TStock on TAccountAcc.JAuxStockID=TStock.JID  " &
        "  left outer join TGoods on TAccountAcc.JAuxGoodsID=TGoods.JID  " &
        "  left outer join TAccItem on TAccItem.JID=TAccountAcc.JAux1 left outer join TDepartment as TInnerSupClient on TInnerSupClient.JID=TAccountAcc.JAux2 " &
        "  left outer join TIncomeExpenses on TIncomeExpenses.JID=TAccountAcc.JAux3 " & "  "
        PrunTransCmd(sqlTmp)

        sqlTmp = " ALTER View VAccGrid " &
        "  " &
        "      as   " &
        "     select  TAccGrid.JID, TAccGrid.JBillID, TAccGrid.JMemo, TAccGrid.JAccID, " &
        "          " & vbTab & "JAccName=case TAccGrid.JAccID when 0 then '' else TAccount.JAccName end,   " &
        "            TAccount.JAuxMarkID, " &
        "         " & vbTab & "TAccGrid.JDebitAmt, TAccGrid.JDebitQty, TAccGrid.JCreditAmt,   " &
        "         " & vbTab & "TAccGrid.JCreditQty, TAccGrid.JSettlementID,  " &
        "        " & vbTab & "JSettlementName =case TAccGrid.JSettlementID when 0 then '' else TSettlement.JClassName end, " &
        "         " & vbTab & "TAccGrid.JSheetNumber, TAccGrid.JSettlementDate, TAccGrid.JAuxDeptID, " &
        "         " & vbTab & "JAuxDeptName =case TAccGrid.JAuxDeptID when 0 then '' else TDepartment.JClassName end,  " &
        "         " & vbTab & "TAccGrid.JAuxPersonID,  " &
        "         " & vbTab & "JAuxPersonName =case TAccGrid.JAuxPersonID when 0 then '' else TEmployee.JEmpName end, " &
        "        " & vbTab & "TAccGrid.JAuxSupClientID,  " &
        "         " & vbTab & "JAuxSupClientName =case TAccGrid.JAuxSupClientID when 0 then '' else TSupClient.JSupClientName end,  " &
        "       " & vbTab & "TAccGrid.JUseID , " &
        "       " & vbTab & "TAccGrid.JAuxStockID,  " &
        "       " & vbTab & "JAuxStockName=case TAccGrid.JAuxStockID when 0 then '' else TStock.JClassName end, " &
        "       " & vbTab & "TAccGrid.JAuxGoodsID, " &
        "       " & vbTab & "JAuxGoodsName=case TAccGrid.JAuxGoodsID when 0 then '' else TGoods.JGoodsName end,      " &
        "           JAux1Name=case TAccGrid.JAux1 when 0 then '' else TAccItem.JClassName end," &
        "         " & vbTab & "TAccGrid.JAux1,   " &
        "          JAux2Name=case  TAccGrid.JAux2 when 0 then '' else TInnerSupClient.JClassName end,   " &
        " " & vbTab & "TAccGrid.JAux2,  " &
        "       " & vbTab & "JAux3Name=case  TAccGrid.JAux3 when 0 then '' else TIncomeExpenses.JClassName end,  " &
        " " & vbTab & "TAccGrid.JAux3,  " &
        "       " & vbTab & "TAccGrid.JAux4, " &
        "       " & vbTab & "TAccGrid.JAux5 " &
        " " &
        "        from " & vbTab & "TAccGrid    " &
        "         left outer join TAccount on TAccGrid.JaccID=TAccount.JID   " &
        "        left outer join TSettlement on TAccGrid.JSettlementID=TSettlement.JID   " &
        "        left outer join TDepartment on TAccGrid.JAuxDeptID=TDepartment.JID   " &
        "        left outer join TEmployee on TAccGrid.JAuxPersonID=TEmployee.JID   " &
        "        left outer join TSupClient on TAccGrid.JAuxSupClientID=TSupClient.JID  " &
        "       left outer join TGoods on TAccGrid.JAuxGoodsID=TGoods.JID  " &
        "       left outer join TStock on TAccGrid.JAuxStockID=TStock.JID" &
        "    left outer join TAccItem on TAccItem.JID=TAccGrid.JAux1" &
        "   left outer join TDepartment as TInnerSupClient on TInnerSupClient.JID=TAccGrid.JAux2" &
        " left outer JOIN TIncomeExpenses  on TIncomeExpenses.JID=TAccGrid.JAux3" &
        " "
        PrunTransCmd(sqlTmp)

        sqlTmp = "alter View VAccBillDetailBrowse  " & "                    " &
        "        as           select" & vbTab & "TAccBill.JID, " &
        "            " & vbTab & "TAccBill.JDeptID,   " &
        "           " & vbTab & "JDeptName =case TAccBill.JDeptID when 0 then '' else TDepartment.JClassName end," &
        "            " & vbTab & "TAccBill.JBillDate, " &
        "            " & vbTab & "TAccBill.JBillType, " &
        "             " & vbTab & "JBillClassCode= case TAccBill.JBillType when 0 then '' else TAccBillClass.JClassCode end, " &
        "            " & vbTab & "TAccBill.JBillCode, " &
        "            " & vbTab & "TAccGrid.JMemo,  " &
        "            " & vbTab & "TAccGrid.JAccID,  " &
        "             " & vbTab & "JAccName=case TAccGrid.JAccID when 0 then '' else TAccount.JAccName end, " &
        "         " & vbTab & "JAuxName=substring(isnull(case  when JAuxDeptID>0  then '\'+Tmp.JClassName end ,'')+" &
        "          " & vbTab & vbTab & "isnull(case when  JAuxPersonID>0  then '\'+TEmployee.JEmpName end,'') + " &
        "         " & vbTab & vbTab & "isnull(case when JAuxSupClientID>0 then '\'+TSupClient.JSupClientName end,'')+      " &
        "  isnull(case when  JAux1>0  then '\'+TAccItem.JClassName end,'')+   " &
        "          isnull(case when  JAux2>0  then '\'+TInnerSupClient.JClassName end,'') +" &
        "          isnull(case when  JAux3>0  then '\'+TIncomeExpenses.JClassName end,'') ,2,100)," &
        "           " & vbTab & "TAccount.JDCID,   " &
        "        " & vbTab & "TAccGrid.JDebitAmt, " &
        "              " & vbTab & "TAccGrid.JCreditAmt,   " &
        "          TAccGrid.JDebitQty,  " &
        "              " & vbTab & "TAccGrid.JCreditQty,  " &
        "          " & vbTab & "JChkrChooseID=case TAccBill.JChkrID when 0 then 0 else 1 end,  " &
        "           " & vbTab & "JMakerChooseID=case TAccBill.JMakerID when 0 then 0 else 1 end, " &
        "            " & vbTab & "TAccBill.JInputrID,   " &
        "            " & vbTab & "JInputrName=TUser.JUserName,   " &
        "            " & vbTab & "TAccBill.JChkrID,  " &
        "           " & vbTab & "JChkrName = case TAccBill.JChkrID When 0 then '' else TUserChkrID.JUserName end, " &
        "            " & vbTab & "TAccBill.JMakerID,   " &
        "           " & vbTab & "JMakerName = case TAccBill.JMakerID When 0 then '' else TUserMakerID.JUserName end,  " &
        "            " & vbTab & "TAccBill.JCashierID, " &
        "            " & vbTab & "JCashierName=case TAccBill.JCashierID when 0 then '' else TUserCashierID.JUserName end,  " &
        "            " & vbTab & "TAccBill.JUseID, " &
        "           " & vbTab & "TAccBill.JAutoBillID, " &
        "           " & vbTab & "JUseName=case TAccBill.JUseID when 0 then '' else '作废' end  " &
        "           " &
        "From " & vbTab & "TAccBill " &
        "          " & vbTab & "LEFT OUTER JOIN TDepartment on TAccBill.JDeptID = TDepartment.JID   " &
        "            " & vbTab & "LEFT OUTER JOIN TUser on TAccBill.JInputrID = TUser.JID  " &
        "           " & vbTab & "LEFT OUTER JOIN TUser as TUserChkrID on TAccBill.JChkrID = TUserChkrID.JID  " &
        "            " & vbTab & "LEFT OUTER JOIN TUser as TUserMakerID on TAccBill.JMakerID = TUserMakerID.JID  " &
        "           " & vbTab & "LEFT OUTER JOIN TUser as TUserCashierID on TAccBill.JCashierID = TUserCashierID.JID  " &
        "            " & vbTab & "LEFT OUTER JOIN TAccGrid on TAccBill.JID = TAccGrid.JBillID  " &
        "            " & vbTab & "LEFT OUTER JOIN TAccount on TAccount.JID = TAccGrid.JAccID " & _
        "           " & vbTab & "LEFT OUTER JOIN TAccBillClass on TAccBillClass.JID = TAccBill.JBillType" & vbTab & vbTab & "          " &
        "           " & vbTab & "left outer join TSupClient on TAccGrid.JAuxSupClientID=TSupClient.JID" &
        "              " & vbTab & "left outer join TEmployee on TAccGrid.JAuxPersonID=TEmployee.JID" &
        "              " & vbTab & "left outer join TDepartment Tmp on TAccGrid.JAuxDeptID = Tmp.JID " &
        "      left outer join  TAccItem   on TAccItem.JID = TAccGrid.JAux1" &
        "              left outer join TDepartment as TInnerSupClient on TInnerSupClient.JID=TAccGrid.JAux2 " & _
        "    left outer join TIncomeExpenses on TIncomeExpenses.JID = TAccGrid.JAux3" & "   " &
        "   WHERE TAccBill.JUseID >=0  "
        PrunTransCmd(sqlTmp)

        sqlTmp = " alter View VAccGroupGrid  " &
        "       " &
        "         as           select  g.JID, g.JBillID, g.JMemo, g.JAccID, " &
        "          " & vbTab & "JAccName=case g.JAccID when 0 then '' else TAccount.JAccName end, " &
        "                 JAuxMarkID=0,    " &
        "          " & vbTab & "g.JDebitAmt, g.JDebitQty, g.JCreditAmt,    " &
        "          " & vbTab & "g.JCreditQty, g.JSettlementID,    " &
        "         " & vbTab & "JSettlementName =case g.JSettlementID when 0 then '' else TSettlement.JClassName end,    " &
        "         " & vbTab & "g.JSheetNumber, g.JSettlementDate, g.JAuxDeptID,    " &
        "         " & vbTab & "JAuxDeptName =case g.JAuxDeptID when 0 then '' else TDepartment.JClassName end, " &
        "         " & vbTab & "g.JAuxPersonID,    " &
        "         " & vbTab & "JAuxPersonName =case g.JAuxPersonID when 0 then '' else TEmployee.JEmpName end, " &
        "         " & vbTab & "g.JAuxSupClientID,  " &
        "         " & vbTab & "JAuxSupClientName =case g.JAuxSupClientID when 0 then '' else TSupClient.JSupClientName end, " &
        "       " & vbTab & "g.JUseID , " &
        "      " & vbTab & "g.JAuxStockID,  " &
        "     " & vbTab & "JAuxStockName=case g.JAuxStockID when 0 then '' else TStock.JClassName end, " &
        "     " & vbTab & "g.JAuxGoodsID, " &
        "     " & vbTab & "JAuxGoodsName=case g.JAuxGoodsID when 0 then '' else TGoods.JGoodsName end, " &
        "     " &
        "      JAux1Name=case g.JAux1 when 0 then '' else TAccItem.JClassName end,    " &
        "      " & vbTab & "g.JAux1, " &
        "      " &
        "    JAux2Name=case  g.JAux2 when 0 then '' else TInnerSupClient.JClassName end," &
        "   " & vbTab & "g.JAux2, " &
        "       " &
        "  " & vbTab & "JAux3Name=case  g.JAux3 when 0 then '' else TIncomeExpenses.JClassName end, " &
        " " & vbTab & "g.JAux3," &
        "   " & vbTab & "g.JAux4, " &
        "   " & vbTab & "g.JAux5" &
        "" &
        "" &
        "" &
        "" &
        "  " &
        "     from " & vbTab & "TAccGroupGrid  g   " &
        "  left outer join TAccount on g.JaccID=TAccount.JID  " &
        "   left outer join TSettlement on g.JSettlementID=TSettlement.JID  " &
        "   left outer join TDepartment on g.JAuxDeptID=TDepartment.JID  " &
        "   left outer join TEmployee on g.JAuxPersonID=TEmployee.JID  " &
        "   left outer join TSupClient on g.JAuxSupClientID=TSupClient.JID " &
        "   left outer join TGoods on g.JAuxGoodsID=TGoods.JID " &
        "  left outer join TStock on g.JAuxStockID=TStock.JID  " & _
        " left outer join TAccItem on TAccItem.JID=g.JAux1" &
        "  left outer join TDepartment as TInnerSupClient on TInnerSupClient.JID=g.JAux2" & "   " &
        " left outer join TIncomeExpenses on TIncomeExpenses.JID = g.JAux3 "
        PrunTransCmd(sqlTmp)

        sqlTmp = "alter View VAccGroupBillDetailBrowse " & "  " & "                       " &
        "    as          select" & vbTab & "TAccGroupBill.JID, " &
        "           TAccGroupBill.JDeptID,   " &
        "           JDeptName =case TAccGroupBill.JDeptID when 0 then '' else TDepartment.JClassName end," &
        "            TAccGroupBill.JBillDate, " &
        "           TAccGroupBill.JBillType," &
        "            JBillClassCode= case TAccGroupBill.JBillType when 0 then '' else TAccBillClass.JClassCode end, " &
        "           TAccGroupBill.JBillCode,  " &
        "           TAccGroupGrid.JMemo,  " &
        "           TAccGroupGrid.JAccID,  " &
        "            JAccName=case TAccGroupGrid.JAccID when 0 then '' else TAccount.JAccName end, " &
        "        JAuxName=substring(isnull(case  when JAuxDeptID>0  then '\'+Tmp.JClassName end ,'')+" &
        "         " & vbTab & vbTab & "isnull(case when  JAuxPersonID>0  then '\'+TEmployee.JEmpName end,'') + " &
        "        " & vbTab & vbTab & "isnull(case when JAuxSupClientID>0 then '\'+TSupClient.JSupClientName end,'')+    " &
        "      " & vbTab & vbTab & "isnull(case when  JAux1>0  then '\'+TAccItem.JClassName end,'')+   " &
        "       " & vbTab & vbTab & "isnull(case when  JAux2>0  then '\'+TInnerSupClient.JClassName end,'')  +" &
        " " & vbTab & vbTab & "isnull(case when  JAux3>0  then '\'+TIncomeExpenses.JClassName end,'')  " &
        "  ,2,100)," & "         TAccount.JDCID," & "       TAccGroupGrid.JDebitAmt,   " & "           TAccGroupGrid.JCreditAmt,  " &
        "          TAccGroupGrid.JDebitQty,   " &
        "           TAccGroupGrid.JCreditQty, " & "         JChkrChooseID=case TAccGroupBill.JChkrID when 0 then 0 else 1 end,  " &
        "          JMakerChooseID=case TAccGroupBill.JMakerID when 0 then 0 else 1 end,   " & "           TAccGroupBill.JInputrID,   " &
        "             JInputrName=TUser.JUserName,   " & "           TAccGroupBill.JChkrID, " &
        "          JChkrName = case TAccGroupBill.JChkrID When 0 then '' else TUserChkrID.JUserName end,  " & "          TAccGroupBill.JMakerID,   " &
        "             JMakerName = case TAccGroupBill.JMakerID When 0 then '' else TUserMakerID.JUserName end,  " & "          TAccGroupBill.JCashierID," &
        "             JCashierName=case TAccGroupBill.JCashierID when 0 then '' else TUserCashierID.JUserName end,  " & "          TAccGroupBill.JUseID," & "          TAccGroupBill.JAutoBillID, " &
        "          JUseName=case TAccGroupBill.JUseID when 0 then '' else '作废' end   " & "       From " & vbTab & "TAccGroupBill " &
        "        LEFT OUTER JOIN TDepartment on TAccGroupBill.JDeptID = TDepartment.JID    " & _
        "          LEFT OUTER JOIN TUser on TAccGroupBill.JInputrID = TUser.JID    " & _
        "          LEFT OUTER JOIN TUser as TUserChkrID on TAccGroupBill.JChkrID = TUserChkrID.JID    " & _
        "          LEFT OUTER JOIN TUser as TUserMakerID on TAccGroupBill.JMakerID = TUserMakerID.JID    " & _
        "          LEFT OUTER JOIN TUser as TUserCashierID on TAccGroupBill.JCashierID = TUserCashierID.JID  " & _
        "          LEFT OUTER JOIN TAccGroupGrid on TAccGroupBill.JID = TAccGroupGrid.JBillID " & _
        "           LEFT OUTER JOIN TAccount on TAccount.JID = TAccGroupGrid.JAccID " & _
        "          LEFT OUTER JOIN TAccBillClass on TAccBillClass.JID = TAccGroupBill.JBillType" & vbTab & vbTab & "    " & _
        "     left outer join TSupClient on TAccGroupGrid.JAuxSupClientID=TSupClient.JID" & _
        "        left outer join TEmployee on TAccGroupGrid.JAuxPersonID=TEmployee.JID" & _
        "        left outer join TDepartment Tmp on TAccGroupGrid.JAuxDeptID = Tmp.JID " & _
        "        left outer join  TAccItem   on TAccItem.JID = TAccGroupGrid.JAux1" & _
        "       left outer join TDepartment as TInnerSupClient on TInnerSupClient.JID=TAccGroupGrid.JAux2" & _
        "  " & _
        "   left outer join TIncomeExpenses on TIncomeExpenses.JID = TAccGroupGrid.JAux3   "
        PrunTransCmd(sqlTmp)


        sqlTmp = "ALTER TABLE TBodyCol ALTER COLUMN  jsystemname VARCHAR(100)"
        PrunTransCmd(sqlTmp)
        sqlTmp = "ALTER TABLE TBodyCol ALTER COLUMN  jcustomname VARCHAR(100)"
        PrunTransCmd(sqlTmp)

        sqlTmp = "update tbodycol set jsystemname='机构/个人/外部客户/外部供应商/项目/内部客户/内部供应商/收支项目',    " &
        "jcustomname='机构/个人/外部客户/外部供应商/项目/内部客户/内部供应商/收支项目',jcolumnwidth=98    " &
        "where jfunctionid=30770 and jfieldname='JAuxiliaty' " & " "
        PrunTransCmd(sqlTmp)

        sqlTmp = " alter  view VAccountAuxiliaty as  " & "              " &
        "      select  TAccountAuxiliaty.JID,  " &
        "              TAccountAuxiliaty.JAccountID, " &
        "              TAccountAuxiliaty.JAuxiliatyID," &
        "              JAuxiliatyName=case TAccountAuxiliaty.JAuxiliatyID  " & vbTab &
        "          when 1 then '部门' " & "               when 2 then '个人' " &
        "              when 3 then '外部客户' " & "               when 4 then '外部供应商' " & "              when 5 then '仓库' " & "              when 6 then '货品' "
        sqlTmp = sqlTmp & "     when 7 then '项目' " &
        "              when 8 then '内部客户'  " & "               when 9 then '内部供应商'    " & vbTab & vbTab & vbTab & "when 10 then '收支项目'             " & _
        " " & _
        "  else  '' end  from TAccountAuxiliaty  " & " "
        PrunTransCmd(sqlTmp)

        sqlTmp = " alter table TAutoAccBillDefine add JAux3 int default 0   "
        PrunTransCmd(sqlTmp)
        sqlTmp = " update TAutoAccBillDefine set JAux3=0 "
        PrunTransCmd(sqlTmp)

        sqlTmp = " " & _
        "  alter view VAutoAccBillDefine     " & _
        "  " & _
        "     as      " & _
        "  select a.JID, " & _
        "     JBillType, " & _
        "     JBillTypeName=TAccBillClass.JClassName, " & _
        "     JCode,JExplain,a.JMemo, " & _
        "     a.JAccID," & _
        "     JAccCode, " & _
        "     JAccName=case a.JAccID when 0 then '' else TAccount.JAccCode + ' ' +TAccount.JAccName end, " & _
        "     TAccount.JAuxMarkID, " & _
        "      TAccount.JQtyMarkID, " & _
        "     a.JDCID, " & _
        "     JDCName =case a.JDCID when 1 then '借' when -1 then '贷' else '' end, " & _
        "      " & _
        "     JAmtFormula, " & _
        "     JQtyFormula, " & _
        "     JFCFormula," & _
        "     JAuxDeptID, " & _
        "     JAuxDeptName=case JAuxDeptID when 0 then '' else TDepartment.JClassName end, " & _
        "     JAuxPersonID, " & _
        "     JAuxPersonName=case JAuxPersonID when 0 then '' else TEmployee.JEmpName end, " & _
        "     JAuxSupClientID, " & _
        "     JAuxSupClientName=case JAuxSupClientID when 0 then '' else TSupClient.JSupClientName end," & _
        "        " & _
        "     JAuxStockID," & _
        "     JAuxGoodsID," & _
        "    JAux1," & _
        "    JItemName=case JAux1 when 0 then '' else TAccItem.JClassName end," & _
        "  JAuxInnerSupClientID," & _
        "  JAuxInnerSupClientName=case JAuxInnerSupClientID when 0 then '' else TInnerSupClient.JClassName END," & _
        "JAux3," & _
        "  JAux3Name=case JAux3 when 0 then '' else TIncomeExpenses.JClassName end   " & _
        "   from TAutoAccBillDefine a   " & _
        "     left outer join TAccount on a.JAccID =TAccount.JID   " & _
        "     left outer join TAccBillClass on a.JBillType =TAccBillClass.JID  " & _
        "     left outer join TDepartment on a.JAuxDeptID =TDepartment.JID   " & _
        "     left outer join TEmployee on a.JAuxPersonID =TEmployee.JID   " & _
        "     left outer join TSupClient on a.JAuxSupClientID =TSupClient.JID   " & _
        "     left outer join TAccItem on  a.JAux1=TAccItem.JID" & _
        "    left outer join TDepartment as TInnerSupClient on TInnerSupClient.JID=a.JAuxInnerSupClientID " & _
        " left outer JOIN TIncomeExpenses on  a.JAux3=TIncomeExpenses.JID   " & _
        "  "
        PrunTransCmd(sqlTmp)

        sqlTmp = "alter proc CMembercardFillBalance(@BalanceType INT =1,@CardID VARCHAR(8000)='',@iGroupby int=0)  " & _
        "   as   " & _
        "   SET NOCOUNT ON    " & _
        "   DECLARE @Con VARCHAR(1000) " & _
        "   DECLARE @Con2 VARCHAR(50) " & _
        "   DECLARE @Con3 VARCHAR(8000) " & _
        "   DECLARE @Con4 VARCHAR(8000)" & _
        "   DECLARE @Con5 VARCHAR(8000) " & _
        "   DECLARE @sql VARCHAR(8000)" & _
        "   IF  @BalanceType=0 " & _
        "   SET @Con2='=' " & _
        "   ELSE   " & _
        "   set @Con2='>=' " & _
        "   IF len(@CardID)=0 " & _
        "   BEGIN " & _
        "   SET @Con3=''	 " & _
        "   SET @Con4=' where 1=1 '	 " & _
        "   SET @Con5=' where 1=1 '  " & _
        "   END " & _
        "   ELSE " & _
        "   BEGIN " & _
        "   SET @Con3=' and JMemberCardID in ' + @CardID  " & _
        "   SET @Con4=' where JMemberCardID in ' + @CardID" & _
        " SET @Con5=' where JID in ' + @CardID " & _
        "   END" & vbTab & " " & _
        "   SET @Con=' Where (year(JBillDate)*100+MONTH(JBillDate)) '+@Con2 +'  " & _
        "    ((SELECT JPara FROM TSystemPara WHERE JID=41006)*100+ " & _
        "   (SELECT JPara FROM TSystemPara WHERE JID=41007)) '" & _
        "   if   @iGroupby=0   begin  " & _
        " set @sql= " & _
        "  'SELECT JMemberCardID,JYearFillAmt=SUM(JYearFillAmt)+SUM(JInFillAmt),SUM(JOpenFillAmt) AS JOpenFillAmt, SUM(JInFillAmt) AS JInFillAmt, " & _
        "         SUM(JOutFillAmt) AS JOutFillAmt, SUM(JOpenFillAmt) + SUM(JInFillAmt)" & _
        "         - SUM(JOutFillAmt) AS JEndFillAmt" & _
        "        FROM (" & _
        "       SELECT JYear=year(JSendOutDate),JMonth=Month(JSendOutDate),JID as JMemberCardID,JYearFillAmt=0.0,JOpenFillAmt, JInFillAmt = 0.0, JOutFillAmt = 0.0, " & _
        "         JEndFillAmt = 0.0" & _
        "        FROM TMemberCard  " & _
        "'+@Con5+ ' and year(JSendOutDate)*100+Month(JSendOutDate) '+@Con2 +'(SELECT JPara FROM TSystemPara WHERE JID=41006)*100+ " & _
        "         (SELECT JPara FROM TSystemPara WHERE JID=41007)" & _
        " and JID not in (Select JMemberCardID from TMemberCardAcc)    " & _
        " UNION ALL " & _
        "   SELECT JYear,JMonth,JMemberCardID, JYearFillAmt,JOpenFillAmt, JInFillAmt = 0.0, JOutFillAmt = 0.0, " & _
        "         JEndFillAmt = 0.0" & _
        "        FROM TMemberCardAcc " & _
        "'+ @Con4+'" & _
        "        UNION ALL " & _
        "   SELECT JYear=year(JBillDate),JMonth=month(JBillDate),JMemberCardID, JYearFillAmt=0.0,JOpenFillAmt = 0.0, " & _
        "         JInFillAmt =JCurrentInAmt, JOutFillAmt =JCurrentOutAmt, JEndFillAmt = 0.0" & _
        "        FROM VMemberCardValueIOList '+@Con+ @Con3 +'" & _
        "        ) as TMemCardAmt        " & _
        "         GROUP BY JMemberCardID' " & _
        "     end  " & _
        " " & _
        " else if @iGroupby=1  " & _
        " begin " & _
        "  set @sql= " & _
        "  'SELECT JMemberCardID,JYear,JMonth,JYearFillAmt=SUM(JYearFillAmt)+SUM(JInFillAmt),SUM(JOpenFillAmt) AS JOpenFillAmt, SUM(JInFillAmt) AS JInFillAmt, " & _
        "         SUM(JOutFillAmt) AS JOutFillAmt, SUM(JOpenFillAmt) + SUM(JInFillAmt)" & _
        "         - SUM(JOutFillAmt) AS JEndFillAmt" & _
        "        FROM (" & _
        "       SELECT JYear=year(JSendOutDate),JMonth=Month(JSendOutDate),JID as JMemberCardID,JYearFillAmt=0.0,JOpenFillAmt, JInFillAmt = 0.0, JOutFillAmt = 0.0, " & _
        "         JEndFillAmt = 0.0" & _
        "        FROM TMemberCard  " & _
        "'+@Con5+ ' and year(JSendOutDate)*100+Month(JSendOutDate) '+@Con2 +'(SELECT JPara FROM TSystemPara WHERE JID=41006)*100+ " & _
        "         (SELECT JPara FROM TSystemPara WHERE JID=41007)" & _
        " and JID not in (Select JMemberCardID from TMemberCardAcc)    " & _
        " UNION ALL " & _
        "   SELECT JYear,JMonth,JMemberCardID, JYearFillAmt,JOpenFillAmt, JInFillAmt = 0.0, JOutFillAmt = 0.0, " & _
        "         JEndFillAmt = 0.0" & _
        "        FROM TMemberCardAcc " & _
        "'+ @Con4+'" & _
        "        UNION ALL " & _
        "   SELECT JYear=year(JBillDate),JMonth=month(JBillDate),JMemberCardID, JYearFillAmt=0.0,JOpenFillAmt = 0.0, " & _
        "         JInFillAmt =JCurrentInAmt, JOutFillAmt =JCurrentOutAmt, JEndFillAmt = 0.0" & _
        "        FROM VMemberCardValueIOList '+@Con+ @Con3 +'" & _
        "        ) as TMemCardAmt        " & _
        "         GROUP BY JYear,JMonth,JMemberCardID' " & _
        "     end " & _
        "  " & _
        "   EXEC (@sql) "
        PrunTransCmd(sqlTmp)

        sqlTmp = "alter proc CMembercardIntegralBalance(@BalanceType INT =1,@sFields varchar(8000)=' * ',@CardID VARCHAR(8000)='',@iGroupby int=0)" & _
        "     " & _
        "        " & _
        "        " & _
        "    as" & _
        "      " & _
        "     SET NOCOUNT ON  " & _
        "     " & _
        "     DECLARE @Con VARCHAR(1000)" & _
        "     DECLARE @Con2 VARCHAR(50)" & _
        "     DECLARE @Con3 VARCHAR(8000)" & _
        "     DECLARE @Con4 VARCHAR(8000)" & _
        "     DECLARE @Con5 VARCHAR(8000) " & _
        " " & _
        "  DECLARE @sql VARCHAR(8000)" & _
        "     " & _
        "     IF  @BalanceType=0 " & _
        "      SET @Con2='=' " & _
        "     ELSE  " & _
        " " & _
        "  set @Con2='>=' " & _
        "     IF len(@CardID)=0  " & _
        "     BEGIN  " & _
        "        SET @Con3='' " & _
        "        SET @Con4=' where 1=1 ' " & _
        "        SET @Con5=' where 1=1 '" & _
        "      END " & _
        "     ELSE  " & _
        "     BEGIN  " & _
        "        SET @Con3=' and JMemberCardID in ' + @CardID " & _
        " " & _
        "    SET @Con4=' where JMemberCardID in ' + @CardID " & _
        " SET @Con5=' where JID in ' + @CardID " & _
        "       END" & _
        "" & _
        "    " & _
        "     SET @Con=' Where (year(JBillDate)*100+MONTH(JBillDate)) '+@Con2 +'  " & _
        "      ((SELECT JPara FROM TSystemPara WHERE JID=41006)*100+ " & _
        "     (SELECT JPara FROM TSystemPara WHERE JID=41007)) '" & _
        "  if @iGroupby=0" & _
        " begin" & _
        " SET @sql= " & _
        "     'Select '+@sFields+' from  " & _
        "     " & _
        "     (SELECT JEmpCode,JEmpName,JMemberCardID,JYearCustomAmt=sum(a.JYearCustomAmt)+sum(a.JCustomAmt), " & _
        "        JCustomAmt=sum(a.JCustomAmt),JYearInQty=SUM(a.JYearInQty)+SUM(a.JCurrentInQty), " & _
        "        JYearOutQty=SUM(a.JYearOutQty)+SUM(a.JCurrentOutQty), " & _
        "        SUM(a.JOpenQty) AS JOpenQty, " & _
        "        SUM(a.JCurrentInQty) AS JCurrentInQty, SUM(a.JCurrentOutQty) AS JCurrentOutQty, " & _
        "             SUM(a.JOpenQty) + SUM(a.JCurrentInQty) - SUM(a.JCurrentOutQty) AS JEndQty,JConsumeCount=sum(a.JConsumeCount) " & _
        "            FROM (" & _
        "            SELECT JYear=year(JSendOutDate),JMonth=Month(JSendOutDate),JID as JMemberCardID,JYearCustomAmt=JYearConsumeAmt,JCustomAmt=0.0,JYearInQty=0.0,JYearOutQty=0.0,JOpenQty, JCurrentInQty = 0.0, JCurrentOutQty = 0.0, " & _
        "               JEndQty = 0.0,JConsumeCount=0.0" & _
        "              FROM TMemberCard  " & _
        "'+@Con5+ ' and year(JSendOutDate)*100+Month(JSendOutDate) '+@Con2 +'(SELECT JPara FROM TSystemPara WHERE JID=41006)*100+ " & _
        "        (SELECT JPara FROM TSystemPara WHERE JID=41007)" & _
        "          and JID not in (Select JMemberCardID from TMemberCardAcc) " & _
        "         union all " & _
        "          SELECT JYear,JMonth,JMemberCardID,JYearCustomAmt,JCustomAmt=0.0,JYearInQty,JYearOutQty,JOpenQty, JCurrentInQty = 0.0, JCurrentOutQty = 0.0, " & _
        "               JEndQty = 0.0,JConsumeCount" & _
        "              FROM TMemberCardAcc '+ @Con4+'" & _
        "            UNION ALL" & _
        "            SELECT JYear=year(JBillDate),JMonth=month(JBillDate),JMemberCardID,JYearCustomAmt=0.0, JCustomAmt=JBillAmt,JYearInQty=0.0,JYearOutQty=0.0,JOpenQty = 0.0, " & _
        "             JCurrentInQty, JCurrentOutQty, JEndQty = 0.0,JConsumeCount" & _
        "            FROM VMemberCardIntegralIOList '+@Con+ @Con3 +'" & _
        "            ) as a" & _
        "         left outer join TMemberCard m on a.JMemberCardID=m.JID  " & _
        "        GROUP BY JEmpCode,JEmpName,JMemberCardID" & _
        "    ) as b '" & _
        "     end   " & _
        " else if @iGroupby=1" & _
        " " & _
        " begin" & _
        " SET @sql= " & _
        "     'Select '+@sFields+' from  " & _
        "     " & _
        "     (SELECT JYear,JMonth,JEmpCode,JEmpName,JMemberCardID,JYearCustomAmt=sum(a.JYearCustomAmt)+sum(a.JCustomAmt), " & _
        "        JCustomAmt=sum(a.JCustomAmt),JYearInQty=SUM(a.JYearInQty)+SUM(a.JCurrentInQty), " & _
        "        JYearOutQty=SUM(a.JYearOutQty)+SUM(a.JCurrentOutQty), " & _
        "        SUM(a.JOpenQty) AS JOpenQty, " & _
        "        SUM(a.JCurrentInQty) AS JCurrentInQty, SUM(a.JCurrentOutQty) AS JCurrentOutQty, " & _
        "             SUM(a.JOpenQty) + SUM(a.JCurrentInQty) - SUM(a.JCurrentOutQty) AS JEndQty,JConsumeCount=sum(a.JConsumeCount)" & _
        "            FROM (" & _
        "            SELECT JYear=year(JSendOutDate),JMonth=Month(JSendOutDate),JID as JMemberCardID,JYearCustomAmt=JYearConsumeAmt,JCustomAmt=0.0,JYearInQty=0.0,JYearOutQty=0.0,JOpenQty, JCurrentInQty = 0.0, JCurrentOutQty = 0.0, " & _
        "               JEndQty = 0.0,JConsumeCount=0.0" & _
        "              FROM TMemberCard  " & _
        "'+@Con5 + ' and year(JSendOutDate)*100+Month(JSendOutDate) '+@Con2 +'(SELECT JPara FROM TSystemPara WHERE JID=41006)*100+ " & _
        "        (SELECT JPara FROM TSystemPara WHERE JID=41007)" & _
        "          and JID not in (Select JMemberCardID from TMemberCardAcc) " & _
        "         union all " & _
        "          SELECT JYear,JMonth,JMemberCardID,JYearCustomAmt,JCustomAmt=0.0,JYearInQty,JYearOutQty,JOpenQty, JCurrentInQty = 0.0, JCurrentOutQty = 0.0, " & _
        "               JEndQty = 0.0,JConsumeCount" & _
        "              FROM TMemberCardAcc '+ @Con4+'" & _
        "            UNION ALL" & _
        "            SELECT JYear=year(JBillDate),JMonth=month(JBillDate),JMemberCardID,JYearCustomAmt=0.0, JCustomAmt=JBillAmt,JYearInQty=0.0,JYearOutQty=0.0,JOpenQty = 0.0, " & _
        "             JCurrentInQty, JCurrentOutQty, JEndQty = 0.0,JConsumeCount" & _
        "            FROM VMemberCardIntegralIOList '+@Con+ @Con3 +'" & _
        "            ) as a" & _
        "         left outer join TMemberCard m on a.JMemberCardID=m.JID  " & _
        "        GROUP BY  JYear,JMonth,JEmpCode,JEmpName,JMemberCardID" & _
        "    ) as b '" & _
        "     end" & _
        "	" & _
        "                  " & _
        "     exec (@sql)  " & _
        "  "
        PrunTransCmd(sqlTmp)


        sqlTmp = "alter PROC CMemberCardAccHist(@MachineCode varchar(100),@BeginYM VARCHAR(20), " & _
        "             @EndYM VARCHAR(20),@CardID VARCHAR(8000)='',@sSelectFields VARCHAR(8000)='*'," & _
        "        @bPrintOut INT =1,@bSubGroup VARCHAR(20) =1,@BalanceType varchar(20) ='0')" & _
        "            AS " & _
        "             DECLARE @TmpName VARCHAR(100)" & _
        "            DECLARE @TmpName2 VARCHAR(100)" & _
        "             DECLARE @sql VARCHAR(8000)" & _
        "             DECLARE @Cardsql VARCHAR(8000)" & _
        "             DECLARE @Fields VARCHAR(8000)" & _
        "             DECLARE @CurrYM VARCHAR(20)" & _
        "        DECLARE @sOtherGroupFields VARCHAR(20)" & _
        "             " & _
        "            SET @TmpName='#tmp'+ @MachineCode" & _
        "            SET @TmpName2='tempdb.dbo.temp'+ @MachineCode" & _
        "         " & _
        "        IF @bSubGroup=0" & _
        "        SET @sOtherGroupFields=''" & _
        "        ELSE " & _
        "        SET @sOtherGroupFields=',JYear,JMonth'" & _
        "        exec('IF EXISTS(SELECT * FROM tempdb.dbo.sysobjects WHERE NAME =''temp'+@MachineCode+''') drop table ' + @TmpName2 )" & _
        "         " & _
        "             SET @Fields=' JMemberCardID,JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty, " & _
        "            JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JConsumeCount,JYearFillAmt,JOpenFillAmt,JInFillAmt, " & _
        "            JOutFillAmt,JEndFillAmt,JOpenTimes,JCurrentInTimes,JCurrentOutTimes,JEndTimes '" & _
        "             SET @Cardsql =''" & _
        "             IF @CardID <>''" & _
        "            SET @Cardsql=' and JMemberCardID in '+ @CardID" & _
        "         " & _
        "            set @CurrYM=(SELECT JPara FROM TSystemPara  WHERE JID=41006 )*100+(SELECT JPara FROM TSystemPara  WHERE JID=41007)" & _
        "         " & _
        "            SET @sql = " & _
        "            'Select top 0 '+@Fields+@sOtherGroupFields + ' INTO '+ @TmpName + ' from TMemberCardAcc " & _
        "             if ' +@BeginYM + '>=' +@CurrYM +'" & _
        "            BEGIN" & _
        "            " & vbTab & "Insert into '+ @TmpName +'(JMemberCardID'+@sOtherGroupFields +',JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty, " & _
        "            JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JConsumeCount) exec CMembercardIntegralBalance @BalanceType='+@BalanceType+', " & _
        "            @sFields=''JMemberCardID'+@sOtherGroupFields +',JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty,JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JConsumeCount'', " & _
        "            @CardID='''+ @CardID +''',@iGroupby='+@bSubGroup+'" & _
        "            Insert into ' + @TmpName +'(JMemberCardID'+@sOtherGroupFields +',JYearFillAmt,JOpenFillAmt,JInFillAmt, " & _
        "            JOutFillAmt,JEndFillAmt) exec CMembercardFillBalance @BalanceType='+@BalanceType+',@CardID='''+ @CardID +''' ,@iGroupby ='+@bSubGroup+'" & _
        "           END  " & _
        "             " & _
        "            ELSE IF '+@EndYM +'<'+ @CurrYM +'" & _
        "               Insert into ' + @TmpName + ' Select '+@Fields+@sOtherGroupFields +' from TMemberCardAccHist Where JYear*100+JMonth >= '+@BeginYM +'and JYear*100+JMonth <= '+@EndYM +@Cardsql +'" & _
        "            else " & _
        "             BEGIN " & _
        "             Insert into ' + @TmpName +'(JMemberCardID'+@sOtherGroupFields +',JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty, " & _
        "            JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JConsumeCount) exec CMembercardIntegralBalance @BalanceType='+@BalanceType+', " & _
        "            @sFields=''JMemberCardID'+@sOtherGroupFields +',JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty,JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JConsumeCount'', " & _
        "            @CardID='''+ @CardID +''',@iGroupby='+@bSubGroup+'" & _
        "                Insert into ' + @TmpName +'(JMemberCardID'+@sOtherGroupFields +',JYearFillAmt,JOpenFillAmt,JInFillAmt, " & _
        "            JOutFillAmt,JEndFillAmt) exec CMembercardFillBalance @BalanceType='+@BalanceType+',@CardID='''+ @CardID +''' ,@iGroupby ='+@bSubGroup+'" & _
        "                 Insert into ' + @TmpName +' Select '+@Fields + @sOtherGroupFields +' from TMemberCardAccHist Where JYear*100+JMonth >='+ @BeginYM +' and JYear*100+JMonth <=' + @EndYM +@Cardsql +'" & _
        vbTab & vbTab & "            END" & _
        "             " & _
        "            SELECT '+@sSelectFields+' into '+@TmpName2 +' from " & _
        "             (Select JMemberCardID,JCardCode=isnull(m.JEmpCode,''''),JCardName=isnull(m.JEmpName,''''), " & _
        "            JCardClassID,JCardClassName=isnull(c.JClassName,''''),JDeptCode=isnull(d.JClassCode,''''),JDeptName=isnull(d.JClassName,'''') " & _
        "           '+@sOtherGroupFields +',JYearCustomAmt=isnull(sum(a.JYearCustomAmt),0),JCustomAmt=isnull(sum(a.JCustomAmt),0), " & _
        "            JYearInQty=isnull(sum(a.JYearInQty),0),JYearOutQty=isnull(sum(a.JYearOutQty),0), " & _
        "            JOpenQty=isnull(sum(a.JOpenQty),0),JCurrentInQty=isnull(sum(a.JCurrentInQty),0),JCurrentOutQty=isnull(sum(a.JCurrentOutQty),0), " & _
        "            JEndQty=isnull(sum(a.JEndQty),0),JConsumeCount=isnull(sum(a.JConsumeCount),0), " & _
        "            JYearFillAmt=isnull(sum(a.JYearFillAmt),0),JOpenFillAmt=isnull(sum(a.JOpenFillAmt),0),JInFillAmt=isnull(sum(a.JInFillAmt),0), " & _
        "            JOutFillAmt=isnull(sum(a.JOutFillAmt),0),JEndFillAmt=isnull(sum(a.JEndFillAmt),0), " & _
        "            JOpenTimes=isnull(SUM(a.JOpenTimes),0), " & _
        "            JCurrentInTimes=isnull(SUM(a.JCurrentInTimes),0),JCurrentOutTimes=isnull(SUM(a.JCurrentOutTimes),0),JEndTimes=isnull(SUM(a.JEndTimes),0) " & _
        "             FROM '+@TmpName + ' a " & _
        "             left outer Join TMemberCard m on m.JID =a.JMemberCardID " & _
        "            left outer Join TMemberCardClass c on c.JID =m.JCardClassID " & _
        "            left outer Join TDepartment d on d.JID =m.JDeptID " & _
        "            Group By JMemberCardID,m.JEmpCode,m.JEmpName,JCardClassID,c.JClassName,d.JClassCode,d.JClassName " & _
        "          '+@sOtherGroupFields +'" & _
        "            ) b  order by JCardCode'" & _
        "         " & _
        "           exec (@sql)   " & _
        "         " & _
        "          if @bPrintOut =1" & _
        "           EXEC('select * from '+@TmpName2)" & _
        "      " & _
        ""
        PrunTransCmd(sqlTmp)


        sqlTmp = "alter proc CMemberConsume(@MachineCode varchar(100),@BeginYM VARCHAR(20), " & _
        "        @EndYM VARCHAR(20),@CardID VARCHAR(8000)='')" & _
        "    as     " & _
        "     DECLARE @TmpName2 VARCHAR(100)    " & _
        "    DECLARE @sql VARCHAR(8000) " & _
        " DECLARE @Cardsql VARCHAR(8000) " & _
        " SET @TmpName2='tempdb.dbo.temp'+ @MachineCode " & _
        " exec CMemberCardAccHist @MachineCode=@MachineCode,@BeginYM=@BeginYM,@EndYM=@EndYM,@CardID=@CardID, " & _
        "@bPrintOut=0,@bSubGroup=0,@BalanceType=1  " & _
        " " & _
        " IF len(@CardID)=0 " & _
        " SET @Cardsql='' " & _
        " ELSE " & _
        " SET @Cardsql=' Where m.JID in '+@CardID " & _
        " SET @sql=' SELECT m.JID, m.JDeptID, m.JEmpCode, m.JEmpName, m.JContractAddress, m.JEmail,      " & _
        "  m.JBirthday, m.JTele, m.JMobileNumber, m.JLove, m.JMemo,  " & _
        "  m.JFillID,m.JPassword, CASE m.JCustomSex WHEN 0 THEN ''男'' ELSE ''女'' END AS JSexName,      " & _
        "  m.JStateID, c.JClassName, c.JDiscRate,c.JintegralID,  " & _
        "  v.JYearCustomAmt AS JCustomAmt,v.JCurrentInQty, v.JEndQty,v.JConsumeCount,  " & _
        "  v.JOutFillAmt, v.JEndFillAmt     " & _
        "  FROM TMemberCard m  " & _
        "  LEFT OUTER JOIN TMemberCardClass c ON m.JCardClassID = c.JID  " & _
        "  LEFT OUTER JOIN '+@TmpName2+' v ON v.JMemberCardID = m.JID '+ @Cardsql " & _
        "EXEC (@sql)"
        PrunTransCmd(sqlTmp)

        sqlTmp = " INSERT INTO TopBottom VALUES(1102,65,'送货员','送 货 员:',135,31,0,1,'')  " & _
        "INSERT INTO TopBottom VALUES(1101,65,'送货员','送 货 员:',135,31,0,1,'')  " & _
        "INSERT INTO TopBottom VALUES(1201,65,'送货员','送 货 员:',20,145,0,1,'') "
        PRunTransCmd(sqlTmp)


        sqlTmp = "alter table TOrderBill add JMobile int NULL"
        PRunTransCmd(sqlTmp)
        sqlTmp = "UPDATE TOrderBill SET JMobile=0"
        PrunTransCmd(sqlTmp)



    End Sub

End Class
