' Two private upgrade steps of the partial AccountSet class change database schema and column
' metadata by building SQL text and passing it to PRunTransCmd, one call per statement or batch.
' The first step repoints batch-code grid columns, widens receipt memo columns, seeds the default
' customer-management columns and adds a format column to TBodylocation. The second rebuilds two
' barcode auxiliary-attribute views, checking sysobjects first through PSelectDSWithTrans.
Imports System
Imports System.Data.SqlClient
Imports System.Math
Imports SystemShare.Share
Partial Public Class AccountSet

    ''' <summary>
    ''' Every metadata update here matches rows by JFieldName and a JFunctionID list, so only the
    ''' listed report and query functions change.
    ''' </summary>
    Private Sub PAfterCreate6_3_20070506()
        '方案5.缺省编码规则修改,将批次编码规则由第二字段改为第一字段

        Dim SQL As String
        '库存产品余额(实物库存)
        SQL = "update TBodyCol set JNameNumber=69 where JFieldName='JBatchCode'  " _
                & " and JFunctionID in(1101,1102,1103,1104,1106,1108,1199,1201,1202,1203,1204,1205,1206,1208,1299,1407)"
        ' Each function group needs its own update because each gets a different JNameNumber: 69,
        ' 59, 49 and 31 in turn.
        PRunTransCmd(SQL)
        '成品销量统计
        SQL = "update TBodyCol set JNameNumber=59 where JFieldName='JBatchCode'   " _
                & " and JFunctionID in(1408)"
        PRunTransCmd(SQL)
        '商品库存预警
        SQL = "update TBodyCol set JNameNumber=49 where JFieldName='JBatchCode'   " _
                & " and JFunctionID in(1109,1209)"
        PRunTransCmd(SQL)
        '领料单明细查询表
        SQL = "update TBodyCol set JNameNumber=31 where JFieldName='JBatchCode'   " _
                & " and JFunctionID in(1403)"
        PRunTransCmd(SQL)
        '小票抬头中地址长度 从100变成300
        SQL = "if exists (Select * From sysobjects where name ='TPosBill')  " _
                & "If Exists (SELECT * FROM syscolumns WHERE name = 'JMemo' and id = " _
                & "(Select id From sysobjects   where name ='TPosBill')) ALTER TABLE TPosBill ALTER COLUMN JMemo varchar(300) "
        ' The nested IF EXISTS checks the table in sysobjects and then the column in syscolumns,
        ' so the ALTER runs only when both exist; otherwise the batch does nothing and raises no
        ' error.
        PRunTransCmd(SQL)
        ' The history table gets the same guarded widening, so both receipt tables end with JMemo
        ' at varchar(300).
        SQL = "if exists (Select * From sysobjects where name ='TPosBillHist')  " _
                & "If Exists (SELECT * FROM syscolumns WHERE name = 'JMemo' and id = " _
                & "(Select id From sysobjects   where name ='TPosBillHist')) ALTER TABLE TPosBillHist ALTER COLUMN JMemo varchar(300) "
        PRunTransCmd(SQL)
        '"客户管理"增加默认列
        SQL = "insert into TBodyCol values(31201,10,'JEmpCode','编码','编码',75,1,1,1) " _
            & "insert into TBodyCol values(31201,20,'JEmpName','姓名','姓名',120,1,1,1) " _
            & "insert into TBodyCol values(31201,30,'JTele','联系电话','联系电话',110,1,1,1) " _
            & "insert into TBodyCol values(31201,40,'JClassName','所属机构','所属机构',80,1,1,1) " _
            & "insert into TBodyCol values(31201,50,'JCustomSex','性别','性别',40,1,1,4) " _
            & "insert into TBodyCol values(31201,60,'JIdentityCode','身份证号','身份证号',90,1,1,1) " _
            & "insert into TBodyCol values(31201,70,'JBirthday','生日','生日',90,1,1,1) " _
            & "insert into TBodyCol values(31201,80,'JCustomAddress','地址','地址',120,1,1,1) " _
            & "insert into TBodyCol values(31201,90,'JDiscIDText','优惠方式','优惠方式',75,1,1,1) " _
            & "insert into TBodyCol values(31201,100,'JDiscRate','折扣','折扣',75,1,1,1) " _
            & "insert into TBodyCol values(31201,110,'JUseState','状态','状态',50,1,1,1) " _
            & "insert into TBodyCol values(31201,120,'JSendOutDaten','发放日期','发放日期',95,1,1,1) " _
            & "insert into TBodyCol values(31201,130,'JEmail','电子邮箱','电子邮箱',95,1,1,1) " _
            & "insert into TBodyCol values(31201,140,'JMobileNumber','手机','手机',110,1,1,1) "
        ' The fourteen inserts go to the server as one batch. They use positional VALUES, so they
        ' depend on TBodyCol having exactly these nine columns in this order. The order numbers
        ' run 10 to 140 in steps of 10 under function 31201.
        PRunTransCmd(SQL)
        ' In SQL Server, a DEFAULT on a new nullable column fills only rows inserted later;
        ' existing rows get NULL, which is why the next update sets them to 0.
        SQL = "alter table TBodylocation add JFormatID2 int default 0"
        PRunTransCmd(SQL)
        SQL = "update TBodylocation set JFormatID2=0"
        PRunTransCmd(SQL)
    End Sub

    ''' <summary>
    ''' CREATE VIEW fails if the view already exists, so each view is dropped first when it is
    ''' present.
    ''' </summary>
    Private Sub PAfterCreate6_3_20070521()
        Dim SQL As String
        Dim bl As Boolean
        ' Any row returned from sysobjects for this name means the view exists.
        bl = PSelectDSWithTrans("sysobjects", " where name = 'VGridAuxOfBarCode'").Tables(0).Rows.Count > 0
        If bl Then
            SQL = " Drop View VGridAuxOfBarCode "
            PRunTransCmd(SQL)
        End If
        ' The outer joins keep every TStockIOGridAux row. With no match, isnull gives '' for
        ' attribute codes and names and 0 for JOrderID. VAuxRelation is matched on the goods'
        ' JAuxClassID2 together with the second attribute.
        SQL = "Create  View VGridAuxOfBarCode " _
                     & " as select  TStockIOGridAux.JBillID, TStockIOGridAux.JGoodsID, TStockIOGridAux.JAuxAttID1, " _
                     & " JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''), JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''), " _
                     & " TStockIOGridAux.JAuxAttID2,JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''), " _
                     & " JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''), TStockIOGridAux.JAuxQty," _
                     & " JOrderID=isnull(VAuxRelation.JOrderID,0)" _
                     & " from TStockIOGridAux " _
                     & " left outer join TGoods on TGoods.JID=TStockIOGridAux.JGoodsID " _
                     & " left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=TStockIOGridAux.JAuxAttID1 " _
                     & " left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=TStockIOGridAux.JAuxAttID2" _
                     & " left outer join VAuxRelation as VAuxRelation on VAuxRelation.JClassID=TGoods.JAuxClassID2 and  " _
                     & " VAuxRelation.JAuxAttID=TGoodsAuxAtt2.JID "
        PRunTransCmd(SQL)

        '建立其他表单明细视图
        bl = PSelectDSWithTrans("sysobjects", " where name = 'VGridAuxOfBarCodeManual'").Tables(0).Rows.Count > 0
        If bl Then
            SQL = " Drop View VGridAuxOfBarCodeManual "
            PRunTransCmd(SQL)
        End If
        ' This view takes codes and names from VAuxRelationManual, matched on goods and both
        ' attribute IDs, and uses no isnull, so unmatched rows show NULL. JOrderID is always 0.
        SQL = "Create  View VGridAuxOfBarCodeManual " _
                     & " as select  TStockIOGridAux.JBillID, TStockIOGridAux.JGoodsID, TStockIOGridAux.JAuxAttID1, " _
                     & " VAuxRelationManual.JAuxAttCode1, VAuxRelationManual.JAuxAttName1, TStockIOGridAux.JAuxAttID2, " _
                     & " VAuxRelationManual.JAuxAttCode2, VAuxRelationManual.JAuxAttName2, VAuxRelationManual.JAuxCode, " _
                     & " TStockIOGridAux.JAuxQty, JOrderID=0" _
                     & " from TStockIOGridAux " _
                     & " left outer join TGoods on TGoods.JID=TStockIOGridAux.JGoodsID " _
                     & " left outer join VAuxRelationManual on VAuxRelationManual.JGoodsID=TStockIOGridAux.JGoodsID " _
                     & " and VAuxRelationManual.JAuxAttID1=TStockIOGridAux.JAuxAttID1 " _
                     & " and VAuxRelationManual.JAuxAttID2=TStockIOGridAux.JAuxAttID2 "
        PRunTransCmd(SQL)
    End Sub
End Class
