Partial Public Class AccountSet

#Region "Private Method"
    Private Sub PAfterCreate2011_02_20110204()
        Dim Str As String = ""
        Dim bIs As Boolean

        Str = "UPDATE tbodycol SET jsystemname ='期初净值',jCustomName ='期初净值' where jfunctionid=61846 and jfieldname ='JNetOpenAmt' " _
              & "UPDATE tbodycol SET jsystemname ='期末净值',jCustomName ='期末净值' where jfunctionid=61846 and jfieldname ='JNetEndAmt' "
        PRunTransCmd(Str)

        Str = "INSERT INTO TBodyCol VALUES " _
              & "(61846,10,'JDeptCode','机构编号','机构编号',30,0,1,1,20) " _
              & " INSERT INTO tbodycol VALUES(61846,180,'JAddName','增加方式','增加方式',20,0,0,1,20) " _
              & "INSERT INTO tbodycol VALUES(61846,190,'JUseStateName','使用状态','使用状态',20,0,0,1,20) " _
              & "INSERT INTO tbodycol VALUES(61846,200,'JDepreciationName','折旧方法','折旧方法',20,0,0,1,20) " _
              & "INSERT INTO TBodyCol VALUES (61847,5,'JDeptCode','机构编号','机构编号',30,0,1,1,20) " _
              & " "
        PRunTransCmd(Str)

        '固定资产明细汇总表2软件调整-修改TBodyCol表中的字段名
        Str = "UPDATE tbodycol SET JFieldName = 'JFixAssetClassName' WHERE JFunctionID=61847 AND JFieldName='FixAssetClassName' " & _
              " UPDATE tbodycol SET JFieldName = 'JFixassetCurrentInAmt' WHERE JFunctionID=61847 AND JFieldName='JFixassetInAmt' " & _
              " UPDATE tbodycol SET JFieldName = 'JFixassetCurrentOutAmt' WHERE JFunctionID=61847 AND JFieldName='JFixassetOutAmt' " & _
              " UPDATE tbodycol SET JFieldName = 'JFixAssetEndAmt' WHERE JFunctionID=61847 AND JFieldName='JFixAssetEnd' " & _
              " UPDATE tbodycol SET JFieldName = 'JDeprecCurrentInAmt' WHERE JFunctionID=61847 AND JFieldName='JDeprecInAmt' " & _
              " UPDATE tbodycol SET JFieldName = 'JDeprecCurrentOutAmt' WHERE JFunctionID=61847 AND JFieldName='JDeprecOutAmt' " & _
              " UPDATE tbodycol SET JFieldName = 'JDeprecEndAmt' WHERE JFunctionID=61847 AND JFieldName='JDeprecEnd' "
        PRunTransCmd(Str)

        '新建视图
        bIs = PSelectDSWithTrans("sysobjects", " where name = 'VFixAssetDetailReport'").Tables(0).Rows.Count > 0
        If bIs Then
            Str = " Drop VIEW VFixAssetDetailReport"
            PRunTransCmd(Str)
        End If

        bIs = PSelectDSWithTrans("sysobjects", " where name = 'VFixAssetIOList'").Tables(0).Rows.Count > 0
        If bIs Then
            Str = " Drop VIEW VFixAssetIOList"
            PRunTransCmd(Str)
        End If

        Str = "create VIEW VFixAssetIOList" _
              & " AS" _
              & " SELECT JDeptCode=d.JClassCode, JDeptName=d.JClassName, JFixAssetCode=ta.JAssetCode, JFixAssetName=ta.JAssetName, JFixAssetClassName=tac.JClassName, ta.JModel,a.* " _
              & " FROM  ( " _
              & "	SELECT JBillDate=JInAccDate, " _
              & "		   JYear= YEAR(JInAccDate),   " _
              & "		   JMonth= MONTH(JInAccDate),   " _
              & "		   JDeptID,   " _
              & "		   JFixAssetID= JID,   " _
              & "		   JSummary = '新增资产',   " _
              & "		   JInstruction = '原值' + SUBSTRING(CAST(JOpenAmt AS VARCHAR(20)), 1, LEN(CAST(JOpenAmt AS VARCHAR(20))) - 2) + ', 累计折旧' + SUBSTRING(CAST(JDepreciationAmt AS VARCHAR(20)), 1, LEN(CAST(JDepreciationAmt AS VARCHAR(20))) - 2),   " _
              & "		   JFixAssetOpenAmt= 0.0,   " _
              & "		   JFixAssetCurrentInAmt = JOpenAmt,   " _
              & "		   JFixAssetCurrentOutAmt = 0.0,   " _
              & "		   JFixAssetEndAmt= 0.0,   " _
              & "		   JDeprecOpenAmt= 0.0,   " _
              & "		   JDeprecCurrentInAmt= JDepreciationAmt,   " _
              & "		   JDeprecCurrentOutAmt= 0.0,   " _
              & "		   JDeprecEndAmt= 0.0   " _
              & "	FROM   TFixAsset   " _
              & "	WHERE  JAddType= 1 AND JIsCleanup = 0   " _
              & "	UNION ALL   " _
              & "	SELECT JBillDate, " _
              & "		   JYear= YEAR(JBillDate),   " _
              & "		   JMonth= MONTH(JBillDate),   " _
              & "		   JDeptID,   " _
              & "		   JFixAssetID,  " _
              & "			JSummary = CASE JChangeType   " _
              & "						  WHEN 0 THEN CASE   " _
              & "										   WHEN JOldOpenAmt > JNewOpenAmt THEN '原值调减'   " _
              & "										   ELSE '原值调增'   " _
              & "									  END   " _
              & "						  WHEN 3 THEN CASE   " _
              & "										   WHEN JOldDepreciationAmt > JNewDepreciationAmt THEN '累计折旧调减'   " _
              & "										   ELSE '累计折旧调增'   " _
              & "									  END   " _
              & "					 END,   " _
              & "		  JInstruction = CASE JChangeType   " _
              & "							  WHEN 0 THEN '调前原值' + SUBSTRING(CAST(JOldOpenAmt AS VARCHAR(20)), 1, LEN(CAST(JOldOpenAmt AS VARCHAR(20))) - 2) + ', 调后原值' + SUBSTRING(CAST(JNewOpenAmt AS VARCHAR(20)), 1, LEN(CAST(JNewOpenAmt AS VARCHAR(20))) - 2)   " _
              & "							  WHEN 3 THEN '调前累计折旧' + SUBSTRING(CAST(JOldDepreciationAmt AS VARCHAR(20)), 1, LEN(CAST(JOldDepreciationAmt AS VARCHAR(20))) - 2) + ', 调后累计折旧' + SUBSTRING(CAST(JNewDepreciationAmt AS VARCHAR(20)), 1, LEN(CAST(JNewDepreciationAmt AS VARCHAR(20))) - 2)   " _
              & "						 END,    " _
              & "		   JFixAssetOpenAmt= 0.0,   " _
              & "		   JFixAssetCurrentInAmt  = CASE JChangeType   " _
              & "										 WHEN 0 THEN JNewOpenAmt - JOldOpenAmt   " _
              & "										 ELSE 0.0   " _
              & "									END,   " _
              & "		   JFixAssetCurrentOutAmt = 0.0,   " _
              & "		   JFixAssetEndAmt= 0.0,   " _
              & "		   JDeprecOpenAmt= 0.0,   " _
              & "		   JDeprecCurrentInAmt= CASE JChangeType   " _
              & "										 WHEN 3 THEN JNewDepreciationAmt - JOldDepreciationAmt   " _
              & "										 ELSE 0.0   " _
              & "									END,   " _
              & "		   JDeprecCurrentOutAmt= 0.0,   " _
              & "		   JDeprecEndAmt= 0.0   " _
              & "	FROM   TFixAssetChangeBill   " _
              & "	WHERE  JChangeType IN (0, 3)   " _
              & "		   AND JUseID >= 0    " _
              & "	UNION ALL   " _
              & "	SELECT JBillDate = CAST(a.JYear AS VARCHAR(10)) + '-' + CAST(a.JMonth AS VARCHAR(10)) + '-28 01:00:00', " _
              & "		   JYear,   " _
              & "		   JMonth,   " _
              & "		   JDeptID,   " _
              & "		   JFixAssetID,   " _
              & "		   JSummary = CAST(a.JYear AS VARCHAR(10)) + '年' + CAST(a.JMonth AS VARCHAR(10)) + '月计提折旧', " _
              & "		   JInstruction = '', " _
              & "		   JFixAssetOpenAmt       = 0.0,   " _
              & "		   JFixAssetCurrentInAmt  = 0.0,   " _
              & "		   JFixAssetCurrentOutAmt = 0.0,   " _
              & "		   JFixAssetEndAmt        = 0.0,   " _
              & "		   JDeprecOpenAmt         = 0.0,   " _
              & "		   JDeprecCurrentInAmt    = JDepreciationAmt,   " _
              & "		   JDeprecCurrentOutAmt   = 0.0,   " _
              & "		   JDeprecEndAmt          = 0.0   " _
              & "	FROM   (   " _
              & "			   SELECT JYear,JMonth,JDeptID,JFixAssetID,   " _
              & "					  JDepreciationAmt = SUM(JDepreciationAmt)   " _
              & "			   FROM   TDepreciation   " _
              & "			   GROUP BY   " _
              & "					  JYear,JMonth,JDeptID,JFixAssetID   " _
              & "		   ) AS a   " _
              & "	UNION ALL   " _
              & "	SELECT JBillDate, " _
              & "		   JYear                  = YEAR(JBillDate),   " _
              & "		   JMonth                 = MONTH(JBillDate),   " _
              & "		   JDeptID,   " _
              & "		   JFixAssetID,   " _
              & "		   JSummary = '资产减少',   " _
              & "		   JInstruction = '原值' + SUBSTRING(CAST(JOldOpenAmt AS VARCHAR(20)), 1, LEN(CAST(JOldOpenAmt AS VARCHAR(20))) - 2) + ', 累计折旧' + SUBSTRING(CAST(JOldDepreciationAmt AS VARCHAR(20)), 1, LEN(CAST(JOldDepreciationAmt AS VARCHAR(20))) - 2),   " _
              & "		   JFixAssetOpenAmt       = 0,   " _
              & "		   JFixAssetCurrentInAmt  = 0,   " _
              & "		   JFixAssetCurrentOutAmt = JOldOpenAmt,   " _
              & "		   JFixAssetEndAmt        = 0,   " _
              & "		   JDeprecOpenAmt         = 0,   " _
              & "		   JDeprecCurrentInAmt    = 0,   " _
              & "		   JDeprecCurrentOutAmt   = JOldDepreciationAmt,   " _
              & "		   JDeprecEndAmt          = 0   " _
              & "	FROM   TFixAssetDecrease   " _
              & "	WHERE  JUseID >= 0   " _
              & ") AS a  LEFT OUTER JOIN TDepartment d ON a.JDeptID=d.JID LEFT OUTER JOIN " _
              & "TFixAsset ta ON a.JFixAssetID=ta.JID LEFT OUTER JOIN TFixAssetClass tac ON ta.JFixClassID=tac.JID "
        PRunTransCmd(Str)

        Str = "alter PROC CFixAssetAccountAcc " _
              & "  @BeginYM INT, " _
              & "  @EndYM INT " _
              & "   " _
              & "AS " _
              & "     " _
              & "DECLARE @iCurYM INT " _
              & "DECLARE @iMiddleYM INT " _
              & " SET @iCurYM=(SELECT JPara FROM TFinancePara WHERE jid=41009)*100 " _
              & "           +(SELECT JPara FROM TFinancePara WHERE jid=41010) " _
              & "SET @iMiddleYM=@iCurYM          " _
              & "" _
              & " IF @BeginYM< @iCurYM AND @EndYM>= @iCurYM " _
              & " BEGIN " _
              & " 	IF @iCurYM %100=1 " _
              & "	 SET  @iMiddleYM = (@iCurYM/100-1)*100+12 " _
              & "	ELSE " _
              & "	 SET  @iMiddleYM = @iCurYM-1 " _
              & " END " _
              & "" _
              & "" _
              & "SELECT JYear, " _
              & "      JMonth, " _
              & "      JDeptID, " _
              & "      JFixAssetID, " _
              & "      JFixAssetOpenAmt, " _
              & "      JFixAssetCurrentInAmt, " _
              & "      JFixAssetCurrentOutAmt, " _
              & "      JFixAssetEndAmt, " _
              & "      JDeprecOpenAmt, " _
              & "      JDeprecCurrentInAmt, " _
              & "      JDeprecCurrentOutAmt, " _
              & "      JDeprecEndAmt, " _
              & "      JMonthDeprecRate, " _
              & "      JMonthDeprecAmt " _
              & "   FROM   TFixAssetAccHist " _
              & "   WHERE  (JYear * 100 + JMonth)>= @BeginYM AND (JYear * 100 + JMonth) <= @EndYM  " _
              & " " _
              & " UNION ALL " _
              & " SELECT JYear, " _
              & "      JMonth, " _
              & "      f.JDeptID, " _
              & "      JFixAssetID, " _
              & "      JFixAssetOpenAmt       = SUM(JFixAssetOpenAmt), " _
              & "      JFixAssetCurrentInAmt  = SUM(JFixAssetCurrentInAmt), " _
              & "      JFixAssetCurrentOutAmt = SUM(JFixAssetCurrentOutAmt), " _
              & "      JFixAssetEndAmt        = SUM(JFixAssetOpenAmt+JFixAssetCurrentInAmt-JFixAssetCurrentOutAmt), " _
              & "      JDeprecOpenAmt         = SUM(JDeprecOpenAmt), " _
              & "      JDeprecCurrentInAmt    = SUM(JDeprecCurrentInAmt), " _
              & "      JDeprecCurrentOutAmt   = SUM(JDeprecCurrentOutAmt), " _
              & "      JDeprecEndAmt          = SUM(JDeprecOpenAmt+JDeprecCurrentInAmt-JDeprecCurrentOutAmt), " _
              & "      JMonthDeprecRate, " _
              & "      JMonthDeprecAmt    " _
              & " FROM   " _
              & "	(SELECT JYear,   " _
              & "	   JMonth,JDeptID,JFixAssetID,   " _
              & "	   JFixAssetOpenAmt,JFixAssetCurrentInAmt = 0.0,JFixAssetCurrentOutAmt = 0.0,JFixAssetEndAmt = 0.0,   " _
              & "	   JDeprecOpenAmt,JDeprecCurrentInAmt = 0.0,JDeprecCurrentOutAmt = 0.0,JDeprecEndAmt = 0.0   " _
              & "	 FROM   TFixAssetAcc  " _
              & "	 WHERE (JYear*100+JMonth) >= @iCurYM AND (JYear*100+JMonth) <= @EndYM  " _
              & "	 UNION ALL      " _
              & "	 SELECT JYear,   " _
              & "	   JMonth,JDeptID,JFixAssetID,   " _
              & "	   JFixAssetOpenAmt,JFixAssetCurrentInAmt,JFixAssetCurrentOutAmt,JFixAssetEndAmt ,   " _
              & "	   JDeprecOpenAmt,JDeprecCurrentInAmt,JDeprecCurrentOutAmt,JDeprecEndAmt  " _
              & "	 FROM VFixAssetIOList  " _
              & "	 WHERE (JYear*100+JMonth) >= @iCurYM AND (JYear*100+JMonth) <= @EndYM   " _
              & "	) as Fio   LEFT OUTER JOIN TFixAsset f ON  f.JID = Fio.JFixAssetID " _
              & "   GROUP BY JYear,JMonth,f.JDeptID,JFixAssetID,JMonthDeprecRate,JMonthDeprecAmt "
        PRunTransCmd(Str)


        Str = "ALTER PROC CFixAssetAccReport " _
                    & "     @BeginYM   VARCHAR(20), " _
                    & "     @EndYM     VARCHAR(20), " _
                    & "     @Condition VARCHAR(8000) " _
                    & "     AS " _
                    & "     exec ('   " _
                    & " CREATE TABLE #datasource " _
                    & "     ( " _
                    & "     	JYear                   INT, " _
                    & "     	JMonth                  INT, " _
                    & "     	JDeptID                 INT, " _
                    & "     	JFixAssetID             INT, " _
                    & "     	JFixAssetOpenAmt        DECIMAL(18, 4), " _
                    & "     	JFixAssetCurrentInAmt   DECIMAL(18, 4), " _
                    & "     	JFixAssetCurrentOutAmt  DECIMAL(18, 4), " _
                    & "     	JFixAssetEndAmt         DECIMAL(18, 4), " _
                    & "     	JDeprecOpenAmt          DECIMAL(18, 4), " _
                    & "     	JDeprecCurrentInAmt     DECIMAL(18, 4), " _
                    & "     	JDeprecCurrentOutAmt    DECIMAL(18, 4), " _
                    & "     	JDeprecEndAmt           DECIMAL(18, 4),   " _
                    & " 	JMonthDeprecRate        DECIMAL(18, 4),  " _
                    & "	JMonthDeprecAmt         DECIMAL(18, 4)   " _
                    & "  )  " _
                    & "  " _
                    & "   INSERT INTO #datasource " _
                    & "     EXEC CFixAssetAccountAcc " _
                    & "          @BeginYM = ' + @BeginYM + ', " _
                    & "          @EndYM = ' + @EndYM + ' " _
                    & " " _
                    & "         select top 0 * into #DS2 from  #datasource   " _
                    & " insert into #DS2 " _
                    & "         select  JYear,JMonth,JDeptID,JFixAssetID,JFixAssetOpenAmt,JFixAssetCurrentInAmt=0.0, " _
                    & "		   JFixAssetCurrentOutAmt=0.0,JFixAssetEndAmt=0.0, " _
                    & "		   JDeprecOpenAmt,JDeprecCurrentInAmt=0.0,JDeprecCurrentOutAmt=0.0,JDeprecEndAmt=0.0, " _
                    & "		   JMonthDeprecRate=0.0,JMonthDeprecAmt=0.0   " _
                    & " from #datasource where JYear*100+JMonth =(select min(JYear*100+JMonth) from #datasource)  " _
                    & "     " _
                    & "insert into #DS2 " _
                    & "         select JYear,JMonth,JDeptID,JFixAssetID,          " _
                    & " JFixAssetOpenAmt=0.0,JFixAssetCurrentInAmt,JFixAssetCurrentOutAmt,JFixAssetEndAmt=0.0, " _
                    & "		  JDeprecOpenAmt=0.0,JDeprecCurrentInAmt,JDeprecCurrentOutAmt,JDeprecEndAmt=0.0, " _
                    & "		  JMonthDeprecRate=0.0,JMonthDeprecAmt=0.0    " _
                    & " from #datasource  " _
                    & "     " _
                    & "SELECT f.JDeptID, JDeptCode = d.JClassCode, JDeptName = d.JClassName,   " _
                    & "JFixAssetID = ds.JFixAssetID, JFixAssetCode = f.JAssetCode, JFixAssetName = f.JAssetName,   " _
                    & "JFixClassID,JFixAssetClass = TFAC.JClassName, JAddID,JAddName = TAdd.JClassName, JUseStateID,JUseStateName=TUseSate.JClassName,JDepreciationMethod,  " _
                    & "JDepreciationName = case JDepreciationMethod when 0 then ''不计提折旧'' " _
                    & "                    when 1 then ''年限平均法'' when 2 then ''工作量法'' " _
                    & "                    when 3 then ''双倍余额递减法'' when 4 then ''年数总和法'' end,  " _
                    & "ds.JFixAssetOpenAmt,ds.JFixAssetCurrentInAmt, ds.JFixAssetCurrentOutAmt,   " _
                    & "ds.JFixAssetEndAmt,ds.JDeprecOpenAmt,ds.JDeprecCurrentInAmt,ds.JDeprecCurrentOutAmt ,   " _
                    & "ds.JDeprecEndAmt,JDepreciationAmt=isnull(dr.JDepreciationAmt,0.0),   " _
                    & "ds.JNetOpenAmt,ds.JNetEndAmt    " _
                    & "FROM         " _
                    & "(select JDepartmentID=#DS2.JDeptID,#DS2.JFixAssetID,  " _
                    & "    JFixAssetOpenAmt=isnull(sum(JFixAssetOpenAmt),0.0),  " _
                    & "    JFixAssetCurrentInAmt=isnull(sum(JFixAssetCurrentInAmt),0.0),  " _
                    & "    JFixAssetCurrentOutAmt=isnull(sum(JFixAssetCurrentOutAmt),0.0),  " _
                    & "    JFixAssetEndAmt = isnull(SUM(JFixAssetOpenAmt + JFixAssetCurrentInAmt - JFixAssetCurrentOutAmt),0.0),  " _
                    & "    JDeprecOpenAmt=isnull(sum(JDeprecOpenAmt),0.0),  " _
                    & "    JDeprecCurrentInAmt = isnull(SUM(JDeprecCurrentInAmt),0.0),    " _
                    & "    JDeprecCurrentOutAmt = isnull(SUM(JDeprecCurrentOutAmt),0.0),    " _
                    & "    JDeprecEndAmt = isnull(SUM(JDeprecOpenAmt + JDeprecCurrentInAmt - JDeprecCurrentOutAmt),0.0),  " _
                    & "    JNetOpenAmt = isnull(SUM(#DS2.JFixAssetOpenAmt - #DS2.JDeprecOpenAmt),0.0),    " _
                    & "    JNetEndAmt = isnull(SUM((#DS2.JFixAssetOpenAmt + #DS2.JFixAssetCurrentInAmt - #DS2.JFixAssetCurrentOutAmt)" _
                    & "                   - (#DS2.JDeprecOpenAmt + #DS2.JDeprecCurrentInAmt - #DS2.JDeprecCurrentOutAmt)),0.0)  " _
                    & "     " _
                    & "from #DS2  " _
                    & "      group by #DS2.JDeptID,#DS2.JFixAssetID) as ds   left outer join  " _
                    & "     " _
                    & "(select JFixID=JFixAssetID,SUM(JDepreciationAmt) as JDepreciationAmt  " _
                    & "      FROM  TDepreciation WHERE JYear*100+JMonth >=' + @BeginYM + ' AND JYear*100+JMonth <=' + @EndYM + '      " _
                    & " GROUP BY JFixAssetID        )  as dr on dr.JFixID=ds.JFixAssetID  " _
                    & "LEFT OUTER JOIN TFixAsset f ON  f.JID = ds.JFixAssetID   " _
                    & "LEFT OUTER JOIN TDepartment d ON d.JID = f.JDeptID   " _
                    & "LEFT OUTER JOIN TFixAssetClass TFAC ON  TFAC.JID = f.JFixClassID  " _
                    & "LEFT OUTER JOIN TFixAssetClass TAdd ON  TAdd.JID = f.JAddID  " _
                    & "LEFT OUTER JOIN TFixAssetClass TUseSate ON  TUseSate.JID = f.JUseStateID   " _
                    & "' + @Condition " _
                    & ") "
        PRunTransCmd(Str)


        ''收发明细表 因增加退货 修改视图
        Str = "alter view VAccForInOutType " _
        & "  as select TmpDeptInOutType.JDeptID, " _
        & "  JFunctionID=case TmpDeptInOutType.JInOutType when 1 then 301601 when 2 then 301602 end, " _
        & "  TmpDeptInOutType.JItemID,JItemCode=TmpDeptInOutType.JClassCode, " _
        & "  JItemName=TmpDeptInOutType.JClassName,JAccID=isnull(TmpAccForBillTrans.JAccID,0) " _
        & "  from    " _
        & "	(select distinct JDeptID=VDeptRelation.JIndieDeptID,TInOutType.JInOutType,JItemID=TInOutType.JID,   " _
        & "	TInOutType.JClassCode,TInOutType.JClassName    " _
        & "	from TInOutType,VDeptRelation  )    " _
        & "	as TmpDeptInOutType   " _
        & "	left outer join    " _
        & "	(select JDeptID,JItemID,JAccID   " _
        & "	from TAccForBillTrans where JFunctionID in (301601,301602))   " _
        & "	as TmpAccForBillTrans	 on TmpAccForBillTrans.JDeptID=TmpDeptInOutType.JDeptID  " _
        & "  and TmpAccForBillTrans.JItemID=TmpDeptInOutType.JItemID  "
        PRunTransCmd(Str)

        Str = "delete from tbodycol where jfunctionid=61803 and JFieldName='JApplyQty'"

        PRunTransCmd(Str)


        Str = "ALTER VIEW VStockAccGather " _
              & "AS " _
              & "SELECT TStockAccGather.JYear, " _
              & "       TStockAccGather.JMonth, " _
              & "       TStockAccGather.JDeptID, " _
              & "       JDeptCode = TDepartment.JClassCode, " _
              & "       JDeptName = TDepartment.JClassName, " _
              & "       TStockAccGather.JStockID, " _
              & "       JStockName = TStock.JClassname, " _
              & "       TGoods.JClassID, " _
              & "       TStockAccGather.JGoodsID, " _
              & "       TGoods.JGoodsCode, " _
              & "       TGoods.JGoodsName, " _
              & "       JColorName = ISNULL(TGoods.JGoodsAttribute,''), " _
              & "       TGoods.JModel, " _
              & "       TGoods.JUnit, " _
              & "       TGoods.JNoUse, " _
              & "       TStockAccGather.JOpenQty, " _
              & "       JOpenAmt = TStockAccGather.JOpenAmt, " _
              & "       JCurrentInQty = TStockAccGather.JCurrentInQty, " _
              & "       JCurrentInAmt = TStockAccGather.JCurrentInAmt, " _
              & "       JCurrentOutQty = TStockAccGather.JCurrentOutQty, " _
              & "       JCurrentOutAmt = TStockAccGather.JCurrentOutAmt, " _
              & "       JStockQty = TStockAccGather.JStockQty, " _
              & "       TStockAccGather.JStockPrice, " _
              & "       JStockAmt = TStockAccGather.JStockAmt " _
              & "FROM   ( " _
              & "           SELECT JYear, " _
              & "                  JMonth, " _
              & "                  JDeptID, " _
              & "                  JStockID, " _
              & "                  JGoodsID, " _
              & "                  JOpenQty, " _
              & "                  JOpenAmt, " _
              & "                  JCurrentInQty, " _
              & "                  JCurrentInAmt, " _
              & "                  JCurrentOutQty, " _
              & "                  JCurrentOutAmt, " _
              & "                  JStockQty, " _
              & "                  JStockPrice, " _
              & "                  JStockAmt " _
              & "           FROM   TStockAccHist " _
              & "           UNION ALL " _
              & "           SELECT * " _
              & "           FROM   VCurStockAcc " _
              & "       ) AS TStockAccGather " _
              & "       LEFT OUTER JOIN TGoods " _
              & "            ON  TGoods.JID = TStockAccGather.JGoodsID " _
              & "       LEFT OUTER JOIN (select * from TGoodsAuxAtt where JFunctionID = 30020)TGoodsAuxAtt " _
              & "            ON  TGoodsAuxAtt.JID = TGoods.JColorID " _
              & "       INNER JOIN TDepartment " _
              & "            ON  TStockAccGather.JDeptID = TDepartment.JID " _
              & "       INNER JOIN TStock " _
              & "            ON  TStockAccGather.JStockID = TStock.JID "
        PRunTransCmd(Str)

        Str = "ALTER PROC CStockDistributFor4578 " _
                     & "    @sMachineCode VARCHAR(100) = '1', " _
                     & "    @sDeptID VARCHAR(200) = '', " _
                     & "    @sStockID VARCHAR(200) = '', " _
                     & "    @sGoodsID VARCHAR(500) = '', " _
                     & "    @sFields VARCHAR(1000) = '', " _
                     & "    @sGroupByFields VARCHAR(1000) = '', " _
                     & "    @SeleCondition VARCHAR(1000) = '', " _
                     & "    @bSelect INT = 0, " _
                     & "    @sGoodsPrice VARCHAR(200) = '', " _
                     & "    @iNeedCostPrice INT = 1 " _
                     & "AS " _
                     & "SET NOCOUNT ON " _
                     & "DECLARE @sSQL         VARCHAR(3000) " _
                     & "DECLARE @sBuildTable  VARCHAR(200) " _
                     & "DECLARE @sFromTable   VARCHAR(200) " _
                     & "SET @sBuildTable = 'tmp' + @sMachineCode + 'DistributFor4578' " _
                     & "SET @sFromTable = 'tmp' + @sMachineCode + 'CoreGoodsStock' " _
                     & "SET @sSQL = 'if exists(select * from sysobjects where name =''' + @sBuildTable + ''') " _
                     & "drop table ' + @sBuildTable " _
                     & "EXEC (@sSQL) " _
                     & "EXEC CCoreGoodsStockCost @sMachineCode, " _
                     & "     @sDeptID, " _
                     & "     @sStockID, " _
                     & "     @sGoodsID, " _
                     & "     @sFromTable, " _
                     & "     @iNeedCostPrice " _
                     & "DECLARE @sPriceAmt VARCHAR(500) " _
                     & "SET @sPriceAmt = '' " _
                     & "IF @iNeedCostPrice = 1 " _
                     & "BEGIN " _
                     & "    SET @sPriceAmt = 'JStockPrice=case sum(' + @sFromTable + '.jstockqty) when 0 then 0 else round(sum(' + @sFromTable + " _
                     & "         '.jcostamt)/sum(' + @sFromTable + '.jstockqty),6) end, JStockAmt=sum(' + @sFromTable + '.jcostamt),' " _
                     & "END " _
                     & "SET @sSQL = 'select ' + @sFromTable + '.JDeptID,' + @sFromTable + '.JStockID,JStockName=TStock.JClassName,g.JClassID, ' + @sFromTable + " _
                     & "     '.JGoodsID,g.JGoodsCode,g.JBarCode,g.JGoodsName,JColorName = ISNULL(g.JGoodsAttribute,''''),g.JModel, g.JUnit" _
                     & ",JSupplierID=g.JSupClientID,g.JSupplyType,g.JSeasonID, g.JBrandID,g.JSex,g.JPlace,g.JAuxClassID1,g.JAuxClassID2,g.JUseAuxID, g.JNoUse, " _
                     & "JStockQty=sum(' + @sFromTable + '.jstockqty), ' + @sPriceAmt + " _
                     & "    'g.JPointSalePrice,JPointSaleAmt=round(sum(' + @sFromTable + '.JStockQty*g.JPointSalePrice),2) ' + @sGoodsPrice + " _
                     & "    ' into ' + @sBuildTable + " _
                     & "    ' from ' + @sFromTable + " _
                     & "    ' left outer join TGoods g on g.JID=' + @sFromTable + '.JGoodsID " _
                     & "      left outer join (select * from TGoodsAuxAtt where JFunctionID = 30020) TGoodsAuxAtt on g.JColorID = TGoodsAuxAtt.JID " _
                     & "left outer join TStock on TStock.JID=' + @sFromTable + '.JStockID " _
                     & "where ' + @sFromTable + '.JStockID <> 0 and g.JMainProductsMark not between 10 and 19 " _
                     & "group by ' + @sFromTable + '.JDeptID,' + @sFromTable + '.JStockID,TStock.JClassName, ' + @sFromTable + " _
                     & "     '.JGoodsID,g.JGoodsCode,g.JBarCode,g.JGoodsName,TGoodsAuxAtt.JClassName, g.JModel,g.JUnit,g.JSupClientID,g.JSupplyType,g.JSeasonID,ISNULL(g.JGoodsAttribute,''''), " _
                     & "g.JBrandID,g.JSex,g.JPlace,g.JAuxClassID1,g.JAuxClassID2,g.JUseAuxID, g.JNoUse,g.JClassID,g.JPointSalePrice' + @sGoodsPrice " _
                     & "EXEC (@sSQL) " _
                     & "IF @bSelect = 1 " _
                     & "    EXEC ( " _
                     & "             'select ' + @sFields + ' from ' + @sBuildTable + @SeleCondition + @sGroupByFields " _
                     & "         )  "
        PRunTransCmd(Str)


    End Sub
#End Region

End Class
