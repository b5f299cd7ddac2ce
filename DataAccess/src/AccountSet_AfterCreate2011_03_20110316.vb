Partial Public Class AccountSet
#Region "部分修改"

    Private Sub PAfterCreate2011_03_20110316()
        Dim SQL As String
        '+清帐添加临时物理文件shrink处理+
        If Me.PSelectDSWithTrans("sysobjects", " where name = 'CShrinkNBackup'").Tables(0).Rows.Count > 0 Then
            SQL = " Drop PROC CShrinkNBackup"
            PRunTransCmd(SQL)
        End If

        '*- 添加收缩和备份的存储过程
        SQL = "CREATE PROC CShrinkNBackup @dbname VARCHAR(10), @devname VARCHAR(300), @password VARCHAR(20) = NULL AS " & _
              "SET NOCOUNT ON DECLARE @cmd VARCHAR(2000) " & _
              "SET @cmd = 'backup log ' + QUOTENAME(@dbname) + ' with no_log dbcc shrinkdatabase (' + QUOTENAME(@dbname) + ', truncateonly) backup database ' + QUOTENAME(@dbname) + ' to disk = ''' + REPLACE(@devname, '''', '''''') + ''' ' " & _
              "IF @password IS NOT NULL IF @password != '' SET @cmd = @cmd + 'with password = ''' + REPLACE(@password, '''', '''''') + '''' EXEC sp_sqlexec @cmd "
        PRunTransCmd(SQL)

        SQL = "  alter View VMemberCardIntegralIOList  " & _
              "              AS  " & _
              "               SELECT IOList.*,JCardCode=isnull(m.JEmpCode,''),JCardName=isnull(m.JEmpName,''), " & _
              "               JClassCode=isnull(c.JClassCode,''),JClassName=isnull(c.JClassName,''), " & _
              "               JDeptCode=isnull(d.JClassCode,''),JDeptName=isnull(d.JClassName,'') " & _
              "               FROM  " & _
              "               ( " & _
              "               	SELECT b.JID,JBillDate,JMemberCardID=JCustomID,c.JDeptID,JBillCode, " & _
              "               	       JIntegralType,JSummary='统一分值/元积分)',JBillAmt, " & _
              "               	       JCurrentInQty=JIntegral, " & _
              "               	       JCurrentOutQty=0.0,JConsumeCount=0.0 " & _
              "               	FROM  " & _
              "               	(	SELECT b.JID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JBillAmt,JIntegralType,JIntegral " & _
              "               		FROM TPosBill b  " & _
              "               		WHERE b.JCustomID>0 AND b.JIntegralType=1001 " & _
              "               		UNION ALL " & _
              "               		SELECT JID=b.JBillID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JBillAmt,JIntegralType,JIntegral " & _
              "               		FROM TPosBillHist b " & _
              "               		WHERE b.JCustomID>0 AND b.JIntegralType=1001 " & _
              "               	) as b  " & _
              "               	LEFT OUTER JOIN TStock c ON b.JStockID=c.JID  " & _
              "             	UNION ALL " & _
              "               	SELECT b.JID,JBillDate,JMemberCardID=JCustomID,c.JDeptID,JBillCode, " & _
              "               	       JIntegralType,JSummary='按货品分类积分',b.JGridAmt, " & _
              "               	       JCurrentInQty=JIntegral, " & _
              "               	       JCurrentOutQty=0.0,JConsumeCount=0.0 " & _
              "               	FROM  " & _
              "               	(	SELECT b.JID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JGoodsID,JGridAmt, " & _
              "               		g.JIntegralType,g.JIntegral " & _
              "               		FROM TPosBill b " & _
              "               		LEFT OUTER JOIN TPosGrid g ON b.JID=g.JBillID  " & _
              "               		WHERE b.JCustomID>0 AND g.JIntegralType in (1003) " & _
              "               		UNION ALL " & _
              "               		SELECT JID=b.JBillID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JGoodsID,JGridAmt, " & _
              "               		g.JIntegralType,g.JIntegral " & _
              "               		FROM TPosBillHist b " & _
              "               		LEFT OUTER JOIN TPosGridHist g ON b.JBillID=g.JBillID  " & _
              "               		WHERE b.JCustomID>0 AND g.JIntegralType in (1003) " & _
              "               	) as b  " & _
              "               	LEFT OUTER JOIN TStock c ON b.JStockID=c.JID " & _
              "               	UNION ALL " & _
              "               	SELECT b.JID,JBillDate,JMemberCardID=JCustomID,c.JDeptID,JBillCode, " & _
              "               	       JIntegralType,JSummary='销量*单位积分',b.JGridAmt, " & _
              "               	       JCurrentInQty=JIntegral, " & _
              "               	       JCurrentOutQty=0.0,JConsumeCount=0.0 " & _
              "               	FROM  " & _
              "               	(	SELECT b.JID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JGoodsID,JGridAmt, " & _
              "               		g.JIntegralType,g.JIntegral " & _
              "               		FROM TPosBill b " & _
              "               		LEFT OUTER JOIN TPosGrid g ON b.JID=g.JBillID  " & _
              "               		WHERE b.JCustomID>0 AND g.JIntegralType in (1004) " & _
              "               		UNION ALL " & _
              "               		SELECT JID=b.JBillID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JGoodsID,JGridAmt, " & _
              "               		g.JIntegralType,g.JIntegral " & _
              "               		FROM TPosBillHist b " & _
              "               		LEFT OUTER JOIN TPosGridHist g ON b.JBillID=g.JBillID  " & _
              "               		WHERE b.JCustomID>0 AND g.JIntegralType in (1004) " & _
              "               	) as b  " & _
              "               	LEFT OUTER JOIN TStock c ON b.JStockID=c.JID " & _
              "               	UNION ALL " & _
              "               	SELECT b.JID,JBillDate,JMemberCardID=JCustomID,c.JDeptID,JBillCode, " & _
              "               	       JIntegralType,JSummary='按卡分类设分值/元积分',JBillAmt, " & _
              "               	       JCurrentInQty=JIntegral, " & _
              "               	       JCurrentOutQty=0.0,JConsumeCount=0.0 " & _
              "               	FROM  " & _
              "               	(	SELECT b.JID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JBillAmt,JIntegralType,JIntegral " & _
              "               		FROM TPosBill b  " & _
              "               		WHERE b.JCustomID>0 AND b.JIntegralType=1005 " & _
              "               		UNION ALL " & _
              "               		SELECT JID=b.JBillID,JBillDate,JStockID,JCustomID,JBillCode=cast (JSequenceID AS VARCHAR(20)),JBillAmt,JIntegralType,JIntegral " & _
              "               		FROM TPosBillHist b " & _
              "               		WHERE b.JCustomID>0 AND b.JIntegralType=1005 " & _
              "               	) as b  " & _
              "               	LEFT OUTER JOIN TStock c ON b.JStockID=c.JID " & _
              "               	UNION ALL " & _
              "               	SELECT l.JID,JBillDate,JMemberCardID,JDeptID,JBillCode='', "
        SQL = SQL & "               	       JIntegralType=1005,JSummary='积分分级提成',JGridAmt=0.0, " & _
              "               	       JCurrentInQty=JInQty,  " & _
              "               	       JCurrentOutQty=0.0,JConsumeCount=0.0 " & _
              "               	FROM TMemberLevelIntegral l " & _
              "               	LEFT OUTER JOIN TMemberCard m  ON l.JMemberCardID=m.JID  " & _
              "               	UNION ALL " & _
              "               	SELECT JID,JBillDate,JMemberCardID=JCustomID,JDeptID,JBillCode='', " & _
              "               	       JIntegralType=1006,JSummary='现金消费/卡内余额积分',JGridAmt=JConsumeAmt, " & _
              "               	       JCurrentInQty=JIntegral,  " & _
              "               	       JCurrentOutQty=0.0,JConsumeCount=1 " & _
              "               	FROM TMemberConsumeBill WHERE JCardType=0 AND JPayType IN (0,1) " & _
              "               	UNION ALL " & _
              "               	SELECT JID,JBillDate,JMemberCardID=JMemCardID,JDeptID,JBillCode='', " & _
              "               	       JIntegralType=0,JSummary='积分兑奖/货品兑奖',JGridAmt=0.0, " & _
              "               	       JCurrentInQty=0.0,  " & _
              "               	       JCurrentOutQty=JOutQty,JConsumeCount=0.0 " & _
              "               	FROM TIntegralRealizeBill " & _
              "               	UNION ALL " & _
              "               	SELECT JID,JBillDate,JMemberCardID=JCustomID,JDeptID,JBillCode='', " & _
              "               	       JIntegralType=1006,JSummary='卡内积分消费',JGridAmt=0.0, " & _
              "               	       JCurrentInQty=0.0,  " & _
              "               	       JCurrentOutQty=JConsumeQty,JConsumeCount=1 " & _
              "               	FROM TMemberConsumeBill WHERE JCardType=0 AND JPayType =2 " & _
              "               	UNION ALL " & _
              "               	SELECT l.JID,JBillDate,JMemberCardID,JDeptID,JBillCode='', " & _
              "               	       JIntegralType=0,JSummary='积分清零',JGridAmt=0.0, " & _
              "               	       JCurrentInQty=0.0,  " & _
              "               	       JCurrentOutQty=l.JEndQty,JConsumeCount=0.0 " & _
              "               	FROM TMemberCardClearIntegral l " & _
              "               	LEFT OUTER JOIN TMemberCard m  ON l.JMemberCardID=m.JID " & _
              "               	UNION ALL " & _
              "               	SELECT l.JID,JBillDate,JMemberCardID,l.JDeptID,JBillCode='', " & _
              "               	       JIntegralType=0,JSummary='积分兑换为储值金额',JGridAmt=JSaveValue, " & _
              "               	       JCurrentInQty=0.0,  " & _
              "               	       JCurrentOutQty=JIntegral,JConsumeCount=0.0 " & _
              "               	FROM TIntegralToSaveValueBill l " & _
              "               	LEFT OUTER JOIN TMemberCard m  ON l.JMemberCardID=m.JID " & _
              "               ) AS IOList " & _
              "               LEFT OUTER JOIN TMemberCard m ON m.JID =IOList.JMemberCardID " & _
              "               LEFT OUTER JOIN TMemberCardClass c ON c.JID=m.JCardClassID " & _
              "               LEFT OUTER JOIN TDepartment d ON d.JID=IOList.JDeptID "
        SQL = SQL & "            WHERE  YEAR( IOList.JBillDate)*100+ MONTH(IOList.JBillDate)>= " & _
              "		( SELECT MIN(JYearMonth) AS JYearMonth " & _
              "		 FROM  " & _
              "		 ( " & _
              "		 SELECT min(JYear*100+JMonth) AS JYearMonth FROM TMemberCardAcc " & _
              "		 UNION ALL " & _
              "		 SELECT min(JYear*100+JMonth) AS JYearMonth FROM TMemberCardAccHist         UNION ALL  " & _
              "		 SELECT JYearMonth=sum(CASE JID WHEN 41006 THEN JPara*100 WHEN 41007 THEN JPara ELSE 0 END)  " & _
              "	     FROM TSystemPara  WHERE JID IN ( 41006,41007)  " & _
              "		 ) AS TYM " & _
              "		) "
        PRunTransCmd(SQL)

        SQL = " alter VIEW VAuxGoodsStock  " & _
              "         as select TAuxGoodsStock.JDeptID,TAuxGoodsStock.JStockID,TGoods.JClassID,TAuxGoodsStock.JGoodsID,  " & _
              "         TAuxGoodsStock.JAuxAttID1,TAuxGoodsStock.JAuxAttID2,JStockQty=sum(TAuxGoodsStock.JStockQty),  " & _
              "         JNowQty=sum(TAuxGoodsStock.JNowQty),JEnsendQty=sum(TAuxGoodsStock.JEnsendQty),TGoods.JNoUse  " & _
              "         from (select TStockAcc.JDeptID,TStockAcc.JStockID,TStockAcc.JGoodsID,  " & _
              "             JAuxAttID1=isnull(TStockAuxAcc.JAuxAttID1,0),JAuxAttID2=isnull(TStockAuxAcc.JAuxAttID2,0),  " & _
              "             JStockQty=case isnull(TStockAuxAcc.JGoodsID,0) when 0 then TStockAcc.JOpenQty  "
        SQL = SQL & "              else TStockAuxAcc.JOpenQty end,  " & _
              "             JNowQty=case isnull(TStockAuxAcc.JGoodsID,0) when 0 then TStockAcc.JOpenQty  " & _
              "              else TStockAuxAcc.JOpenQty end,  " & _
              "             JEnsendQty=case isnull(TStockAuxAcc.JGoodsID,0) when 0 then TStockAcc.JOpenQty  " & _
              "              else TStockAuxAcc.JOpenQty end  " & _
              "             from TStockAcc  " & _
              "             left outer join TStockAuxAcc  " & _
              "             on TStockAuxAcc.JStockID=TStockAcc.JStockID and TStockAuxAcc.JGoodsID=TStockAcc.JGoodsID  " & _
              "             and TStockAuxAcc.JStockID=TStockAcc.JStockID " & _
              "            union all  " & _
              "             select TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOGrid.JGoodsID,  " & _
              "             JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0),  " & _
              "             JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara  "
        SQL = SQL & "              from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007)  " & _
              "             then case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108)  " & _
              "             then case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty  " & _
              "              else isnull(TStockIOGridAux.JAuxQty,0) end else case isnull(TStockIOGridAux.JGoodsID,0) when 0  " & _
              "              then -TStockIOGrid.JGridQty else -isnull(TStockIOGridAux.JAuxQty,0) end end else 0.0 end,  " & _
              "             JNowQty=case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108)  " & _
              "             then case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty  " & _
              "              else isnull(TStockIOGridAux.JAuxQty,0) end else case isnull(TStockIOGridAux.JGoodsID,0) when 0  " & _
              "              then -TStockIOGrid.JGridQty else -isnull(TStockIOGridAux.JAuxQty,0) end end,  "
        SQL = SQL & "             JEnSendQty=case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108)  " & _
              "             then case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty  " & _
              "              else isnull(TStockIOGridAux.JAuxQty,0) end else case isnull(TStockIOGridAux.JGoodsID,0) when 0  " & _
              "              then -TStockIOGrid.JGridQty else -isnull(TStockIOGridAux.JAuxQty,0) end end  " & _
              "             from TStockIOBill  " & _
              "              left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
              "             left outer join TStockIOGridAux on TStockIOGrid.JBillID=TStockIOGridAux.JBillID and  " & _
              "			TStockIOGridAux.JGridOrderID=TStockIOGrid.JOrderID   " & _
              "			and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID  " & _
              "             where TStockIOBill.JUseID>=0 AND JPurchSaleMethod NOT IN (4002,5002) AND (TStockIOBill.JBillType  " & _
              "              in (1102,1103,1104,1106,1108,1202,1203,1204,1205,1216,1206,1208)  " & _
              "              or (TStockIOBill.JBillType in (1101,1199,1201,1299) and TStockIOBill.JDeptID  " & _
              "              in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))  " & _
              "             and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)  " & _
              "              in ((select JPara from TSystemPara where JID=41006)*100  " & _
              "             +(select JPara from TSystemPara where JID=41007),  "
        SQL = SQL & "             (select JPara from TSystemPara where JID=41006)*100  " & _
              "             +case (select JPara from TSystemPara where JID=41007) when 12 then 89 else 1 end) " & _
              "            union all  " & _
              "             select JDeptID=TStockIOBill.JSecondDeptID,JStockID=TStockIOBill.JMoveInStockID,  " & _
              "             TStockIOGrid.JGoodsID,JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),  " & _
              "             JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0),  " & _
              "             JStockQty=case year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)  " & _
              "              when (select JPara from TSystemPara where JID=41006)*100  " & _
              "             +(select JPara from TSystemPara where JID=41007)  " & _
              "             then case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty  " & _
              "              else isnull(TStockIOGridAux.JAuxQty,0) end else 0.0 end,  " & _
              "             JNowQty=case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty  " & _
              "              else isnull(TStockIOGridAux.JAuxQty,0) end,  " & _
              "             JEnSendQty=case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty  "
        SQL = SQL & "              else isnull(TStockIOGridAux.JAuxQty,0) end  " & _
              "             from TStockIOBill  " & _
              "              left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
              "             left outer join TStockIOGridAux on TStockIOGrid.JBillID=TStockIOGridAux.JBillID and  " & _
              "			TStockIOGridAux.JGridOrderID=TStockIOGrid.JOrderID   " & _
              "			and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID  " & _
              "             where TStockIOBill.JBillType IN (1205,1216) and TStockIOBill.JUseID>=0  " & _
              "             and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)  " & _
              "              in ((select JPara from TSystemPara where JID=41006)*100  " & _
              "             +(select JPara from TSystemPara where JID=41007),  "
        SQL = SQL & "             (select JPara from TSystemPara where JID=41006)*100  " & _
              "             +case (select JPara from TSystemPara where JID=41007) when 12 then 89 else 1 end) " & _
              "            union all  " & _
              "             select TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOGrid.JGoodsID,  " & _
              "             JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0),  " & _
              "             JStockQty=0.0,JNowQty=0.0,  " & _
              "             JEnsendQty=-(case when case isnull(TStockIOGridAux.JGoodsID,0) when 0 then isnull(TStockIOGrid.JGridQty,0)  " & _
              "              else isnull(TStockIOGridAux.JAuxQty,0) end-isnull(VStockOutBill.JGridQty,0)<0 then 0  " & _
              "              else case isnull(TStockIOGridAux.JGoodsID,0) when 0 then isnull(TStockIOGrid.JGridQty,0)  " & _
              "             else isnull(TStockIOGridAux.JAuxQty,0) end-isnull(VStockOutBill.JGridQty,0) end)  " & _
              "             from TStockIOBill  "
        SQL = SQL & "              left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
              "             left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID  " & _
              "              and TStockIOGridAux.JGridOrderID=TStockIOGrid.JOrderID and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID  " & _
              "              left outer join (select TStockIOBill.JUseID,TStockIOGrid.JGoodsID,  " & _
              "             JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0),  " & _
              "             JGridQty=sum(case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty  "
        SQL = SQL & "              else TStockIOGridAux.JAuxQty end)  " & _
              "             from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
              "             left outer join TStockIOGridAux on TStockIOGrid.JBillID=TStockIOGridAux.JBillID and  " & _
              "			TStockIOGridAux.JGridOrderID=TStockIOGrid.JOrderID   " & _
              "			and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID  " & _
              "             group by TStockIOBill.JUseID,TStockIOGrid.JGoodsID,TStockIOGridAux.JAuxAttID1,  " & _
              "             TStockIOGridAux.JAuxAttID2,TStockIOBill.JBillType  " & _
              "             Having TStockIOBill.JBillType=1202)  " & _
              "             as VStockOutBill  " & _
              "             on VStockOutBill.JUseID=TStockIOBill.JID and VStockOutBill.JGoodsID=TStockIOGrid.JGoodsID  " & _
              "             and VStockOutBill.JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0)  " & _
              "              and VStockOutBill.JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0)  " & _
              "             where TStockIOBill.JBillType in (1201,1206) AND JPurchSaleMethod NOT IN (4002,5002) and TStockIOBill.JUseID>=0  "
        SQL = SQL & "             and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) " & _
              "            union all  " & _
              "             select TStock.JDeptID,TPosBill.JStockID,TPosGrid.JGoodsID,  " & _
              "             JAuxAttID1=isnull(TPosGrid.JAuxAttID1,0),JAuxAttID2=isnull(TPosGrid.JAuxAttID2,0),  " & _
              "             JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara  " & _
              "              from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007)  " & _
              "             then -TPosGrid.JGridQty else 0.0 end,  " & _
              "             JNowQty=-TPosGrid.JGridQty,JEnsendQty=-TPosGrid.JGridQty  " & _
              "             from TPosBill  " & _
              "             left outer join TPosGrid on TPosGrid.JBillID=TPosBill.JID  " & _
              "             left outer join TStock on TPosBill.JStockID=TStock.JID  " & _
              "             where year(TPosBill.JBillDate)*100+month(TPosBill.JBillDate)  "
        SQL = SQL & "              >=(select JPara from TSystemPara where JID=41006)*100  " & _
              "             +(select JPara from TSystemPara where JID=41007) " & _
              "            union all  " & _
              "             select TStock.JDeptID,TPosBillHist.JStockID,TPosGridHist.JGoodsID,  " & _
              "             JAuxAttID1=isnull(TPosGridHist.JAuxAttID1,0),JAuxAttID2=isnull(TPosGridHist.JAuxAttID2,0),  " & _
              "             JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara  " & _
              "              from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007)  " & _
              "             then -TPosGridHist.JGridQty else 0.0 end,  " & _
              "             JNowQty=-TPosGridHist.JGridQty,JEnsendQty=-TPosGridHist.JGridQty  " & _
              "             from TPosBillHist  " & _
              "             left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID  " & _
              "             left outer join TStock on TPosBillHist.JStockID=TStock.JID  " & _
              "             where year(TPosBillHist.JBillDate)*100+month(TPosBillHist.JBillDate)  "
        SQL = SQL & "              >=(select JPara from TSystemPara where JID=41006)*100  " & _
              "             +(select JPara from TSystemPara where JID=41007))  " & _
              "         as TAuxGoodsStock  " & _
              "             left outer join TGoods on TGoods.JID=TAuxGoodsStock.JGoodsID  " & _
              "             group by TAuxGoodsStock.JDeptID,TAuxGoodsStock.JStockID,TGoods.JClassID,  " & _
              "             TAuxGoodsStock.JGoodsID,TAuxGoodsStock.JAuxAttID1,TAuxGoodsStock.JAuxAttID2,TGoods.JNoUse  "
        PRunTransCmd(SQL)

        SQL = "alter  PROCEDURE CAuxGoodsStock2         " & _
              " (	@sEndDate varchar(30)='2007-12-31', " & _
              "                  @sFields varchar(200)='* ', " & _
              "                 @sCon varchar(1000)='' " & _
              "               ) " & _
              "         as " & _
              "          DECLARE @SQL     VARCHAR(7000) " & _
              "         IF OBJECT_ID('tempdb..#tmpAuxGoodsStock') IS NOT NULL " & _
              "          DROP table #tmpAuxGoodsStock " & _
              "         begin " & _
              "                 select TAuxGoodsStock.JDeptID,TAuxGoodsStock.JStockID,TGoods.JClassID,TAuxGoodsStock.JGoodsID, " & _
              "                   TAuxGoodsStock.JAuxAttID1,TAuxGoodsStock.JAuxAttID2,JStockQty=sum(TAuxGoodsStock.JStockQty), " & _
              "                   JNowQty=sum(TAuxGoodsStock.JNowQty),JEnsendQty=sum(TAuxGoodsStock.JEnsendQty),TGoods.JNoUse " & _
              "                   into #tmpAuxGoodsStock   "
        SQL = SQL & "           from (             	select TStockAcc.JDeptID,TStockAcc.JStockID,TStockAcc.JGoodsID, " & _
              "                       JAuxAttID1=isnull(TStockAuxAcc.JAuxAttID1,0),JAuxAttID2=isnull(TStockAuxAcc.JAuxAttID2,0), " & _
              "                       JStockQty=case isnull(TStockAuxAcc.JGoodsID,0) when 0 then TStockAcc.JOpenQty " & _
              "                        else TStockAuxAcc.JOpenQty end, " & _
              "                       JNowQty=case isnull(TStockAuxAcc.JGoodsID,0) when 0 then TStockAcc.JOpenQty " & _
              "                        else TStockAuxAcc.JOpenQty end, " & _
              "                       JEnsendQty=case isnull(TStockAuxAcc.JGoodsID,0) when 0 then TStockAcc.JOpenQty " & _
              "                        else TStockAuxAcc.JOpenQty end " & _
              "                       from TStockAcc " & _
              "                       left outer join TStockAuxAcc " & _
              "                       on TStockAuxAcc.JStockID=TStockAcc.JStockID and TStockAuxAcc.JGoodsID=TStockAcc.JGoodsID " & _
              "                       and TStockAuxAcc.JStockID=TStockAcc.JStockID " & _
              "                     union all "
        SQL = SQL & "                       select TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOGrid.JGoodsID, " & _
              "                       JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0), " & _
              "                       JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara " & _
              "                        from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007) " & _
              "                       then case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108) " & _
              "                       then case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty " & _
              "                        else isnull(TStockIOGridAux.JAuxQty,0) end else case isnull(TStockIOGridAux.JGoodsID,0) when 0 " & _
              "                        then -TStockIOGrid.JGridQty else -isnull(TStockIOGridAux.JAuxQty,0) end end else 0.0 end, " & _
              "                       JNowQty=case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108) " & _
              "                       then case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty " & _
              "                        else isnull(TStockIOGridAux.JAuxQty,0) end else case isnull(TStockIOGridAux.JGoodsID,0) when 0 " & _
              "                        then -TStockIOGrid.JGridQty else -isnull(TStockIOGridAux.JAuxQty,0) end end, "
        SQL = SQL & _
              "                       JEnSendQty=case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108) " & _
              "                       then case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty " & _
              "                        else isnull(TStockIOGridAux.JAuxQty,0) end else case isnull(TStockIOGridAux.JGoodsID,0) when 0 " & _
              "                        then -TStockIOGrid.JGridQty else -isnull(TStockIOGridAux.JAuxQty,0) end end " & _
              "                       from TStockIOBill " & _
              "                        left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
              "                       left outer join TStockIOGridAux on TStockIOGrid.JBillID=TStockIOGridAux.JBillID and  " & _
              "				TStockIOGridAux.JGridOrderID=TStockIOGrid.JOrderID   " & _
              "				and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID " & _
              "                   where TStockIOBill.JUseID>=0 AND JPurchSaleMethod NOT IN (4002,5002) and (TStockIOBill.JBillType " & _
              "                        in (1102,1103,1104,1106,1108,1202,1203,1204,1205,1216,1206,1208) " & _
              "                        or (TStockIOBill.JBillType in (1101,1199,1201,1299) and TStockIOBill.JDeptID " & _
              "                        in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0))) " & _
              "                       and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " & _
              "                        in ((select JPara from TSystemPara where JID=41006)*100 " & _
              "                       +(select JPara from TSystemPara where JID=41007), " & _
              "                       (select JPara from TSystemPara where JID=41006)*100 " & _
              "                       +case (select JPara from TSystemPara where JID=41007) when 12 then 89 else 1 end) " & _
              "                       and TStockIOBill.JBillDate<@sEndDate " & _
              "                            union all " & _
              "                       select JDeptID=TStockIOBill.JSecondDeptID,JStockID=TStockIOBill.JMoveInStockID, " & _
              "                       TStockIOGrid.JGoodsID,JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0), " & _
              "                       JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0), " & _
              "                       JStockQty=case year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " & _
              "                        when (select JPara from TSystemPara where JID=41006)*100 " & _
              "                       +(select JPara from TSystemPara where JID=41007) " & _
              "                       then case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty " & _
              "                        else isnull(TStockIOGridAux.JAuxQty,0) end else 0.0 end, " & _
              "                       JNowQty=case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty " & _
              "                        else isnull(TStockIOGridAux.JAuxQty,0) end, " & _
              "                       JEnSendQty=case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty " & _
              "                        else isnull(TStockIOGridAux.JAuxQty,0) end " & _
              "                       from TStockIOBill " & _
              "                        left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
              "                        left outer join TStockIOGridAux on TStockIOGrid.JBillID=TStockIOGridAux.JBillID and  " & _
              "				TStockIOGridAux.JGridOrderID=TStockIOGrid.JOrderID   " & _
              "				and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID " & _
              "                    where TStockIOBill.JBillType in (1205,1216) and TStockIOBill.JUseID>=0 " & _
              "                       and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate) " & _
              "                        in ((select JPara from TSystemPara where JID=41006)*100 " & _
              "                       +(select JPara from TSystemPara where JID=41007), " & _
              "                       (select JPara from TSystemPara where JID=41006)*100 " & _
              "                       +case (select JPara from TSystemPara where JID=41007) when 12 then 89 else 1 end) and TStockIOBill.JBillDate<@sEndDate "
        SQL = SQL & "                     union all " & _
              "                       select TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOGrid.JGoodsID, " & _
              "                       JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0), " & _
              "                       JStockQty=0.0,JNowQty=0.0, " & _
              "                       JEnsendQty=-(case when case isnull(TStockIOGridAux.JGoodsID,0) when 0 then isnull(TStockIOGrid.JGridQty,0) " & _
              "                        else isnull(TStockIOGridAux.JAuxQty,0) end-isnull(VStockOutBill.JGridQty,0)<0 then 0 " & _
              "                        else case isnull(TStockIOGridAux.JGoodsID,0) when 0 then isnull(TStockIOGrid.JGridQty,0) " & _
              "                       else isnull(TStockIOGridAux.JAuxQty,0) end-isnull(VStockOutBill.JGridQty,0) end) " & _
              "                       from TStockIOBill " & _
              "                        left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
              "                        left outer join TStockIOGridAux on TStockIOGrid.JBillID=TStockIOGridAux.JBillID and  " & _
              "				TStockIOGridAux.JGridOrderID=TStockIOGrid.JOrderID   " & _
              "				and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID " & _
              "                    left outer join (select TStockIOBill.JUseID,TStockIOGrid.JGoodsID, " & _
              "                       JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0), " & _
              "                       JGridQty=sum(case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty " & _
              "                        else TStockIOGridAux.JAuxQty end) " & _
              "                       from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID "
        SQL = SQL & "                      left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
              "                        and TStockIOGridAux.JGridOrderID=TStockIOGrid.JOrderID and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID " & _
              "                        group by TStockIOBill.JUseID,TStockIOGrid.JGoodsID,TStockIOGridAux.JAuxAttID1, " & _
              "                       TStockIOGridAux.JAuxAttID2,TStockIOBill.JBillType " & _
              "                       Having TStockIOBill.JBillType=1202) " & _
              "                       as VStockOutBill " & _
              "                       on VStockOutBill.JUseID=TStockIOBill.JID and VStockOutBill.JGoodsID=TStockIOGrid.JGoodsID " & _
              "                       and VStockOutBill.JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0) " & _
              "                        and VStockOutBill.JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0) " & _
              "                       where TStockIOBill.JBillType in (1201,1206) AND JPurchSaleMethod NOT IN (4002,5002) and TStockIOBill.JUseID>=0 " & _
              "                       and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) " & _
              "                       and TStockIOBill.JBillDate<@sEndDate " & _
              "                    union all " & _
              "                       select TStock.JDeptID,TPosBill.JStockID,TPosGrid.JGoodsID, " & _
              "                       JAuxAttID1=isnull(TPosGrid.JAuxAttID1,0),JAuxAttID2=isnull(TPosGrid.JAuxAttID2,0), " & _
              "                       JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara " & _
              "                        from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007) " & _
              "                       then -TPosGrid.JGridQty else 0.0 end, " & _
              "                       JNowQty=-TPosGrid.JGridQty,JEnsendQty=-TPosGrid.JGridQty " & _
              "                       from TPosBill " & _
              "                       left outer join TPosGrid on TPosGrid.JBillID=TPosBill.JID " & _
              "                       left outer join TStock on TPosBill.JStockID=TStock.JID " & _
              "                       where year(TPosBill.JBillDate)*100+month(TPosBill.JBillDate) " & _
              "                        >=(select JPara from TSystemPara where JID=41006)*100 " & _
              "                       +(select JPara from TSystemPara where JID=41007) " & _
              "                      and TPosBill.JBillDate<@sEndDate " & _
              "                     union all " & _
              "                       select TStock.JDeptID,TPosBillHist.JStockID,TPosGridHist.JGoodsID, " & _
              "                       JAuxAttID1=isnull(TPosGridHist.JAuxAttID1,0),JAuxAttID2=isnull(TPosGridHist.JAuxAttID2,0), " & _
              "                       JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara "
        SQL = SQL & "                        from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007) " & _
              "                       then -TPosGridHist.JGridQty else 0.0 end, " & _
              "                       JNowQty=-TPosGridHist.JGridQty,JEnsendQty=-TPosGridHist.JGridQty " & _
              "                       from TPosBillHist " & _
              "                       left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID " & _
              "                       left outer join TStock on TPosBillHist.JStockID=TStock.JID " & _
              "                       where year(TPosBillHist.JBillDate)*100+month(TPosBillHist.JBillDate) " & _
              "                        >=(select JPara from TSystemPara where JID=41006)*100 " & _
              "                       +(select JPara from TSystemPara where JID=41007)  and TPosBillHist.JBillDate<@sEndDate ) " & _
              "                       as TAuxGoodsStock " & _
              "                       left outer join TGoods on TGoods.JID=TAuxGoodsStock.JGoodsID " & _
              "                       group by TAuxGoodsStock.JDeptID,TAuxGoodsStock.JStockID,TGoods.JClassID, " & _
              "                       TAuxGoodsStock.JGoodsID,TAuxGoodsStock.JAuxAttID1,TAuxGoodsStock.JAuxAttID2,TGoods.JNoUse " & _
              "          end " & _
              "          set @SQL=   'select' + @sFields +  ' from (select tmpAuxGoodsStock.JDeptID, " & _
              "                   tmpAuxGoodsStock.JStockID, " & _
              "                   tmpAuxGoodsStock.JClassID, " & _
              "                      tmpAuxGoodsStock.JGoodsID, " & _
              "                   TGoods.JBarCode, " & _
              "                   TGoods.JGoodsCode, " & _
              "                   TGoods.JGoodsName, " & _
              "                   TGoods.JModel, " & _
              "                   TGoods.JUnit, " & _
              "                      tmpAuxGoodsStock.JAuxAttID1, " & _
              "                   JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''''), " & _
              "                      JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''''), " & _
              "                   tmpAuxGoodsStock.JAuxAttID2, " & _
              "                      JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''''), " & _
              "                   JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''''), " & _
              "                      tmpAuxGoodsStock.JStockQty, " & _
              "                   tmpAuxGoodsStock.JNowQty, " & _
              "                   tmpAuxGoodsStock.JEnsendQty, " & _
              "                   tmpAuxGoodsStock.JNoUse, " & _
              "                    JAttOrderID=isnull(VAuxRelation2.JOrderID,0), "
        SQL = SQL & "              TGoods.JMainProductsMark " & _
              "                from #tmpAuxGoodsStock as tmpAuxGoodsStock " & _
              "                      left outer join TGoods on tmpAuxGoodsStock.JGoodsID=TGoods.JID " & _
              "                      left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=tmpAuxGoodsStock.JAuxAttID1 " & _
              "                      left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=tmpAuxGoodsStock.JAuxAttID2 " & _
              "                    left outer join VAuxRelation as VAuxRelation2 on  TGoods.JAuxClassID2=VAuxRelation2.JClassID " & _
              "                   and tmpAuxGoodsStock.JAuxAttID2=VAuxRelation2.JAuxAttID ) as A '+ @sCon " & _
              "         exec(@SQL) " & _
              "    "
        PRunTransCmd(SQL)

        SQL = "IF EXISTS(SELECT * FROM sysobjects WHERE NAME ='FGetTableCols') DROP FUNCTION FGetTableCols "
        PRunTransCmd(SQL)

        SQL = "create FUNCTION FGetTableCols(@sTableName VARCHAR(100)) " & _
              "RETURNS VARCHAR(2000) " & _
              "AS  " & _
              "BEGIN " & _
              "DECLARE @sCol VARCHAR(2000) " & _
              "SET @sCol='' " & _
              "SELECT @sCol=@sCol+ NAME + ',' FROM syscolumns WHERE id=OBJECT_ID(@sTableName) and name <>'JID' ORDER BY colid " & _
              "SET @sCol=SUBSTRING(@sCol, 1,LEN(@sCol)-1) " & _
              "RETURN @sCol " & _
              "END "
        PRunTransCmd(SQL)

        '判断是否存在FGetCurrentYearMonth,是则删除
        SQL = "IF EXISTS(SELECT * FROM sysobjects WHERE NAME ='FGetCurrentYearMonth') DROP FUNCTION FGetCurrentYearMonth "
        PRunTransCmd(SQL)

        '终止月份计算
        SQL = "create FUNCTION FGetCurrentYearMonth(@Type INT =0) " & _
              "RETURNS int " & _
              "AS  " & _
              "BEGIN " & _
              "DECLARE @iYM INT  " & _
              "IF @Type=0 " & _
              "	BEGIN " & _
              "	 SELECT @iYM=jpara*100 FROM TSystemPara WHERE JID =41006 " & _
              "	 SELECT @iYM=@iYM+jpara FROM TSystemPara WHERE JID =41007 " & _
              "	END " & _
              "IF @Type=1 " & _
              "	BEGIN " & _
              "	 SELECT @iYM=jpara*100 FROM TFinancePara WHERE JID =41009 " & _
              "	 SELECT @iYM=@iYM+jpara FROM TFinancePara WHERE JID =41010 " & _
              "	END " & _
              "RETURN @iYM " & _
              "END "
        PRunTransCmd(SQL)

        '用函数计算科目名称
        SQL = "IF EXISTS(SELECT * FROM sysobjects WHERE NAME ='FGetEachGradeName') DROP FUNCTION FGetEachGradeName "
        PRunTransCmd(SQL)
        SQL = "create FUNCTION FGetEachGradeName(@ID INT ) " & _
              "RETURNS VARCHAR(500) " & _
              "AS  " & _
              "BEGIN " & _
              "	DECLARE @RetName VARCHAR(500) " & _
              "	DECLARE @CurrID INT " & _
              "	DECLARE @ParentID INT " & _
              "	DECLARE @Name VARCHAR(200) " & _
              "	set @RetName='' " & _
              "	SELECT @CurrID=JID,@ParentID=JParentID,@Name=JAccName FROM TAccount WHERE JID =@ID " & _
              "	set @RetName=@Name  " & _
              "WHILE @ParentID>0    " & _
              "BEGIN      " & _
              "SELECT @CurrID=JID,@ParentID=JParentID,@Name=JAccName FROM TAccount WHERE JID =@ParentID      " & _
              "set @RetName=@Name+'_'+@RetName    " & _
              "END   " & _
              "IF @RetName IS NULL    " & _
              "SET @RetName=''       " & _
              "RETURN  @RetName    " & _
              "END "
        PRunTransCmd(SQL)

        SQL = "IF EXISTS(SELECT * FROM sysobjects WHERE NAME ='PAccountAccHist') DROP PROC PAccountAccHist "
        PRunTransCmd(SQL)

        SQL = "create PROC PAccountAccHist(@MachineCode varchar(100),@sQueryFields varchar(8000), @Con VARCHAR(8000)='',@GroupByFields varchar(8000),@iReportID INT,@OrderFields VARCHAR(8000))"
        SQL = SQL & " AS DECLARE @sFields VARCHAR(8000) " & _
              "DECLARE @sOutFields VARCHAR(8000) " & _
              "DECLARE @sql VARCHAR(8000) " & _
              "DECLARE @TmpTable VARCHAR(100) " & _
              "DECLARE @TmpTable2 VARCHAR(100) " & _
              "DECLARE @TmpTable3 VARCHAR(100) " & _
              "DECLARE @sExtendCon VARCHAR(500) " & _
              " " & _
              "SELECT @sFields =dbo.FGetTableCols('TAccountAcc') " & _
              "SET @TmpTable='##Acc'+@MachineCode " & _
              "SET @TmpTable2='##Acc2_'+@MachineCode " & _
              "SET @TmpTable3='##Acc3_'+@MachineCode " & _
              "set @sExtendCon=CASE WHEN @iReportID in(61765,61766) THEN ' where dd.JAuxSupClientID>0 and f.JFunctionID =30700'" & _
              "                       WHEN @iReportID in(61767,61768) THEN ' where dd.JAuxSupClientID>0 and f.JFunctionID =30800'" & _
              "                       WHEN @iReportID in(61775,61776) THEN ' where dd.JAux2>0 and dd.JAccID in (select JAccountID from TAccountAuxiliaty where jauxiliatyid=8)'" & _
              "                       WHEN @iReportID in(61777,61778) THEN ' where dd.JAux2>0 and dd.JAccID in (select JAccountID from TAccountAuxiliaty where jauxiliatyid=9)'" & _
              "                       WHEN @iReportID in(61781,61780) THEN ' where dd.JAux3>0 '" & _
              "                       WHEN @iReportID in(61771,61772) THEN ' where dd.JAux1>0 '" & _
              "                       WHEN @iReportID in(61755,61757) THEN ' where dd.JAuxPersonID>0 '" & _
              "                       WHEN @iReportID in(61759,61760) THEN ' where dd.JAuxDeptID>0 '" & _
              "                 end  " & _
              "SET @sOutFields='JDeptID,JAccID,JAuxDeptID, " & _
              "	JAuxSupClientID,JAuxPersonID,JAuxiliatyID,JAuxStockID, " & _
              "	JAuxGoodsID,JAux1,JAux2,JAux3,JAux4,JAux5' " & _
              "exec('if exists(select * from tempdb.dbo.sysobjects where name ='''+@TmpTable+''') drop table '+ @TmpTable) " & _
              "exec('if exists(select * from tempdb.dbo.sysobjects where name ='''+@TmpTable2+''') drop table '+ @TmpTable2) " & _
              "exec('if exists(select * from tempdb.dbo.sysobjects where name ='''+@TmpTable3+''') drop table '+ @TmpTable3)" & _
              "		" & _
              " SET @sql='SELECT '+ @sFields + ' into '+@TmpTable+' from TAccountAccHist '+@Con" & _
              " EXEC(@sql)" & _
              " SET @sql=' insert into '+ @TmpTable + " & _
              "   ' select ' +@sFields + ' from VCurAccountAcc '+ @Con" & _
              " EXEC(@sql)" & _
              " SET @sql='select iID =IDENTITY (int,1,1),dd.JDeptID,dd.JAccID,dd.JAuxDeptID, " & _
              "		  dd.JAuxSupClientID,dd.JAuxPersonID,dd.JAuxiliatyID,dd.JAuxStockID, " & _
              "		  dd.JAuxGoodsID,dd.JAux1,dd.JAux2,dd.JAux3,dd.JAux4,dd.JAux5,JDCID, " & _
              "		  JOpenDCName=case JDCID  " & _
              "		                 when 1 then case when JOpenAmt>0 then ''借'' when JOpenAmt<0 then ''贷'' when JOpenAmt=0 then ''平'' end " & _
              "		                 when -1 then case when JOpenAmt>0 then ''贷'' when JOpenAmt<0 then ''借'' when JOpenAmt=0 then ''平'' end " & _
              "		              end, " & _
              "		  JOpenQty,JOpenAmt,JDCOpenAmt=abs(JOpenAmt),JDebitQty,JDebitAmt,JCreditQty,JCreditAmt, " & _
              "		  JEndQty,JEndAmt, " & _
              "		  JDCEndAmt=abs(JEndAmt), " & _
              "		  JEndDCName=case JDCID  " & _
              "		                 when 1 then case when JEndAmt>0 then ''借'' when JEndAmt<0 then ''贷'' when JEndAmt=0 then ''平'' end " & _
              "		                 when -1 then case when JEndAmt>0 then ''贷'' when JEndAmt<0 then ''借'' when JEndAmt=0 then ''平'' end " & _
              "		              end, "
        SQL = SQL & "          JAccCode,JAccName,JDeptCode=d.JClassCode,JDeptName=d.JClassName, " & _
              "          JAuxDeptCode=isnull(e.JClassCode,''''),JAuxDeptName=isnull(e.JClassName,''''), " & _
              "          JSupClientCode=isnull(f.JSupClientCode,''''),JSupClientName=isnull(f.JSupClientName,''''), " & _
              "          JEmpCode=isnull(g.JEmpCode,''''),JEmpName=isnull(g.JEmpName,''''), " & _
              "          JItemCode=isnull(h.JClassCode,''''), JItemName=isnull(h.JClassName,''''), " & _
              "            JStockCode=isnull(i.JClassCode,''''), JStockName=isnull(i.JClassName,''''), " & _
              "          JGoodsCode=isnull(j.JGoodsCode,''''), JGoodsName=isnull(j.JGoodsName,''''), " & _
              "          JAuxInnerCode=isnull(k.JClassCode,''''), JAuxInnerName=isnull(k.JClassName,''''), " & _
              "          JInComeExpensesCode=isnull(l.JClassCode,''''), JInComeExpensesName=isnull(l.JClassName,'''') " & _
              "            into '+ @TmpTable2+'"
        SQL = SQL & "                           	 " & _
              "          from " & _
              "            ( " & _
              "            select  JAccCode,JAccName,JDCID,'+replace(@sOutFields,'JDeptID','tacc.JDeptID')+',sum(JOpenQty) as JOpenQty,sum(JOpenAmt) as JOpenAmt, sum(JDebitQty) as JDebitQty,sum(JDebitAmt) as JDebitAmt, " & _
              "              sum(JCreditQty) as JCreditQty,sum(JCreditAmt) as JCreditAmt, " & _
              "              JEndQty=case a.JDCID when 1 then sum(JOpenQty)+sum(JDebitQty)-sum(JCreditQty) " & _
              "                         when -1 then sum(JOpenQty)-sum(JDebitQty)+ sum(JCreditQty) end, " & _
              "              JEndAmt=case a.JDCID when 1 then sum(jOpenAmt)+sum(JDebitAmt)-sum(JCreditAmt) "
        SQL = SQL & "                          when -1 then sum(JOpenAmt)-sum(JDebitAmt)+ sum(JCreditAmt) end " & _
              "             from " & _
              "               ( " & _
              "               	 select '+@sOutFields+',JOpenQty,JOpenAmt, " & _
              "                 JDebitQty=0.0,JDebitAmt=0.0,JCreditQty=0.0,JCreditAmt=0.0 " & _
              " 	                  from '+ @TmpTable + ' where (JYear*100+JMonth) =(select min(JYear*100+Jmonth) from '+ @TmpTable + ') " & _
              "                  union all " & _
              "                  select '+@sOutFields+',JOpenQty=0.0,JOpenAmt=0.0, " & _
              "                 JDebitQty,JDebitAmt,JCreditQty,JCreditAmt " & _
              "                  from '+ @TmpTable + ' " & _
              "                                ) as tacc " & _
              "              left outer join TAccount a on tacc.JAccID =a.JID	 " & _
              "             group by JAccCode,JAccName,JDCID,'+replace(@sOutFields,'JDeptID','tacc.JDeptID')+' " & _
              "            ) as dd " & _
              "           left outer join TDepartment d on dd.JDeptID =d.JID " & _
              "           left outer join TDepartment e on dd.JAuxDeptID =e.JID " & _
              "             left outer join TSupClient f on dd.JAuxSupClientID =f.JID " & _
              "           left outer join TEmployee g on dd.JAuxPersonID =g.JID "
        SQL = SQL & "           left outer join TAccItem h on dd.JAux1 =h.JID " & _
              "           left outer join TStock i on dd.JAuxStockID =i.JID " & _
              "           left outer join TGoods j on dd.JAuxGoodsID =j.JID " & _
              "           left outer join TDepartment k on dd.JAux2 =k.JID " & _
              "           left outer join TIncomeExpenses l on dd.JAux3 =l.JID '+@sExtendCon" & _
              " EXEC (@sql)  " & _
              " EXEC ('UPDATE '+@TmpTable2+' SET jaccname =dbo.FGetEachGradeName (jaccid)')" & _
              " SET  @sql='select *, JOpenDCName=case JDCID  " & _
              "                 when 1 then case when JOpenAmt>0 then ''借'' when JOpenAmt<0 then ''贷'' when JOpenAmt=0 then ''平'' end " & _
              "                 when -1 then case when JOpenAmt>0 then ''贷'' when JOpenAmt<0 then ''借'' when JOpenAmt=0 then ''平'' end " & _
              "              end,JEndDCName=case JDCID  " & _
              "                 when 1 then case when JEndAmt>0 then ''借'' when JEndAmt<0 then ''贷'' when JEndAmt=0 then ''平'' end " & _
              "                 when -1 then case when JEndAmt>0 then ''贷'' when JEndAmt<0 then ''借'' when JEndAmt=0 then ''平'' end " & _
              "              end,JDCOpenAmt=abs(JOpenAmt),JDCEndAmt=abs(JEndAmt) '+ " & _
              "  ' into ' +@TmpTable3 + " & _
              "   ' from " & _
              "     (select JDCID,'+@GroupByFields+', " & _
              "      sum(JOpenQty) as JOpenQty,sum(JOpenAmt) as JOpenAmt, " & _
              "      sum(JDebitQty) as JDebitQty,sum(JDebitAmt) as JDebitAmt, " & _
              "     sum(JCreditQty) as JCreditQty,sum(JCreditAmt) as JCreditAmt, " & _
              "     sum(JEndQty) as JEndQty,sum(JEndAmt) as JEndAmt " & _
              "      from " & _
              "        ' +@TmpTable2 + " & _
              "      ' group by JDCID,'+@GroupByFields+' " & _
              "    ) ss '" & _
              " EXEC (@sql)      " & _
              " EXEC ('select ' +@sQueryFields + ' from ' +@TmpTable3 +@OrderFields) " & _
              "    "

        PRunTransCmd(SQL)

    End Sub

#End Region

End Class
