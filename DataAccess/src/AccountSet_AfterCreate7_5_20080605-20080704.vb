' Database upgrade steps for the AccountSet class, each a private method that sends T-SQL to the
' database through the class helpers PRunTransCmd, PSelectDSWithTrans and PUpDateTableByTrans.
' Most steps check sysobjects, syscolumns or an existing row before creating or inserting, so
' those parts can run again without repeating their effect. Other steps run UPDATE statements
' unconditionally on every call. Permission grants go through PInsUserFuncValue and
' PInsUserGroupFuncValue, which take the class-level arrays iArr1, iArr2 and iArr3; each step
' reassigns those arrays right before each call.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Text.RegularExpressions
Imports PlatformManagement
Imports SystemShare
Imports System.Runtime.InteropServices
Partial Public Class AccountSet

    Private Sub PAfterCreate7_5_20080605()
        Dim VSqlStr As String = ""

        Dim DsIsExist As Boolean
        ' DsIsExist is True when sysobjects has no object named TPrintStyle, so the table is
        ' created only when it is missing.
        DsIsExist = PSelectDSWithTrans("sysobjects", " where name = 'TPrintStyle'").Tables(0).Rows.Count = 0
        If DsIsExist Then
            VSqlStr = "CREATE TABLE TPrintStyle(JID int IDENTITY(1,1), JFunctionID int DEFAULT 0 , " + _
            "JField varchar(600)  DEFAULT '', JFormatName varchar(100) default '',JPrintFormat image , PRIMARY KEY(JID))"
            PRunTransCmd(VSqlStr)
        End If

        ' The print template is read from the application's startup folder; when the file is
        ' absent, no print-style row is added.
        If System.IO.File.Exists(Application.StartupPath & "\HTKY.fr3") Then

            '打印样式表
            Dim ds As DataSet = PSelectDSWithTrans("TPrintStyle", " * ", "")

            Dim myFile As New System.IO.FileStream(Application.StartupPath & "\HTKY.fr3", IO.FileMode.Open, IO.FileAccess.Read)
            ' CInt of the stream length throws OverflowException for a file larger than
            ' Integer.MaxValue bytes, and ReadBytes reads the whole file in one call.
            Dim num As Integer = CInt(myFile.Length)
            Dim br As New IO.BinaryReader(myFile)
            '读取二进制文件内容
            Dim bite() As Byte = br.ReadBytes(num)

            br.Close()
            myFile.Close()

            ' The table is renamed to TPrintStyle before it is handed back to PUpDateTableByTrans
            ' under that same name.
            ds.Tables(0).TableName = "TPrintStyle"
            Dim Dr As System.Data.DataRow = ds.Tables(0).NewRow

            Dr("JFunctionID") = 1201
            ' Two bracketed groups of semicolon-separated field names, with 13 in the first group
            ' and 9 in the second; the suffixes 1 and 2 tie each field to its group.
            Dr("JField") = "[寄件人;始发地;省1;市1;县(区)1;地址1;单位1;电话1;手机1;年1;月1;日1;时1][收件人;目的地;省2;市2;县(区)2;地址2;单位2;电话2;手机2]"
            Dr("JFormatName") = "汇通快递单"
            Dr("JPrintFormat") = bite
            ' No check for an existing row is made, so each run with the file present adds another
            ' TPrintStyle row for function 1201.
            ds.Tables(0).Rows.Add(Dr)
            PUpDateTableByTrans(ds, "TPrintStyle", " * ", "")
        End If


        ' Only the 1403 row is tested, but all three inserts sit in one BEGIN…END block, so the
        ' rows for 1403, 1407 and 1408 go in together or not at all; each VALUES list fills
        ' tbodycol's columns by position.
        VSqlStr = "if not exists(select * from tbodycol where JFunctionID=1403 and JFieldName='JPointSaleStockAmt')" & _
                  " begin insert into tbodycol values(1403,48,'JPointSaleStockAmt','零售金额','零售金额',20,0,1,7)  " & _
                  " insert into tbodycol values(1407,80,'JPointSaleAmt','零售金额','零售金额',20,0,1,7)  " & _
                  " insert into tbodycol values(1408,90,'JPointSaleAmt','盈亏金额','盈亏金额',20,0,1,7)    end "
        PRunTransCmd(VSqlStr)

        VSqlStr = "if not exists(select * from syscolumns where name='JPointSalePrice' and id=(select id from sysobjects where name ='TInventTableGrid'))alter table TInventTableGrid add JPointSalePrice decimal(18,6) default 0"
        PRunTransCmd(VSqlStr)
        ' In SQL Server, adding a nullable column with a DEFAULT leaves existing rows NULL, so
        ' this fills them with 0; it runs on every call and so also resets any stored prices to 0.
        VSqlStr = "update TInventTableGrid set JPointSalePrice=0"
        PRunTransCmd(VSqlStr)
        VSqlStr = "if exists(select * from tbodycol where jfunctionid=1408 and JFieldName='JPointSalePrice') " & _
                " update tbodycol  set JIsDisp=1,JNameNumber=80 where jfunctionid=1408 and JFieldName='JPointSalePrice' "
        PRunTransCmd(VSqlStr)

        ' Here DsIsExist is True when the view already exists, and the view is dropped so the
        ' CREATE VIEW below can succeed.
        DsIsExist = PSelectDSWithTrans("sysobjects", " where name = 'VInventBatchCompare'").Tables(0).Rows.Count > 0
        If DsIsExist = True Then
            VSqlStr = " Drop View VInventBatchCompare"
            PRunTransCmd(VSqlStr)
        End If
        ' The view pairs book stock (bill type 1403, TBookBill) with counted stock (bill type
        ' 1407, TFirmBill, grouped with summed quantity and MAX price) by full outer join on bill,
        ' goods, both auxiliary attributes, batch and expiry. Because the join uses "=", a NULL in
        ' any of those keys leaves the two sides unmatched as separate rows. The difference is
        ' counted minus book, and the price prefers the book side. For example, book 10, counted 7
        ' and price 2.5 give JOverOrShortQty -3 and JPointSaleAmt -7.5.
        VSqlStr = "create view VInventBatchCompare as" & _
           "            SELECT ISNULL(TBookBill.JID, TFirmBill.JUseID) AS JBillID, ISNULL(TBookBill.JGoodsID," & _
           "                  TFirmBill.JGoodsID) AS JGoodsID, TGoods.JGoodsCode," & _
           "                  TGoods.JGoodsName, TGoods.JModel, TGoods.JUnit," & _
           "                 JBrandName = isnull(TBrand.JClassName,'')," & _
           "                 TGoods.JBarCode, ISNULL(TBookBill.JAuxAttID1, TFirmBill.JAuxAttID1)" & _
           "                  AS JAuxAttID1, ISNULL(TGoodsAuxAtt1.JClassCode, '') AS JAuxAttCode1," & _
           "                  ISNULL(TGoodsAuxAtt1.JClassName, '') AS JAuxAttName1," & _
           "                  ISNULL(TGoodsAuxAtt2.JClassCode, '') AS JAuxAttCode2," & _
           "                  ISNULL(TGoodsAuxAtt2.JClassName, '') AS JAuxAttName2," & _
           "                  ISNULL(TBookBill.JAuxAttID2, TFirmBill.JAuxAttID2) AS JAuxAttID2," & _
           "                  TGoods.JQualityPeriod, ISNULL(TBookBill.JBatchCode, TFirmBill.JBatchCode)" & _
           "                  AS JBatchCode, ISNULL(TBookBill.JExpirationDaten, TFirmBill.JExpirationDaten)" & _
           "                  AS JExpirationDaten, ISNULL(TBookBill.JStockQty, 0) AS JStockQty," & _
           "                  ISNULL(TFirmBill.JGridQty, 0) AS JGridQty, ISNULL(TFirmBill.JGridQty, 0)" & _
           "                  - ISNULL(TBookBill.JStockQty, 0) AS JOverOrShortQty ," & _
           "                JPointSalePrice=isnull(TBookBill.JPointSalePrice,TFirmBill.jPointSalePrice)," & _
           "               JPointSaleAmt=isnull(TBookBill.JPointSalePrice,TFirmBill.jPointSalePrice)*" & _
           "              (ISNULL(TFirmBill.JGridQty, 0)- ISNULL(TBookBill.JStockQty, 0))" & _
           "         FROM (SELECT TInventTableBill.JID, TInventTableGrid.JGoodsID," & _
           "                          TInventTableGrid.JAuxAttID1, TInventTableGrid.JAuxAttID2," & _
           "                          TInventTableGrid.JBatchCode, TInventTableGrid.JExpirationDaten," & _
           "                          TInventTableGrid.JStockQty,TInventTableGrid.JPointSalePrice" & _
           "                   FROM TInventTableBill            LEFT OUTER JOIN TInventTableGrid ON TInventTableGrid.JBillID = TInventTableBill.JID" & _
           "                   WHERE TInventTableBill.JBillType = 1403 AND TInventTableBill.JUseID >= 0)" & _
           "                  TBookBill FULL OUTER JOIN" & _
           "                     (SELECT TInventTableBill.JUseID, TInventTableGrid.JGoodsID," & _
           "                           TInventTableGrid.JAuxAttID1, TInventTableGrid.JAuxAttID2," & _
           "                           TInventTableGrid.JBatchCode, TInventTableGrid.JExpirationDaten," & _
           "                           JGridQty = SUM(TInventTableGrid.JGridQty)," & _
           "                        max(TInventTableGrid.JPointSalePrice) as JPointSalePrice" & _
           "                  FROM TInventTableBill            LEFT OUTER JOIN TInventTableGrid ON TInventTableGrid.JBillID = TInventTableBill.JID" & _
           "                    WHERE TInventTableBill.JBillType = 1407 AND" & _
           "                           TInventTableBill.JUseID > 0" & _
           "                    GROUP BY TInventTableBill.JUseID, TInventTableGrid.JGoodsID," & _
           "                           TInventTableGrid.JAuxAttID1, TInventTableGrid.JAuxAttID2," & _
           "                           TInventTableGrid.JBatchCode, TInventTableGrid.JExpirationDaten)" & _
           "                  TFirmBill ON TFirmBill.JUseID = TBookBill.JID AND" & _
           "                  TFirmBill.JGoodsID = TBookBill.JGoodsID AND" & _
           "                  TFirmBill.JAuxAttID1 = TBookBill.JAuxAttID1 AND" & _
           "                  TFirmBill.JAuxAttID2 = TBookBill.JAuxAttID2 AND" & _
           "                  TFirmBill.JBatchCode = TBookBill.JBatchCode AND" & _
           "                  TFirmBill.JExpirationDaten = TBookBill.JExpirationDaten" & _
           "            LEFT OUTER JOIN TGoods ON TGoods.JID = ISNULL(TBookBill.JGoodsID, TFirmBill.JGoodsID)" & _
           "            LEFT OUTER JOIN TGoodsAuxAtt TGoodsAuxAtt1 ON TGoodsAuxAtt1.JID = ISNULL(TBookBill.JAuxAttID1, TFirmBill.JAuxAttID1)" & _
           "            LEFT OUTER JOIN TGoodsAuxAtt TGoodsAuxAtt2 ON TGoodsAuxAtt2.JID = ISNULL(TBookBill.JAuxAttID2, TFirmBill.JAuxAttID2)" & _
           "            LEFT OUTER JOIN TBrand ON TGoods.JBrandID = TBrand.JID  "
        PRunTransCmd(VSqlStr)

    End Sub

    Private Sub PAfterCreate7_5_20080620()
        Dim VSqlStr As String = ""

        ' The three arrays are parallel: element i of iArr1, iArr2 and iArr3 together form one
        ' entry, so they must stay the same length.
        iArr1 = {1}
        iArr2 = {1001}
        iArr3 = {35010}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        iArr1 = {1, 2}
        iArr2 = {1001, 1001}
        iArr3 = {35010, 35010}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)


        ' The ALTER runs on every call and sets JToAddress to varchar(200) whatever its current
        ' size.
        VSqlStr = "alter table TSupClient alter column JToAddress varchar(200)"
        PRunTransCmd(VSqlStr)
    End Sub

    Private Sub PAfterCreate7_5_20080703()
        Dim vSql As String = ""

        ' dsTemp holds one row per distinct department, and dsTempPara holds the whole tdeptpara
        ' table, so each department/parameter pair is checked in memory rather than with a query
        ' per pair.
        Dim dsTemp As DataSet = PSelectDSWithTrans("tdeptpara", " JDeptID ", " group by JDeptID")
        Dim dsTempPara As DataSet = PSelectDSWithTrans("tdeptpara", " * ", "")
        If dsTemp IsNot Nothing Then
            If dsTemp.Tables.Count > 0 Then
                If dsTemp.Tables(0).Rows.Count > 0 Then
                    Dim Rows() As DataRow
                    Dim ParaID As Integer
                    For Each dr As DataRow In dsTemp.Tables(0).Rows
                        ' 22 parameter IDs, 7029 through 7050 inclusive, are checked for every
                        ' department.
                        For ParaID = 7029 To 7050
                            ' The filter is built by concatenating the raw JDeptID value, so it
                            ' works as a numeric comparison.
                            Rows = dsTempPara.Tables(0).Select("JDeptID =" & dr.Item("JDeptID") & " and JParaID =" & ParaID)
                            If Rows.Length = 0 Then
                                ' Missing pairs are batched into one SQL string; for department 3
                                ' missing parameter 7031, the text appended is "insert into
                                ' tdeptpara values(3,7031,'',0) ".
                                vSql = vSql & "insert into tdeptpara values(" & dr.Item("JDeptID") & "," & ParaID & ",'" & "'" & ",0) "
                            End If
                        Next
                    Next
                    ' All of the batched inserts go to the database in a single PRunTransCmd call
                    ' after both loops finish.
                    PRunTransCmd(vSql)
                End If
            End If
        End If

        ' The same seven values from iArr3 are granted for function 30701, then for 30901, first
        ' to user 1 and then to groups 1 and 2.
        iArr1 = {1, 1, 1, 1, 1, 1, 1}
        iArr2 = {30701, 30701, 30701, 30701, 30701, 30701, 30701}
        iArr3 = {35010, 35020, 35030, 35040, 35050, 35051, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        iArr1 = {1, 1, 1, 1, 1, 1, 1}
        iArr2 = {30901, 30901, 30901, 30901, 30901, 30901, 30901}
        iArr3 = {35010, 35020, 35030, 35040, 35050, 35051, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)

        iArr1 = {1, 1, 1, 1, 1, 1, 1}
        iArr2 = {30701, 30701, 30701, 30701, 30701, 30701, 30701}
        iArr3 = {35010, 35020, 35030, 35040, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)


        iArr1 = {1, 1, 1, 1, 1, 1, 1}
        iArr2 = {30901, 30901, 30901, 30901, 30901, 30901, 30901}
        iArr3 = {35010, 35020, 35030, 35040, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        iArr1 = {2, 2, 2, 2, 2, 2, 2}
        iArr2 = {30701, 30701, 30701, 30701, 30701, 30701, 30701}
        iArr3 = {35010, 35020, 35030, 35040, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        iArr1 = {2, 2, 2, 2, 2, 2, 2}
        iArr2 = {30901, 30901, 30901, 30901, 30901, 30901, 30901}
        iArr3 = {35010, 35020, 35030, 35040, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)


        iArr1 = {1, 1, 1}
        iArr2 = {61325, 61325, 61325}
        iArr3 = {35050, 35051, 35060}
        PInsUserFuncValue(iArr1, iArr2, iArr3)


        ' Here groups 1 and 2 are packed into one call, three entries each, so each pair of values
        ' from iArr2 and iArr3 appears once per group.
        iArr1 = {1, 1, 1, 2, 2, 2}
        iArr2 = {61325, 61325, 61325, 61325, 61325, 61325}
        iArr3 = {35050, 35051, 35060, 35050, 35051, 35060}
        PInsUserGroupFuncValue(iArr1, iArr2, iArr3)

        ' The page setup for report 61325 is inserted only when none exists; the values fill
        ' TPageSetup's columns by position.
        vSql = "if not exists(select * from TPageSetup where JReportID=61325) insert into TPageSetup values(61325,'A4',0,150,150,200,200) "
        PRunTransCmd(vSql)
        ' The guard tests only column 1, so if that row exists none of the six columns are added,
        ' even when some of them are missing.
        vSql = "if not exists(select * from TBodyCol where JFunctionID=61325 and JNameNumber=1) " & _
        "Begin " & _
        "insert into TBodyCol values(61325,1,'JGoodsCode','货品编码','',25,1,1,0) " & _
        "insert into TBodyCol values(61325,2,'JGoodsName','货品名称','',25,1,1,0) " & _
        "insert into TBodyCol values(61325,3,'JModel','规格','',25,1,1,0) " & _
        "insert into TBodyCol values(61325,4,'JUnit','单位','',25,1,1,0) " & _
        "insert into TBodyCol values(61325,5,'JSaleQty','数量','',25,1,1,0) " & _
        "insert into TBodyCol values(61325,6,'JSaleAmt','金额','',25,1,1,0) " & _
        "end  "
        PRunTransCmd(vSql)

    End Sub

    Private Sub PAfterCreate7_5_20080704()
        Dim vSql As String = Nothing

        ' The column is added only when TPrintStyle exists and does not already have JStyleID.
        vSql = "if exists (Select * From sysobjects where name ='TPrintStyle') " & _
       "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JStyleID' and id = (Select id From sysobjects   " & _
       " where name ='TPrintStyle')) ALTER TABLE TPrintStyle " & _
       "ADD JStyleID int DEFAULT 0"
        PRunTransCmd(vSql)

        ' The update runs on every call and sets every print style's JStyleID to 1, including rows
        ' that have other values.
        vSql = "update TPrintStyle set JStyleID=1"
        PRunTransCmd(vSql)

        ' JPrintID is added to TStockIoBill once, and the update on the next line then sets it to
        ' 0 on every call, including rows that already hold another value.
        vSql = "if not exists (SELECT * FROM syscolumns WHERE name = 'JPrintID' and id = (Select id From sysobjects where name ='TStockIoBill'))ALTER TABLE TStockIoBill" & _
       " ADD JPrintID int DEFAULT 0"
        PRunTransCmd(vSql)
        vSql = "update TStockIoBill set JPrintID=0"
        PRunTransCmd(vSql)

    End Sub

End Class
