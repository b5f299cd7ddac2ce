' Upgrades an existing SQL Server database in place by sending hand-built T-SQL batches through
' PRunTransCmd: it adds columns, creates tables, views and stored procedures, and inserts layout
' rows into TBodycol, topbottom, tpagesetup, TUserFunc and TUserGroupFunc. Each Private Sub is a
' self-contained step; none calls another, so the order between them is set by the caller. Within
' a method the order matters. Columns are added before the statements that fill or index them. A
' view is dropped before it is recreated. VMemberConsumeBill must exist before the two views built
' on it. The DataSet helpers read and write whole tables for the rows that need binary data from
' embedded resources.
Imports System.IO

Partial Public Class AccountSet

#Region "2009年第2期更新"

    ''' <summary>
    ''' Adds a memo column to TIntegralRealizeBill, backfills it, and registers it as a display
    ''' column for function 61203. It also inserts two TCustomFieldsName rows.
    ''' </summary>
    Private Sub PAfterCreate2009_2_20090210()
        Dim sSql As String = ""
        '--更新脚本begin
        sSql = " if not exists (select name from syscolumns where name = 'JMemo'" & _
                " and id = (select id from sysobjects where name = 'TIntegralRealizeBill')) " & _
                "  alter table TIntegralRealizeBill add JMemo varchar(400) default '' "
        ' The syscolumns/sysobjects lookup makes the ALTER conditional, so rerunning the batch
        ' does not fail on an existing column.
        PRunTransCmd(sSql)

        ' Adding a nullable column with a DEFAULT leaves existing rows NULL in SQL Server, so this
        ' fills them explicitly; new rows get '' from the default.
        sSql = "update TIntegralRealizeBill set JMemo = '' where JMemo is null"
        PRunTransCmd(sSql)

        ' The guard checks JFunctionID and JSystemname, so a second run does not add another '备注'
        ' row. The VALUES list is positional and must match TBodycol's column order.
        sSql = " if not exists(select * from TBodycol where JFunctionID = 61203 and JSystemname = '备注') " & _
               " insert into TBodycol values(61203,80,'JMemo','备注','备注',35,1,1,1) "
        PRunTransCmd(sSql)

        ' Both INSERTs go in one batch separated only by whitespace, which T-SQL accepts as two
        ' statements.
        sSql = " insert into TCustomFieldsName values(12452,'JAuxClassID1','JAuxClassID11','颜色','颜色') " & _
               "  insert into TCustomFieldsName values(12451,'JAuxClassID2','JAuxClassID22','尺码','尺码')  "
        PRunTransCmd(sSql)

        '--更新脚本end

    End Sub

    ''' <summary>
    ''' For each listed function ID, appends four summary rows to topbottom after that function's
    ''' current highest jnamenumber. It then adds two TBodycol rows and a JSaleType column to
    ''' TShiftRecordGrid.
    ''' </summary>
    Private Sub PAfterCreate2009_2_20090220()
        Dim sSql As String = ""
        Dim iNumber As Integer
        Dim ds As DataSet
        '--更新脚本begin
        Dim sFunID() As String = {CStr(1101), CStr(1301), _
                                  CStr(1299), CStr(1302), _
                                  CStr(1201), CStr(1199), _
                                  CStr(1401), CStr(1402), _
                                  CStr(1404), CStr(1103), _
                                  CStr(1203), CStr(1303), _
                                  CStr(1102), CStr(1202), _
                                  CStr(1403), CStr(1104), _
                                  CStr(1204), CStr(1205)}

        '添加默认的头行尾
        ds = New DataSet


        ' The numbers stay strings because each one is concatenated straight into the SQL text
        ' below.
        For k As Integer = 0 To sFunID.Length - 1

            ' The counter is reset for every function ID, so numbering never carries over from the
            ' previous ID.
            iNumber = 0
            ' MAX over no matching rows still returns one row holding NULL, which the next check
            ' handles.
            ds = PSelectDSWithTransByCmd("Select max(jnamenumber) " & _
                                          " as jnamenumber from topbottom where jfunctionid=" & sFunID(k))

            ' Worked case: max 40 gives 50, 60, 70, 80 for the four rows; no rows (NULL) leaves 0
            ' and gives 10, 20, 30, 40.
            If ds.Tables(0).Rows.Count > 0 AndAlso Not IsDBNull(ds.Tables(0).Rows(0).Item("jnamenumber")) Then
                ' Assigns the numeric cell to an Integer through implicit conversion.
                iNumber = ds.Tables(0).Rows(0).Item("jnamenumber")
            End If
            ' The counter advances even when the guarded insert below is skipped, so a later
            ' missing row still gets a number above the max.
            iNumber = iNumber + 10
            ' Each row is guarded by its jsystemname, so rerunning adds only the rows that are
            ' missing.
            sSql = "if not exists(select * from topbottom where jfunctionid= " & sFunID(k) & _
                    " and jsystemname='正数数量') insert into topbottom values(" & _
                    sFunID(k) & "," & iNumber & ",'正数数量','正数数量:','20','135',0,0,'') "
            PRunTransCmd(sSql)

            iNumber = iNumber + 10
            sSql = "if not exists(select * from topbottom where jfunctionid=" & sFunID(k) & _
                   " and jsystemname='负数数量') insert into topbottom values(" & sFunID(k) & "," & iNumber & ",'负数数量','负数数量:','20','140',0,0,'') "
            PRunTransCmd(sSql)

            iNumber = iNumber + 10
            sSql = "if not exists(select * from topbottom where jfunctionid=" & sFunID(k) & _
                    " and jsystemname='正数金额') insert into topbottom values(" & sFunID(k) & "," & iNumber & ",'正数金额','正数金额:','20','145',0,0,'') "
            PRunTransCmd(sSql)

            iNumber = iNumber + 10
            sSql = "if not exists(select * from topbottom where jfunctionid=" & sFunID(k) & _
                   " and jsystemname='负数金额') insert into topbottom values(" & sFunID(k) & "," & iNumber & ",'负数金额','负数金额:','20','150',0,0,'') "
            PRunTransCmd(sSql)
        Next


        ' Two TBodycol rows for different function IDs (1509 and 61904), sent as one batch with no
        ' existence check.
        sSql = " insert into TBodycol values (1509,61,'JSaleTypeName','结算类型','结算类型',25,1,1,1) " & _
               " insert into TBodycol values (61904,11,'JSaleTypeName','收款类型','收款类型',25,1,1,1) "

        PRunTransCmd(sSql)


        ' Conditional ALTER, the same pattern as the JMemo column, so a rerun does not fail.
        sSql = "if not exists (select name from syscolumns where name = 'JSaleType' " & _
                       "and id = (select id from sysobjects where name = 'TShiftRecordGrid')) " & _
                       "alter table TShiftRecordGrid add JSaleType integer default 0"

        PRunTransCmd(sSql)


        ' Sets every row to 0, not only the NULLs that the ALTER's default leaves in existing
        ' rows.
        sSql = "update TShiftRecordGrid set JSaleType = 0"

        PRunTransCmd(sSql)
    End Sub

    ''' <summary>
    ''' Creates two tables and grants and lays out function 61754. It adds JCode and JExcel columns
    ''' to TUserReportBill, creates the CAccAccountGather procedure, and then stores two Excel
    ''' templates from embedded resources as new report rows.
    ''' </summary>
    Private Sub PAfterCreate2009_2_20090226()
        Dim sSql As String = ""
        '--更新脚本begin

        sSql = "CREATE TABLE TAutoAccBillDefine( " & _
            "  JID int IDENTITY(1,1),  " & _
            "  JBillType int DEFAULT 0 , " & _
            "JCode varchar(20) DEFAULT '',  " & _
            "  JExplain varchar(20) DEFAULT '',  " & _
            " JMemo varchar(80) default '', " & _
            " JAccID int default 0, " & _
            " JDCID int default 0, " & _
            " JAmtFormula varchar(300) default '', " & _
            " JQtyFormula varchar(300) default '', " & _
            " JFCFormula varchar(300) default '', " & _
            " JAuxDeptID int DEFAULT 0, " & _
            "  JAuxPersonID int DEFAULT 0, " & _
            "  JAuxSupClientID int DEFAULT 0, " & _
            "JAuxStockID int DEFAULT 0, " & _
            "  JAuxGoodsID int DEFAULT 0, " & _
            "  PRIMARY KEY(JID)" & _
            ") "
        ' JID is an IDENTITY primary key, so inserts must not supply it. Every other column
        ' defaults to 0 or ''.
        PRunTransCmd(sSql)

        sSql = "CREATE TABLE TAccBillDefineDept( " & _
            "  JID int IDENTITY(1,1),  " & _
            "  JCode varchar(20) DEFAULT '', " & _
            "  JDeptID int DEFAULT 0, " & _
            "  PRIMARY KEY(JID)" & _
            ") "
        PRunTransCmd(sSql)

        ' TUserFunc and TUserGroupFunc get matching rows, so both tables grant the same function
        ' IDs.
        sSql = "insert into tuserfunc values(1,30775,35010) insert into tuserfunc values(1,80128,35010) "
        PRunTransCmd(sSql)

        sSql = "insert into TUserGroupFunc values(1,30775,35010) insert into TUserGroupFunc values(1,80128,35010) "
        PRunTransCmd(sSql)

        ' Deleting first and inserting next leaves exactly the three rows below for 61754, however
        ' many existed before.
        sSql = "delete from tuserfunc where jfunctionid=61754 " & _
               "delete from tusergroupfunc where jfunctionid=61754"
        PRunTransCmd(sSql)

        sSql = "insert into tuserfunc values(1,61754,35050) insert into tuserfunc values(1,61754,35051) " & _
              " insert into tuserfunc values(1,61754,35060) " & _
              " insert into TUserGroupFunc values(1,61754,35050) " & _
              " insert into TUserGroupFunc values(1,61754,35051) " & _
              " insert into TUserGroupFunc values(1,61754,35060) " & _
              " "
        PRunTransCmd(sSql)

        ' Seven column rows ordered by the second value (10–90), plus the tpagesetup row, in one
        ' batch.
        sSql = "insert into tbodycol values (61754,10,'JAccCode','科目编码','',25,1,1,0) " & _
               "insert into tbodycol values (61754,20,'JAccName','科目名称','',30,1,1,0) " & _
               "insert into tbodycol values (61754,30,'JDCName','方向','',10,1,1,0) " & _
               "insert into tbodycol values (61754,60,'JDebitQty','本期借方数量','',20,1,1,0) " & _
               "insert into tbodycol values (61754,70,'JDebitAmt','本期借方金额','',25,1,1,0) " & _
               "insert into tbodycol values (61754,80,'JCreditQty','本期贷方数量','',20,1,1,0) " & _
               "insert into tbodycol values (61754,90,'JCreditAmt','本期贷方金额','',25,1,1,0) " & _
               "insert into tpagesetup values (61754,'A4',0,150,150,180,180)"
        PRunTransCmd(sSql)

        ' JCode must exist before the backfill, the unique index and the rows written at the end
        ' of this method.
        sSql = "alter table TUserReportBill add JCode varchar(20) default '' "
        PRunTransCmd(sSql)
        ' Every existing row gets 'A' plus its JID, for example JID 7 becomes 'A7'. Distinct JIDs
        ' give distinct codes, so the unique index below can be built.
        sSql = "update TUserReportBill set JCode ='A' +convert(varchar(10),JID) "
        PRunTransCmd(sSql)

        ' Building this index before the backfill would fail, because every existing row would
        ' share the same empty or NULL JCode. The sysindexes check makes creation conditional.
        sSql = "if not exists (select * from sysindexes where name = 'TUserReportBill_JCode') " & _
                " Create unique Index TUserReportBill_JCode on TUserReportBill (JCode) " & _
                " "
        PRunTransCmd(sSql)

        ' The image column holds the raw bytes of an .xls template and is filled at the end of
        ' this method.
        sSql = "alter table TUserReportBill add JExcel image "
        PRunTransCmd(sSql)

        ' The procedure builds its query in @sRunCmd and runs it with EXEC, because the two
        ' parameters are pasted in as SQL text. @sCurentMonthCon is appended inside the
        ' current-month subquery's WHERE, after an AND. @sMainQueryCon is appended after the final
        ' join and before GROUP BY, so it must be empty or a complete WHERE clause. Quotes inside
        ' the literal are doubled ('' ''借'' '') because the text sits inside a T-SQL string.
        sSql = "create proc CAccAccountGather " & _
        " (@sMainQueryCon varchar(300)='',@sCurentMonthCon varchar(300)='') as" & _
        " declare @sRunCmd varchar(4500)" & _
        " set @sRunCmd='select VGather.JYear,VGather.JMonth,VGather.JDeptID," & _
        "        " & vbTab & "TAccount.JClassID,VGather.JAccID,TAccount.JAccCode,TAccount.JAccName," & _
        "        " & vbTab & "TAccount.JDCID,JDCName=case TAccount.JDCID when 1 then ''借'' when -1 then ''贷'' end," & _
        "       " & vbTab & "JAuxDeptID,JAuxPersonID,JAuxSupClientID," & _
        "       " & vbTab & "JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5," & _
        "        " & vbTab & "JYearOpenQty=sum(VGather.JYearOpenQty), " & _
        "        JYearOpenAmt=sum(VGather.JYearOpenAmt)," & _
        "        " & vbTab & "JYearDebitQty=sum(VGather.JYearDebitQty)," & _
        "       " & vbTab & "JYearDebitAmt=sum(VGather.JYearDebitAmt)," & _
        "        " & vbTab & "JYearCreditQty=sum(VGather.JYearCreditQty)," & _
        "       " & vbTab & "JYearCreditAmt=sum(VGather.JYearCreditAmt)," & _
        "        " & vbTab & "JOpenQty=sum(VGather.JOpenQty)," & _
        "       " & vbTab & "JOpenAmt=sum(VGather.JOpenAmt)," & _
        "        " & vbTab & "JDebitQty=sum(VGather.JDebitQty)," & _
        "       " & vbTab & "JDebitAmt=sum(VGather.JDebitAmt)," & _
        "        " & vbTab & "JCreditQty=sum(VGather.JCreditQty)," & _
        "       " & vbTab & "JCreditAmt=sum(VGather.JCreditAmt)," & _
        "        " & vbTab & "JEndQty=sum(VGather.JEndQty)," & _
        "       " & vbTab & "JEndAmt=sum(VGather.JEndAmt), " & _
        "        JOpenDCID=case JDCID when 1 then " & _
        "                      case when sum(VGather.JOpenAmt)>0 then 1 when  sum(VGather.JOpenAmt)<0 then -1 else 0 end" & _
        "                    when -1 then " & _
        "                       case when sum(VGather.JOpenAmt)>0 then -1 when  sum(VGather.JOpenAmt)<0 then 1 else 0 end" & _
        "                    end, " & _
        "        JEndDCID=case JDCID when 1 then " & _
        "                      case when sum(VGather.JEndAmt)>0 then 1 when  sum(VGather.JEndAmt)<0 then -1 else 0 end" & _
        "                    when -1 then " & _
        "                       case when sum(VGather.JEndAmt)>0 then -1 when  sum(VGather.JEndAmt)<0 then 1 else 0 end" & _
        "                    end " & _
        "   from " & _
        " ( " & _
        "  select JYear,JMonth,JDeptID," & _
        "        " & vbTab & "JAccID, " & _
        "    " & vbTab & "JAuxDeptID,JAuxPersonID,JAuxSupClientID," & _
        "       " & vbTab & "JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5, JAuxiliatyID," & _
        "       " & vbTab & "JYearOpenQty,JYearOpenAmt,JYearDebitQty,JYearDebitAmt,JYearCreditQty," & _
        "       " & vbTab & "JYearCreditAmt,JOpenQty,JOpenAmt,JDebitQty,JDebitAmt,JCreditQty," & _
        "       " & vbTab & "JCreditAmt,JEndQty,JEndAmt" & _
        "     from " & vbTab & "TAccountAccHist " & _
        "   union all " & _
        "   select JYear,JMonth,JDeptID,JAccID,JAuxDeptID,JAuxPersonID,JAuxSupClientID," & _
        "   " & vbTab & "JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5," & _
        "   " & vbTab & "JAuxiliatyID,JYearOpenQty,JYearOpenAmt,JYearDebitQty,JYearDebitAmt," & _
        "   " & vbTab & "JYearCreditQty,JYearCreditAmt,JOpenQty,JOpenAmt," & _
        "        " & vbTab & "JDebitQty=0.0,JDebitAmt=0.0,JCreditQty=0.0,JCreditAmt=0.0," & _
        "   " & vbTab & "JEndQty=JOpenQty,JEndAmt=JOpenAmt" & _
        "         from " & vbTab & "TAccountAcc   " & _
        "    union all " & _
        "        select JYear=year(JBillDate),JMonth=month(JBillDate),JDeptID,JAccID," & _
        "   " & vbTab & "JAuxDeptID,JAuxPersonID,JAuxSupClientID," & _
        "   " & vbTab & "JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5," & _
        "        " & vbTab & "JAuxiliatyID=0,JYearOpenQty=0.0,JYearOpenAmt=0.0,JYearDebitQty=JDebitQty," & _
        "   " & vbTab & "JYearDebitAmt=JDebitAmt,JYearCreditQty=JCreditQty,JYearCreditAmt=JCreditAmt," & _
        "   " & vbTab & "JOpenQty=0.0,JOpenAmt=0.0,JDebitQty,JDebitAmt,JCreditQty,JCreditAmt," & _
        "        " & vbTab & "JEndQty=case JDCID when 1 then JDebitQty-JCreditQty when -1 then JCreditQty-JDebitQty end," & _
        "   " & vbTab & "JEndAmt=case JDCID when 1 then JDebitAmt-JCreditAmt when -1 then JCreditAmt-JDebitAmt end" & _
        "         from " & vbTab & _
        "        (select TAccBill.JDeptID,JBillDate,TAccGrid.*,TAccount.JDCID  from TAccBill" & _
        "              left outer join TAccGrid on TAccGrid.JBillID=TAccBill.JID  " & _
        "              left outer join TAccount on TAccGrid.JAccID=TAccount.JID " & _
        "          where " & vbTab & "year(TAccBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  and  " & _
        "              " & vbTab & "month(TAccBill.JBillDate)=(select JPara from TFinancePara where JID=41010) and  " & _
        "              " & vbTab & "TAccBill.JUseID>=0'+ @sCurentMonthCon +')  " & _
        " as aa " & _
        " ) as VGather left outer join TAccount on TAccount.JID=VGather.JAccID   " & _
        " '+ @sMainQueryCon+ '" & _
        " group by VGather.JYear,VGather.JMonth,VGather.JDeptID," & _
        "   TAccount.JClassID, VGather.JAccID,TAccount.JAccCode,  " & _
        " TAccount.JAccName,TAccount.JDCID,  " & _
        " JAuxDeptID,JAuxPersonID,JAuxSupClientID,  " & _
        " JAuxStockID, JAuxGoodsID, JAux1, JAux2, JAux3, JAux4, JAux5  " & _
        "order by jyear,jmonth,VGather.jdeptid,jacccode'" & _
        " exec(@sRunCmd) "
        ' The union combines three sources: history rows as stored, and opening rows from
        ' TAccountAcc with zero movement and end equal to opening. The third source is the current
        ' month's bills, whose year and month come from TFinancePara and whose end is signed by
        ' the account side. For example, JDCID 1 with debit 300 and credit 100 gives end 200, and
        ' JDCID -1 gives -200. JOpenDCID and JEndDCID flip the sign for side -1: a positive open
        ' sum of 500 gives 1 for side 1 and -1 for side -1, and a zero sum gives 0.
        PRunTransCmd(sSql)

        '默认不带样式更名为传统样式
        sSql = "update tuserreportbill set JMemo='传统样式'"
        ' Relabels every existing report row. It runs before the two Excel rows are added, so
        ' their own JMemo values are not overwritten.
        PRunTransCmd(sSql)

        Dim ds As DataSet
        Dim dr1 As DataRow, dr2 As DataRow
        ' Loads all of tuserreportbill (empty condition), so the new rows are added to a table
        ' that already has the JCode and JExcel columns.
        ds = PSelectDSWithTrans("tuserreportbill", "")
        '加载excel插值
        Dim myStream As Stream
        Dim myReader As BinaryReader
        Dim myImage() As Byte

        ' The name is namespace plus file name of an embedded resource. GetManifestResourceStream
        ' returns Nothing when no resource matches, and constructing the BinaryReader then throws.
        myStream = Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("DataAccess.AccReport1.xls")
        myReader = New BinaryReader(myStream)

        ' Reads the whole resource into memory in one call. Length is cast to Integer, which
        ' limits it to about 2 GB.
        myImage = myReader.ReadBytes(CInt(myStream.Length))
        myStream.Close()
        myReader.Close()

        ' JCode 'B1' and 'B2' cannot clash with the 'A'-prefixed codes given to existing rows, so
        ' the unique index accepts them.
        dr1 = ds.Tables(0).NewRow
        dr1.Item("JDeptID") = 0
        dr1.Item("JReportName") = "资产负债表(excel)"
        dr1.Item("JMemo") = "Excel样式(预置)"
        dr1.Item("JCode") = "B1"
        dr1.Item("JExcel") = myImage
        ds.Tables(0).Rows.Add(dr1)

        ' The variables are cleared and reloaded for the second template.
        myImage = Nothing
        myReader = Nothing
        myStream = Nothing


        ' The second template goes through the same steps as the first, differing only in resource
        ' name, report name and code.
        myStream = Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("DataAccess.AccReport2.xls")
        myReader = New BinaryReader(myStream)

        myImage = myReader.ReadBytes(CInt(myStream.Length))
        myStream.Close()
        myReader.Close()

        dr2 = ds.Tables(0).NewRow
        dr2.Item("JDeptID") = 0
        dr2.Item("JReportName") = "损益表(excel)"
        dr2.Item("JMemo") = "Excel样式(预置)"
        dr2.Item("JCode") = "B2"
        dr2.Item("JExcel") = myImage
        ds.Tables(0).Rows.Add(dr2)


        ' Writes the two added rows back to tuserreportbill. Until this call, the rows exist only
        ' in the DataSet.
        PUpDateTableByTrans(ds, "tuserreportbill", "*", "")


        ' Three guarded inserts for 61104, numbered 110–130, each keyed on JFieldName, so
        ' rerunning adds only the missing fields.
        sSql = " if not exists(select JFieldName from TBodycol where JFunctionid = 61104 and JFieldName ='JPointSalePrice') " & _
               " insert into TBodycol values(61104,110,'JPointSalePrice','零售价','',20,1,1,0) " & _
               " if not exists(select JFieldName from TBodycol where JFunctionid = 61104 and JFieldName ='JBarCode') " & _
               " insert into TBodycol values(61104,120,'JBarCode','条形码','',30,1,1,0) " & _
               " if not exists(select JFieldName from TBodycol where JFunctionid = 61104 and JFieldName ='JDeptPrice') " & _
               " insert into TBodycol values(61104,130,'JDeptPrice','机构价格','',20,1,1,0) "

        PRunTransCmd(sSql)
    End Sub

    ''' <summary>
    ''' Adds a purchase-price column row for 61104. It then creates the CPClientBillAnalyse
    ''' procedure and registers layout, page setup and grant rows for function 61920.
    ''' </summary>
    Private Sub PAfterCreate2009_2_20090306()
        Dim sSql As String = ""
        ' Order 140 follows the 110–130 rows added for 61104 in the previous step.
        sSql = "if not exists( select JFieldName from TBodycol where JFunctionid = 61104 and JFieldName ='JPurchPrice') " & _
               "insert into  TBodycol values(61104,140,'JPurchPrice','采购单价','',20,1,1,0) "
        PRunTransCmd(sSql)

        ' The outer EXEC builds #tmp and runs @sRetCmd in the same batch. A temporary table
        ' created inside EXEC is dropped when that EXEC ends, so the analysis query must share its
        ' scope. #tmp unions current and history POS bills, with each bill's grid quantity summed
        ' per JBillID, then joins stock and department. @sConditioin is appended after those
        ' joins, so it must be empty or a valid trailing clause.
        sSql = "create proc CPClientBillAnalyse(@sConditioin varchar(1000)='')" & _
                " as " & _
                " set nocount on " & _
                " declare @sRetCmd varchar(1000) set @sRetCmd='declare @dBillAmt decimal(18,6)" & _
                " declare @iBillCount integer" & _
                " declare @dBillPrice decimal(18,6)" & _
                " declare @dAvgPrice decimal(18,6)" & _
                " select @dBillAmt=isnull(sum(JBillAmt),0), @dBillPrice=isnull(sum(JGridQty),0),@iBillCount=count(*) from #tmp" & _
                " set @dAvgPrice=case @dBillPrice when 0 then " & _
                " 0 else " & _
                " round(@dBillAmt/@dBillPrice,4) end" & _
                " select #tmp.JID,#tmp.JDeptName,#tmp.JBillDate, " & _
                "       #tmp.JBillAmt, " & _
                "        JBillAmtPercent=case @dBillAmt when 0 then 0 else round(cast(#tmp.JBillAmt/@dBillAmt as decimal(6,5)),4) end ," & _
                "        JBillQty=1," & _
                "        JBillQtyPercent=case @iBillCount when 0 then 0 else round(cast( 1.0/@iBillCount as decimal(6,5)),4) end," & _
                "        JAvgPrice=@dAvgPrice" & _
                " from #tmp  order by #tmp.JDeptName,#tmp.JBillDate " & _
                "'" & _
                " exec ( 'select tmp.JID,JDeptName=TDepartment.JClassName,tmp.JBillDate,JDeptID=TDepartment.JID, " & _
                "       tmp.JInputrID,tmp.JMachineID,tmp.JBillAmt,tmp.JGridQty" & _
                " into #tmp " & _
                " from ( " & _
                "select TPosBill.JID,TPosBill.JBillDate, " & _
                "        JStockID,TPosBill.JInputrID, " & _
                "        TPosBill.JMachineID," & _
                "        TPosBill.JBillAmt,TPosGrid.JGridQty " & _
                " from TPosBill left outer join  (select JBillID,sum(JGridQty)as JGridQty from TPosGrid group by JBillID) as TPosGrid on TPosGrid.JBillID=TPosBill.JID" & _
                " union all " & _
                " select  JID=TPosBillHist.JBillID,TPosBillHist.JBillDate, " & _
                "        JStockID,TPosBillHist.JInputrID, " & _
                "        TPosBillHist.JMachineID," & _
                "        TPosBillHist.JBillAmt,TPosGridHist.JGridQty " & _
                " from TPosBillHist left outer join  (select JBillID,sum(JGridQty)as JGridQty from TPosGridHist group by JBillID) as TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID" & _
                " ) as tmp  " & _
                " left outer join TStock on TStock.JID=tmp.JStockID" & _
                " left outer join TDepartment on TDepartment.JID=TStock.JDeptID '+@sConditioin" & _
                " +@sRetCmd" & _
                " ) "
        ' @sRetCmd totals the amounts, the summed grid quantity (held in @dBillPrice) and the
        ' count. Example: bills of 200 and 300 with total quantity 10 give amount shares 0.4 and
        ' 0.6, quantity share 0.5 each and JAvgPrice 50. Each zero total yields 0 instead of
        ' dividing. The decimal(6,5) casts hold values below 10.
        PRunTransCmd(sSql)

        ' Seven display columns, ordered 10–70, for the rows the procedure returns, plus a
        ' tpagesetup row for 61920.
        sSql = "insert into tbodycol values(61920,10,'JBillDate','单据日期','',30,1,1,1) " & _
               "insert into tbodycol values(61920,20,'JDeptName','机构名称','',50,1,1,1) " & _
               "insert into tbodycol values(61920,30,'JBillAmt','单据金额','',40,1,1,1) " & _
               "insert into tbodycol values(61920,40,'JBillAmtPercent','金额占比','',30,1,1,1) " & _
               "insert into tbodycol values(61920,50,'JBillQty','单据数量','',30,1,1,1) " & _
               "insert into tbodycol values(61920,60,'JBillQtyPercent','数量占比','',30,1,1,1) " & _
               "insert into tbodycol values(61920,70,'JAvgPrice','平均单价','',30,1,1,1) " & _
               "insert into tpagesetup values(61920,'A4',0,150,150,200,200) "
        PRunTransCmd(sSql)

        sSql = "insert into tusergroupfunc values(1,61920,35050) " & _
               "insert into tusergroupfunc values(1,61920,35051) " & _
               "insert into tusergroupfunc values(1,61920,35060) " & _
               "insert into tuserfunc values(1,61920,35050) " & _
               "insert into tuserfunc values(1,61920,35051) " & _
               "insert into tuserfunc values(1,61920,35060) "
        ' The same three IDs are granted through TUserGroupFunc and TUserFunc, matching the
        ' pattern used for 61754.
        PRunTransCmd(sSql)
    End Sub

    ''' <summary>
    ''' Adds four cost columns for function 61307, each guarded on JFieldName so a rerun inserts
    ''' only what is missing.
    ''' </summary>
    Private Sub PAfterCreate2009_2_20090309()
        Dim sSql As String = ""
        sSql = " if not exists(select * from tbodycol where jfunctionid=61307 and jfieldname='JCostPrice') insert into TBodyCol values(61307,60,'JCostPrice','成本价','',20,1,1,0) " & _
               " if not exists(select * from tbodycol where jfunctionid=61307 and jfieldname='JBillCostAmt') insert into TBodyCol values(61307,70,'JBillCostAmt','销售成本','',20,1,1,0) " & _
               " if not exists(select * from tbodycol where jfunctionid=61307 and jfieldname='JCarryOutCostAmt') insert into TBodyCol values(61307,80,'JCarryOutCostAmt','完成成本','',20,1,1,0) " & _
               "  if not exists(select * from tbodycol where jfunctionid=61307 and jfieldname='JBalanceCostAmt') insert into TBodyCol values(61307,90,'JBalanceCostAmt','未完成成本','',20,1,1,0) "
        PRunTransCmd(sSql)
    End Sub

    ''' <summary>
    ''' Adds card and consumption columns to TSaveCard and TMemberConsumeBill and zeroes them. It
    ''' then recreates VMemberConsumeBill and VSaveCardSaleList, creates two summary views and
    ''' registers function 61983.
    ''' </summary>
    Private Sub PAfterCreate2009_2_20090310()
        Dim sSql As String = ""
        ' decimal with no precision is decimal(18,0) in SQL Server, so the two quantity columns hold
        ' whole numbers only.
        sSql = " if not exists(select name from syscolumns where name = 'JConsumeCount' and id =(select id from sysobjects where name = 'TSaveCard')) " & _
               " alter table TSaveCard add JConsumeCount integer default 0 " & _
               " if not exists(select name from syscolumns where name = 'JCurrentInQty' and id =(select id from sysobjects where name = 'TSaveCard')) " & _
               " alter table TSaveCard add JCurrentInQty decimal default 0 " & _
               " if not exists(select name from syscolumns where name = 'JCustomAmt' and id =(select id from sysobjects where name = 'TSaveCard')) " & _
               " alter table TSaveCard add JCustomAmt decimal(18,6) default 0 " & _
               " if not exists(select name from syscolumns where name = 'JEndQty' and id =(select id from sysobjects where name = 'TSaveCard')) " & _
               " alter table TSaveCard add JEndQty decimal default 0 "
        ' Each ALTER has its own existence check, so on a partly upgraded table only the missing
        ' columns are added.
        PRunTransCmd(sSql)

        ' These UPDATEs run as a separate command from the ALTERs. SQL Server resolves column
        ' names when it compiles a batch, so naming a not-yet-added column in the same batch would
        ' fail. Each column is set to 0 in every row, not only in the NULL ones.
        sSql = " update TSaveCard set JConsumeCount = 0  " & _
               " update TSaveCard set JCurrentInQty=0 " & _
               " update TSaveCard set JCustomAmt=0 " & _
               " update TSaveCard set JEndQty=0 "
        PRunTransCmd(sSql)

        sSql = " if not exists(select name from syscolumns where name ='JCardType' and id =(select id from sysobjects where name ='TMemberConsumeBill')) " & _
               " alter table TMemberConsumeBill add JCardType integer default 0 " & _
               " if not exists(select name from syscolumns where name ='JPayType' and id = (select id from sysobjects where name = 'TMemberConsumeBill')) " & _
               " alter table TMemberConsumeBill add JPayType integer default 0 " & _
               " if not exists(select name from syscolumns where name ='JConsumeQty' and id = (select id from sysobjects where name = 'TMemberConsumeBill')) " & _
               " alter table TMemberConsumeBill add JConsumeQty decimal default 0 "
        ' The same guarded-ALTER pattern as TSaveCard. JCardType is what the views below filter
        ' on: 0 for member cards, 1 for stored-value cards.
        PRunTransCmd(sSql)

        sSql = " update TMemberConsumeBill set JPayType = 0 " & _
               " update TMemberConsumeBill set JCardType = 0 " & _
               " update TMemberConsumeBill set JConsumeQty = 0 "
        ' Zeroing JCardType places every existing bill in the member-card view (JCardType = 0).
        PRunTransCmd(sSql)

        Dim ds As DataSet
        ' Checks sysobjects by name and drops the view if present, because CREATE VIEW fails when
        ' the view already exists.
        ds = PSelectDSWithTrans("sysobjects", " where name = 'VMemberConsumeBill'")
        If ds.Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VMemberConsumeBill"
            PRunTransCmd(sSql)
        End If

        ' CREATE VIEW must be the only statement in its batch, which is why it gets its own
        ' command. b.* means columns added above appear in the view only because it is recreated
        ' after the ALTERs.
        sSql = " create view VMemberConsumeBill " & _
                "           as " & _
                "           SELECT b.*,u.JUserName,d.JClassName as JDeptName " & _
                "           FROM TMemberConsumeBill b LEFT OUTER JOIN " & _
                "           TUser u ON u.JID = b.JInputrID " & _
                "           left outer join TDepartment d on " & _
                "           b.JDeptID = d.JID "
        PRunTransCmd(sSql)

        ' Built on VMemberConsumeBill, so it must follow the previous step. Keeps JCardType 0
        ' rows, sums integral, amounts and quantity per department, card, operator and date, and
        ' labels the card name as a constant.
        sSql = " create view VMemConsumeDesc        " & _
                "            as      " & _
                "               select top 1000 v.JDeptID,d.JClassName as JDeptName,v.JBillType,v.JCustomID, " & _
                "               m.JEmpCode,m.JEmpName,v.JUserName,v.JBillDate, " & _
                "               sum(v.JIntegral) as JIntegral,sum(v.JCountAmt) as JCountAmt, " & _
                "               sum(v.JConsumeAmt) as JConsumeAmt ,v.JinputrID,v.JCardType, " & _
                "               sum(v.JConsumeQty) as JConsumeQty , " & _
                "               JCardName = '会员卡' " & _
                "               from VMemberConsumeBill v  " & _
                "               left outer join TDepartment d on v.JDeptID = d.JID " & _
                "               left outer join TMemberCard m on v.JCustomID = m.JID " & _
                "               where v.JCardType = 0 " & _
                "               group by v.JDeptID,JClassName,v.JBillType,v.JCustomID,v.JinputrID,v.JCardType,m.JEmpCode,m.JEmpName, " & _
                "               v.JUserName,v.JBillDate "
        PRunTransCmd(sSql)

        ' Mirrors the previous view for JCardType 1, joining TSaveCard instead. It aliases the
        ' card code and name as JEmpCode and JEmpName, so both views expose the same column names.
        sSql = " create view VSaveConsumeDesc    " & _
                "                as            " & _
                "                   select top 1000 v.JDeptID,d.JClassName as JDeptName,v.JBillType,v.JCustomID, " & _
                "                   s.JSaveCardCode as JEmpCode,s.JSaveCardName as JEmpName,v.JUserName, " & _
                "                   sum(v.JIntegral) as JIntegral,sum(v.JCountAmt) as JCountAmt , " & _
                "                   sum(v.JConsumeAmt) as JConsumeAmt ,v.JinputrID,v.JCardType, " & _
                "                   sum(v.JConsumeQty) as JConsumeQty , " & _
                "                   JCardName = '储值卡',v.JBillDate " & _
                "                   from VMemberConsumeBill v  " & _
                "                   left outer join TDepartment d on v.JDeptID = d.JID " & _
                "                   left outer join TSaveCard s on v.JCustomID = s.JID " & _
                "                   where v.JCardType = 1 " & _
                "                   group by v.JDeptID,JClassName,v.JBillType,v.JCustomID,v.JinputrID,v.JCardType,s.JSaveCardCode,s.JSaveCardName, " & _
                "                   v.JUserName,v.JBillDate "
        PRunTransCmd(sSql)

        sSql = " insert into TUserFunc values(1,31205,35010) " & _
               " insert into TUserGroupFunc values(1,31205,35010) "
        PRunTransCmd(sSql)

        ' Grants function 61983 and defines its columns. The field names match the columns both
        ' summary views expose.
        sSql = " insert into TUserFunc values(1,61983,35060) " & _
               " insert into TUserGroupFunc values(1,61983,35060) " & _
               " insert into TBodyCol values(61983,10,'JCardName','卡类型','卡类型',20,1,1,1) " & _
               " insert into TBodyCol values(61983,20,'JDeptName','机构','机构',30,1,1,1) " & _
               " insert into TBodyCol values(61983,30,'JEmpCode','会员编号','会员编号',20,1,1,1) " & _
               " insert into TBodyCol values(61983,40,'JEmpName','会员姓名','会员姓名',20,1,1,1) " & _
               " insert into TBodyCol values(61983,50,'JUserName','操作员','操作员',20,1,1,1) " & _
               " insert into TBodyCol values(61983,60,'JIntegral','积分','积分',20,1,1,1) " & _
               " insert into TBodyCol values(61983,70,'JConsumeAmt','消费金额','消费金额',20,1,1,1) " & _
               " insert into TBodyCol values(61983,80,'JConsumeQty','消费积分','消费积分',20,1,1,1) "
        PRunTransCmd(sSql)

        ' Same drop-if-present step as VMemberConsumeBill, so the CREATE below can succeed on a
        ' rerun.
        ds = PSelectDSWithTrans("sysobjects", " where name = 'VSaveCardSaleList'")
        If ds.Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VSaveCardSaleList"
            PRunTransCmd(sSql)
        End If

        ' The view unions four sources. The first two are current and history POS collections with
        ' a card ID above 0; their CASE on JMarkID takes code and name from TSaveCard for 1, from
        ' TMemberCard for 5, and '' otherwise. The INNER JOIN to TDepartment drops collections
        ' whose stock has no department. The other two are consumption bills: member cards
        ' (JCardType 0, JFillID 1) are tagged JMarkID 5, and stored-value cards (JCardType 1) are
        ' tagged 1. Those rows get JSequenceID 0 and a settlement row matched by name.
        sSql = " create view VSaveCardSaleList  " & _
                "                  as    " & _
                "                  SELECT tpossettlement.JClassCode, tpossettlement.JClassName, TPosBill.JBillDate, " & _
                "                   TPosBill.JSequenceID, TStock.JDeptID, JDeptCode = TDepartment.JClassCode, " & _
                "                   JDeptName = TDepartment.JClassName, TPosCollectGrid.JSaveCardID, " & _
                "                   JSaveCardCode = CASE TPossettlement.JMarkID WHEN 1 THEN TSaveCard.JSaveCardCode" & _
                "                  WHEN 5 THEN TMemberCard.JEmpCode ELSE '' END, " & _
                "                   JSaveCardName = CASE TPossettlement.JMarkID WHEN 1 THEN TSaveCard.JSaveCardName" & _
                "                  WHEN 5 THEN TMemberCard.JEmpName ELSE '' END, TPosCollectGrid.JCollectAmt, " & _
                "                   TPossettlement.JMarkID" & _
                "                  FROM TPosCollectGrid LEFT OUTER JOIN" & _
                "                  TPosBill ON TPosBill.JID = TPosCollectGrid.JBillID LEFT OUTER JOIN" & _
                "                  TSaveCard ON TSaveCard.JID = TPosCollectGrid.JSaveCardID LEFT OUTER JOIN" & _
                "                  TMemberCard ON " & _
                "                  TMemberCard.JID = TPosCollectGrid.JSaveCardID LEFT OUTER JOIN" & _
                "                  TStock ON TStock.JID = TPosBill.JStockID LEFT OUTER JOIN" & _
                "                  TPossettlement ON TPossettlement.JID = TPosCollectGrid.JSettlementID INNER JOIN" & _
                "                  TDepartment ON TStock.JDeptID = TDepartment.JID" & _
                "                  WHERE TPosCollectGrid.JSaveCardID > 0 " & _
                " UNION ALL" & _
                "                  SELECT tpossettlement.JClassCode, tpossettlement.JClassName, TPosBillHist.JBillDate, " & _
                "                   TPosBillHist.JSequenceID, TStock.JDeptID, JDeptCode = TDepartment.JClassCode, " & _
                "                   JDeptName = TDepartment.JClassName, TPosCollectGridHist.JSaveCardID, " & _
                "                   JSaveCardCode = CASE TPossettlement.JMarkID WHEN 1 THEN TSaveCard.JSaveCardCode" & _
                "                  WHEN 5 THEN TMemberCard.JEmpCode ELSE '' END, " & _
                "                   JSaveCardName = CASE TPossettlement.JMarkID WHEN 1 THEN TSaveCard.JSaveCardName" & _
                "                  WHEN 5 THEN TMemberCard.JEmpName ELSE '' END, " & _
                "                   TPosCollectGridHist.JCollectAmt, TPossettlement.JMarkID" & _
                "                  FROM TPosCollectGridHist LEFT OUTER JOIN" & _
                "                  TPosBillHist ON TPosBillHist.JBillID = TPosCollectGridHist.JBillID LEFT OUTER JOIN" & _
                "                  TSaveCard ON TSaveCard.JID = TPosCollectGridHist.JSaveCardID LEFT OUTER JOIN" & _
                "                  TMemberCard ON " & _
                "                  TMemberCard.JID = TPosCollectGridHist.JSaveCardID LEFT OUTER JOIN" & _
                "                  TStock ON TStock.JID = TPosBillHist.JStockID LEFT OUTER JOIN" & _
                "                  TPossettlement ON " & _
                "                   TPossettlement.JID = TPosCollectGridHist.JSettlementID INNER JOIN" & _
                "                  TDepartment ON TStock.JDeptID = TDepartment.JID" & _
                "                  WHERE TPosCollectGridHist.JSaveCardID > 0 " & _
                " UNION ALL " & _
                "                  SELECT P.JClassCode,P.JClassName,B.JBillDate,JSequenceID = 0,B.JDeptID,D.JClassCode, " & _
                "                  D.JClassName,B.JCustomID as JSaveCardID,S.JEmpCode as JSaveCardCode, " & _
                "                  S.JEmpName as JSaveCardName,JConsumeAmt as JCollectAmt,JMarkID = 5 " & _
                "                  from TMemberConsumeBill B left outer join TPossettlement P on P.JClassName = '会员卡' " & _
                "                  left outer join TDepartment D on B.JDeptID = D.JID left outer join " & _
                "                  TMemberCard S on B.JCustomID = S.JID " & _
                "                  where B.JCardType=0 and S.JFillID = 1 " & _
                " UNION ALL " & _
                "                 SELECT P.JClassCode,P.JClassName,B.JBillDate,JSequenceID = 0,B.JDeptID,D.JClassCode, " & _
                "                 D.JClassName,B.JCustomID as JSaveCardID,S.JSaveCardCode,S.JSaveCardName, " & _
                "                 JConsumeAmt as JCollectAmt,JMarkID = 1 " & _
                "                 from TMemberConsumeBill B left outer join TPossettlement P on P.JClassName = '储值卡' " & _
                "                 left outer join TDepartment D on B.JDeptID = D.JID left outer join " & _
                "                  TSaveCard S on B.JCustomID = S.JID " & _
                "                 where B.JCardType=1 "
        PRunTransCmd(sSql)
    End Sub
#End Region
End Class
