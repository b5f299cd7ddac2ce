Partial Public Class AccountSet

    ''' <summary>
    ''' Upgrade step that runs each statement as its own command, in order. The CREATE TABLE and
    ''' both ALTER VIEW statements run unconditionally, so the table must not exist yet and both
    ''' views must already exist. Only the final DROP is guarded.
    ''' </summary>
    Private Sub PAfterCreate2011_01_20110110()

        ' aryCmd holds one SQL statement at a time. Each assignment below replaces the whole text
        ' instead of appending to it, so every PRunTransCmd call receives only the statement just
        ' built, never a leftover from the one before. The empty starting value is never sent,
        ' because the first assignment comes before the first call. The statements also have to go
        ' one by one because SQL Server rejects ALTER VIEW unless it is the only statement in its
        ' batch. The two view definitions therefore cannot be joined with the table and column
        ' changes into one command string.
        Dim aryCmd As String = ""

        ' Points rules per card class: each row pairs an amount (JAmt) with the points it earns
        ' (JIntegral) for one JCardClassID. JID is an identity key, so inserts must not supply it.
        ' Both values are DECIMAL(18,6) and default to 0 when omitted.
        aryCmd = "CREATE TABLE TMemCardClassIntegralInfo1 (JID int IDENTITY (1,1), JCardClassID INT DEFAULT 0, JAmt DECIMAL (18,6) DEFAULT 0, JIntegral DECIMAL(18,6) DEFAULT 0 " & _
                  " PRIMARY KEY (JID) ) "
        ' IDENTITY (1,1) starts at 1 and steps by 1, so on an empty table the first inserted row
        ' gets JID 1 and the next gets JID 2. SQL Server does not reuse a value taken by a failed
        ' or rolled-back insert, so gaps can appear and JID should not be read as a row count.
        ' DECIMAL(18,6) keeps six digits after the point and twelve before it, so the largest
        ' amount or points value is 999999999999.999999. A value such as 12.3456789 is stored
        ' rounded to 12.345679. Neither view altered below reads from this table.
        PRunTransCmd(aryCmd)

        ' Every UNION ALL branch must list the same eleven columns in the same order. These are:
        ' id, date, card, dept, bill code, points type, summary, amount, points in, points out and
        ' consume count. UNION ALL matches columns by position, and the names come from the first
        ' branch. The amount column is therefore exposed as JBillAmt even where later branches
        ' alias it JGridAmt.
        aryCmd = "alter View VMemberCardIntegralIOList  " & _
                 "  AS " & _
                 "   SELECT IOList.*,JCardCode=isnull(m.JEmpCode,''),JCardName=isnull(m.JEmpName,''),  " & _
                 "  JClassCode=isnull(c.JClassCode,''),JClassName=isnull(c.JClassName,''),  " & _
                 "  JDeptCode=isnull(d.JClassCode,''),JDeptName=isnull(d.JClassName,'')  " & _
                 "  FROM   " & _
                 "  (  " & _
                 "  	SELECT b.JID,JBillDate,JMemberCardID=JCustomID,c.JDeptID,JBillCode,  " & _
                 "  	       JIntegralType,JSummary='统一分值/元积分)',JBillAmt,  " & _
                 "  	       JCurrentInQty=JIntegral,  " & _
                 "  	       JCurrentOutQty=0.0,JConsumeCount=0.0  " & _
                 "  	FROM   	(	SELECT b.JID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JBillAmt,JIntegralType,JIntegral  " & _
                 "  		FROM TPosBill b   	 " & _
                 "  		WHERE b.JCustomID>0 AND b.JIntegralType=1001  " & _
                 "  		UNION ALL  " & _
                 "  		SELECT JID=b.JBillID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JBillAmt,JIntegralType,JIntegral  " & _
                 "  		FROM TPosBillHist b  " & _
                 "  		WHERE b.JCustomID>0 AND b.JIntegralType=1001  " & _
                 "  	) as b   " & _
                 "  	LEFT OUTER JOIN TStock c ON b.JStockID=c.JID  " & _
                 " 	UNION ALL  " & _
                 " 	SELECT b.JID,JBillDate,JMemberCardID=JCustomID,c.JDeptID,JBillCode,  " & _
                 " 	       JIntegralType,JSummary='按货品分类积分',b.JGridAmt,  " & _
                 " 	       JCurrentInQty=JIntegral,  " & _
                 " 	       JCurrentOutQty=0.0,JConsumeCount=0.0  " & _
                 " 	FROM   	(	SELECT b.JID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JGoodsID,JGridAmt,  " & _
                 " 		g.JIntegralType,g.JIntegral  " & _
                 " 		FROM TPosBill b  " & _
                 " 		LEFT OUTER JOIN TPosGrid g ON b.JID=g.JBillID   	 " & _
                 " 		WHERE b.JCustomID>0 AND g.JIntegralType in (1003)  " & _
                 " 		UNION ALL  " & _
                 " 		SELECT JID=b.JBillID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JGoodsID,JGridAmt,  " & _
                 " 		g.JIntegralType,g.JIntegral  " & _
                 " 		FROM TPosBillHist b  " & _
                 " 		LEFT OUTER JOIN TPosGridHist g ON b.JBillID=g.JBillID   	 " & _
                 " 		WHERE b.JCustomID>0 AND g.JIntegralType in (1003)  " & _
                 " 	) as b   " & _
                 " 	LEFT OUTER JOIN TStock c ON b.JStockID=c.JID  " & _
                 " 	UNION ALL  " & _
                 " 	SELECT b.JID,JBillDate,JMemberCardID=JCustomID,c.JDeptID,JBillCode,  " & _
                 " 	       JIntegralType,JSummary='销量*单位积分',b.JGridAmt,  " & _
                 " 	       JCurrentInQty=JIntegral,  " & _
                 " 	       JCurrentOutQty=0.0,JConsumeCount=0.0  " & _
                 " 	FROM   	(	SELECT b.JID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JGoodsID,JGridAmt,  " & _
                 " 		g.JIntegralType,g.JIntegral  " & _
                 " 		FROM TPosBill b  " & _
                 " 		LEFT OUTER JOIN TPosGrid g ON b.JID=g.JBillID   	 " & _
                 " 		WHERE b.JCustomID>0 AND g.JIntegralType in (1004)  " & _
                 " 		UNION ALL  " & _
                 " 		SELECT JID=b.JBillID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JGoodsID,JGridAmt,  " & _
                 " 		g.JIntegralType,g.JIntegral  " & _
                 " 		FROM TPosBillHist b  " & _
                 " 		LEFT OUTER JOIN TPosGridHist g ON b.JBillID=g.JBillID   	 " & _
                 " 		WHERE b.JCustomID>0 AND g.JIntegralType in (1004)  " & _
                 " 	) as b   " & _
                 " 	LEFT OUTER JOIN TStock c ON b.JStockID=c.JID   " & _
                 " 	UNION ALL  " & _
                 " 	SELECT b.JID,JBillDate,JMemberCardID=JCustomID,c.JDeptID,JBillCode,  " & _
                 " 	       JIntegralType,JSummary='按卡分类设分值/元积分',JBillAmt,  " & _
                 " 	       JCurrentInQty=JIntegral,  " & _
                 " 	       JCurrentOutQty=0.0,JConsumeCount=0.0  " & _
                 " 	FROM   	(	SELECT b.JID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JBillAmt,JIntegralType,JIntegral  " & _
                 " 		FROM TPosBill b   	 " & _
                 " 		WHERE b.JCustomID>0 AND b.JIntegralType=1005  " & _
                 " 		UNION ALL  " & _
                 " 		SELECT JID=b.JBillID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JBillAmt,JIntegralType,JIntegral  " & _
                 " 		FROM TPosBillHist b   	 " & _
                 " 		WHERE b.JCustomID>0 AND b.JIntegralType=1005  " & _
                 " 	) as b   " & _
                 " 	LEFT OUTER JOIN TStock c ON b.JStockID=c.JID  " & _
                 " 	UNION ALL  " & _
                 " 	SELECT l.JID,JBillDate,JMemberCardID,JDeptID,JBillCode='',  " & _
                 " 	       JIntegralType=1005,JSummary='积分分级提成',JGridAmt=0.0,  " & _
                 " 	       JCurrentInQty=JInQty,   " & _
                 " 	       JCurrentOutQty=0.0,JConsumeCount=0.0  " & _
                 " 	FROM TMemberLevelIntegral l  " & _
                 " 	LEFT OUTER JOIN TMemberCard m  ON l.JMemberCardID=m.JID   " & _
                 " 	UNION ALL  " & _
                 " 	SELECT JID,JBillDate,JMemberCardID=JCustomID,JDeptID,JBillCode='',  " & _
                 " 	       JIntegralType=1006,JSummary='现金消费/卡内余额积分',JGridAmt=JConsumeAmt,  " & _
                 " 	       JCurrentInQty=JIntegral,   " & _
                 " 	       JCurrentOutQty=0.0,JConsumeCount=1  " & _
                 " 	FROM TMemberConsumeBill WHERE JCardType=0 AND JPayType IN (0,1)  " & _
                 " 	UNION ALL  " & _
                 " 	SELECT JID,JBillDate,JMemberCardID=JMemCardID,JDeptID,JBillCode='',  " & _
                 " 	       JIntegralType=0,JSummary='积分兑奖/货品兑奖',JGridAmt=0.0,  " & _
                 " 	       JCurrentInQty=0.0,   " & _
                 " 	       JCurrentOutQty=JOutQty,JConsumeCount=0.0  " & _
                 " 	FROM TIntegralRealizeBill  " & _
                 " 	UNION ALL  " & _
                 " 	SELECT JID,JBillDate,JMemberCardID=JCustomID,JDeptID,JBillCode='',  " & _
                 " 	       JIntegralType=1006,JSummary='卡内积分消费',JGridAmt=0.0,  " & _
                 " 	       JCurrentInQty=0.0,   " & _
                 " 	       JCurrentOutQty=JConsumeQty,JConsumeCount=1  " & _
                 " 	FROM TMemberConsumeBill WHERE JCardType=0 AND JPayType =2  " & _
                 " 	UNION ALL  " & _
                 " 	SELECT l.JID,JBillDate,JMemberCardID,JDeptID,JBillCode='',  " & _
                 " 	       JIntegralType=0,JSummary='积分清零',JGridAmt=0.0,  " & _
                 " 	       JCurrentInQty=0.0,   " & _
                 " 	       JCurrentOutQty=l.JEndQty,JConsumeCount=0.0  " & _
                 " 	FROM TMemberCardClearIntegral l  " & _
                 " 	LEFT OUTER JOIN TMemberCard m  ON l.JMemberCardID=m.JID  " & _
                 " 	UNION ALL  " & _
                 " 	SELECT l.JID,JBillDate,JMemberCardID,l.JDeptID,JBillCode='',  " & _
                 " 	       JIntegralType=0,JSummary='积分兑换为储值金额',JGridAmt=JSaveValue,  " & _
                 " 	       JCurrentInQty=0.0,   " & _
                 " 	       JCurrentOutQty=JIntegral,JConsumeCount=0.0  " & _
                 " 	FROM TIntegralToSaveValueBill l  " & _
                 " 	LEFT OUTER JOIN TMemberCard m  ON l.JMemberCardID=m.JID  " & _
                 " 	) AS IOList  " & _
                 " 	LEFT OUTER JOIN TMemberCard m ON m.JID =IOList.JMemberCardID  " & _
                 " 	LEFT OUTER JOIN TMemberCardClass c ON c.JID=m.JCardClassID  " & _
                 " 	LEFT OUTER JOIN TDepartment d ON d.JID=IOList.JDeptID  "
        ' The view is replaced in place, so anything selecting from VMemberCardIntegralIOList by
        ' column position depends on the column order above.
        PRunTransCmd(aryCmd)

        '新增字段
        aryCmd = "alter table TSupClient add JPriceType2 int default 0 "
        ' Without WITH VALUES, SQL Server applies the default only to new inserts on a nullable
        ' column. Existing TSupClient rows get NULL here.
        PRunTransCmd(aryCmd)

        ' Sets every existing customer to 0 so JPriceType2 is never NULL for old rows. It must run
        ' after the ALTER, as its own command, because the column does not exist until the ALTER
        ' completes.
        aryCmd = "update TSupClient set JPriceType2=0 "
        ' The statement has no WHERE clause, so any JPriceType2 value already present is reset to
        ' 0.
        PRunTransCmd(aryCmd)

        '调整报表
        aryCmd = "ALTER VIEW VSaleOrderStatus  " & _
                 "  		AS  " & _
                 "  		SELECT TmpSaleOrderStatus.JID,  " & _
                 "  		       TmpSaleOrderStatus.JGridID,  " & _
                 "  		       TmpSaleOrderStatus.JBillDate,  " & _
                 "  		       TmpSaleOrderStatus.JBillCode,  " & _
                 "  		       TmpSaleOrderStatus.JBillType,  " & _
                 "  		       TmpSaleOrderStatus.JDeptID,  " & _
                 "  		       TmpSaleOrderStatus.JStockID,  " & _
                 "  		       JStockCode = ISNULL(TStock.JClassCode, ''),  " & _
                 "  		       JStockName = ISNULL(TStock.JClassName, ''),  " & _
                 "  		       JDeptCode = ISNULL(TDepartment.JClassCode, ''),  " & _
                 "  		       JDeptName = ISNULL(TDepartment.JClassName, ''),  " & _
                 "  		       TmpSaleOrderStatus.JSecondDeptID,  " & _
                 "  		       JSecondDeptCode = ISNULL(TSecondDepartment.JClassCode, ''),  " & _
                 "  		       JSecondDeptName = ISNULL(TSecondDepartment.JClassName, ''),  " & _
                 "  		       JSecondDeptType = ISNULL(TSecondDepartment.JDeptType, 0),  " & _
                 "  		       TmpSaleOrderStatus.JHandleID,  " & _
                 "  		       JHandleCode = ISNULL(TEmployee.JEmpCode, ''),  " & _
                 "  		       JHandleName = ISNULL(TEmployee.JEmpName, ''),  " & _
                 "  		       JAreaID = ISNULL(TSupClient.JAreaID, 0),  " & _
                 "  		       JAreaCode = ISNULL(TBasicSort.JClassCode, ''),  " & _
                 "  		       JAreaName = ISNULL(TBasicSort.JClassName, ''),  " & _
                 "  		       JSupClientClassID = ISNULL(TSupClient.JClassID, 0),  " & _
                 "  		       TmpSaleOrderStatus.JSupClientID,  " & _
                 "  		       JSupClientCode = ISNULL(TSupClient.JSupClientCode, ''),  " & _
                 "  		       JSupClientName = ISNULL(TSupClient.JSupClientName, ''),  " & _
                 "  		       TmpSaleOrderStatus.JMemo,  " & _
                 "  		       TGoods.JClassID,  " & _
                 "  		       JClassCode = ISNULL(TGoodsClass.JClassCode, ''),  " & _
                 "  		       JClassName = ISNULL(TGoodsClass.JClassName, ''),  " & _
                 "  		       TmpSaleOrderStatus.JGoodsID,  " & _
                 "  		       TGoods.JGoodsCode,  " & _
                 "  		       TGoods.JGoodsName,  " & _
                 "  		       JColorName=ISNULL(TGoodsAuxAtt.JClassName,''),  " & _
                 "  		       TmpSaleOrderStatus.JBillColorName,  " & _
                 "  		       TGoods.JModel,  " & _
                 "  		       TGoods.JUnit,  " & _
                 "  		       TGoods.JSeasonID,  " & _
                 "  		       TGoods.JBrandID,  " & _
                 "  		       JBrandCode = ISNULL(TBrand.JClassCode, ''),  " & _
                 "  		       JBrandName = ISNULL(TBrand.JClassName, ''),  " & _
                 "  		       TGoods.JSex,  " & _
                 "  		       TGoods.JPlace,  " & _
                 "  		       JOrderQty = TmpSaleOrderStatus.JGridQty,  " & _
                 "  		       JOrderPrice = TmpSaleOrderStatus.JGridPrice,  " & _
                 "  		       TmpSaleOrderStatus.JTaxOrderPrice,  " & _
                 "  		       TmpSaleOrderStatus.JTaxRate,  " & _
                 "  		       JDiscRate,  " & _
                 "  		       TmpSaleOrderStatus.JGridAmt,  " & _
                 "  		       JSupplierID = TGoods.JSupClientID,  " & _
                 "  		       TGoods.JSupplyType,  " & _
                 "  		       JSupplierCode = CASE TGoods.JSupplyType  " & _
                 "  		                            WHEN 0 THEN ISNULL(TSupplier.JSupClientCode, '')  " & _
                 "  		                            ELSE ISNULL(TInSupplier.JClassCode, '')  " & _
                 "  		                       END,  " & _
                 "  		       JSupplierName = CASE TGoods.JSupplyType  " & _
                 "  		                            WHEN 0 THEN ISNULL(TSupplier.JSupClientName, '')  " & _
                 "  		                            ELSE ISNULL(TInSupplier.JClassName, '')  " & _
                 "  		                       END  " & _
                 "  		FROM   (  " & _
                 "  		           SELECT TOrderBill.JID,  " & _
                 "  		                  JGridID = TOrderGrid.JID,  " & _
                 "  		                  TOrderBill.JBillDate,  " & _
                 "  		                  TOrderBill.JBillCode,  " & _
                 "  		                  TOrderBill.JBillType,  " & _
                 "  		                  TOrderBill.JDeptID,  " & _
                 "  		                  TOrderBill.JSecondDeptID,  " & _
                 "  		                  TOrderBill.JStockID,  " & _
                 "  		                  TOrderBill.JHandleID,  " & _
                 "  		                  TOrderBill.JSupClientID,  " & _
                 "  		                  TOrderBill.JMemo,  " & _
                 "  		                  TOrderGrid.JGoodsID,  " & _
                 "  		                  TOrderGrid.JGridQty,  " & _
                 "  		                  TOrderGrid.JGridPrice,  " & _
                 "  		                  JTaxOrderPrice = CASE TOrderGrid.JTaxRate  " & _
                 "  		                                        WHEN 0 THEN TOrderGrid.JGridPrice  " & _
                 "  		                                        ELSE TOrderGrid.JGridPrice * (1 + TOrderGrid.JTaxRate)  " & _
                 "  		                                   END,  " & _
                 "  		                  TOrderGrid.JTaxRate,  " & _
                 "  		                  TOrderGrid.JDiscRate,  " & _
                 "  		                  TOrderGrid.JGridAmt,  " & _
                 "  		                  JBillColorName= JColorName  " & _
                 "  		           FROM   TOrderBill  " & _
                 "  		                  LEFT OUTER JOIN (  " & _
                 "  		                           SELECT JID,  " & _
                 "  		                                  JBillID,  " & _
                 "  		                                  JGoodsID,  " & _
                 "  		                                  JGridQty = CASE   " & _
                 "  		                                                  WHEN JMultiUnitID > 0 THEN JGridQty * JTransRate  " & _
                 "  		                                                  ELSE JGridQty  " & _
                 "  		                                             END,  " & _
                 "  		                                  JChkrQty = CASE   " & _
                 "  		                                                  WHEN JMultiUnitID > 0 THEN JChkrQty * JTransRate  " & _
                 "  		                                                  ELSE JChkrQty  " & _
                 "  		                                             END,  " & _
                 "  		                                  JGridAmt,  " & _
                 "  		                                  JGridPrice = CASE   " & _
                 "  		                                                    WHEN JMultiUnitID > 0  " & _
                 "  		                           AND JTransRate > 0 THEN JGridPrice / JTransRate ELSE JGridPrice END,  " & _
                 "  		                           JDiscRate,  " & _
                 "  		                           JUseID,  " & _
                 "  		                           JReceivingInform,  " & _
                 "  		                           JOrderID,  " & _
                 "  		                           JUseBillType,  " & _
                 "  		                           JTaxRate,  " & _
                 "  		                           JMultiUnitID,  " & _
                 "  		                           JMultiUnitText,  " & _
                 "  		                           JTransRate,  " & _
                 "  		                           JColorName FROM TOrderGrid  " & _
                 "  		                       ) AS TOrderGrid  " & _
                 "  		                       ON  TOrderGrid.JBillID = TOrderBill.JID  " & _
                 "  		           WHERE  TOrderBill.JUseID <> -1  " & _
                 "  		                  AND TOrderBill.JBillType IN (1301, 1302)  " & _
                 "  		       ) AS TmpSaleOrderStatus  " & _
                 "  		       LEFT OUTER JOIN TDepartment  " & _
                 "  		            ON  TDepartment.JID = TmpSaleOrderStatus.JDeptID  " & _
                 "  		       LEFT OUTER JOIN TDepartment AS TSecondDepartment  " & _
                 "  		            ON  TSecondDepartment.JID = TmpSaleOrderStatus.JSecondDeptID  " & _
                 "  		       LEFT OUTER JOIN TGoods  " & _
                 "  		            ON  TGoods.JID = TmpSaleOrderStatus.JGoodsID  " & _
                 "  		       LEFT OUTER JOIN (Select JID,JClassName from TGoodsAuxAtt where JFunctionID=30020) as TGoodsAuxAtt   " & _
                 "  		            ON  TGoodsAuxAtt.JID=TGoods.JColorID  " & _
                 "  		       LEFT OUTER JOIN TBrand  " & _
                 "  		            ON  TGoods.JBrandID = TBrand.JID  " & _
                 "  		       LEFT OUTER JOIN TSupClient AS TSupplier  " & _
                 "  		            ON  TSupplier.JID = TGoods.JSupClientID  " & _
                 "  		       LEFT OUTER JOIN TDepartment AS TInSupplier  " & _
                 "  		            ON  TInSupplier.JID = TGoods.JSupClientID  " & _
                 "  		       LEFT OUTER JOIN TSupClient  " & _
                 "  		            ON  TSupClient.JID = TmpSaleOrderStatus.JSupClientID  " & _
                 "  		       LEFT OUTER JOIN TEmployee  " & _
                 "  		            ON  TEmployee.JID = TmpSaleOrderStatus.JHandleID  " & _
                 "  		       LEFT OUTER JOIN TBasicSort  " & _
                 "  		            ON  TBasicSort.JID = ISNULL(TSupClient.JAreaID, 0)  " & _
                 "  		       LEFT OUTER JOIN TBasicSort AS TGoodsClass  " & _
                 "  		            ON  TGoodsClass.JID = TGoods.JClassID  " & _
                 "  		       LEFT OUTER JOIN TStock AS TStock  " & _
                 "  		            ON  TStock.JID = TmpSaleOrderStatus.JStockID  "
        ' Every lookup join is LEFT and wrapped in ISNULL. An order line with a missing customer,
        ' stock, department, employee, brand or class still appears, with '' or 0 in those
        ' columns.
        PRunTransCmd(aryCmd)

        ' The DROP runs only if sysobjects lists the view by name. On a database where
        ' VMemberCardEndAmt was never created or is already gone, the step passes this point
        ' without error.
        If PSelectDSWithTrans("sysobjects", " where name = 'VMemberCardEndAmt'").Tables(0).Rows.Count > 0 Then
            ' Anything still selecting from VMemberCardEndAmt fails once this runs.
            aryCmd = " Drop View VMemberCardEndAmt"
            ' This runs only when the sysobjects query returned at least one row for that name.
            ' The count is read from the first result table, Tables(0). A count of zero skips the
            ' block, and a count above one still leads to a single DROP. The DROP is the last
            ' statement of the step, so the new table, both view definitions and the TSupClient
            ' column change and update have all been sent before it. A failure here therefore
            ' comes after those earlier statements were already issued. Nothing in this step
            ' creates VMemberCardEndAmt again.
            PRunTransCmd(aryCmd)
        End If

    End Sub

End Class
