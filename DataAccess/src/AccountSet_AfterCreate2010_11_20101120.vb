Imports System.Data.SqlClient

Partial Public Class AccountSet

    ''' <summary>
    ''' Applies one batch of database schema and data changes by passing a fixed sequence of T-SQL
    ''' statements, one at a time, to PRunTransCmd. It adds and back-fills two integer columns,
    ''' redefines the VSupClient view and the CMemberCardAccHist procedure, creates the
    ''' TGoodsRelation table and its VGoodsRelation view, adds four function rows to tuserfunc and
    ''' tusergroupfunc, and rebuilds TAccGroupGrid. The order matters: the ALTER statements need the
    ''' view and procedure to exist already, VGoodsRelation needs TGoodsRelation created just before
    ''' it, and TAccGroupGrid needs TAccGroupBill for its foreign key. Only the TAccGroupGrid drop
    ''' is guarded by an existence check, so on SQL Server the other CREATE and ADD statements fail
    ''' if their object already exists.
    ''' </summary>
    Private Sub PAfterCreate2010_11_20101120()
        Dim sSql As String = ""

        ' On SQL Server, adding a nullable column with a DEFAULT leaves existing rows NULL unless
        ' WITH VALUES is given, because the default applies only to later inserts.
        sSql = "alter table TStockIOBill add JHandleID2 int default 0"
        PRunTransCmd(sSql)

        ' Back-fills the rows that existed before the column was added; rows inserted afterwards
        ' get 0 from the default.
        sSql = "update TStockIOBill set JHandleID2=0"
        PRunTransCmd(sSql)

        ' Each lookup name comes from a CASE that returns an empty string when the id is 0, so a
        ' client with no class, area or handler shows '' rather than a joined name. All joins are
        ' LEFT OUTER, so every TSupClient row appears. JPropertiesName is blank when JFunctionID
        ' is 30800 and is otherwise one of two fixed labels chosen by whether JPropertiesID is 0.
        ' JUseState is blank when JNoUse is 0 and a fixed label otherwise.
        sSql = " ALTER VIEW VSupClient AS      " & _
           vbTab & "   SELECT TSupClient.JID,     " & _
           vbTab & "          TSupClient.JSupClientCode,     " & _
           vbTab & "          TSupClient.JSupClientName,     " & _
           vbTab & "          TSupClient.JPYCode,     " & _
           vbTab & "          TSupClient.JTele,     " & _
           vbTab & "          TSupClient.JAddress,     " & _
           vbTab & "          TSupClient.JClassID,  " & _
           vbTab & "           " & _
           vbTab & "          JClassName = CASE TSupClient.JClassID     " & _
           vbTab & "                            WHEN 0 THEN ''     " & _
           vbTab & "                            ELSE TBasicsort.JClassName     " & _
           vbTab & "                       END,  " & _
           vbTab & "                          " & _
           vbTab & "          TSupClient.JDeptID,     " & _
           vbTab & "          JDeptName = CASE TSupplyDept.JSupplyID     " & _
           vbTab & "                           WHEN 0 THEN ''     " & _
           vbTab & "                           ELSE TDepartment.JClassName     " & _
           vbTab & "                      END,     " & _
           vbTab & "          TSupClient.JFunctionID,     " & _
           vbTab & "          TSupClient.JSimpName,     " & _
           vbTab & "          TSupClient.JArtPerson,     " & _
           vbTab & "          TSupClient.JPostCode,   " & _
           vbTab & "          TSupClient.JMobileNumber, " & _
           vbTab & "          TSupClient.JContact,     " & _
           vbTab & "          TSupClient.JFax,     " & _
           vbTab & "          TSupClient.JEmail,     " & _
           vbTab & "          TSupClient.JWebSite,     " & _
           vbTab & "          TSupClient.JStartDaten,     " & _
           vbTab & "          TSupClient.JBank,     " & _
           vbTab & "          TSupClient.JTaxCode,     " & _
           vbTab & "          TSupClient.JAreaID,   " & _
           vbTab & "            " & _
           vbTab & "          JAreaName = CASE  TSupClient.JAreaID     " & _
           vbTab & "   " & StrDup(7, vbTab) & "WHEN 0 THEN ''     " & _
           vbTab & "   " & StrDup(7, vbTab) & "ELSE tb.JClassName " & _
           vbTab & "   " & StrDup(7, vbTab) & "END , " & _
           vbTab & "   " & StrDup(7, vbTab) & " " & _
           vbTab & "          TSupClient.JMemo,     " & _
           vbTab & "          TSupClient.JBankAccount,     " & _
           vbTab & "          TSupClient.JNoUse,     " & _
           vbTab & "          TSupClient.JToAddress,     " & _
           vbTab & "          TSupClient.JTranStation,     " & _
           vbTab & "          TSupClient.JPropertiesID,     " & _
           vbTab & "          TSupClient.JHandleID,     " & _
           vbTab & "          JEmpName = CASE  TSupClient.JHandleID     " & _
           vbTab & "   " & StrDup(7, vbTab) & "WHEN 0 THEN ''     " & _
           vbTab & "   " & StrDup(7, vbTab) & "ELSE TEmployee.JEmpName     " & _
           vbTab & "   " & StrDup(7, vbTab) & "END ,     " & _
           vbTab & "          TSupClient.JDefaultDisc,     " & _
           vbTab & "          JPropertiesName = CASE TSupClient.JFunctionID     " & _
           vbTab & "                                 WHEN 30800 THEN ''     " & _
           vbTab & "                                 ELSE CASE TSupClient.JPropertiesID     " & _
           vbTab & "                                           WHEN 0 THEN '一般客户'     " & _
           vbTab & "                                           ELSE '货运公司'     " & _
           vbTab & "                                      END     " & _
           vbTab & "                            END,     " & _
           vbTab & "          JUseState = CASE TSupClient.JNoUse     " & _
           vbTab & "                           WHEN 0 THEN ''     " & _
           vbTab & "                           ELSE '停用'     " & _
           vbTab & "                      END     " & _
           vbTab & "   FROM   TSupClient     " & _
           vbTab & "          LEFT OUTER JOIN TBasicsort     " & _
           vbTab & "               ON  TSupClient.JClassID = TBasicsort.JID" & vbTab & "          " & _
           vbTab & "          LEFT OUTER JOIN (SELECT * FROM   TSupplyDept      " & _
           vbTab & "                           WHERE  jid IN (SELECT MIN(jid) AS JID FROM   TSupplyDept GROUP BY jsupplyid)     " & _
           vbTab & "               ) AS TSupplyDept     " & _
           vbTab & "               ON  TSupplyDept.JSupplyID = TSupClient.JID     " & _
           vbTab & "          LEFT OUTER JOIN TDepartment     " & _
           vbTab & "               ON  TSupplyDept.JDeptID = TDepartment.JID        " & _
           vbTab & "          LEFT outer join TEmployee     " & _
           vbTab & "                ON TSupClient.JHandleID = TEmployee .JID   " & _
           vbTab & "          LEFT OUTER JOIN TBasicSort AS tb " & _
           vbTab & "               ON TSupClient.JAreaID = tb.JID "
        ' The TSupplyDept derived table keeps only the row with the smallest JID for each
        ' JSupplyID, so a client with several department rows still yields a single view row, and
        ' the department name comes from that row alone. TBasicSort is joined twice, once for the
        ' class and once under the alias tb for the area, because the two ids point at different
        ' rows of the same table.
        PRunTransCmd(sSql)

        ' Same add-then-back-fill pair as for TStockIOBill, which gives every existing TMetier row
        ' a JUseType of 0.
        sSql = "ALTER TABLE TMetier ADD JUseType INT DEFAULT 0 "
        PRunTransCmd(sSql)

        sSql = "UPDATE TMetier SET JUseType = 0 "
        PRunTransCmd(sSql)

        ' Working tables are named after @MachineCode: a session table #tmp<code> and a persistent
        ' tempdb.dbo.temp<code>. The persistent table is dropped first if it exists, so repeated
        ' runs from one machine start clean. When @bSubGroup is 0, @sOtherGroupFields stays empty;
        ' any other value adds JYear,JMonth to the inserted, selected and grouped columns. A
        ' non-empty @CardID is spliced in after 'JMemberCardID in', so it must already be a
        ' parenthesized list such as (3,7).
        sSql = "alter PROC CMemberCardAccHist(@MachineCode varchar(100),@BeginYM VARCHAR(20),               @EndYM VARCHAR(20),@CardID VARCHAR(8000)='',@sSelectFields VARCHAR(8000)='*',        @bPrintOut INT =1,@bSubGroup VARCHAR(20) =1)              AS               DECLARE @TmpName VARCHAR(100)              DECLARE @TmpName2 VARCHAR(100)              DECLARE @sql VARCHAR(8000)              DECLARE @Cardsql VARCHAR(8000)              DECLARE @Fields VARCHAR(8000)              DECLARE @CurrYM VARCHAR(20)        DECLARE @sOtherGroupFields VARCHAR(20)              SET @TmpName='#tmp'+ @MachineCode              SET @TmpName2='tempdb.dbo.temp'+ @MachineCode         IF @bSubGroup=0          SET @sOtherGroupFields=''        ELSE         " & vbTab & _
               "SET @sOtherGroupFields=',JYear,JMonth'        exec('IF EXISTS(SELECT * FROM tempdb.dbo.sysobjects WHERE NAME =''temp'+@MachineCode+''') drop table ' + @TmpName2 )              SET @Fields=' " & _
               "JMemberCardID,JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty,              JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JConsumeCount,JYearFillAmt,JOpenFillAmt,JInFillAmt,              JOutFillAmt,JEndFillAmt,JOpenTimes,JCurrentInTimes,JCurrentOutTimes,JEndTimes '              SET @Cardsql =''              IF @CardID <>''              SET @Cardsql=' and JMemberCardID in '+ @CardID              set @CurrYM=(SELECT JPara FROM TSystemPara  WHERE JID=41006 )*100+(SELECT JPara FROM TSystemPara  WHERE JID=41007)              SET @sql =              'Select top 0 * INTO '+ @TmpName + ' from TMemberCardAcc               if ' +@BeginYM + '>=' +@CurrYM +'              BEGIN                 " & vbTab & _
               "Insert into '+ @TmpName +'(JMemberCardID'+@sOtherGroupFields +',JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty,              JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JConsumeCount) exec CMembercardIntegralBalance @BalanceType=0,              @sFields=''JMemberCardID'+@sOtherGroupFields +',JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty,JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JConsumeCount'',              @CardID='''+ @CardID +''',@iGroupby='+@bSubGroup+'              " & _
               "Insert into ' + @TmpName +'(JMemberCardID'+@sOtherGroupFields +',JYearFillAmt,JOpenFillAmt,JInFillAmt,              JOutFillAmt,JEndFillAmt) exec CMembercardFillBalance @BalanceType=0,@CardID='''+ @CardID +''' ,@iGroupby ='+@bSubGroup+'             END                ELSE IF '+@EndYM +'<'+ @CurrYM +'                    " & _
               "Insert into ' + @TmpName + ' Select '+@Fields+@sOtherGroupFields +' from TMemberCardAccHist Where JYear*100+JMonth >= '+@BeginYM +'and JYear*100+JMonth <= '+@EndYM +@Cardsql +'              else                  BEGIN               " & _
               "Insert into ' + @TmpName +'(JMemberCardID'+@sOtherGroupFields +',JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty,              JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JConsumeCount) exec CMembercardIntegralBalance @BalanceType=0,              @sFields=''JMemberCardID'+@sOtherGroupFields +',JYearCustomAmt,JCustomAmt,JYearInQty,JYearOutQty,JOpenQty,JCurrentInQty,JCurrentOutQty,JEndQty,JConsumeCount'',              @CardID='''+ @CardID +''',@iGroupby='+@bSubGroup+'                     " & _
               "Insert into ' + @TmpName +'(JMemberCardID'+@sOtherGroupFields +',JYearFillAmt,JOpenFillAmt,JInFillAmt,              JOutFillAmt,JEndFillAmt) exec CMembercardFillBalance @BalanceType=0,@CardID='''+ @CardID +''' ,@iGroupby ='+@bSubGroup+'                      " & _
               "Insert into ' + @TmpName +' Select '+@Fields + @sOtherGroupFields +' from TMemberCardAccHist Where JYear*100+JMonth >='+ @BeginYM +' and JYear*100+JMonth <=' + @EndYM +@Cardsql +'" & vbTab & vbTab & _
               "                END               SELECT '+@sSelectFields+' into '+@TmpName2 +' from               " & _
               "(Select JMemberCardID,JCardCode=isnull(m.JEmpCode,''''),JCardName=isnull(m.JEmpName,''''),              JCardClassID,JCardClassName=isnull(c.JClassName,''''),JDeptCode=isnull(d.JClassCode,''''),JDeptName=isnull(d.JClassName,'''')             '+@sOtherGroupFields +',JYearCustomAmt=isnull(sum(a.JYearCustomAmt),0),JCustomAmt=isnull(sum(a.JCustomAmt),0),              JYearInQty=isnull(sum(a.JYearInQty),0),JYearOutQty=isnull(sum(a.JYearOutQty),0),              JOpenQty=isnull(sum(a.JOpenQty),0),JCurrentInQty=isnull(sum(a.JCurrentInQty),0),JCurrentOutQty=isnull(sum(a.JCurrentOutQty),0),              JEndQty=isnull(sum(a.JEndQty),0),JConsumeCount=isnull(sum(a.JConsumeCount),0),              JYearFillAmt=isnull(sum(a.JYearFillAmt),0),JOpenFillAmt=isnull(sum(a.JOpenFillAmt),0),JInFillAmt=isnull(sum(a.JInFillAmt),0),              JOutFillAmt=isn" & _
               "ull(sum(a.JOutFillAmt),0),JEndFillAmt=isnull(sum(a.JEndFillAmt),0),              JOpenTimes=isnull(SUM(a.JOpenTimes),0),              JCurrentInTimes=isnull(SUM(a.JCurrentInTimes),0),JCurrentOutTimes=isnull(SUM(a.JCurrentOutTimes),0),JEndTimes=isnull(SUM(a.JEndTimes),0)               FROM '+@TmpName + ' a               left outer Join TMemberCard m on m.JID =a.JMemberCardID              left outer Join TMemberCardClass c on c.JID =m.JCardClassID              left outer Join TDepartment d on d.JID =m.JDeptID              Group By JMemberCardID,m.JEmpCode,m.JEmpName,J" & _
               "CardClassID,c.JClassName,d.JClassCode,d.JClassName            '+@sOtherGroupFields +'              ) b  order by JCardCode'           exec (@sql)             if @bPrintOut =1            EXEC('select * from '+@TmpName2)     "
        ' @CurrYM is the first system parameter times 100 plus the second, the same form as
        ' JYear*100+JMonth; for example, 2010 and 11 give 201011. A range starting at or after
        ' @CurrYM reads only the balance procedures. A range ending before it reads only
        ' TMemberCardAccHist. A range spanning it, such as 201009 to 201012, reads both. The rows
        ' are then summed per card, named from the card, class and department tables, and stored
        ' in the tempdb table, which is also returned when @bPrintOut is 1. The literals are
        ' joined with no separator, as in isn|ull, so an edit at a join must keep both halves.
        PRunTransCmd(sSql)

        ' JGoodsID and JGroup are NOT NULL with default 0, so inserts that omit them still
        ' succeed. No unique key is declared on JGoodsID, so one goods id may appear in several
        ' rows.
        sSql = "CREATE TABLE TGoodsRelation(  JID int IDENTITY(1,1),JGoodsID int DEFAULT 0 not null,JGroup int  DEFAULT 0 not null,PRIMARY KEY(JID))"
        PRunTransCmd(sSql)

        ' Each of the four function codes under 30909 is written for id 1 to both tuserfunc and
        ' tusergroupfunc. The VALUES lists have no column names, so they rely on each table's
        ' column count and order.
        sSql = "insert into tuserfunc values(1,30909,35010) insert into tusergroupfunc values(1,30909,35010) " & _
               "insert into tuserfunc values(1,30909,35020) insert into tusergroupfunc values(1,30909,35020)" & _
               "insert into tuserfunc values(1,30909,35060) insert into tusergroupfunc values(1,30909,35060)" & _
               "insert into tuserfunc values(1,30909,35030) insert into tusergroupfunc values(1,30909,35030)"
        PRunTransCmd(sSql)

        ' The LEFT OUTER joins keep a relation row even when its goods or goods class is missing,
        ' and the name columns then come back NULL. The unqualified JGoodsCode, JGoodsName and
        ' JClassName resolve only while no other joined table has a column with the same name.
        sSql = "CREATE VIEW VGoodsRelation AS SELECT TGoodsRelation.JID,TGoodsRelation.JGoodsID,JGoodsCode,JGoodsName,JClassName,TGoodsRelation.JGroup FROM TGoodsRelation LEFT OUTER JOIN  TGoods ON TGoodsRelation.JGoodsID= TGoods.JID LEFT OUTER JOIN  TBasicSort ON TGoods.JClassID=TBasicSort.JID"
        PRunTransCmd(sSql)

        ' CREATE TABLE fails on an existing table, so any earlier TAccGroupGrid is looked up in
        ' sysobjects and dropped first, which discards its rows. The test counts the rows in the
        ' first table of the returned DataSet, so any object with that name triggers the drop.
        If PSelectDSWithTrans("sysobjects", " where name = 'TAccGroupGrid'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop table TAccGroupGrid"
            PRunTransCmd(sSql)
        End If
        ' JBillID references TAccGroupBill with ON DELETE CASCADE, so TAccGroupBill must exist
        ' before this runs, and deleting a bill deletes its grid lines. Amounts keep four decimal
        ' places and quantities keep six.
        sSql = "CREATE TABLE TAccGroupGrid(" & _
                "         JID int IDENTITY(1,1)," & _
                "         JMemo varchar(80) DEFAULT ''," & _
                "          JBillID int  REFERENCES TAccGroupBill(JID) ON DELETE CASCADE," & _
                "        JAccID int DEFAULT 0," & _
                "         JDebitAmt decimal(18,4) DEFAULT 0," & _
                "         JDebitQty decimal(18,6) DEFAULT 0," & _
                "         JCreditAmt decimal(18,4) DEFAULT 0," & _
                "         JCreditQty decimal(18,6) DEFAULT 0," & _
                "         JSettlementID int DEFAULT 0," & _
                "         JSheetNumber varchar(50) DEFAULT ''," & _
                "         JSettlementDate smalldatetime," & _
                "         JAuxDeptID int DEFAULT 0," & _
                "         JAuxPersonID int DEFAULT 0," & _
                "       JAuxSupClientID int DEFAULT 0, " & _
                vbTab & " JAuxStockID int default 0, " & _
                vbTab & " JAuxGoodsID int default 0 , " & _
                vbTab & " JAux1 int default 0 , " & _
                vbTab & " JAux2 int default 0 , " & _
                vbTab & " JAux3 int default 0 , " & _
                vbTab & " JAux4 int default 0 , " & _
                vbTab & " JAux5 int default 0 ," & _
                "      JUseID int default 0," & _
                "       PRIMARY KEY(JID))   "
        PRunTransCmd(sSql)


    End Sub
End Class
