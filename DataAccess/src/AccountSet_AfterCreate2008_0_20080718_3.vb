' Rebuilds four T-SQL views, VGoodsStock, VLoanConsIOSList, VCurLoanConsAcc and
' VLoanConsAccGather, each by looking its name up in sysobjects, dropping the object when found
' and then running a fixed CREATE VIEW text. VGoodsStock sums quantity movements per department,
' stock and goods. VLoanConsIOSList flattens selected stock and adjustment bill lines into one
' list, and the last two views aggregate that list per period together with stored balance rows.
' The current year and month come from TSystemPara rows 41006 and 41007 inside the SQL, not from
' this code. All database work passes through PSelectDSWithTrans and PRunTransCmd on this partial
' class.
Partial Public Class AccountSet
    ''' <summary>
    ''' Runs the four rebuilds in a fixed order, each as check, optional drop, then create, and
    ''' returns nothing. VCurLoanConsAcc and VLoanConsAccGather select from VLoanConsIOSList, so
    ''' that list view is recreated before them; moved after them, their CREATE statements would
    ''' read the old list definition or fail when none exists. VCurLoanConsAcc also joins
    ''' VCurCostPrice and VLoanConsAccGather joins VSaleCostPrice. Neither is created here, and
    ''' CREATE VIEW resolves the names it references when it runs, so both must already be present
    ''' in the database.
    ''' </summary>
    Private Sub PAfterCreate2008_0_20080718_3()
        ' One string holds each statement in turn, a DROP text when needed and then the CREATE
        ' text. It is reassigned before every PRunTransCmd call, so no statement carries text from
        ' the previous view. All SQL here is fixed literal text with no parameters and no values
        ' from outside the method.
        Dim strSql As String
        ' Reused for each of the four existence checks; every check overwrites the previous result
        ' before it is tested.
        Dim blnExists As Boolean
        ' PSelectDSWithTrans gets the table sysobjects and a where clause, and any row in the
        ' first table of the returned DataSet counts as existing. The match is on the name alone,
        ' so the result is the same whatever type of object carries that name.
        blnExists = Me.PSelectDSWithTrans("sysobjects", " where name = 'VGoodsStock'").Tables(0).Rows.Count > 0
        ' CREATE VIEW raises an error when the name is already taken, and DROP VIEW raises one
        ' when the view is absent. Testing first lets the method run both on a database that
        ' already has the view and on one where it was never created.
        If blnExists Then
            ' Only the view name is needed here; the full definition is rebuilt from the literal
            ' below, so nothing from the old definition carries over.
            strSql = " Drop View VGoodsStock"
            ' The drop has to finish before the CREATE below runs, because both statements use the
            ' same view name.
            Me.PRunTransCmd(strSql)
        End If
        ' Twelve SELECTs are unioned and summed per JDeptID, JStockID and JGoodsID. Period keys
        ' are year*100+month from TSystemPara rows 41006 and 41007. Date-bounded branches take
        ' that key or the next, where +1 steps the month and +89 turns Y*100+12 into (Y+1)*100+1;
        ' JStockQty and JCurOutQty count only the first key. For departments with TDeptPara 7007
        ' set to 1, positive 1201 and 1199 per-goods totals put -(in-out) into JEnsendQty against
        ' linked 1202 totals: 10 against 4 gives -6, and none linked gives -10. Negative 1299
        ' totals put in-out against 1102 totals: -8 against -3 gives -5.
        strSql = "CREATE  VIEW VGoodsStock" & _
                "     as select JDeptID,JStockID,JGoodsID,JCurOutQty=sum(JCurOutQty),JStockQty=sum(JStockQty)," & _
                "     JNowQty=sum(JNowQty),JKeepQty=sum(JKeepQty),JEnsendQty=sum(JEnsendQty)" & _
                "      from (select JDeptID,JStockID,JGoodsID,JCurOutQty=0.0,JStockQty=JOpenQty,JNowQty=JOpenQty," & _
                "         JKeepQty=0.0,JEnsendQty=JOpenQty" & _
                "         from TStockAcc" & _
                "       union all" & _
                "         select TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOGrid.JGoodsID," & _
                "         JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara" & _
                "          from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007)" & _
                "         then case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108)" & _
                "         then 0.0 else TStockIOGrid.JGridQty end else 0.0 end," & _
                "         JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara" & _
                "          from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007)" & _
                "         then case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108)" & _
                "         then TStockIOGrid.JGridQty else -TStockIOGrid.JGridQty end else 0.0 end," & _
                "         JNowQty=case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108)" & _
                "         then TStockIOGrid.JGridQty else -TStockIOGrid.JGridQty end," & _
                "         JKeepQty=0.0," & _
                "         JEnsendQty=case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108)" & _
                "         then TStockIOGrid.JGridQty else -TStockIOGrid.JGridQty end" & _
                "         from TStockIOBill" & _
                "          left outer join" & _
                "         (select JID, JBillID, JGoodsID," & _
                "  	JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt," & _
                "  	JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ," & _
                "  	JOldPrice, JCostPrice, JTaxRate," & _
                "  	JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten," & _
                "  	JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice," & _
                "  	JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid)" & _
                "      as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" & _
                "        where TStockIOBill.JUseID>=0 and (TStockIOBill.JBillType" & _
                "          in (1102,1103,1104,1106,1108,1202,1203,1204,1205,1216,1206,1208)" & _
                "          or (TStockIOBill.JBillType in (1101,1199,1201,1299) and TStockIOBill.JDeptID" & _
                "          in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))" & _
                "         and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)" & _
                "          in ((select JPara from TSystemPara where JID=41006)*100" & _
                "         +(select JPara from TSystemPara where JID=41007)," & _
                "         (select JPara from TSystemPara where JID=41006)*100" & _
                "         +(select JPara from TSystemPara where JID=41007)" & _
                "         +case (select JPara from TSystemPara where JID=41007) when 12 then 89 else 1 end)" & _
                "          and TStockIOBill.JPurchSaleMethod not in (4002,5002)" & _
                "       union all" & _
                "         select JDeptID=TStockIOBill.JSecondDeptID,JStockID=TStockIOBill.JMoveInStockID," & _
                "         TStockIOGrid.JGoodsID,JCurOutQty=0.0," & _
                "         JStockQty=case year(JBillDate)*100+month(JBillDate)" & _
                "          when (select JPara from TSystemPara where JID=41006)*100" & _
                "         +(select JPara from TSystemPara where JID=41007)" & _
                "         then TStockIOGrid.JGridQty else 0.0 end," & _
                "         JNowQty=TStockIOGrid.JGridQty,JKeepQty=0.0,JEnsendQty=TStockIOGrid.JGridQty" & _
                "         from TStockIOBill" & _
                "          left outer join" & _
                "         (select JID, JBillID, JGoodsID," & _
                "  	JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt," & _
                "  	JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ," & _
                "  	JOldPrice, JCostPrice, JTaxRate," & _
                "  	JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten," & _
                "  	JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice," & _
                "  	JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid)" & _
                "      as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" & _
                "         where TStockIOBill.JBillType in (1205,1216) and TStockIOBill.JUseID>=0" & _
                "         and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)" & _
                "          in ((select JPara from TSystemPara where JID=41006)*100" & _
                "         +(select JPara from TSystemPara where JID=41007)," & _
                "         (select JPara from TSystemPara where JID=41006)*100" & _
                "         +(select JPara from TSystemPara where JID=41007)+case (select JPara from TSystemPara where JID=41007) when 12 then 89 else 1 end)" & _
                "       union all" & _
                "         select TConstructionBill.JDeptID,TConstructionBill.JStockID,TConstructionBill.JGoodsID," & _
                "         JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara" & _
                "          from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007)" & _
                "         then case when TConstructionBill.JBillType in (1110) then 0.0" & _
                "          else TConstructionBill.JStrucQty end else 0.0 end," & _
                "         JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara" & _
                "          from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007)" & _
                "         then case when TConstructionBill.JBillType in (1110) then TConstructionBill.JStrucQty" & _
                "          else -TConstructionBill.JStrucQty end else 0.0 end," & _
                "         JNowQty=case when TConstructionBill.JBillType in (1110) then TConstructionBill.JStrucQty" & _
                "          else -TConstructionBill.JStrucQty end," & _
                "         JKeepQty=0.0," & _
                "         JEnsendQty=case when TConstructionBill.JBillType in (1110) then TConstructionBill.JStrucQty" & _
                "          else -TConstructionBill.JStrucQty end" & _
                "         from TConstructionBill" & _
                "          where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210)" & _
                "          and year(TConstructionBill.JBillDate)*100+month(TConstructionBill.JBillDate)" & _
                "          in ((select JPara from TSystemPara where JID=41006)*100" & _
                "         +(select JPara from TSystemPara where JID=41007)," & _
                "         (select JPara from TSystemPara where JID=41006)*100" & _
                "         +(select JPara from TSystemPara where JID=41007)+case (select JPara from TSystemPara where JID=41007) when 12 then 89 else 1 end)" & _
                "       union all" & _
                "         select TStock.JDeptID,TConstructionGrid.JStockID,TConstructionGrid.JGoodsID," & _
                "         JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara from TSystemPara" & _
                "          where JID=41006)*100+(select JPara from TSystemPara where JID=41007)" & _
                "         then case when TConstructionBill.JBillType in (1210) then 0.0" & _
                "          else TConstructionGrid.JGridQty end else 0.0 end," & _
                "         JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara from TSystemPara" & _
                "          where JID=41006)*100+(select JPara from TSystemPara where JID=41007)" & _
                "         then case when TConstructionBill.JBillType in (1210) then TConstructionGrid.JGridQty" & _
                "          else -TConstructionGrid.JGridQty end else 0.0 end," & _
                "         JNowQty=case when TConstructionBill.JBillType in (1210) then TConstructionGrid.JGridQty" & _
                "          else -TConstructionGrid.JGridQty end," & _
                "         JKeepQty=0.0," & _
                "         JEnsendQty=case when TConstructionBill.JBillType in (1210) then TConstructionGrid.JGridQty" & _
                "          else -TConstructionGrid.JGridQty end" & _
                "         from TConstructionGrid" & _
                "         left outer join TConstructionBill on TConstructionBill.JID=TConstructionGrid.JBillID" & _
                "         left outer join TStock on TStock.JID=TConstructionGrid.JStockID" & _
                "         where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210)" & _
                "          and year(TConstructionBill.JBillDate)*100+month(TConstructionBill.JBillDate)" & _
                "          in ((select JPara from TSystemPara where JID=41006)*100" & _
                "         +(select JPara from TSystemPara where JID=41007)," & _
                "         (select JPara from TSystemPara where JID=41006)*100" & _
                "         +(select JPara from TSystemPara where JID=41007)+case (select JPara from TSystemPara where JID=41007) when 12 then 89 else 1 end)" & _
                "       union all" & _
                "         select VStockInBill.JDeptID,VStockInBill.JStockID,VStockInBill.JGoodsID," & _
                "         JCurOutQty=0.0,JStockQty=0.0,JNowQty=0.0,JKeepQty=0.0," & _
                "         JEnsendQty=case when VStockInBill.JGridQty <0 then 0.0" & _
                "       else case when VStockInBill.JGridQty>isnull(VStockOutBill.JGridQty,0)" & _
                "       then -(VStockInBill.JGridQty-isnull(VStockOutBill.JGridQty,0)) else 0.0 end  end" & _
                "         from   (select TStockIOBill.JID,TStockIOBill.JBillType,JRedKey=1,TStockIOBill.JBillDate," & _
                "         	    TStockIOBill.JBillCode,TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JUseID," & _
                "         	    TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty)," & _
                "         	    JGridPrice=case sum(TStockIOGrid.JGridQty) when 0 then 0" & _
                "          	    else round(sum(TStockIOGrid.JGridAmt)/sum(TStockIOGrid.JGridQty),6) end,TStockIOGrid.JTaxRate," & _
                "               TStockIOBill.JUseBillType,TStockIOBill.JPurchSaleMethod" & _
                "         	    from TStockIOBill" & _
                "         	    left outer join" & _
                "  		(select JID, JBillID, JGoodsID," & _
                "  		JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt," & _
                "  		JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ," & _
                "  		JOldPrice, JCostPrice, JTaxRate," & _
                "  		JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten," & _
                "  		JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice," & _
                "  		JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid)" & _
                "  	    as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" & _
                "         	    group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JRedKey,TStockIOBill.JBillDate," & _
                "         	    TStockIOBill.JBillCode,TStockIOBill.JOperType,TStockIOBill.JDeptID,TStockIOBill.JStockID," & _
                "         	    TStockIOBill.JUseID,TStockIOGrid.JGoodsID,TStockIOGrid.JTaxRate,TStockIOBill.JUseBillType," & _
                "                 TStockIOBill.JPurchSaleMethod" & _
                "    	    having TStockIOBill.JBillType=1201 and TStockIOBill.JDeptID" & _
                "          	    in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) and TStockIOBill.JUseID>=0" & _
                "               and sum(TStockIOGrid.JGridQty)>0 and TStockIOBill.JPurchSaleMethod=5001" & _
                "               and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)" & _
                "               in ((select JPara from TSystemPara where JID=41006)*100" & _
                "                 +(select JPara from TSystemPara where JID=41007)," & _
                "                (select JPara from TSystemPara where JID=41006)*100" & _
                "                +(select JPara from TSystemPara where JID=41007)+case (select JPara from TSystemPara where JID=41007) when 12 then 89 else 1 end))" & _
                "                 as VStockInBill" & _
                "         left outer join (select TStockIOBill.JUseID,TStockIOGrid.JGoodsID," & _
                "         JGridQty=sum(TStockIOGrid.JGridQty)" & _
                "         from TStockIOBill" & _
                "      left outer join" & _
                "  	(select JID, JBillID, JGoodsID," & _
                "  	JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt," & _
                "  	JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ," & _
                "  	JOldPrice, JCostPrice, JTaxRate," & _
                "  	JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten," & _
                "  	JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice," & _
                "  	JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid)" & _
                "      as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" & _
                "              group by TStockIOBill.JUseID,TStockIOGrid.JGoodsID,TStockIOBill.JBillType" & _
                "         Having TStockIOBill.JBillType=1202)" & _
                "         as VStockOutBill" & _
                "         on VStockOutBill.JUseID=VStockInBill.JID and VStockOutBill.JGoodsID=VStockInBill.JGoodsID" & _
                "     union all" & _
                "       select VStockInBill.JDeptID,VStockInBill.JStockID,VStockInBill.JGoodsID," & _
                "         JCurOutQty=0.0,JStockQty=0.0,JNowQty=0.0,JKeepQty=0.0," & _
                "         JEnsendQty=case when VStockInBill.JGridQty <0 then 0.0" & _
                "       else case when VStockInBill.JGridQty>isnull(VStockOutBill.JGridQty,0)" & _
                "       then -(VStockInBill.JGridQty-isnull(VStockOutBill.JGridQty,0)) else 0.0 end  end" & _
                "         from   (select TStockIOBill.JID,TStockIOBill.JBillType,JRedKey=1,TStockIOBill.JBillDate," & _
                "         	    TStockIOBill.JBillCode,TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JUseID," & _
                "         	    TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty)," & _
                "         	    JGridPrice=case sum(TStockIOGrid.JGridQty) when 0 then 0" & _
                "          	    else round(sum(TStockIOGrid.JGridAmt)/sum(TStockIOGrid.JGridQty),6) end,TStockIOGrid.JTaxRate," & _
                "               TStockIOBill.JUseBillType" & _
                "         	    from TStockIOBill" & _
                "         	    left outer join" & _
                "  		(select JID, JBillID, JGoodsID," & _
                "  		JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt," & _
                "  		JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ," & _
                "  		JOldPrice, JCostPrice, JTaxRate," & _
                "  		JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten," & _
                "  		JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice," & _
                "  		JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid)" & _
                "  	    as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" & _
                "          	    group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JRedKey,TStockIOBill.JBillDate," & _
                "         	    TStockIOBill.JBillCode,TStockIOBill.JOperType,TStockIOBill.JDeptID,TStockIOBill.JStockID," & _
                "         	    TStockIOBill.JUseID,TStockIOGrid.JGoodsID,TStockIOGrid.JTaxRate,TStockIOBill.JUseBillType" & _
                "         	    having TStockIOBill.JBillType=1199 and TStockIOBill.JDeptID" & _
                "          	    in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) and TStockIOBill.JUseID>=0" & _
                "               and TStockIOBill.JUseBillType<>1202 and sum(TStockIOGrid.JGridQty)>0" & _
                "               and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)" & _
                "               in ((select JPara from TSystemPara where JID=41006)*100" & _
                "                 +(select JPara from TSystemPara where JID=41007)," & _
                "                (select JPara from TSystemPara where JID=41006)*100" & _
                "                +(select JPara from TSystemPara where JID=41007)+case (select JPara from TSystemPara where JID=41007) when 12 then 89 else 1 end))" & _
                "                 as VStockInBill" & _
                "         left outer join (select TStockIOBill.JUseID,TStockIOGrid.JGoodsID," & _
                "         JGridQty=sum(TStockIOGrid.JGridQty)" & _
                "         from TStockIOBill" & _
                "      left outer join" & _
                "  	(select JID, JBillID, JGoodsID," & _
                "  	JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt," & _
                "  	JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ," & _
                "  	JOldPrice, JCostPrice, JTaxRate," & _
                "  	JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten," & _
                "  	JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice," & _
                "  	JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid)" & _
                "      as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" & _
                "             group by TStockIOBill.JUseID,TStockIOGrid.JGoodsID,TStockIOBill.JBillType" & _
                "         Having TStockIOBill.JBillType=1202)" & _
                "         as VStockOutBill" & _
                "         on VStockOutBill.JUseID=VStockInBill.JID and VStockOutBill.JGoodsID=VStockInBill.JGoodsID" & _
                "         union all" & _
                "       select VStockInBill.JDeptID,VStockInBill.JStockID,VStockInBill.JGoodsID," & _
                "         JCurOutQty=0.0,JStockQty=0.0,JNowQty=0.0,JKeepQty=0.0," & _
                "         JEnsendQty=case when VStockInBill.JGridQty >0 then 0.0" & _
                "       else case when VStockInBill.JGridQty<isnull(VStockOutBill.JGridQty,0) then" & _
                "       VStockInBill.JGridQty-isnull(VStockOutBill.JGridQty,0) else 0.0 end  end" & _
                "         from   (select TStockIOBill.JID,TStockIOBill.JBillType,JRedKey=1,TStockIOBill.JBillDate," & _
                "         	    TStockIOBill.JBillCode,TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JUseID," & _
                "         	    TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty)," & _
                "         	    JGridPrice=case sum(TStockIOGrid.JGridQty) when 0 then 0" & _
                "          	    else round(sum(TStockIOGrid.JGridAmt)/sum(TStockIOGrid.JGridQty),6) end,TStockIOGrid.JTaxRate," & _
                "               TStockIOBill.JUseBillType" & _
                "         	    from TStockIOBill" & _
                "         	     left outer join" & _
                "  		(select JID, JBillID, JGoodsID," & _
                "  		JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt," & _
                "  		JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ," & _
                "  		JOldPrice, JCostPrice, JTaxRate," & _
                "  		JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten," & _
                "  		JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice," & _
                "  		JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid)" & _
                "  	    as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" & _
                "              	    group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JRedKey,TStockIOBill.JBillDate," & _
                "         	    TStockIOBill.JBillCode,TStockIOBill.JOperType,TStockIOBill.JDeptID,TStockIOBill.JStockID," & _
                "         	    TStockIOBill.JUseID,TStockIOGrid.JGoodsID,TStockIOGrid.JTaxRate,TStockIOBill.JUseBillType" & _
                "         	    having TStockIOBill.JBillType=1299 and TStockIOBill.JDeptID" & _
                "          	    in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) and TStockIOBill.JUseID>=0" & _
                "               and TStockIOBill.JUseBillType<>1102 and sum(TStockIOGrid.JGridQty)<0" & _
                "               and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)" & _
                "               in ((select JPara from TSystemPara where JID=41006)*100" & _
                "                 +(select JPara from TSystemPara where JID=41007)," & _
                "                (select JPara from TSystemPara where JID=41006)*100" & _
                "                +(select JPara from TSystemPara where JID=41007)+case (select JPara from TSystemPara where JID=41007) when 12 then 89 else 1 end))" & _
                "                 as VStockInBill" & _
                "         left outer join (select TStockIOBill.JUseID,TStockIOGrid.JGoodsID," & _
                "         JGridQty=sum(TStockIOGrid.JGridQty)" & _
                "         from TStockIOBill" & _
                "       left outer join" & _
                "  		(select JID, JBillID, JGoodsID," & _
                "  		JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt," & _
                "  		JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ," & _
                "  		JOldPrice, JCostPrice, JTaxRate," & _
                "  		JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten," & _
                "  		JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice," & _
                "  		JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid)" & _
                "  	    as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" & _
                "              group by TStockIOBill.JUseID,TStockIOGrid.JGoodsID,TStockIOBill.JBillType" & _
                "         Having TStockIOBill.JBillType=1102)" & _
                "         as VStockOutBill" & _
                "         on VStockOutBill.JUseID=VStockInBill.JID and VStockOutBill.JGoodsID=VStockInBill.JGoodsID" & _
                "       union all" & _
                "         select TStock.JDeptID,TPosBill.JStockID,TPosGrid.JGoodsID," & _
                "         JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara" & _
                "          from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007)" & _
                "         then case TPosGrid.JMultiUnitID when 0 then TPosGrid.JGridQty" & _
                "          else TPosGrid.JGridQty*TMultiUnit.JTransRate end else 0.0 end," & _
                "         JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara" & _
                "          from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007)" & _
                "         then case TPosGrid.JMultiUnitID when 0 then -TPosGrid.JGridQty" & _
                "          else -TPosGrid.JGridQty*TMultiUnit.JTransRate end else 0.0 end," & _
                "         JNowQty=case TPosGrid.JMultiUnitID when 0 then -TPosGrid.JGridQty" & _
                "          else -TPosGrid.JGridQty*TMultiUnit.JTransRate end," & _
                "         JKeepQty=0.0," & _
                "         JEnsendQty=case TPosGrid.JMultiUnitID when 0 then -TPosGrid.JGridQty" & _
                "          else -TPosGrid.JGridQty*TMultiUnit.JTransRate end" & _
                "         from TPosBill" & _
                "         left outer join TPosGrid on TPosGrid.JBillID=TPosBill.JID" & _
                "         left outer join TStock on TPosBill.JStockID=TStock.JID" & _
                "         left outer join TMultiUnit on TMultiUnit.JID=TPosGrid.JMultiUnitID" & _
                "          where year(TPosBill.JBillDate)*100+month(TPosBill.JBillDate)" & _
                "          >=(select JPara from TSystemPara where JID=41006)*100" & _
                "         +(select JPara from TSystemPara where JID=41007)" & _
                "       union all" & _
                "         select TStock.JDeptID,TPosBillHist.JStockID,TPosGridHist.JGoodsID," & _
                "         JCurOutQty=case year(JBillDate)*100+month(JBillDate) when (select JPara" & _
                "          from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007)" & _
                "         then case TPosGridHist.JMultiUnitID when 0 then TPosGridHist.JGridQty" & _
                "          else TPosGridHist.JGridQty*TMultiUnit.JTransRate end else 0.0 end," & _
                "         JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara" & _
                "          from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007)" & _
                "         then case TPosGridHist.JMultiUnitID when 0 then -TPosGridHist.JGridQty" & _
                "          else -TPosGridHist.JGridQty*TMultiUnit.JTransRate end else 0.0 end," & _
                "         JNowQty=case TPosGridHist.JMultiUnitID when 0 then -TPosGridHist.JGridQty" & _
                "          else -TPosGridHist.JGridQty*TMultiUnit.JTransRate end," & _
                "         JKeepQty=0.0," & _
                "         JEnsendQty=case TPosGridHist.JMultiUnitID when 0 then -TPosGridHist.JGridQty" & _
                "          else -TPosGridHist.JGridQty*TMultiUnit.JTransRate end" & _
                "         from TPosBillHist" & _
                "         left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID" & _
                "         left outer join TStock on TPosBillHist.JStockID=TStock.JID" & _
                "         left outer join TMultiUnit on TMultiUnit.JID=TPosGridHist.JMultiUnitID" & _
                "          where year(TPosBillHist.JBillDate)*100+month(TPosBillHist.JBillDate)" & _
                "          >=(select JPara from TSystemPara where JID=41006)*100" & _
                "         +(select JPara from TSystemPara where JID=41007)" & _
                "       union all" & _
                "         select TOrderBill.JDeptID,TOrderBill.JStockID,TOrderGrid.JGoodsID,JCurOutQty=0.0," & _
                "         JStockQty=0.0,JNowQty=0.0,JKeepQty=TOrderGrid.JGridQty,JEnsendQty=-TOrderGrid.JGridQty" & _
                "         from TOrderBill" & _
                "          left outer join" & _
                "   	(select JID, JBillID, JGoodsID," & _
                "  	JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end," & _
                "  	JChkrQty=case when JMultiUnitID>0 then JChkrQty*JTransRate else JChkrQty end,JGridAmt," & _
                "  	JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end," & _
                "  	JDiscRate, JUseID, JReceivingInform, JOrderID, JUseBillType," & _
                "  	JTaxRate, JMultiUnitID, JMultiUnitText, JTransRate from TOrderGrid)" & _
                "      as TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID" & _
                "       where TOrderBill.JUseID>=0 and TOrderBill.JBillType=1310 and TOrderBill.JKeepID=1" & _
                "       union all" & _
                "         select VSaleContractBill.JDeptID,JStockID=0,VSaleContractBill.JGoodsID," & _
                "         JCurOutQty=0.0,JStockQty=0.0,JNowQty=0.0,JKeepQty=0.0," & _
                "         JEnsendQty=case when VSaleContractBill.JGridQty<isnull(VSaleBill.JGridQty,0.0) then 0.0" & _
                "         else -(VSaleContractBill.JGridQty-isnull(VSaleBill.JGridQty,0.0)) end" & _
                "         from" & _
                "              (select TContractBill.JID,TContractBill.JBillType,TContractBill.JDeptID," & _
                "             TContractGrid.JGoodsID,JGridQty=sum(TContractGrid.JGridQty)" & _
                "             from TContractBill" & _
                "              left outer join TContractGrid on TContractGrid.JBillID=TContractBill.JID" & _
                "             where TContractBill.JBillType=1309 and TContractBill.JUseID>=0 and TContractBill.JChkrID>0" & _
                "             group by TContractBill.JID,TContractBill.JBillType,TContractBill.JDeptID,TContractGrid.JGoodsID)" & _
                "         as VSaleContractBill" & _
                "         left outer join" & _
                "              (select TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID," & _
                "             JGridQty=sum(TStockIOGrid.JGridQty)" & _
                "             from TStockIOBill" & _
                "               left outer join" & _
                "  		(select JID, JBillID, JGoodsID," & _
                "  		JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt," & _
                "  		JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ," & _
                "  		JOldPrice, JCostPrice, JTaxRate," & _
                "  		JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten," & _
                "  		JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice," & _
                "  		JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid)" & _
                "  	    as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" & _
                "                  where TStockIOBill.JBillType = 1201 and TStockIOBill.JUseBillType=1309 and TStockIOBill.JUseID>0" & _
                "             group by TStockIOBill.JUseBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID)" & _
                "         as VSaleBill" & _
                "         on VSaleBill.JUseID=VSaleContractBill.JID and VSaleBill.JUseBillType=VSaleContractBill.JBillType" & _
                "          and VSaleBill.JGoodsID=VSaleContractBill.JGoodsID)" & _
                "     as TGoodsStock" & _
                "     group by JDeptID,JStockID,JGoodsID   "
        ' Stock bill rows of types 1101-1104, 1106, 1108 and 1299 add; other selected types
        ' subtract and feed JCurOutQty. Types 1205 and 1216 subtract at JDeptID/JStockID and add
        ' again at JSecondDeptID/JMoveInStockID, so moving 5 shifts 5 between stocks. Construction
        ' headers add for 1110 and subtract for 1210, and their grid lines do the reverse. POS and
        ' POS history lines subtract, converted through TMultiUnit.JTransRate, from the current
        ' key onward with no upper bound. 1310 orders with JKeepID=1 add to JKeepQty and subtract
        ' from JEnsendQty. 1309 contracts with JChkrID>0 subtract the contracted quantity less
        ' linked 1201 quantity: 20 less 15 gives -5, and 20 less 25 gives 0.
        Me.PRunTransCmd(strSql)

        ' VLoanConsIOSList is the flat line list that both VCurLoanConsAcc and VLoanConsAccGather
        ' select from, so its rebuild sits before those two. VGoodsStock does not read it, so its
        ' position relative to VGoodsStock does not matter.
        blnExists = Me.PSelectDSWithTrans("sysobjects", " where name = 'VLoanConsIOSList'").Tables(0).Rows.Count > 0
        ' When the name is not found the drop is skipped and the CREATE runs directly, as on a
        ' first run against a fresh database.
        If blnExists Then
            ' Dropping an ordinary view leaves VCurLoanConsAcc and VLoanConsAccGather from an
            ' earlier run referring to a missing object until their own drop and create later in
            ' this method.
            strSql = " Drop View VLoanConsIOSList"
            ' Runs before the CREATE text is assigned to strSql, so the drop text is executed
            ' before it is overwritten.
            Me.PRunTransCmd(strSql)
        End If
        ' The inner derived table, also named TLoanConsIOSList, unions stock bill lines of types
        ' 1108, 1208, 1109 and 1209 with adjustment lines, keeping only rows with JUseID>=0. Type
        ' 1108 fills the CurrentIn columns and the other three fill CurrentOut. Prices are taken
        ' net of tax and multiplied by JDiscRate, so a price of 113 with JTaxRate 0.13 and
        ' JDiscRate 1 gives 100; amounts get the same division and are rounded to 2 places.
        ' Quantities are multiplied by JTransRate when JMultiUnitID>0, so 3 at rate 12 becomes 36.
        ' Prices are divided by the rate only when it is above zero.
        strSql = "CREATE VIEW VLoanConsIOSList    as select TLoanConsIOSList.JID,TLoanConsIOSList.JBillDate,TLoanConsIOSList.JBillCode,TLoanConsIOSList.JBillType," & _
                "   TLoanConsIOSList.JDeptID,TLoanConsIOSList.JStockID,TGoods.JClassID,TLoanConsIOSList.JGoodsID," & _
                "   TLoanConsIOSList.JCurrentInQty,TLoanConsIOSList.JCurrentInPrice,TLoanConsIOSList.JCurrentInAmt," & _
                "   TLoanConsIOSList.JCurrentOutQty,TLoanConsIOSList.JCurrentOutPrice,TLoanConsIOSList.JCurrentOutAmt," & _
                "   TLoanConsIOSList.JUseID,TLoanConsIOSList.JChkrID,TLoanConsIOSList.JSupClientID," & _
                "   JSummary='['+TBillInfo.JName+']'" & _
                "+case when TLoanConsIOSList.JBillType in (1108,1208)" & _
                "    then case TLoanConsIOSList.JSupClientID when 0 then '' else '['+TSupClient.JSupClientName+']' end" & _
                "   else '' end" & _
                "+case TLoanConsIOSList.JHandleID when 0 then '' else '['+TEmployee.JEmpName+']' end" & _
                "   +TLoanConsIOSList.JMemo" & _
                "   from" & _
                "   	(select TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode," & _
                "   	TStockIOBill.JBillType,TStockIOBill.JDeptID,TStockIOBill.JStockID," & _
                "   	TStockIOBill.JSecondDeptID,JSecondStockID=TStockIOBill.JMoveInStockID,TStockIOGrid.JGoodsID," & _
                "   	JCurrentInQty=case TStockIOBill.JBillType when 1108 then TStockIOGrid.JGridQty else 0.0 end," & _
                "   	JCurrentInPrice=case TStockIOBill.JBillType when 1108" & _
                "    	then TStockIOGrid.JGridPrice/(1+TStockIOGrid.JTaxRate)*TStockIOGrid.JDiscRate else 0.0 end," & _
                "   	JCurrentInAmt=case TStockIOBill.JBillType when 1108" & _
                "    	then round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2) else 0.0 end," & _
                "   	JCurrentOutQty=case TStockIOBill.JBillType when 1108 then 0.0 else TStockIOGrid.JGridQty end," & _
                "   	JCurrentOutPrice=case TStockIOBill.JBillType when 1108 then 0.0" & _
                "    	else TStockIOGrid.JGridPrice/(1+TStockIOGrid.JTaxRate)*TStockIOGrid.JDiscRate end," & _
                "   	JCurrentOutAmt=case TStockIOBill.JBillType when 1108 then 0.0" & _
                "   	else round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2) end," & _
                "   	JUseID=TStockIOBill.JInputrID,TStockIOBill.JChkrID," & _
                "   	JSupClientID=TStockIOBill.JSupClientID,TStockIOBill.JHandleID,TStockIOBill.JMemo" & _
                "   	from TStockIOBill" & _
                "   	left outer join" & _
                "  		(select JID, JBillID, JGoodsID," & _
                "  		JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt," & _
                "  		JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ," & _
                "  		JOldPrice, JCostPrice, JTaxRate," & _
                "  		JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten," & _
                "  		JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice," & _
                "  		JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid)" & _
                "  	as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" & _
                "     	where TStockIOBill.JUseID>=0 and TStockIOBill.JBillType in (1108,1208,1109,1209)" & _
                "   	union all" & _
                "   	select TAdjBill.JID,TAdjBill.JBillDate,TAdjBill.JBillCode,TAdjBill.JBillType,TAdjBill.JDeptID," & _
                "   	TAdjBill.JStockID,JSecondDeptID=0,JSecondStockID=0,TAdjGrid.JGoodsID,JCurrentInQty=0.0," & _
                "   	JCurrentInPrice=0.0,JCurrentInAmt=TAdjGrid.JGridAmt,JCurrentOutQty=0.0,JCurrentOutPrice=0.0," & _
                "   	JCurrentOutAmt=0.0,JUseID=TAdjBill.JInputrID,TAdjBill.JChkrID,TAdjBill.JSupClientID," & _
                "   	TAdjBill.JHandleID,TAdjBill.JMemo" & _
                "   	from TAdjBill" & _
                "   	left outer join" & _
                "  		(select JID, JBillID, JGoodsID, JSaleQty," & _
                "  		JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt," & _
                "  		JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end ," & _
                "  		JOldPrice, JUseID, JOrderID,JMultiUnitID, JMultiUnitText, JTransRate" & _
                " 		from TAdjGrid)" & _
                " 	as TAdjGrid  on TAdjGrid.JBillID=TAdjBill.JID" & _
                "      	where TAdjBill.JUseID>=0 and TAdjBill.JBillType in (1405,1406))" & _
                "   as TLoanConsIOSList" & _
                "   left outer join TGoods on TGoods.JID=TLoanConsIOSList.JGoodsID" & _
                "   left outer join TBillInfo on TLoanConsIOSList.JBillType=TBillInfo.JID" & _
                "   left outer join TSupClient on TSupClient.JID=TLoanConsIOSList.JSupClientID" & _
                "   left outer join TDepartment on TDepartment.JID=TLoanConsIOSList.JSupClientID" & _
                "   left outer join TEmployee on TEmployee.JID=TLoanConsIOSList.JHandleID" & _
                "   left outer join TDepartment as TSecondDept on TSecondDept.JID=TLoanConsIOSList.JSecondDeptID" & _
                "   left outer join TStock on TStock.JID=TLoanConsIOSList.JStockID" & _
                "   left outer join TStock as TSecondStock on TSecondStock.JID=TLoanConsIOSList.JSecondStockID" & _
                "   where TGoods.JMainProductsMark between 0 and 9   "
        ' Adjustment lines of types 1405 and 1406 supply only JCurrentInAmt, the unchanged grid
        ' amount, with zero quantities and prices and no second department or stock. JUseID in the
        ' output carries the bill's JInputrID. JSummary joins the bracketed TBillInfo name, the
        ' TSupClient name only for 1108 and 1208 with a nonzero JSupClientID, the employee name
        ' when JHandleID is nonzero, and JMemo. String + yields NULL when any part is NULL, so a
        ' missing name or memo makes the whole summary NULL. The JMainProductsMark range of 0 to 9
        ' also drops lines whose goods have no TGoods row.
        Me.PRunTransCmd(strSql)

        ' VCurLoanConsAcc reads VLoanConsIOSList, recreated just above, and VCurCostPrice, which
        ' this method never creates.
        blnExists = Me.PSelectDSWithTrans("sysobjects", " where name = 'VCurLoanConsAcc'").Tables(0).Rows.Count > 0
        ' The same name-only test as before; a missing view skips the drop.
        If blnExists Then
            ' The drop leaves the name free for the Create View statement assigned next.
            strSql = " Drop View VCurLoanConsAcc"
            Me.PRunTransCmd(strSql)
        End If
        ' Unions the TLoanConsAcc balance rows with the VLoanConsIOSList rows whose year and month
        ' equal the TSystemPara 41006 and 41007 values exactly. The result is summed per year,
        ' month, department, JSupClientID, goods and JOperType. Balance rows copy JOpenQty into
        ' JStockQty and JOpenAmt into JStockAmt, and they get a cost amount of
        ' JOpenQty*JOpenCostPrice only for JOperType 33500. List rows get JOperType 33500 for
        ' types 1208, 1209 and 1406, 33600 for 1108, 1109 and 1405, and 0 otherwise.
        ' JOpenCostPrice is the summed cost amount over the summed quantity, and 0 when the
        ' quantity sums to 0.
        strSql = "Create View VCurLoanConsAcc as" & _
                " select VCurrentLoanConsAcc.JYear,VCurrentLoanConsAcc.JMonth,VCurrentLoanConsAcc.JDeptID," & _
                " VCurrentLoanConsAcc.JSupClientID,VCurrentLoanConsAcc.JGoodsID," & _
                "JOpenQty=sum(VCurrentLoanConsAcc.JOpenQty)," & _
                " JOpenAmt=sum(VCurrentLoanConsAcc.JOpenAmt)," & _
                " JOpenCostPrice=case sum(VCurrentLoanConsAcc.JOpenQty) when 0 then 0 " & _
                " else sum(VCurrentLoanConsAcc.JOpenCostAmt)/sum(VCurrentLoanConsAcc.JOpenQty) end," & _
                " JOpenCostAmt=sum(VCurrentLoanConsAcc.JOpenCostAmt)," & _
                " JCurrentInQty=sum(VCurrentLoanConsAcc.JCurrentInQty),JCurrentInAmt=sum(VCurrentLoanConsAcc.JCurrentInAmt)," & _
                " JCurrentOutQty=sum(VCurrentLoanConsAcc.JCurrentOutQty),JCurrentOutAmt=sum(VCurrentLoanConsAcc.JCurrentOutAmt)," & _
                " JStockQty=sum(VCurrentLoanConsAcc.JStockQty),JStockAmt=sum(VCurrentLoanConsAcc.JStockAmt)," & _
                " JStockCostPrice=case VCurrentLoanConsAcc.JOperType when 33500 then isnull(VCurCostPrice.JCostPrice,0) else 0 end," & _
                " JStockCostAmt=case VCurrentLoanConsAcc.JOperType when 33500  then sum(isnull(VCurCostPrice.JCostPrice,0)*VCurrentLoanConsAcc.JStockQty) else 0 end,VCurrentLoanConsAcc.JOperType" & _
                " from" & _
                " (select JYear,JMonth,JDeptID,JSupClientID,JGoodsID,JOpenQty,JOpenAmt," & _
                " JOpenCostAmt=case JOperType when 33500 then JOpenQty*JOpenCostPrice else 0 end," & _
                " JCurrentInQty=0.0,JCurrentInAmt=0.0,JCurrentOutQty=0.0,JCurrentOutAmt=0.0," & _
                " JStockQty=JOpenQty,JStockAmt=JOpenAmt,JOperType from TLoanConsAcc union all" & _
                " select JYear=year(JBillDate),JMonth=month(JBillDate),JDeptID,JSupClientID,JGoodsID," & _
                " JOpenQty=0.0,JOpenAmt=0.0,JOpenCostAmt=0.0," & _
                " JCurrentInQty=case JBillType when 1208 then JCurrentOutQty else JCurrentInQty end," & _
                " JCurrentInAmt=case JBillType when 1208 then JCurrentOutAmt else JCurrentInAmt end," & _
                " JCurrentOutQty=case JBillType when 1208 then 0 else JCurrentOutQty end," & _
                " JCurrentOutAmt=case JBillType when 1208 then 0 else JCurrentOutAmt end," & _
                " JStockQty=case JBillType when 1208 then JCurrentOutQty else JCurrentInQty-JCurrentOutQty end," & _
                " JStockAmt=case JBillType when 1208 then JCurrentOutAmt else JCurrentInAmt-JCurrentOutAmt end," & _
                " JOperType=case when JBillType in (1208,1209,1406) then 33500" & _
                " when JBillType  in (1108,1109,1405) then 33600 else 0 end" & _
                " from VLoanConsIOSList where year(JBillDate)=(select JPara from TSystemPara where JID=41006)" & _
                " and month(JBillDate)=(select JPara from TSystemPara where JID=41007)) as VCurrentLoanConsAcc" & _
                " left outer join VCurCostPrice on VCurCostPrice.JDeptID=VCurrentLoanConsAcc.JDeptID" & _
                " and VCurCostPrice.JGoodsID=VCurrentLoanConsAcc.JGoodsID" & _
                " group by VCurrentLoanConsAcc.JYear,VCurrentLoanConsAcc.JMonth,VCurrentLoanConsAcc.JDeptID," & _
                " VCurrentLoanConsAcc.JSupClientID,VCurrentLoanConsAcc.JGoodsID,VCurrentLoanConsAcc.JOperType," & _
                " VCurCostPrice.JCostPrice"
        ' For type 1208 the list's out columns move to the in side and add to stock: 4 out with
        ' amount 40 becomes JCurrentInQty 4, JCurrentInAmt 40 and JStockQty 4. Other types give in
        ' minus out, so a 1209 line with 4 out gives JStockQty -4, and a 1406 adjustment of 50
        ' adds 50 to JStockAmt with no quantity. VCurCostPrice is matched on department and goods
        ' only, and its JCostPrice is part of the GROUP BY. For 33500 rows, JStockCostAmt sums
        ' price times JStockQty, with a missing price counted as 0. Balance rows of other periods
        ' in TLoanConsAcc are not filtered out and form their own groups.
        Me.PRunTransCmd(strSql)

        ' VLoanConsAccGather repeats the current-period block of VCurLoanConsAcc inline instead of
        ' selecting from that view. The two stay consistent only when both texts are changed
        ' together. It depends on VLoanConsIOSList and VSaleCostPrice, not on VCurLoanConsAcc, so
        ' it may run last or before VCurLoanConsAcc.
        blnExists = Me.PSelectDSWithTrans("sysobjects", " where name = 'VLoanConsAccGather'").Tables(0).Rows.Count > 0
        ' Skips the drop when no object of this name is found.
        If blnExists Then
            strSql = " Drop View VLoanConsAccGather"
            Me.PRunTransCmd(strSql)
        End If
        ' Unions TLoanConsAccHist rows, taken as stored except that their opening cost amount is
        ' recomputed, with a current block that is already summed per year, month, department,
        ' JSupClientID, goods and JOperType. It then adds JClassID, code, name, model, unit and
        ' supply type from TGoods. There is no outer GROUP BY, so a key present both in the
        ' history table and in the current block appears as two rows. A history row whose
        ' JOperType is not 33500 gets an opening cost amount of 0 whatever the stored price.
        strSql = "Create View VLoanConsAccGather as" & _
                " select TLoanConsAccGather.JYear,TLoanConsAccGather.JMonth,TLoanConsAccGather.JDeptID," & _
                " TLoanConsAccGather.JSupClientID,TGoods.JClassID,TLoanConsAccGather.JGoodsID," & _
                " TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TGoods.JSupplyType," & _
                " TLoanConsAccGather.JOpenQty,TLoanConsAccGather.JOpenAmt," & _
                " JOpenCostPrice=case TLoanConsAccGather.JOpenQty when 0 then 0 " & _
                " else TLoanConsAccGather.JOpenCostAmt/TLoanConsAccGather.JOpenQty end," & _
                " TLoanConsAccGather.JOpenCostAmt," & _
                " TLoanConsAccGather.JCurrentInQty,TLoanConsAccGather.JCurrentInAmt," & _
                " TLoanConsAccGather.JCurrentOutQty,TLoanConsAccGather.JCurrentOutAmt," & _
                " TLoanConsAccGather.JStockQty,TLoanConsAccGather.JStockAmt," & _
                " JStockCostPrice=case TLoanConsAccGather.JOperType when 33500 then VSaleCostPrice.JCostPrice else 0 end," & _
                " JStockCostAmt=case TLoanConsAccGather.JOperType when 33500  then VSaleCostPrice.JCostPrice*TLoanConsAccGather.JStockQty else 0 end," & _
                " TLoanConsAccGather.JOperType" & _
                " from" & _
                " (select JYear,JMonth,JDeptID,JSupClientID,JGoodsID,JOpenQty,JOpenAmt," & _
                " JOpenCostAmt=case JOperType when 33500 then JOpenQty*JOpenCostPrice else 0 end," & _
                " JCurrentInQty,JCurrentInAmt,JCurrentOutQty,JCurrentOutAmt,JStockQty,JStockAmt,JOperType " & _
                " from TLoanConsAccHist" & _
                " union all" & _
                " select JYear,JMonth,JDeptID,JSupClientID,JGoodsID,JOpenQty=sum(JOpenQty)," & _
                " JOpenAmt=sum(JOpenAmt),JOpenCostAmt=sum(JOpenCostAmt),JCurrentInQty=sum(JCurrentInQty),JCurrentInAmt=sum(JCurrentInAmt)," & _
                " JCurrentOutQty=sum(JCurrentOutQty),JCurrentOutAmt=sum(JCurrentOutAmt)," & _
                " JStockQty=sum(JStockQty),JStockAmt=sum(JStockAmt),JOperType" & _
                " from" & _
                " (select JYear,JMonth,JDeptID,JSupClientID,JGoodsID,JOpenQty,JOpenAmt," & _
                " JOpenCostAmt=case JOperType when 33500 then JOpenQty*JOpenCostPrice else 0 end," & _
                " JCurrentInQty=0.0,JCurrentInAmt=0.0,JCurrentOutQty=0.0,JCurrentOutAmt=0.0," & _
                " JStockQty=JOpenQty,JStockAmt=JOpenAmt,JOperType from TLoanConsAcc union all" & _
                " select JYear=year(JBillDate),JMonth=month(JBillDate),JDeptID,JSupClientID,JGoodsID," & _
                " JOpenQty=0.0,JOpenAmt=0.0,JOpenCostAmt=0.0," & _
                " JCurrentInQty=case JBillType when 1208 then JCurrentOutQty else JCurrentInQty end," & _
                " JCurrentInAmt=case JBillType when 1208 then JCurrentOutAmt else JCurrentInAmt end," & _
                " JCurrentOutQty=case JBillType when 1208 then 0 else JCurrentOutQty end," & _
                " JCurrentOutAmt=case JBillType when 1208 then 0 else JCurrentOutAmt end," & _
                " JStockQty=case JBillType when 1208 then JCurrentOutQty else JCurrentInQty-JCurrentOutQty end," & _
                " JStockAmt=case JBillType when 1208 then JCurrentOutAmt else JCurrentInAmt-JCurrentOutAmt end," & _
                " JOperType=case when JBillType in (1208,1209,1406) then 33500" & _
                " when JBillType  in (1108,1109,1405) then 33600 else 0 end" & _
                " from VLoanConsIOSList where year(JBillDate)=(select JPara from TSystemPara where JID=41006)" & _
                " and month(JBillDate)=(select JPara from TSystemPara where JID=41007)) as VCurrentLoanConsAcc" & _
                " group by JYear,JMonth,JDeptID,JSupClientID,JGoodsID,JOperType" & _
                ") as TLoanConsAccGather" & _
                " left outer join VSaleCostPrice on VSaleCostPrice.JYear=TLoanConsAccGather.JYear" & _
                " and VSaleCostPrice.JMonth=TLoanConsAccGather.JMonth and VSaleCostPrice.JDeptID=TLoanConsAccGather.JDeptID" & _
                " and VSaleCostPrice.JGoodsID=TLoanConsAccGather.JGoodsID" & _
                " left outer join TGoods on TGoods.JID=TLoanConsAccGather.JGoodsID    "
        ' JOpenCostPrice is computed per row as JOpenCostAmt/JOpenQty, and is 0 when the quantity
        ' is 0; 10 units costing 250 give 25. Stock cost uses VSaleCostPrice matched on year,
        ' month, department and goods, so each row is priced against its own period. For 33500
        ' rows JStockCostAmt is that price times JStockQty. No isnull wraps the price here, so a
        ' missing match leaves both cost columns NULL rather than 0. Rows with any other JOperType
        ' get 0 in both cost columns.
        Me.PRunTransCmd(strSql)
    End Sub
End Class
