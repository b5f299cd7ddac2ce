' Upgrades the database schema in place. It adds two six-decimal price columns to TMultiUnit, sets
' any NULLs in them to zero, and then drops and recreates three views: VGoodsMultiUnit,
' VInformBasic and VStockIOGrid. Existence checks query syscolumns or sysobjects, and every
' statement runs through PRunTransCmd. The columns have to be added before VGoodsMultiUnit is
' rebuilt, because that view unions a fixed column list from TGoods with select * from TMultiUnit,
' and the two sides must match by position and count.
Imports System.Data.SqlClient

Partial Public Class AccountSet

#Region "讯利02用"

    ''' <summary>
    ''' Each step checks for the object or column before changing it, so running the method again
    ''' repeats no ALTER and simply rebuilds the views.
    ''' </summary>
    Private Sub PAfterCreate2009_5_20090510()
        '多计价单位表

        Dim sql As String

        '支持欧元保留6位小数
        sql = "if not exists(select id from syscolumns where name = 'JSale6Price' and id = (select id from sysobjects where name = 'TMultiUnit'))    " _
            & "alter table TMultiUnit add JSale6Price decimal(18,6) default 0  "
        ' The guard checks syscolumns for the column name under TMultiUnit's object id, so the
        ' ALTER only runs when the column is missing.
        PRunTransCmd(sql)
        ' A column added with a default leaves existing rows NULL, so the NULL rows are set to zero.
        ' This also runs when the column already existed, and it keeps any stored value.
        sql = "update TMultiUnit set JSale6Price=0 where JSale6Price is null "
        PRunTransCmd(sql)
        '增加估价
        sql = "if not exists(select id from syscolumns where name = 'JSale7Price' and id = (select id from sysobjects where name = 'TMultiUnit'))  " _
                    & "                    alter table TMultiUnit add JSale7Price decimal(18,6) default 0  "
        PRunTransCmd(sql)
        ' Same NULL backfill as for JSale6Price, applied to the new JSale7Price column.
        sql = "update TMultiUnit set JSale7Price=0 where JSale7Price is null "
        PRunTransCmd(sql)


        '多计价单位关联视图
        Dim blnIsExist As Boolean = PSelectDSWithTrans("sysobjects", " where name = 'VGoodsMultiUnit'").Tables(0).Rows.Count > 0
        ' CREATE VIEW fails if the name is already taken, so an existing view is dropped first and
        ' then rebuilt with the new definition.
        If blnIsExist Then
            sql = " Drop view VGoodsMultiUnit"
            PRunTransCmd(sql)
        End If

        ' The first branch gives each good a base-unit row with JID=0, JTransRate=1.00 and
        ' JDefaultUnit=0. For a good whose JBarCode is '' and whose JGoodsCode is 'A01', the row's
        ' JBarCode is 'A01'. The TMultiUnit rows follow through UNION ALL, and select * only lines
        ' up with the first branch while TMultiUnit's columns keep this order, with the two new
        ' columns last.
        sql = "create view VGoodsMultiUnit " _
            & "             as  " _
            & "             select JID=0,JGoodsid=JID, " _
            & "             JBarCode=case when TGoods.JBarCode='' then TGoods.JGoodsCode else TGoods.JBarCode end, " _
            & "             JUnit, JTransRate=1.00,JPointSalePrice,JSale3Price, " _
            & "              JSale4Price,JSale5Price,JWholesalePrice,JRefCostPrice,JDefaultUnit=0,JSale6Price,JSale7Price " _
            & "              from tgoods " _
            & "              union all " _
            & "             select * from TMultiUnit   "
        PRunTransCmd(sql)

        '通知视图
        blnIsExist = PSelectDSWithTrans("sysobjects", " where name = 'VInformBasic'").Tables(0).Rows.Count > 0
        ' This view is also dropped and recreated every time the method runs.
        If blnIsExist Then
            sql = " Drop View VInformBasic"
            PRunTransCmd(sql)
        End If

        ' Both joins are LEFT OUTER, so a notice with no matching department or user still
        ' appears. JClassName then becomes '', while JUserCode and JUserName stay NULL.
        sql = " create view VInformBasic " _
            & "          as " _
            & "          SELECT dbo.TInformBasic.JID, dbo.TInformBasic.JDeptID, dbo.TInformBasic.JBillType, " _
            & "                dbo.TInformBasic.JOperationID, dbo.TInformBasic.JUserID, " _
            & "                dbo.TInformBasic.JInformText, dbo.TUser.JUserCode, dbo.TUser.JUserName, " _
            & "                dbo.TInformBasic.JSecondDeptID,JClassName= isnull(dbo.TDepartment.JClassName,'') " _
            & "       FROM dbo.TInformBasic LEFT OUTER JOIN " _
            & "               dbo.TDepartment ON " _
            & "                dbo.TInformBasic.JSecondDeptID = dbo.TDepartment.JID LEFT OUTER JOIN " _
            & "               dbo.TUser ON dbo.TInformBasic.JUserID = dbo.TUser.JID  "
        PRunTransCmd(sql)

        '商品表体视图, 增加包装单位ID和名称列
        blnIsExist = PSelectDSWithTrans("sysobjects", " where name = 'VStockIOGrid'").Tables(0).Rows.Count > 0
        ' The view is rebuilt so it carries the multi-unit columns and the unit and barcode taken
        ' from TMultiUnit when JMultiUnitID is not 0.
        If blnIsExist Then
            sql = " Drop VIEW VStockIOGrid"
            PRunTransCmd(sql)
        End If
        'JUnit, JBarCode要分情况来处理,若JMultiUnitID=0,则从TGoods表上取,否则从TMultiUnit上取
        sql = "create  view VStockIOGrid " _
            & "                      as  " _
            & "                             SELECT TGoods.JGoodsCode, TGoods.JGoodsName, TGoods.JModel,  " _
            & "                               JBrandName = CASE TGoods.JBrandID WHEN 0 THEN '' ELSE TBrand.JClassName END, " _
            & "                              JUnit=case when TStockIOGrid.JMultiUnitID=0 then TGoods.JUnit else isnull(TMultiUnit.JUnit,'') end,   " _
            & "                  JBarCode=case when TStockIOGrid.JMultiUnitID=0 then TGoods.JBarCode else isnull(TMultiUnit.JBarCode,'') end,   TStockIOGrid.JID, TStockIOGrid.JBillID, " _
            & "                 TStockIOGrid.JOrderID, TStockIOGrid.JGoodsID, TStockIOGrid.JGridQty, " _
            & "                               TStockIOGrid.JGridPrice, " _
            & "                             TStockIOGrid.JFCurrencyPrice, " _
            & "                     TStockIOGrid.JExchangeRate, " _
            & "                     TStockIOGrid.JGridQty * TStockIOGrid.JGridPrice AS JPreDiscAmt, " _
            & "                              TStockIOGrid.JDiscRate, " _
            & "                            TStockIOGrid.JGridPrice * TStockIOGrid.JDiscRate AS JDiscedPrice, " _
            & "                               JTaxGridPrice =case TStockIOGrid.JGridQty * TStockIOGrid.JDiscRate when 0 then 0 else   " _
            & "                     round(TStockIOGrid.JGridAmt/TStockIOGrid.JDiscRate/TStockIOGrid.JGridQty,6) end, " _
            & "                               TStockIOGrid.JGridAmt, " _
            & "                      TStockIOGrid.JFCurrencyAmt, " _
            & "                     TStockIOGrid.JOldPrice, " _
            & "                      TStockIOGrid.JCostPrice, " _
            & "                              TStockIOGrid.JGridPrice * 0 AS JInPrice, " _
            & "                      TStockIOGrid.JClrPrice, " _
            & "                                TGoods.JRefCostPrice, " _
            & "                    TStockIOGrid.JPointSalePrice, " _
            & "                    JPointSaleAmt=TStockIOGrid.JGridQty* isnull(TStockIOGrid.JPointSalePrice,0.0), " _
            & "                   TStockIOGrid.JTaxRate, " _
            & "                              ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate), 2) AS JNoTaxAmt, " _
            & "                               TStockIOGrid.JGridAmt - ROUND(TStockIOGrid.JGridAmt / (1 + TStockIOGrid.JTaxRate),2) AS JTaxAmt, " _
            & "                        TStockIOGrid.JBatchCode, TStockIOGrid.JProductiveDaten, " _
            & "                                TStockIOGrid.JExpirationDaten, TGoods.JAuthorisationCode, TGoods.JQualityPeriod, " _
            & "                             TStockIOGrid.JUseID, TStockIOGrid.JUseBillType, TStockIOGrid.JMemo, " _
            & "                            TStockIOGrid.JSharedFeeAmt, TStockIOGrid.JStockOutQty, " _
            & "                             TStockIOGrid.JIsPresent,  " _
            & "             " & vbTab & "TStockIOGrid.JMultiUnitID,  " _
            & "               " & vbTab & "TStockIOGrid.JMultiUnitText, " _
            & "           " & vbTab & "TStockIOGrid.JTransRate, " _
            & "                   JIsPresentName = case TStockIOGrid.JIsPresent when 0 then '' when 1 then '' when 2 then '赠' end, " _
            & "                           TStockIOGrid.JSetID " _
            & "                        FROM TStockIOGrid  " _
            & "                    LEFT OUTER JOIN TGoods ON TStockIOGrid.JGoodsID = TGoods.JID  " _
            & "                  LEFT OUTER JOIN TBrand ON TGoods.JBrandID = TBrand.JID   " _
            & "                   left outer join TMultiUnit on TMultiUnit.JID=TStockIOGrid.JMultiUnitID "
        ' JTaxGridPrice is 0 whenever JGridQty*JDiscRate is 0, which avoids dividing by zero.
        ' Otherwise, with JGridAmt 90, JDiscRate 0.9 and JGridQty 10, it is 90/0.9/10 = 10. Tax is
        ' split out of the gross amount: with JGridAmt 113 and JTaxRate 0.13, JNoTaxAmt is
        ' round(113/1.13,2) = 100.00 and JTaxAmt is 13.00. JIsPresentName shows '赠' only when
        ' JIsPresent is 2.
        PRunTransCmd(sql)

    End Sub

#End Region

End Class
