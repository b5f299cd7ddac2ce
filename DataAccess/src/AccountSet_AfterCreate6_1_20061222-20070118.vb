' Upgrade steps for release 6.1 on the partial AccountSet class. Each private method changes the
' SAdminCon.xml settings or the database schema and then sets or resets the data that depends on
' the change. Every added column is guarded by a sysobjects/syscolumns existence check, and every
' view is dropped if it exists before it is created again, so the DDL can run again without
' errors. The update statements that follow the DDL run every time, though, and overwrite values.
' The nine fields iArr1 to iArr9 are shared by all the PInsTBodyColValue calls and are replaced
' before each one, so each call must directly follow its own block of assignments.
Imports System.Data.SqlClient
Imports System.Data
Imports System
Partial Public Class AccountSet
#Region "系统升级"

#Region "6.1"
    Private Sub PAfterCreate6_1_20061222()
        ' The code expects Tables(0) to exist and to have at least one row, because every default
        ' below is written to Rows(0) only; rows after the first get DBNull in the new columns.
        Dim dsConnection As DataSet = oTransXml.PReadXml("SAdminCon.xml")
        Dim sSql As String
        '以下是初始化完成后执行代码
        '初始化服务器备份方案,并增加默认记录
        Dim b As Boolean = Not dsConnection.Tables(0).Columns.Contains("JBackUpType")
        If b Then
            dsConnection.Tables(0).Columns.Add("JBackUpType", Type.GetType("System.Int32"))
            dsConnection.Tables(0).Rows(0).Item("JBackUpType") = 0
        End If
        b = Not dsConnection.Tables(0).Columns.Contains("JBackUpDays")
        If b Then
            dsConnection.Tables(0).Columns.Add("JBackUpDays", Type.GetType("System.Int32"))
            dsConnection.Tables(0).Rows(0).Item("JBackUpDays") = 1
        End If
        b = Not dsConnection.Tables(0).Columns.Contains("JBackUpHour")
        If b Then
            dsConnection.Tables(0).Columns.Add("JBackUpHour", Type.GetType("System.Int32"))
            dsConnection.Tables(0).Rows(0).Item("JBackUpHour") = 0
        End If
        b = Not dsConnection.Tables(0).Columns.Contains("JLastBackUpTime")
        If b Then
            dsConnection.Tables(0).Columns.Add("JLastBackUpTime", Type.GetType("System.DateTime"))
            dsConnection.Tables(0).Rows(0).Item("JLastBackUpTime") = Now
        End If
        ' The whole dataset is written back, even when no column was added.
        oTransXml.PWriteXml("SAdminCon.xml", dsConnection)
        '增加单据体对齐方式字段
        sSql = "if exists (Select * From sysobjects where name ='TBodyCol')    If Not Exists (SELECT * FROM syscolumns WHERE name = 'JTextAlignID' and id = (Select id From sysobjects     where name ='TBodyCol')) ALTER TABLE TBodyCol ADD JTextAlignID int DEFAULT 0 "
        PRunTransCmd(sSql)
        ' An ALTER ADD of a nullable column with a DEFAULT leaves existing rows NULL in SQL
        ' Server, so this update sets every row to 0 before it is classified; a rerun also throws
        ' away any alignment that was set earlier.
        sSql = "update TBodyCol Set JTextAlignID=0"
        PRunTransCmd(sSql)
        ' Four statements are sent as one batch. A bill field whose name contains Qty, Price, Amt
        ' or Rate gets 7, for example JGridPrice.
        sSql = "update TBodyCol set JtextAlignID=7 where JFunctionID in(Select JID from TBillinfo) and JFieldName like '%Qty%'" _
            & " update TBodyCol set JtextAlignID=7 where JFunctionID in(Select JID from TBillinfo) and JFieldName like '%Price%'" _
            & " update TBodyCol set JtextAlignID=7 where JFunctionID in(Select JID from TBillinfo) and JFieldName like '%Amt%'" _
            & " update TBodyCol set JtextAlignID=7 where JFunctionID in(Select JID from TBillinfo) and JFieldName like '%Rate%'"
        PRunTransCmd(sSql)
        ' These three exact names contain none of the patterns above, so they end with 4 whatever
        ' order the two steps run in.
        sSql = "update TBodyCol set JtextAlignID=4 where JFunctionID in(Select JID from TBillinfo) and JFieldName in('JUnit','JOrderID','JGridOrderID')"
        PRunTransCmd(sSql)
        ' This must come last, because only bill rows still at 0 get 1; for example, a field named
        ' JGoodsID matches nothing above and ends at 1.
        sSql = "update TBodyCol set JtextAlignID=1 where JFunctionID in(Select JID from TBillinfo) and JTextAlignID=0"
        PRunTransCmd(sSql)
        '报价单增加固定条款
        sSql = "if exists (Select * From sysobjects where name ='TQuotationBill')    If Not Exists (SELECT * FROM syscolumns WHERE name = 'JArticle1' and id = (Select id From sysobjects     where name ='TQuotationBill')) ALTER TABLE TQuotationBill ADD JArticle1 varchar(800) default '' "
        PRunTransCmd(sSql)
        sSql = "if exists (Select * From sysobjects where name ='TQuotationBill')    If Not Exists (SELECT * FROM syscolumns WHERE name = 'JArticle2' and id = (Select id From sysobjects     where name ='TQuotationBill')) ALTER TABLE TQuotationBill ADD JArticle2 varchar(800) default '' "
        PRunTransCmd(sSql)
        sSql = "if exists (Select * From sysobjects where name ='TQuotationBill')    If Not Exists (SELECT * FROM syscolumns WHERE name = 'JArticle3' and id = (Select id From sysobjects     where name ='TQuotationBill')) ALTER TABLE TQuotationBill ADD JArticle3 varchar(800) default '' "
        PRunTransCmd(sSql)
        sSql = "if exists (Select * From sysobjects where name ='TQuotationBill')    If Not Exists (SELECT * FROM syscolumns WHERE name = 'JArticle4' and id = (Select id From sysobjects     where name ='TQuotationBill')) ALTER TABLE TQuotationBill ADD JArticle4 varchar(800) default '' "
        PRunTransCmd(sSql)
        ' This fills the NULLs that the ALTER leaves in existing rows, but it also clears any text
        ' already stored whenever it is run again.
        sSql = "update TQuotationBill set JArticle1='',JArticle2='',JArticle3='',JArticle4=''"
        PRunTransCmd(sSql)
        '修正报价单顶底色
        sSql = "update TopBottom set JFieldName='JTelPhone' where JFunctionID=1307 and JSystemName='电话' update TopBottom set JFieldName='JSupClientID' where JFunctionID=1307 and JSystemName='客户' update TopBottom set JFieldName='JSubject' where JFunctionID=1307 and JSystemName='主题' update TopBottom set JFieldName='JSheetNumber' where JFunctionID=1307 and JSystemName='编号' update TopBottom set JFieldName='JSenderFax' where JFunctionID=1307 and JSystemName='发件人传真' update TopBottom set JFieldName='JSender' where JFunctionID=1307 and JSystemName='发件人' update TopBottom set JFieldName='JReceiveMan' where JFunctionID=1307 and JSystemName='收件人' update TopBottom set JFieldName='JReceiveFax' where JFunctionID=1307 and JSystemName='收件人传真' update TopBottom set JFieldName='JPrintTime' where JFunctionID=1307 and JSystemName='打印时间' update TopBottom set JFieldName='JPayMethod' where JFunctionID=1307 and JSystemName='付款方式' update TopBottom set JFieldName='JPageNum' where JFunctionID=1307 and JSystemName='页码' update TopBottom set JFieldName='JMemo' where JFunctionID=1307 and JSystemName='备注' update TopBottom set JFieldName='JInputrID' where JFunctionID=1307 and JSystemName='制单人' update TopBottom set JFieldName='JDeptID' where JFunctionID=1307 and JSystemName='机构' update TopBottom set JFieldName='JDeliveryTime' where JFunctionID=1307 and JSystemName='交货日期' update TopBottom set JFieldName='JCopyTo' where JFunctionID=1307 and JSystemName='抄送' update TopBottom set JFieldName='JCompanyName' where JFunctionID=1307 and JSystemName='公司名称' update TopBottom set JFieldName='JChkrID' where JFunctionID=1307 and JSystemName='审核人' update TopBottom set JFieldName='JBillName' where JFunctionID=1307 and JSystemName='报价单' update TopBottom set JFieldName='JBillDate' where JFunctionID=1307 and JSystemName='日期' update TopBottom set JFieldName='JBillCode' where JFunctionID=1307 and JSystemName='单据编号' update TopBottom set JFieldName='JAddress' where JFunctionID=1307 and JSystemName='地址'"
        PRunTransCmd(sSql)
    End Sub
    Private Sub PAfterCreate6_1_20061228()
        Dim sSql As String
        ' This sets the parameter every time it runs, whatever its earlier value was.
        sSql = "update TSystempara set JPara=1 where JID =41032"
        PRunTransCmd(sSql)
        '增加商品辅助属性可排序字段
        sSql = "if exists (Select * From sysobjects where name ='TGoodsAuxAtt')    If Not Exists (SELECT * FROM syscolumns WHERE name = 'JAttOrderID' and id = (Select id From sysobjects     where name ='TGoodsAuxAtt')) alter table TGoodsAuxAtt Add JAttOrderID int default 0 "
        PRunTransCmd(sSql)
        ' Existing rows are set from NULL to 0, and any ordering already set is reset.
        sSql = "update tgoodsauxatt set JAttOrderID=0"
        PRunTransCmd(sSql)
        '更新功能资料
        Me.iArr1 = New System.Int32() {1202}
        Me.iArr2 = New System.Int32() {95}
        Me.sArr3 = New System.String() {"'JOldPrice'"}
        Me.sArr4 = New System.String() {"'售价'"}
        Me.sArr5 = New System.String() {"'售价'"}
        Me.iArr6 = New System.Int32() {20}
        Me.iArr7 = New System.Int32() {1}
        Me.iArr8 = New System.Int32() {1}
        Me.iArr9 = New System.Int32() {7}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8, iArr9)
        '更新视图
        If PSelectDSWithTrans("sysobjects", " where name = 'VOrderGridAux'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VOrderGridAux"
            PRunTransCmd(sSql)
        End If
        ' The CASE expressions give '' when an attribute id is 0 instead of the NULL the left join
        ' would return. JAttOrderID comes only from the second attribute and is NULL when that
        ' join finds no match.
        sSql = "Create View VOrderGridAux " _
               & " as select  " _
               & "    TOrderGridAux.JID, TOrderGridAux.JBillID, TOrderGridAux.JGoodsID," _
               & "TOrderGridAux.JAuxAttID1,TOrderGridAux.JAuxAttID2," _
               & "    TOrderGridAux.JAuxQty,TOrderGridAux.JAuxChkrQty," _
               & "    JClassCode1=case TOrderGridAux.JAuxAttID1 when 0 then '' else TGoodsAuxAtt1.JClassCode end," _
               & "    JClassName1=case TOrderGridAux.JAuxAttID1 when 0 then '' else TGoodsAuxAtt1.JClassName end," _
               & "    JClassCode2=case TOrderGridAux.JAuxAttID2 when 0 then '' else TGoodsAuxAtt2.JClassCode end," _
               & "    JClassName2=case TOrderGridAux.JAuxAttID2 when 0 then '' else TGoodsAuxAtt2.JClassName end," _
               & "  JAttOrderID=TGoodsAuxAtt2.JAttOrderID    " _
               & " From TOrderGridAux LEFT OUTER JOIN TGoodsAuxAtt as TGoodsAuxAtt1 on TOrderGridAux.JAuxAttID1= TGoodsAuxAtt1.JID   " _
               & " LEFT OUTER JOIN TGoodsAuxAtt as TGoodsAuxAtt2 on TOrderGridAux.JAuxAttID2= TGoodsAuxAtt2.JID"
        'JAttOrderID 字段为6.1加入
        PRunTransCmd(sSql)

        ' The same drop-then-create pattern is used for the contract view.
        If PSelectDSWithTrans("sysobjects", " where name = 'VContractGridAux'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VContractGridAux"
            PRunTransCmd(sSql)
        End If
        ' This has the same shape as VOrderGridAux, but without JAuxChkrQty.
        sSql = "Create View VContractGridAux  " _
                & " as select  " _
                & " TContractGridAux.JID, TContractGridAux.JBillID, " _
                & " TContractGridAux.JGoodsID,TContractGridAux.JAuxAttID1,TContractGridAux.JAuxAttID2, " _
                & " TContractGridAux.JAuxQty,    " _
                & " JClassCode1=case TContractGridAux.JAuxAttID1 when 0 then '' else TGoodsAuxAtt1.JClassCode end,  " _
                & " JClassName1=case TContractGridAux.JAuxAttID1 when 0 then '' else TGoodsAuxAtt1.JClassName end,  " _
                & " JClassCode2=case TContractGridAux.JAuxAttID2 when 0 then '' else TGoodsAuxAtt2.JClassCode end," _
                & " JClassName2=case TContractGridAux.JAuxAttID2 when 0 then '' else TGoodsAuxAtt2.JClassName end," _
                & " JAttOrderID=TGoodsAuxAtt2.JAttOrderID     " _
                & " From TContractGridAux LEFT OUTER JOIN TGoodsAuxAtt as TGoodsAuxAtt1 on TContractGridAux.JAuxAttID1= TGoodsAuxAtt1.JID " _
                & " LEFT OUTER JOIN TGoodsAuxAtt as TGoodsAuxAtt2 on TContractGridAux.JAuxAttID2= TGoodsAuxAtt2.JID "
        'JAttOrderID 字段为6.1加入
        PRunTransCmd(sSql)

        ' The same drop-then-create pattern is used for VAuxRelation.
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxRelation'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAuxRelation"
            PRunTransCmd(sSql)
        End If
        ' JRowID ranks a class, starting at 1, among the TAuxClass rows of its function by
        ' JClassCode: codes A, B, C give B the value 2. JColID ranks a relation inside its class
        ' by JOrderID and then by attribute code: relations (1,X), (1,Y), (2,A) give 1, 2, 3. Two
        ' relations with the same order and the same code get the same number.
        sSql = "Create view VAuxRelation " _
             & " as select " _
             & " TClassRelation.JClassID, JAuxAttID=TGoodsAuxAtt.JID, " _
             & "JAuxAttCode=TGoodsAuxAtt.JClassCode, JAuxAttName=TGoodsAuxAtt.JClassName, TGoodsAuxAtt.JFunctionID, " _
             & "TClassRelation.JOrderID, " _
             & " JAttOrderID=TGoodsAuxAtt.JAttOrderID, " _
             & "JRowID=(select count(*) from TAuxClass as TmpAuxClass " _
             & "  where JClassCode<=TAuxClass.JClassCode and JFunctionID=TAuxClass.JFunctionID), " _
             & " JColID=(select count(*) from TClassRelation as TmpClassRelation " _
             & " left outer join TGoodsAuxAtt as TmpGoodsAuxAtt on TmpGoodsAuxAtt.JID=TmpClassRelation.JBasicID " _
             & " where TmpClassRelation.JClassID=TClassRelation.JClassID" _
             & " and (TmpClassRelation.JOrderID<TClassRelation.JOrderID " _
             & " or (TmpClassRelation.JOrderID=TClassRelation.JOrderID and TmpGoodsAuxAtt.JClassCode<=TGoodsAuxAtt.JClassCode))) " _
             & " from TClassRelation " _
             & " left outer join TAuxClass on TAuxClass.JID=TClassRelation.JClassID " _
             & " left outer join TGoodsAuxAtt on TGoodsAuxAtt.JID=TClassRelation.JBasicID " _
             & " "
        PRunTransCmd(sSql)
    End Sub
    Private Sub PAfterCreate6_1_20070104()
        Dim sSql As String
        ' These are four entries for function 61524, with zero in each of the last three flag
        ' arrays.
        Me.iArr1 = New System.Int32() {61524, 61524, 61524, 61524}
        Me.iArr2 = New System.Int32() {32, 34, 36, 42}
        Me.sArr3 = New System.String() {"'JModel'", "'JUnit'", "'JGridPrice'", "'JBillCode'"}
        Me.sArr4 = New System.String() {"'规格'", "'单位'", "'单价'", "'单据编号'"}
        Me.sArr5 = New System.String() {"''", "''", "''", "''"}
        Me.iArr6 = New System.Int32() {20, 15, 20, 30}
        Me.iArr7 = New System.Int32() {0, 0, 0, 0}
        Me.iArr8 = New System.Int32() {0, 0, 0, 0}
        Me.iArr9 = New System.Int32() {0, 0, 0, 0}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8, iArr9)
        ' The same JProductCode column is added to five functions with the same width and flags;
        ' the five functions have four different ids.
        Me.iArr1 = New System.Int32() {1104, 1204, 1205, 1103, 1203}
        Me.iArr2 = New System.Int32() {65, 65, 65, 65, 65}
        Me.sArr3 = New System.String() {"'JProductCode'", "'JProductCode'", "'JProductCode'", "'JProductCode'", "'JProductCode'"}
        Me.sArr4 = New System.String() {"'序列号'", "'序列号'", "'序列号'", "'序列号'", "'序列号'"}
        Me.sArr5 = New System.String() {"'序列号'", "'序列号'", "'序列号'", "'序列号'", "'序列号'"}
        Me.iArr6 = New System.Int32() {30, 30, 30, 30, 30}
        Me.iArr7 = New System.Int32() {1, 1, 1, 1, 1}
        Me.iArr8 = New System.Int32() {1, 1, 1, 1, 1}
        Me.iArr9 = New System.Int32() {1, 1, 1, 1, 1}
        PInsTBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8, iArr9)
        ' The view is dropped if it exists, because it is created again just below.
        If PSelectDSWithTrans("sysobjects", " where name = 'VProductCodeStock2'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VProductCodeStock2"
            PRunTransCmd(sSql)
        End If
        ' JGridPrice is the price on the most recent bill, by JBillDate, of type 1101 or 1102 for
        ' the same goods and product code. Only bills whose department shares a JIndieDeptID with
        ' the stock row's department are counted. When no such bill exists, isnull returns 0.0.
        ' Because the WHERE filters on the left-joined tables, rows with no match there are
        ' dropped.
        sSql = "CREATE VIEW VProductCodeStock2 " _
             & "as select VProductCodeStock.*," _
             & "JGridPrice=isnull((select top 1 TStockIOGrid.JGridPrice " _
             & " from TProductCode " _
             & "left outer join TStockIOBill on TStockIOBill.JID=TProductCode.JBillID " _
             & " left outer join TStockIOGrid on TStockIOGrid.JBillID=TProductCode.JBillID " _
             & " and TStockIOGrid.JGoodsID=TProductCode.JGoodsID " _
             & " where TStockIOBill.JBillType in (1101,1102) and TStockIOGrid.JGoodsID=VProductCodeStock.JGoodsID " _
             & " and TProductCode.JProductCode=VProductCodeStock.JProductCode and TStockIOBill.JDeptID " _
             & " in (select JDeptID from VDeptRelation where JIndieDeptID=(select JIndieDeptID from VDeptRelation as a " _
             & " where JDeptID=VProductCodeStock.JDeptID)) order by TStockIOBill.JBillDate desc),0.0) from VProductCodeStock "
        PRunTransCmd(sSql)
    End Sub
    '6.1.20070118
    Private Sub PAfterCreate6_1_20070118()
        Dim sSql As String
        '增加用户可查成本权限
        sSql = "if exists (Select * From sysobjects where name ='TUser') " _
             & "If Not Exists (SELECT * FROM syscolumns WHERE name = 'JQueryGoodsCostID' and id = (Select id From sysobjects   where name ='TUser')) ALTER TABLE TUser ADD JQueryGoodsCostID bit default 0"
        PRunTransCmd(sSql)
        ' Only the user with JID 1 gets 1, and all other users are set to 0. This overwrites any
        ' earlier grants each time it runs.
        sSql = "update TUser set JQueryGoodsCostID =1 where JID=1 update TUser set JQueryGoodsCostID =0 where JID <>1"
        PRunTransCmd(sSql)
    End Sub
#End Region

#End Region
End Class
