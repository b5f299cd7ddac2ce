Partial Public Class AccountSet
#Region "创建表视图或存储过程后执行语句"
    Private Sub PAfterCreate2008_2_20081230()
        Dim strSql As String = ""
        Dim bMark As Boolean = PSelectDSWithTrans("sysobjects", " where name = 'VPromoSale'").Tables(0).Rows.Count > 0
        If bMark Then
            strSql = " Drop VIEW VPromoSale"
            PRunTransCmd(strSql)
        End If
        strSql = "create view VPromoSale " & _
 "         as " & _
 "SELECT TPromoSale.JID, " & _
 "         TPromoSale.JDeptID, " & _
 "         JDeptCode = case TPromoSale.JDeptID when 0 then '' else TDepartment.JClassCode end,  " & _
 "         JDeptName  =case TPromoSale.JDeptID when 0 then '全部' else TDepartment.JClassName end, " & _
 "         TPromoSale.JGoodsID,  " & _
 "         TGoods.JGoodsCode, TGoods.JGoodsName, " & _
 "         TGoods.JModel, " & _
 "         TPromoSale.JMultiUnitID, " & _
 "         JUnit = CASE TPromoSale.JMultiUnitID WHEN 0 THEN TGoods.JUnit ELSE TMultiUnit.JUnit END, " & _
 "         JBarCode = CASE TPromoSale.JMultiUnitID WHEN 0 THEN TGoods.JBarCode ELSE TMultiUnit.JBarCode END, " & _
 "        TPromoSale.JPromoSaleID, TPromoSale.JIsPeriod, " & _
 "JIsPeriodDisp = CASE TPromoSale.JIsPeriod WHEN 1 THEN '是' ELSE '否' END, " & _
 "        JPointSalePrice = CASE isnull(TGoodsPrice.JDeptID, 0) WHEN 0 THEN CASE TPromoSale.JMultiUnitID WHEN 0 THEN  " & _
 "        TGoods.JPointSalePrice ELSE TMultiUnit.JPointSalePrice END ELSE TGoodsPrice.JPointSalePrice END, " & _
 "         JSale3Price = CASE isnull(TGoodsPrice.JDeptID, 0) WHEN 0 THEN CASE TPromoSale.JMultiUnitID WHEN 0 THEN  " & _
 "        TGoods.JSale3Price ELSE TMultiUnit.JSale3Price END ELSE TGoodsPrice.JSale3Price END, " & _
 "         TPromoSale.JPromoSalePrice, TPromoSale.JPromoSaleCost, TPromoSale.JPromoSaleRate, " & _
 "         TPromoSale.JPeriodDay, JPeriodDayDisp= TPromoSale.JPeriodDay,TPromoSale.JBeginTime, " & _
 "         JBeginTimeDisp = CASE TPromoSale.JIsPeriod WHEN 1 THEN cast(CONVERT(char(20), " & _
 "        TPromoSale.JBeginTime, 108) AS varchar(20)) ELSE cast(CONVERT(char(20), " & _
 "         TPromoSale.JBeginTime, 120) AS varchar(20)) END, " & _
 "         TPromoSale.JEndTime, JEndTimeDisp = CASE TPromoSale.JIsPeriod WHEN 1 THEN cast(CONVERT(char(20), " & _
 "         TPromoSale.JEndTime, 108) AS varchar(20)) ELSE cast(CONVERT(char(20), " & _
 "         TPromoSale.JEndTime, 120) AS varchar(20)) END, " & _
 "TPromoSale.JUserID, TUser.JUserCode, TUser.JUserName, " & _
 "         TPromoSale.JMemo" & _
 " FROM TPromoSale LEFT OUTER JOIN TDepartment ON " & _
 "         TDepartment.JID = TPromoSale.JDeptID LEFT OUTER JOIN TGoodsPrice ON " & _
 "         TGoodsPrice.JDeptID = TPromoSale.JDeptID AND TGoodsPrice.JGoodsID = TPromoSale.JGoodsID AND " & _
 "         TGoodsPrice.JMultiUnitID = TPromoSale.JMultiUnitID LEFT OUTER JOIN TGoods ON " & _
 "         TGoods.JID = TPromoSale.JGoodsID LEFT OUTER JOIN TMultiUnit ON " & _
 "         TMultiUnit.JGoodsID = TPromoSale.JGoodsID AND TMultiUnit.JID = TPromoSale.JMultiUnitID LEFT OUTER JOIN TUser ON " & _
 "         TPromoSale.JUserID = TUser.JID  "
        PRunTransCmd(strSql)
        bMark = PSelectDSWithTrans("sysobjects", " where name = 'CStockDistribut'").Tables(0).Rows.Count > 0
        If bMark Then
            strSql = " Drop proc CStockDistribut"
            PRunTransCmd(strSql)
        End If
        strSql = "create PROCEDURE CStockDistribut " & _
      "             ( " & _
      "                   @sMachineCode varchar(100)='2008', " & _
      "                   @iGroupID int =2, " & _
      "                     @sCon   varchar(1000)=' where JStockID=1', " & _
      "                 @sCon2   varchar(1000)=' where JDeptID=1' " & _
      "         )  " & _
      "             AS" & _
      vbTab & _
 "            declare @sTmpTable1 varchar(100) " & _
 "            declare @sTmpTable2 varchar(100) " & _
 "            declare @sTmpTable3 varchar(100) " & _
 "            declare @Sql varchar(8000) " & _
 "           declare @AddSql varchar(8000) " & _
 "          declare @sGroupFields varchar(30)" & _
 "           SET @sTmpTable1='Tmp1' +  @sMachineCode " & _
 "           SET @sTmpTable2='Tmp2' +  @sMachineCode " & _
 "           SET @sTmpTable3='Tmp3' +  @sMachineCode" & _
 "          SET @AddSql='' " & _
 "          " & _
 "           SET NOCOUNT ON " & _
 "           " & _
 "   if exists(select * from sysobjects where name=@sTmpTable1)" & _
 "          exec('Drop Table ' + @sTmpTable1)" & _
 "           exec('select * into '+ @sTmpTable1 + ' from  VGoodsStockStatus ' + @sCon ) " & _
 "        " & _
 "     if @iGroupID=1 " & _
 "              begin" & _
 "                    SET @sTmpTable2='TDepartment'" & _
 "                    SET @sGroupFields='JDeptID ='" & _
 "              end    " & _
 "          else" & _
 "            if @iGroupID=2" & _
 "               begin" & _
 "                  SET @sTmpTable2='TStock'" & _
 "                    SET @sGroupFields='JStockID ='" & _
 "               end" & _
 "      " & _
 "         declare @JID varchar(60)  " & _
 "         " & _
 "         exec('Declare TStock_Cursor Cursor for  " & _
 "             select JID from ' + @sTmpTable2 + @sCon2 )  " & _
 "  " & _
 "         Open TStock_Cursor  " & _
 "         Fetch Next From TStock_Cursor into @JID " & _
 "          While @@Fetch_STATUS=0  " & _
 "            begin  " & _
 "             SET @AddSql=@AddSql + ',JStockQty' + @JID + " & _
 "          '=sum(case when '+ @sGroupFields + @JID + ' then JStockQty else 0 end) " & _
 "         ,JStockAmt' + @JID + " & _
 "          '=sum(case when '+ @sGroupFields + @JID + ' then JStockAmt else 0 end)'" & _
 "         Fetch Next From TStock_Cursor into @JID " & _
 "          end  " & _
 "          Close TStock_Cursor  " & _
 "          " & _
 "         Deallocate TStock_Cursor" & _
 "          SET @Sql='select JGoodsID,JGoodsCode,JBarCode,JGoodsName,JModel,JUnit, " & _
 "         JAuxClassID1,JAuxClassID2,JUseAuxID,JQty=sum(JStockQty), " & _
 "         JPrice=case sum(JStockQty) when 0 then 0 else sum(JStockAmt)/sum(JStockQty) end, " & _
 "         JAmt=sum(JStockAmt), " & _
 "         JPointSalePrice=case sum(JStockQty) when 0 then 0 else sum(JPointSaleAmt)/sum(JStockQty) end, " & _
 "         JPointSaleAmt=sum(JPointSaleAmt)' + @AddSql + '" & _
 "         from ' + @sTmpTable1 + ' group by JGoodsCode,JBarCode,JGoodsID,JGoodsName, " & _
 "         JModel,JUnit,JAuxClassID1,JAuxClassID2,JUseAuxID drop table ' + @sTmpTable1  " & _
 "         exec(@Sql)  " & _
 " "
        PRunTransCmd(strSql)
    End Sub
    Private Sub PAfterCreate2009_1_20090112()
        Dim strSql As String = ""
        Dim dsTmp As System.Data.DataSet
        Dim sKeyName As String
        Dim iYear As Integer
        Dim bMark As Boolean
        bMark = PSelectDSWithTrans("sysobjects", " where name = 'TBillNumberHist'").Tables(0).Rows.Count <= 0
        If bMark Then
            strSql = "CREATE TABLE TBillNumberHist" & _
  "( " & _
  "JDeptID int," & _
  "   JBillInfoID int," & _
  "   JBillLastNO int," & _
  "   JMonthNO int, " & _
  "JYear int" & _
  ")"
            PRunTransCmd(strSql)
        End If
        strSql = "  if not exists (select name from syscolumns where name='JYear' and id = (select ID from sysobjects where name = 'TBillNumber'))" & _
 "  Alter Table TBillNumber" & _
 " Add JYear int not null default 0"
        PRunTransCmd(strSql)
        dsTmp = PSelectDSWithTrans("sysobjects", " name ", " where name like 'PK__TBillNumber%'")
        bMark = dsTmp.Tables(0).Rows.Count > 0
        If bMark Then
            sKeyName = dsTmp.Tables(0).Rows(0)("name")
            strSql = "alter table tbillnumber drop CONSTRAINT " & sKeyName
            PRunTransCmd(strSql)
        End If
        strSql = "if not exists (select * from sysobjects where name ='PK__TBillNumber__72910220') " & _
                  "alter table tbillnumber add CONSTRAINT PK__TBillNumber__72910220 PRIMARY KEY(JDeptID,JBillinfoID,JMonthNO,JYear) "
        PRunTransCmd(strSql)
        iYear = PSelectDSWithTrans("TSystempara", " JPara ", " Where JID =41006").Tables(0).Rows(0)("JPara")
        strSql = " update TBillNumber set JYear=" & iYear
        PRunTransCmd(strSql)
        strSql = "insert into TBillNumber select jdeptid,jbillinfoid,0,jmonthno," & iYear + 1 & " from tbillnumber "
        PRunTransCmd(strSql)
    End Sub


  Private Sub PAfterCreate2009_1_20090115()
    Dim strSql As String = ""
 
  End Sub
#End Region

End Class
