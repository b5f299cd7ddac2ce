Partial Public Class AccountSet
#Region "自动升级脚本"

    'auto script

    Private Sub PAfterCreate2008_1_20081008()

        'auto script
        Dim strSql As String = "update tbodycol set jsystemname='备注' where Jfunctionid =1301 and JFieldName='JReceivingInform'"
        ' Renames the existing remark column of layout 1301. Layouts 1302 and 1303 get new rows
        ' instead.
        PRunTransCmd(strSql)

        ' Values are positional and follow tbodycol's column order. Running this again adds a
        ' duplicate row.
        strSql = "insert into tbodycol values(1302,90,'JReceivingInform','备注','备注',25,0,1,1)"
        ' The 1302 row uses the same field name and captions that the rename above gives to 1301,
        ' with 90 as its second value. The remaining values 25,0,1,1 are repeated in the 1303 row.
        PRunTransCmd(strSql)

        ' Differs from the 1302 row only in the layout number and the second value, 95. Unlike the
        ' 61203 rows later in this class, the fifth value here is 0 rather than 1.
        strSql = "insert into tbodycol values(1303,95,'JReceivingInform','备注','备注',25,0,1,1)"
        ' Runs after the rename, so that once it completes layouts 1301, 1302 and 1303 all show
        ' JReceivingInform under the same caption.
        PRunTransCmd(strSql)


        ' Only Tables(0).Rows.Count is read, so which columns PSelectDSWithTrans returns does not
        ' matter here. The match is on the name alone, with no check on the object type.
        Dim rsTmp As DataSet

        ' CREATE VIEW fails if the view exists, so any earlier definition is dropped first.
        rsTmp = PSelectDSWithTrans("sysobjects", " where name = 'VGoodsIOSList'")
        ' A row here means the view already exists.
        If rsTmp.Tables(0).Rows.Count > 0 Then
            ' CREATE VIEW has to be the first statement of its batch. The drop is therefore sent
            ' in its own call rather than put in front of the definition.
            strSql = " Drop View VGoodsIOSList"
            ' The view rebuilt below unions six sources. First, TStockIOBill lines are split into
            ' in or out columns by type, and types 1101, 1299, 1199 and 1201 are taken only for
            ' departments whose TDeptPara 7007 value is 0. Second, types 1103, 1205 and 1216 are
            ' restated as in rows, with 1205 and 1216 relabelled 1107 and 1116 and their second
            ' department and stock made the main ones. Third and fourth are the TConstructionBill
            ' headers and their component lines, which run the opposite way. Fifth are the
            ' VPosBillList totals per second, department, stock and goods. Sixth are the TAdjBill
            ' 1404 lines.
            PRunTransCmd(strSql)
        End If


        ' In the first branch, an in price is the price without tax, times the discount, plus the
        ' fee per unit. Price 11.7, tax 0.17, discount 1, fee 10 and qty 5 give 10+2 = 12. Amount
        ' 58.5 gives round(58.5/1.17,2)+10 = 60. Type 1401 gets only the amount. Multi-unit lines
        ' are converted first: qty 2 at rate 12 becomes 24, and price 24 becomes 2. The restated
        ' rows take their in price from VSaleCostPrice for the bill's month, or 0 if none, except
        ' 1216. The final filter drops rows with no matching TGoods.
        strSql = "CREATE VIEW VGoodsIOSList  " & _
                 "                 as select TGoodsIOSList.JID,TGoodsIOSList.JBillDate,TGoodsIOSList.JBillCode,TGoodsIOSList.JBillType, " & _
                 "                        TGoodsIOSList.JDeptID,TGoodsIOSList.JStockID,TGoods.JClassID,TGoodsIOSList.JGoodsID,  " & _
                 "                        TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,   " & _
                 "                       TGoodsIOSList.JCurrentInQty,TGoodsIOSList.JCurrentInPrice,TGoodsIOSList.JCurrentInAmt,  " & _
                 "                       TGoodsIOSList.JCurrentOutQty,TGoodsIOSList.JCurrentOutPrice,TGoodsIOSList.JCurrentOutAmt,   " & _
                 "                       TGoodsIOSList.JUseID,TGoodsIOSList.JChkrID,TGoodsIOSList.JSupClientID,   " & _
                 "                       JMemo=TGoodsIOSList.JMemo,TGoodsIOSList.JOperType,  " & _
                 "                 TGoods.JNoUse, " & _
                 "                       JSummary='['+case TGoodsIOSList.JBillType when 1207 then '零售单据'  " & _
                 "                           when 1107 then '转仓单' when 1116 then '变价调拨单' when 1111 then '拆卸单' when 1211 then '组装单' else TBillInfo.JName end+']' " & _
                 "                          +case when TGoodsIOSList.JBillType in (1101,1102,1299,1108,1201,1202,1199,1208)  " & _
                 "                           then case TGoodsIOSList.JSupClientID when 0 then '' else '['+TSupClient.JSupClientName+']' end  " & _
                 "                          when TGoodsIOSList.JBillType in (1106,1206) then case TGoodsIOSList.JSupClientID when 0 then '' " & _
                 "                           else '['+TDepartment.JClassName+']' end  " & _
                 "                          when TGoodsIOSList.JBillType = 1103 then case TGoodsIOSList.JSecondDeptID when 0 then '' " & _
                 "                           else '[从'+TSecondDept.JClassName+'调入]' end  " & _
                 "                          when TGoodsIOSList.JBillType = 1203 then case TGoodsIOSList.JSecondDeptID when 0 then ''  " & _
                 "                            else '[调出到'+TSecondDept.JClassName+']' end  " & _
                 "                           when TGoodsIOSList.JBillType in (1107,1116) then '[从'+TSecondStock.JClassName+'转入'+TStock.JClassName+']'  " & _
                 "                           when TGoodsIOSList.JBillType = 1205 then '[从'+TStock.JClassName+'转入'+TSecondStock.JClassName+']' " & _
                 "                           else '' end+case TGoodsIOSList.JHandleID when 0 then '' else '['+TEmployee.JEmpName+']' end  " & _
                 "                          +TGoodsIOSList.JMemo  " & _
                 "                        from  " & _
                 "                            (select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode,  " & _
                 "                            TStockIOBill.JBillType,TStockIOBill.JDeptID,TStockIOBill.JStockID,  " & _
                 "                            TStockIOBill.JSecondDeptID,JSecondStockID=TStockIOBill.JMoveInStockID,TStockIOGrid.JGoodsID, " & _
                 "                            JCurrentInQty=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106)  " & _
                 "                                then TStockIOGrid.JGridQty  else 0.0 end,  " & _
                 "                            JCurrentInPrice=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106)  " & _
                 "                                then TStockIOGrid.JGridPrice/(1+TStockIOGrid.JTaxRate)*TStockIOGrid.JDiscRate +  " & _
                 "                            case TStockIOGrid.JGridQty when 0 then 0.0  " & _
                 "                            else TStockIOGrid.JSharedFeeAmt/TStockIOGrid.JGridQty end else 0.0 end,  " & _
                 "                            JCurrentInAmt=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106,1401)  " & _
                 "                             then round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+ TStockIOGrid.JSharedFeeAmt else 0.0 end,  " & _
                 "                            JCurrentOutQty=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,1201,1206,1216)  " & _
                 "                             then TStockIOGrid.JGridQty else 0.0 end,  " & _
                 "                            JCurrentOutPrice=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,1201, " & _
                 "                            1206,1216) then TStockIOGrid.JGridPrice/(1+TStockIOGrid.JTaxRate)*TStockIOGrid.JDiscRate else 0.0 end,  " & _
                 "                            JCurrentOutAmt=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,  " & _
                 "                            1201,1206,1216) then round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2) else 0.0 end,  " & _
                 "                            JUseID=TStockIOBill.JUseID,TStockIOBill.JChkrID,  " & _
                 "                            JSupClientID=case when TStockIOBill.JBillType in (1106,1206) then TStockIOBill.JSecondDeptID  " & _
                 "                             else TStockIOBill.JSupClientID end,TStockIOBill.JHandleID,TStockIOBill.JMemo,TStockIOBill.JOperType  " & _
                 "                            from TStockIOBill  " & _
                 "                            left outer join  " & _
                 "                            (select JID, JBillID, JGoodsID, " & _
                 "                     " & vbTab & "JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt, " & _
                 "                     " & vbTab & "JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ,  " & _
                 "                     " & vbTab & "JOldPrice, JCostPrice, JTaxRate, " & _
                 "                     " & vbTab & "JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten, " & _
                 "                     " & vbTab & "JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice, " & _
                 "                     " & vbTab & "JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid)  " & _
                 "                         as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                 "                            where TStockIOBill.JUseID>=0 and (TStockIOBill.JBillType in (1102,1104,1106,1401,1108,1202, " & _
                 "                            1203,1204,1205,1206,1208,1216) or (TStockIOBill.JBillType in (1101,1299,1199,1201)  " & _
                 "                             and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))  " & _
                 "                            and TStockIOBill.JPurchSaleMethod not in (4002,5002)  " & _
                 "                          union all  " & _
                 "                            select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode,  " & _
                 "                            JBillType=case TStockIOBill.JBillType when 1205 then 1107 when 1216 then 1116 else TStockIOBill.JBillType end,  " & _
                 "                            JDeptID=case TStockIOBill.JBillType when 1103 then TStockIOBill.JDeptID  " & _
                 "                             else TStockIOBill.JSecondDeptID end,  " & _
                 "                            JStockID=case  TStockIOBill.JBillType when 1103 then TStockIOBill.JStockID  " & _
                 "                             else TStockIOBill.JMoveInStockID end,  " & _
                 "                            JSecondDeptID=case TStockIOBill.JBillType when 1103 then TStockIOBill.JSecondDeptID  " & _
                 "                             else TStockIOBill.JDeptID end,  " & _
                 "                            JSecondStockID=case TStockIOBill.JBillType when 1103 then TStockIOBill.JMoveInStockID  " & _
                 "                             else TStockIOBill.JStockID end,  " & _
                 "                            TStockIOGrid.JGoodsID,JCurrentInQty=TStockIOGrid.JGridQty,  " & _
                 "                            JCurrentInPrice=case  TStockIOBill.JBillType when 1216 then TStockIOGrid.JGridPrice else isnull(VSaleCostPrice.JCostPrice,0) end,  " & _
                 "                            JCurrentInAmt=case  TStockIOBill.JBillType when 1216 then TStockIOGrid.JGridAmt else round(TStockIOGrid.JGridQty*isnull(VSaleCostPrice.JCostPrice,0),2) end, " & _
                 "                      JCurrentOutQty=0.0,  " & _
                 "                            JCurrentOutPrice=0.0,JCurrentOutAmt=0.0,JUseID=TStockIOBill.JUseID,TStockIOBill.JChkrID,  " & _
                 "                            TStockIOBill.JSupClientID,TStockIOBill.JHandleID,TStockIOBill.JMemo,TStockIOBill.JOperType  " & _
                 "                            from TStockIOBill  " & _
                 "                            left outer join  " & _
                 "                            (select JID, JBillID, JGoodsID, " & _
                 "                     " & vbTab & "JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt, " & _
                 "                     " & vbTab & "JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ,  " & _
                 "                     " & vbTab & "JOldPrice, JCostPrice, JTaxRate, " & _
                 "                     " & vbTab & "JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten, " & _
                 "                     " & vbTab & "JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice, " & _
                 "                     " & vbTab & "JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid)  " & _
                 "                         as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
                 "                            left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)  " & _
                 "                            and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate)  " & _
                 "                            and VSaleCostPrice.JDeptID=case TStockIOBill.JBillType when 1103 then TStockIOBill.JSecondDeptID  " & _
                 "                             else TStockIOBill.JDeptID end  " & _
                 "                            and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID  " & _
                 "                            where TStockIOBill.JUseID>=0 and JBillType in (1103,1205,1216) " & _
                 "                         union all  " & _
                 "                            select TConstructionBill.JID,TConstructionBill.JBillDate,TConstructionBill.JBillCode, " & _
                 "                            TConstructionBill.JBillType,TConstructionBill.JDeptID,TConstructionBill.JStockID,  " & _
                 "                            JSecondDeptID=0,JSecondStockID=0,TConstructionBill.JGoodsID,  " & _
                 "                            JCurrentInQty=case TConstructionBill.JBillType when 1110 then TConstructionBill.JStrucQty else 0.0 end,  " & _
                 "                            JCurrentInPrice=case TConstructionBill.JBillType when 1110 then case when TConstructionBill.JStrucQty<>0  " & _
                 "                             then TConstructionBill.JBillAmt/TConstructionBill.JStrucQty else 0.0 end else 0.0 end,  " & _
                 "                            JCurrentInAmt=case TConstructionBill.JBillType when 1110 then TConstructionBill.JBillAmt else 0.0 end,  " & _
                 "                            JCurrentOutQty=case TConstructionBill.JBillType when 1210 then TConstructionBill.JStrucQty else 0.0 end,  " & _
                 "                            JCurrentOutPrice=case TConstructionBill.JBillType when 1210 then case when TConstructionBill.JStrucQty<>0  " & _
                 "                             then TConstructionBill.JBillAmt/TConstructionBill.JStrucQty else 0.0 end else 0.0 end,  " & _
                 "                            JCurrentOutAmt=case TConstructionBill.JBillType when 1210 then TConstructionBill.JBillAmt else 0.0 end,  " & _
                 "                            TConstructionBill.JUseID,TConstructionBill.JChkrID,JSupClientID=0,  " & _
                 "                            TConstructionBill.JHandleID,TConstructionBill.JMemo,JOperType=0  " & _
                 "                            from TConstructionBill  " & _
                 "                            where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210)  " & _
                 "                          union all  " & _
                 "                            select TConstructionBill.JID,TConstructionBill.JBillDate,TConstructionBill.JBillCode, " & _
                 "                            JBillType=case TConstructionBill.JBillType when 1110 then 1211 when 1210 then 1111 else 0 end,  " & _
                 "                            TStock.JDeptID,TConstructionGrid.JStockID,JSecondDeptID=0,JSecondStockID=0,TConstructionGrid.JGoodsID,  " & _
                 "                            JCurrentInQty=case TConstructionBill.JBillType when 1210 then TConstructionGrid.JGridQty else 0.0 end,  " & _
                 "                            JCurrentInPrice=case TConstructionBill.JBillType when 1210 then TConstructionGrid.JGridPrice else 0.0 end,  " & _
                 "                            JCurrentInAmt=case TConstructionBill.JBillType when 1210 then TConstructionGrid.JGridAmt else 0.0 end,  " & _
                 "                            JCurrentOutQty=case TConstructionBill.JBillType when 1110 then TConstructionGrid.JGridQty else 0.0 end,  " & _
                 "                            JCurrentOutPrice=case TConstructionBill.JBillType when 1110 then TConstructionGrid.JGridPrice else 0.0 end,  " & _
                 "                            JCurrentOutAmt=case TConstructionBill.JBillType when 1110 then TConstructionGrid.JGridAmt else 0.0 end,  " & _
                 "                            TConstructionBill.JUseID,TConstructionBill.JChkrID,JSupClientID=0,  " & _
                 "                            TConstructionBill.JHandleID,TConstructionGrid.JMemo,JOperType=0  " & _
                 "                            from TConstructionGrid  " & _
                 "                            left outer join TConstructionBill on TConstructionGrid.JBillID=TConstructionBill.JID  " & _
                 "                            left outer join TStock on TStock.JID=TConstructionGrid.JStockID  " & _
                 "                            where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210)  " & _
                 "                          union all  " & _
                 "                            select JID=0,JBillDate=convert(char(20),JBillDate,120),JBillCode='', " & _
                 "                            JBillType=1207,JDeptID,JStockID,JSecondDeptID=0,JSecondStockID=0,JGoodsID,JCurrentInQty=0.0,  " & _
                 "                            JCurrentInPrice=0.0,JCurrentInAmt=0.0,JCurrentOutQty=sum(JGridQty),  " & _
                 "                            JCurrentOutPrice=case sum(JGridQty) when 0 then 0 else sum(JGridAmt)/sum(JGridQty) end,  " & _
                 "                            JCurrentOutAmt=sum(JGridAmt),JUseID=0,JChkrID=0,JSupClientID=0,JHandleID=0,JMemo='',JOperType=0  " & _
                 "                            from VPosBillList  " & _
                 "                            group by convert(char(20),JBillDate,120),JDeptID,JStockID,JGoodsID  " & _
                 "                          union all  " & _
                 "                            select TAdjBill.JID,TAdjBill.JBillDate,TAdjBill.JBillCode,TAdjBill.JBillType,TAdjBill.JDeptID,  " & _
                 "                            TAdjBill.JStockID,JSecondDeptID=0,JSecondStockID=0,TAdjGrid.JGoodsID,JCurrentInQty=0.0,  " & _
                 "                            JCurrentInPrice=0.0,JCurrentInAmt=TAdjGrid.JGridAmt,JCurrentOutQty=0.0,JCurrentOutPrice=0.0,  " & _
                 "                            JCurrentOutAmt=0.0,JUseID=TAdjBill.JUseID,TAdjBill.JChkrID,TAdjBill.JSupClientID,  " & _
                 "                            TAdjBill.JHandleID,TAdjBill.JMemo,JOperType=0  " & _
                 "                            from TAdjBill  " & _
                 "                            left outer join  " & _
                 "                            (select JID, JBillID, JGoodsID, JSaleQty, " & _
                 "                     " & vbTab & "JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt, " & _
                 "                     " & vbTab & "JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end ,  " & _
                 "                     " & vbTab & "JOldPrice, JUseID, JOrderID,JMultiUnitID, JMultiUnitText, JTransRate " & _
                 "                    " & vbTab & "from TAdjGrid) " & _
                 "                        as TAdjGrid  on TAdjGrid.JBillID=TAdjBill.JID  " & _
                 "                            where TAdjBill.JUseID>=0 and TAdjBill.JBillType = 1404 and TAdjBill.JInventType=1) " & _
                 "                        as TGoodsIOSList  " & _
                 "                            left outer join TGoods on TGoods.JID=TGoodsIOSList.JGoodsID  " & _
                 "                        left outer join TBillInfo on TGoodsIOSList.JBillType=TBillInfo.JID  " & _
                 "                            left outer join TSupClient on TSupClient.JID=TGoodsIOSList.JSupClientID  " & _
                 "                            left outer join TDepartment on TDepartment.JID=TGoodsIOSList.JSupClientID  " & _
                 "                            left outer join TEmployee on TEmployee.JID=TGoodsIOSList.JHandleID  " & _
                 "                            left outer join TDepartment as TSecondDept on TSecondDept.JID=TGoodsIOSList.JSecondDeptID  " & _
                 "                            left outer join TStock on TStock.JID=TGoodsIOSList.JStockID  " & _
                 "                            left outer join TStock as TSecondStock on TSecondStock.JID=TGoodsIOSList.JSecondStockID  " & _
                 "                            where TGoods.JMainProductsMark between 0 and 9     "
        ' Runs the whole definition at once. Any branch that does not match the others makes the
        ' CREATE fail, and the view stays dropped.
        PRunTransCmd(strSql)
    End Sub

    ''' <summary>
    ''' Makes the member card changes in a fixed order. The default on the old total column is
    ''' dropped before the column itself. JYearConsumeAmt is added and zeroed before
    ''' VMemberCardIntegral2 is rebuilt over it, and JConsumeCount is added and zeroed next. The
    ''' redemption tables are created before the two views that read them. Rows for function 61203
    ''' are inserted last. Each step goes through its own PRunTransCmd call. Only the two view
    ''' drops, the constraint drop and the column drop check for an existing object first.
    ''' </summary>
    Private Sub PAfterCreate2008_2_20081030()
        ' Reused for every step. Each assignment replaces the previous text, so a step's SQL has
        ' to be complete before its PRunTransCmd call.
        Dim strSql As String
        ' Holds only the constraint lookup. The later view lookup reads its DataSet inline without
        ' storing it.
        Dim rsTmp As DataSet
        ' Reused twice: first for whether a matching constraint was found, later for whether
        ' VMemberCardIntegral2 exists.
        Dim isExist As Boolean

        ' SQL Server names default constraints with a generated suffix, so the name is looked up
        ' by pattern. The default must be dropped first, because a column with a bound default
        ' cannot be dropped.
        rsTmp = PSelectDSWithTrans("sysobjects", " where name like 'DF__TMemberCa__JTota%' and info=9")
        ' Only here is a Nothing result guarded. When it is Nothing, the constraint is not dropped
        ' and the column drop below depends on the database state.
        If rsTmp Is Nothing = False Then
            ' A count above zero means at least one sysobjects row matched both the name pattern
            ' and info=9. The statement below repeats exactly these two conditions.
            isExist = rsTmp.Tables(0).Rows.Count > 0
            ' When nothing matched, no ALTER is sent, and the method goes straight on to the
            ' column drop.
            If isExist Then
                ' Declared inside the If, so it only exists when a matching row was found.
                Dim ConstraintName As String
                ' The name is taken from the first returned row only. DROP CONSTRAINT needs a
                ' literal name, which is why it is read here and concatenated into the SQL text
                ' rather than looked up inside the statement.
                ConstraintName = CStr(rsTmp.Tables(0).Rows(0)("name"))
                ' The same pattern is checked again inside the statement, so the drop is skipped
                ' if the constraint is already gone when the batch runs.
                strSql = " if Exists (select * from sysobjects where name like 'DF__TMemberCa__JTota%' and info = 9) alter table TMemberCard drop constraint " + ConstraintName
                PRunTransCmd(strSql)
            End If
        End If

        ' Guarded by an existence check, so the step does not fail when the column was already
        ' dropped.
        strSql = "if exists(select * from syscolumns where name ='JTotalAmt' and id =(select id from sysobjects where name ='TMemberCard')) alter table tmembercard drop column JTotalAmt "
        ' Whatever JTotalAmt held is discarded at this point. The column is found through
        ' syscolumns by name and by the id of the sysobjects row named TMemberCard.
        PRunTransCmd(strSql)

        ' Added without a default, so existing cards are null until the update below. Rows
        ' inserted later stay null unless a value is given. A null here makes JCustomAmt null in
        ' VMemberCardIntegral2.
        strSql = "alter table tmembercard add JYearConsumeAmt decimal(18,6) "
        ' decimal(18,6) matches the amount columns created later in this method. This ALTER has no
        ' existence check, so running the step a second time fails here because the column is
        ' already present.
        PRunTransCmd(strSql)

        ' Year spending starts at 0 on every card. The old total is not carried over, because its
        ' column was dropped above.
        strSql = "update tmembercard set JYearConsumeAmt=0"
        ' Sent as a separate call after the ALTER. A batch is compiled before it runs, so it
        ' cannot refer to a column that the same batch adds.
        PRunTransCmd(strSql)

        ' Unlike the lookup above, this result is indexed without a Nothing check.
        isExist = PSelectDSWithTrans("sysobjects", " where name = 'VMemberCardIntegral2'").Tables(0).Rows.Count > 0
        ' The name must match exactly, and no object type is checked, so any object named
        ' VMemberCardIntegral2 counts as found.
        If isExist Then
            strSql = " Drop View VMemberCardIntegral2"
            ' This view is checked from VB and dropped only when it is found. VMemberSaleStatus
            ' further down does the same check inside its own SQL instead.
            PRunTransCmd(strSql)
        End If

        ' Sums per card the stored JCustomAmt and JYearConsumeAmt plus every retail bill amount
        ' charged to that card. For example, 100 stored, 50 for the year and bills of 30 and 20
        ' give 200. Retail bills only count when JCustomID>0. A JCustomID with no card row is
        ' still grouped, with null card columns.
        strSql = "create View VMemberCardIntegral2" + _
                 "   as select JDeptID,JEmpCode,JEmpName,JCustomID as JID,JMemParentID,JCardClassID,JCustomAmt=sum(JCustomAmt), " + _
                 "  JCurrentInQty=sum(JCurrentInQty),JCurrentOutQty=sum(JCurrentOutQty),JEndQty=sum(JEndQty),JStateID " + _
                 "   from  " + _
                 vbTab + "(select TMemberCard.JDeptID,JCustomID=TMemberCard.JID,TMemberCard.JMemParentID,  " + _
                 " " + vbTab + "TMemberCard.JCardClassID,JEmpCode,JEmpName,JCustomAmt=JCustomAmt+JYearConsumeAmt, " + _
                 vbTab + "JCurrentInQty,JCurrentOutQty,JEndQty,TMemberCard.JStateID   " + _
                 " " + vbTab + "from TMemberCard left outer join TMemberCardClass on TMemberCardClass.JID=TMemberCard.JCardClassID  " + _
                 "  union all   " + _
                 " " + vbTab + "select TMemberCard.JDeptID,TPosBill.JCustomID,TMemberCard.JMemParentID,TMemberCard.JCardClassID,  " + _
                 " " + vbTab + "TMemberCard.JEmpCode,TMemberCard.JEmpName,JCustomAmt=TPosBill.JBillAmt,        " + _
                 " JCurrentInQty=0,JCurrentOutQty=0,JEndQty=0,TMemberCard.JStateID  " + _
                 " " + vbTab + "from TPosBill left outer join TMemberCard on TMemberCard.JID=TPosBill.JCustomID   " + _
                 " " + vbTab + "where JCustomID>0)   " + _
                 " as TMemberCardIntegral  group by JCustomID,JMemParentID,JCardClassID,JEmpCode,JEmpName,JDeptID,JStateID  "
        ' Creates the view only after the new column exists, because the definition reads
        ' JYearConsumeAmt.
        PRunTransCmd(strSql)


        '会员积分兑换需要，添加兑奖次数统计
        strSql = "Alter Table TMemberCard add JConsumeCount integer default 0"
        ' Adding a nullable column with a default fills only rows inserted afterwards. Existing
        ' cards stay null, which is why the update follows.
        PRunTransCmd(strSql)
        ' Sets the redemption count to 0 on every existing card, so counting starts from zero.
        strSql = "update TMemberCard set JConsumeCount=0"
        ' Without this step, cards that existed before the ALTER would hold null. A later
        ' comparison with 0, or arithmetic on the column, would then give null or unknown for
        ' those cards rather than a number.
        PRunTransCmd(strSql)

        ' Redemption bill header. There is no existence check here or on the tables below, so a
        ' second run of this step fails on CREATE.
        strSql = "CREATE Table TMemberConsumeBill " & _
                 "(JID integer IDentity(1,1)," & _
                 "JDeptID integer default 0," & _
                 "JBillType int default 0," & _
                 "JCustomID int default 0," & _
                 "JBillDate datetime default getdate()," & _
                 "JIntegral decimal(18,6)  default 0," & _
                 "JCountAmt decimal(18,6) default 0, " & _
                 "JConsumeAmt decimal(18,6) default 0, " & _
                 "JMemo varchar(300) default ''," & _
                 "JInputrID int default 0" & _
                 "primary key (JID))"
        ' JBillDate defaults to getdate(), so a bill inserted without a date takes the server's
        ' current time. VMemberSaleStatus below reads JDeptID, JCustomID, JBillDate, JID,
        ' JCountAmt and JConsumeAmt from this table, so the table must exist before that view is
        ' created.
        PRunTransCmd(strSql)

        '主子表的子表，存储兑奖的单品明细 
        strSql = "CREATE Table TMemberConsumeGrid " & _
                 "(JID integer IDentity(1,1)," & _
                 "JBillID int default 0," & _
                 "JGoodsID int default 0," & _
                 "JGridQty decimal(18,6) default 0," & _
                 "JGoodsPrice decimal(18,6) default 0, " & _
                 "JGridPrice decimal(18,6) default 0, " & _
                 "JDiscRate decimal(18,6) default 0," & _
                 "JGridAmt decimal(18,6) default 0" & _
                 "primary key (JID))"
        ' Detail lines of TMemberConsumeBill, linked by JBillID. No foreign key is declared, so
        ' nothing in the database stops orphaned lines.
        PRunTransCmd(strSql)

        '会员积分兑换，兑换单表
        strSql = "CREATE Table TIntegralRealizeBill" & _
                "(JID integer IDentity(1,1)," & _
                "JBillDate datetime," & _
                "JMemCardID int default 0," & _
                "JOutQty decimal(18,6) default 0," & _
                "JInputrID int default 0" & _
                "primary key (JID))"
        ' Redemption header per card. Its JOutQty holds the points spent.
        PRunTransCmd(strSql)

        '会员积分兑换，兑换单子表
        strSql = "CREATE Table TIntegralRealizeGrid " & _
                "(JID integer IDentity(1,1)," & _
                "JBillID int default 0," & _
                "JGoodsID int default 0," & _
                "JOutQty decimal(18,6) default 0" & _
                "primary key (JID))"
        ' Detail lines of TIntegralRealizeBill, linked by JBillID, also with no declared foreign
        ' key.
        PRunTransCmd(strSql)

        '积分兑换商品表
        strSql = "CREATE Table TIntegralGoods " & _
                "(JID integer IDentity(1,1)," & _
                "JGoodsID int default 0," & _
                "JNeedIntegral decimal(18,6) default 0" & _
                "primary key(JID)" & _
                 ")"
        ' Points needed to redeem each goods item. Nothing stops the same goods from having more
        ' than one row.
        PRunTransCmd(strSql)

        '视图，会员兑赏单子表
        strSql = "CREATE VIEW VMemberConsumeGrid as select g.JGoodsCode, g.JGoodsName ,g.JPointSalePrice,m.* from TMemberConsumeGrid m left outer join TGoods g on m.JGoodsID = g.JID"
        ' The left join keeps lines whose JGoodsID has no TGoods row, showing null code, name and
        ' price. m.* is expanded to TMemberConsumeGrid's columns when the view is created. This
        ' CREATE has no drop before it, so it fails if VMemberConsumeGrid already exists.
        PRunTransCmd(strSql)

        '会员销售统计报表视图
        strSql = "if exists (select * from sysobjects where name ='VMemberSaleStatus') drop view VMemberSaleStatus"
        ' The existence test and the drop run as one statement inside SQL Server, so no VB lookup
        ' is needed. It is still a separate call, because CREATE VIEW must begin its own batch.
        PRunTransCmd(strSql)
        ' Lists every member card, including cards with no purchases, because of the left join.
        ' Each card gets its live and history retail lines plus its redemption bills. Discount is
        ' list amount minus actual amount: price 12.5 times qty 3 gives 37.5, and paid 33 leaves a
        ' discount of 4.5. Redemption rows carry goods 0, the bill JID in the JBillID position,
        ' JCountAmt as list amount and JConsumeAmt as the amount paid.
        strSql = "create view VMemberSaleStatus as SELECT VMemberCard.JID, Tmpconsume.JDeptID, VMemberCard.JEmpCode, " & _
                 "      VMemberCard.JEmpName, VMemberCard.JDiscID, " & _
                 "      VMemberCard.JDiscName, VMemberCard.JDiscRate, " & _
                 "      VMemberCard.JCardClassID, VMemberCard.JCardClassCode, " & _
                 "      VMemberCard.JCardClassName, VMemberCard.JNoUse, " & _
                 "      VMemberCard.JUseState, TmpConsume.JBillDate, " & _
                 "      TmpConsume.JPointSaleAmt, TmpConsume.JGridAmt, " & _
                 " TmpConsume.JDiscAmt FROM VMemberCard " & _
                 "left outer join    " & _
                 "(" & _
                 vbTab & "   select  VPosBill.JDeptID,VPosBill.JCustomID,VPosBill.JBillDate,VPosGrid.* from " & _
                 vbTab & "   (SELECT JBillID, JGoodsID, JAuxAttID1, JAuxAttID2,  " & _
                 vbTab & "   JPointSaleAmt = round(JPointSalePrice * JGridQty, 2),   " & _
                 "  JGridAmt, " & _
                 vbTab & "       JDiscAmt = round(JPointSalePrice * JGridQty, 2) - JGridAmt" & _
                 vbTab & "       FROM TPosGrid" & _
                 vbTab & "       UNION ALL   " & _
                 "      SELECT JBillID, JGoodsID, JAuxAttID1, JAuxAttID2, " & _
                 vbTab & "       JPointSaleAmt = round(JPointSalePrice * JGridQty, 2),  " & _
                 "       JGridAmt, " & _
                 vbTab & "       JDiscAmt = round(JPointSalePrice * JGridQty, 2) - JGridAmt" & _
                 vbTab & " FROM TPosGridHist" & _
                 vbTab & " ) as VPosGrid " & _
                 vbTab & "LEFT OUTER JOIN VPosBill ON VPosGrid.JBillID = VPosBill.JID  " & _
                 "  union all" & _
                 vbTab & "  SELECT JdeptID,JCustomID,JBillDate,JID,JGoodsID=0, JAuxAttID1=0, JAuxAttID2=0, JCountAmt as JPointSaleAmt ,  " & _
                 "         JConsumeAmt as JGridAmt, JDiscAmt = JCountAmt-JConsumeAmt " & _
                 vbTab & "  FROM TMemberConsumeBill    " & _
                 "  )  as  TmpConsume on TmpConsume.JCustomID=VMemberCard.JID"
        ' Both branches of TmpConsume have ten columns. The first has VPosBill's three plus the
        ' seven of VPosGrid.*, and the second lists ten. A column added to the inner TPosGrid
        ' selects needs a matching one in the TMemberConsumeBill branch. TPosGrid and TPosGridHist
        ' are combined before the join to VPosBill. JDeptID comes from the sale or redemption row,
        ' not from the card. A card with no activity yields one row whose date and amounts are
        ' null.
        PRunTransCmd(strSql)


        ' Seven positional column rows for layout 61203, sent as one batch and shown in the order
        ' 10 to 70.
        strSql = "insert into tbodycol values(61203,10,'JBillDate','兑奖日期','兑奖日期',30,1,1,1)" _
            & " insert into tbodycol values(61203,20,'JDepName','机构','机构',30,1,1,1)" _
            & " insert into tbodycol values(61203,30,'JEmpCode','会员卡号','会员卡号',30,1,1,1)" _
            & " insert into tbodycol values(61203,40,'JEmpName','姓名','姓名',20,1,1,1)" _
            & " insert into tbodycol values(61203,50,'JClassName','分类','分类',20,1,1,1)" _
            & " insert into tbodycol values(61203,60,'JOutQty','兑奖积分','兑奖积分',20,1,1,1)" _
            & " insert into tbodycol values(61203,70,'JInputrName','操作员','操作员',20,1,1,1) "
        ' The seven inserts are joined with leading spaces and sent in one call. JBillDate and
        ' JOutQty are column names of TIntegralRealizeBill created above. None of the other field
        ' names here is a column of a table created in this method.
        PRunTransCmd(strSql)

        ' Grants function 61203 with three values to user 1 and to groups 1 and 2. All nine rows
        ' go in one batch.
        strSql = " insert into tuserfunc values(1,61203,35060) " _
            & " insert into tuserfunc values(1,61203,35051) " _
            & " insert into tuserfunc values(1,61203,35050) " _
            & " insert into tusergroupfunc values(1,61203,35060) " _
            & " insert into tusergroupfunc values(1,61203,35051) " _
            & " insert into tusergroupfunc values(1,61203,35050)" _
            & " insert into tusergroupfunc values(2,61203,35060)" _
            & " insert into tusergroupfunc values(2,61203,35051)" _
            & " insert into tusergroupfunc values(2,61203,35050)"
        ' The same three values go to user 1 and to groups 1 and 2, which makes nine rows. None of
        ' the inserts checks for an existing row first.
        PRunTransCmd(strSql)


        ' Positional page setup row for function 61203.
        strSql = "insert into TPageSetup values(61203,'A4',0,120,120,200,200)"
        ' Nothing in this SQL depends on the layout or rights rows inserted before it. Like them,
        ' it adds another row if it is run again.
        PRunTransCmd(strSql)


    End Sub


#End Region
End Class
