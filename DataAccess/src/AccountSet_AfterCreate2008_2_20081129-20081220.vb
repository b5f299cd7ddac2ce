' Two database upgrade steps for AccountSet, each sending a fixed sequence of SQL batches through
' PRunTransCmd, with PSelectDSWithTrans against sysobjects used to check whether a view exists
' before it is dropped. The first step adds permission rows for three functions, moves sender name
' and date out of TInformtext.JText into new columns, and rebuilds two dependent stock views. The
' second adds a body column row, rebuilds an integral-goods view, creates a user/supplier link
' table, grants function 1408 and adds a JAccJID column to ten bill tables. Within each method,
' later batches read columns or views made by earlier ones, so the order must be kept.
Imports System.Data.SqlClient
Imports SystemShare
Partial Public Class AccountSet

    ''' <summary>
    ''' Grants operations 35010 to 35060 on functions 30627, 30625 and 30621 to user 1 and group 1,
    ''' splits the TInformtext text into sender, date and body, then rebuilds VPOrderCarryOutStatus
    ''' and the VPreStockDistribut view that reads from it.
    ''' </summary>
    Private Sub PAfterCreate2008_2_20081129()
        Dim strSql As String
        ' Each guard matches any row with this function and operation pair, whatever its first
        ' column, so the insert for 1 is skipped once any row with the pair exists; six pairs per
        ' batch.
        strSql = " if not exists(select * from TUserfunc where jfunctionid=30627 " & _
            "and joperationid=35010) insert into TUserfunc values(1,30627,35010) " & _
            " if not exists(select * from TUserfunc where jfunctionid=30627 and " & _
            "joperationid=35020) insert into TUserfunc values(1,30627,35020) " & _
            " if not exists(select * from TUserfunc where jfunctionid=30627 and " & _
            "joperationid=35030) insert into TUserfunc values(1,30627,35030) " & _
            " if not exists(select * from TUserfunc where jfunctionid=30627 and " & _
            "joperationid=35040) insert into TUserfunc values(1,30627,35040) " & _
            " if not exists(select * from TUserfunc where jfunctionid=30627 and " & _
            "joperationid=35050) insert into TUserfunc values(1,30627,35050) " & _
            " if not exists(select * from TUserfunc where jfunctionid=30627 and " & _
            "joperationid=35060) insert into TUserfunc values(1,30627,35060) "
        ' Each function gets its own batch; the three TUserfunc batches differ only in the
        ' function id.
        PRunTransCmd(strSql)
        strSql = " if not exists(select * from TUserfunc where jfunctionid=30625 " & _
            "and joperationid=35010) insert into TUserfunc values(1,30625,35010) " & _
            " if not exists(select * from TUserfunc where jfunctionid=30625 and " & _
            "joperationid=35020) insert into TUserfunc values(1,30625,35020) " & _
            " if not exists(select * from TUserfunc where jfunctionid=30625 and " & _
            "joperationid=35030) insert into TUserfunc values(1,30625,35030) " & _
            " if not exists(select * from TUserfunc where jfunctionid=30625 and " & _
            "joperationid=35040) insert into TUserfunc values(1,30625,35040) " & _
            " if not exists(select * from TUserfunc where jfunctionid=30625 and " & _
            "joperationid=35050) insert into TUserfunc values(1,30625,35050) " & _
            " if not exists(select * from TUserfunc where jfunctionid=30625 and " & _
            "joperationid=35060) insert into TUserfunc values(1,30625,35060) "
        PRunTransCmd(strSql)
        strSql = " if not exists(select * from TUserfunc where jfunctionid=30621 " & _
            "and joperationid=35010) insert into TUserfunc values(1,30621,35010) " & _
            " if not exists(select * from TUserfunc where jfunctionid=30621 and " & _
            "joperationid=35020) insert into TUserfunc values(1,30621,35020) " & _
            " if not exists(select * from TUserfunc where jfunctionid=30621 and " & _
            "joperationid=35030) insert into TUserfunc values(1,30621,35030) " & _
            " if not exists(select * from TUserfunc where jfunctionid=30621 and " & _
            "joperationid=35040) insert into TUserfunc values(1,30621,35040) " & _
            " if not exists(select * from TUserfunc where jfunctionid=30621 and " & _
            "joperationid=35050) insert into TUserfunc values(1,30621,35050) " & _
            " if not exists(select * from TUserfunc where jfunctionid=30621 and " & _
            "joperationid=35060) insert into TUserfunc values(1,30621,35060) "
        PRunTransCmd(strSql)
        ' Same six operations per function, now in TUserGroupfunc, where the first value 1 goes to
        ' group 1 rather than user 1.
        strSql = " if not exists(select * from TUserGroupfunc where jfunctionid=30627 " & _
            "and joperationid=35010) insert into TUserGroupfunc values(1,30627,35010) " & _
            " if not exists(select * from TUserGroupfunc where jfunctionid=30627 and " & _
            "joperationid=35020) insert into TUserGroupfunc values(1,30627,35020) " & _
            " if not exists(select * from TUserGroupfunc where jfunctionid=30627 and " & _
            "joperationid=35030) insert into TUserGroupfunc values(1,30627,35030) " & _
            " if not exists(select * from TUserGroupfunc where jfunctionid=30627 and " & _
            "joperationid=35040) insert into TUserGroupfunc values(1,30627,35040) " & _
            " if not exists(select * from TUserGroupfunc where jfunctionid=30627 and " & _
            "joperationid=35050) insert into TUserGroupfunc values(1,30627,35050) " & _
            " if not exists(select * from TUserGroupfunc where jfunctionid=30627 and " & _
            "joperationid=35060) insert into TUserGroupfunc values(1,30627,35060) "
        PRunTransCmd(strSql)
        strSql = " if not exists(select * from TUserGroupfunc where jfunctionid=30625 " & _
            "and joperationid=35010) insert into TUserGroupfunc values(1,30625,35010) " & _
            " if not exists(select * from TUserGroupfunc where jfunctionid=30625 and " & _
            "joperationid=35020) insert into TUserGroupfunc values(1,30625,35020) " & _
            " if not exists(select * from TUserGroupfunc where jfunctionid=30625 and " & _
            "joperationid=35030) insert into TUserGroupfunc values(1,30625,35030) " & _
            " if not exists(select * from TUserGroupfunc where jfunctionid=30625 and " & _
            "joperationid=35040) insert into TUserGroupfunc values(1,30625,35040) " & _
            " if not exists(select * from TUserGroupfunc where jfunctionid=30625 and " & _
            "joperationid=35050) insert into TUserGroupfunc values(1,30625,35050) " & _
            " if not exists(select * from TUserGroupfunc where jfunctionid=30625 and " & _
            "joperationid=35060) insert into TUserGroupfunc values(1,30625,35060) "
        PRunTransCmd(strSql)
        strSql = " if not exists(select * from TUserGroupfunc where jfunctionid=30621 " & _
            "and joperationid=35010) insert into TUserGroupfunc values(1,30621,35010) " & _
            " if not exists(select * from TUserGroupfunc where jfunctionid=30621 and " & _
            "joperationid=35020) insert into TUserGroupfunc values(1,30621,35020) " & _
            " if not exists(select * from TUserGroupfunc where jfunctionid=30621 and " & _
            "joperationid=35030) insert into TUserGroupfunc values(1,30621,35030) " & _
            " if not exists(select * from TUserGroupfunc where jfunctionid=30621 and " & _
            "joperationid=35040) insert into TUserGroupfunc values(1,30621,35040) " & _
            " if not exists(select * from TUserGroupfunc where jfunctionid=30621 and " & _
            "joperationid=35050) insert into TUserGroupfunc values(1,30621,35050) " & _
            " if not exists(select * from TUserGroupfunc where jfunctionid=30621 and " & _
            "joperationid=35060) insert into TUserGroupfunc values(1,30621,35060) "
        PRunTransCmd(strSql)

        ' Each new column is added in its own batch before any update names it, because SQL Server
        ' compiles a whole batch first and rejects a reference to a column the same batch has not
        ' yet created.
        strSql = "alter table TInformtext add JSenderID int"
        PRunTransCmd(strSql)
        strSql = "alter table TInformtext add JSenderDate datetime"
        PRunTransCmd(strSql)

        ' Must run before the text is stripped below, because it reads the sender name as the
        ' characters before the first space. For "alice 2008-11-29 10:00:00 hi" the name is
        ' "alice"; with no matching TUser row the left join gives NULL and isnull stores 0.
        strSql = "update TInformtext set JSenderID=isnull(TUser.JID,0) " & _
            "from TInformtext " & _
            " left outer join TUser on TUser.JUsername=substring(TInformtext.JText,1, patindex('% %',JText)-1)"
        PRunTransCmd(strSql)
        ' Rows without the marker text lose everything up to and including the first space, so
        ' "alice 2008-11-29 10:00:00 hi" becomes "2008-11-29 10:00:00 hi"; rows containing the
        ' marker (patindex of 1 or more) are left as they were.
        strSql = " update TInformtext set JText = " & _
            "             case when patindex('%业务通知：%',JText)<1 then" & _
            "                 substring(JText,patindex('% %',JText)+1,len(JText)-patindex('% %',JText))" & _
            "               else " & _
            "               JText " & _
            "              end " & _
            " from TInformtext"
        PRunTransCmd(strSql)
        ' Reads the first 19 characters of every row, which after the previous step is the date
        ' part, and trims them. SQL Server converts that text to datetime implicitly, so those
        ' characters must parse as a date for the batch to succeed.
        strSql = "update TInformtext set JSenderDate =" & _
                    " ltrim(rtrim(substring(JText,1,19))) from TInformtext"
        PRunTransCmd(strSql)
        ' This runs only after JSenderDate is filled, because it removes the date prefix. Start 20
        ' with length len-19 keeps positions 20 through len; for a 30-character text that is
        ' characters 20 to 30.
        strSql = "update TInformtext set JText =" & _
                    " substring(JText,20,len(JText)-19) from TInformtext"
        PRunTransCmd(strSql)
        ' The date strip leaves the space that followed the date at the front of the body; ltrim
        ' removes it, so " hi" becomes "hi".
        strSql = "update TInformtext set JText = ltrim(JText) from TInformtext"
        PRunTransCmd(strSql)

        Dim bExistView As Boolean
        ' A name match in sysobjects counts as existing; the view is dropped only then, so the
        ' create below never meets an old copy of it.
        bExistView = PSelectDSWithTrans("sysobjects", " where name = 'VPOrderCarryOutStatus'").Tables(0).Rows.Count > 0
        If bExistView Then
            strSql = " Drop View VPOrderCarryOutStatus"
            PRunTransCmd(strSql)
        End If
        '修正VPOrderCarryOutStatus 的执行率计算
        strSql = " create view VPOrderCarryOutStatus " & _
                    "as SELECT VPurchOrderBill.JID, VPurchOrderBill.JBillType, " & _
                    "VPurchOrderBill.JBillDate, " & _
                    "       VPurchOrderBill.JBillCode, VPurchOrderBill.JDeptID, " & _
                    "       ISNULL(dbo.TDepartment.JClassCode, '') AS JDeptCode, " & _
                    "       ISNULL(dbo.TDepartment.JClassName, '') AS JDeptName, " & _
                    "VPurchOrderBill.JStockID, " & _
                    "       dbo.TStock.JClassCode AS JStockCode, " & _
                    "dbo.TStock.JClassName AS JStockName, " & _
                    "       VPurchOrderBill.JHandleID, " & _
                    "ISNULL(dbo.TEmployee.JEmpName, '') AS JHandleName, " & _
                    "       VPurchOrderBill.JChkrID, VPurchOrderBill.JSupClientID, " & _
                    "       ISNULL(dbo.TSupClient.JSupClientCode, '') AS JSupClientCode, " & _
                    "       ISNULL(dbo.TSupClient.JSupClientName, '') AS JSupClientName, " & _
                    "       ISNULL(VPurchBill.JBillType, 0) AS JUseBillType, " & _
                    "dbo.TGoods.JClassID, " & _
                    "       VPurchOrderBill.JGoodsID, " & _
                    "dbo.TGoods.JGoodsCode, dbo.TGoods.JGoodsName, " & _
                    "       dbo.TGoods.JModel, dbo.TGoods.JUnit, " & _
                    "VPurchOrderBill.JGridQty, " & _
                    "       CASE VPurchOrderBill.JGridQty WHEN 0 THEN 0 ELSE round(VPurchOrderBill.JGridAmt " & _
                    "       / VPurchOrderBill.JGridQty, 6) END AS JGridPrice, " & _
                    "VPurchOrderBill.JGridAmt, " & _
                    "       ISNULL(VPurchBill.JGridQty, 0.0) AS JCarryOutQty, " & _
                    "ISNULL(VPurchBill.JGridQty, 0.0) " & _
                    "       * ISNULL(ROUND(VPurchOrderBill.JGridAmt / NULLIF(VPurchOrderBill.JGridQty, 0), 6), 0) " & _
                    "       AS JCarryOut1Amt, VPurchOrderBill.JGridQty - ISNULL(VPurchBill.JGridQty, 0.0) " & _
                    "       AS JBalanceQty, VPurchOrderBill.JGridAmt - ISNULL(VPurchBill.JGridQty, 0.0) " & _
                    "       * ISNULL(ROUND(VPurchOrderBill.JGridAmt / NULLIF(VPurchOrderBill.JGridQty, 0), 6), 0) " & _
                    "       AS JBalanceAmt, CASE WHEN VPurchOrderBill.JGridQty > isnull(VPurchBill.JGridQty, " & _
                    "       0) THEN 0 ELSE 1 END AS JCarryOutID, " & _
                    "       CASE WHEN VPurchOrderBill.JGridQty > isnull(VPurchBill.JGridQty, 0) " & _
                    "       THEN '未完成' ELSE '完成' END AS JCarryOutStatus, " & _
                    "       CASE WHEN (JAuxClassID1 > 0 OR " & _
                    "      JAuxClassID2 > 0 OR " & _
                    "      JUseAuxID > 0) THEN 1 ELSE 0 END AS JUseAuxID " & _
                    "FROM ( SELECT TOrderBill.JID, TOrderBill.JBillType, TOrderBill.JBillDate, " & _
                    "               TOrderBill.JBillCode, TOrderBill.JDeptID, TOrderBill.JStockID, JHandleID, " & _
                    "               TOrderBill.JChkrID, TOrderBill.JSupClientID, TOrderGrid.JGoodsID, " & _
                    "               JGridQty = SUM(TOrderGrid.JGridQty), JGridAmt = SUM(TOrderGrid.JGridAmt) " & _
                    "        FROM TOrderBill LEFT OUTER JOIN " & _
                    "              TOrderGrid ON TOrderGrid.JBillID = TOrderBill.JID " & _
                    "        WHERE TOrderBill.JBillType in(1301) AND TOrderBill.JUseID <> - 1 " & _
                    "        GROUP BY TOrderBill.JID, TOrderBill.JBillType, TOrderBill.JBillDate, " & _
                    "               TOrderBill.JBillCode, TOrderBill.JDeptID, TOrderBill.JStockID, " & _
                    "               TOrderBill.JHandleID, TOrderBill.JChkrID, TOrderBill.JSupClientID, " & _
                    "               TOrderGrid.JGoodsID) VPurchOrderBill LEFT OUTER JOIN " & _
                    "          (SELECT TStockIOBill.JBillType, TStockIOBill.JUseBillType, TStockIOBill.JUseID, " & _
                    "                 TStockIOGrid.JGoodsID, JGridQty = SUM(TStockIOGrid.JGridQty) " & _
                    "         FROM TStockIOBill LEFT OUTER JOIN " & _
                    "               TStockIOGrid ON TStockIOGrid.JBillID = TStockIOBill.JID " & _
                    "         WHERE ((TStockIOBill.JBillType = 1101 AND JDeptID IN " & _
                    "                   (SELECT JDeptID " & _
                    "                  FROM TDeptPara " & _
                    "                  WHERE JParaID = 7007 AND JPara = 0)) OR " & _
                    "               (TStockIOBill.JBillType = 1102 AND JDeptID IN " & _
                    "                   (SELECT JDeptID " & _
                    "                  FROM TDeptPara " & _
                    "                  WHERE JParaID = 7007 AND JPara = 1))) AND " & _
                    "                TStockIOBill.JUseBillType in(1301,1302) AND TStockIOBill.JUseID > 0 " & _
                    "         GROUP BY TStockIOBill.JBillType, TStockIOBill.JUseBillType, " & _
                    "                TStockIOBill.JUseID, TStockIOGrid.JGoodsID )  VPurchBill ON " & _
                    "       VPurchBill.JUseID = VPurchOrderBill.JID AND " & _
                    "       VPurchBill.JGoodsID = VPurchOrderBill.JGoodsID LEFT OUTER JOIN " & _
                    "      dbo.TDepartment ON " & _
                    "       dbo.TDepartment.JID = VPurchOrderBill.JDeptID LEFT OUTER JOIN " & _
                    "      dbo.TSupClient ON " & _
                    "       dbo.TSupClient.JID = VPurchOrderBill.JSupClientID LEFT OUTER JOIN " & _
                    "      dbo.TGoods ON dbo.TGoods.JID = VPurchOrderBill.JGoodsID LEFT OUTER JOIN " & _
                    "      dbo.TStock ON dbo.TStock.JID = VPurchOrderBill.JStockID LEFT OUTER JOIN " & _
                    "      dbo.TEmployee ON dbo.TEmployee.JID = VPurchOrderBill.JHandleID "
        ' The view sums order lines per bill and goods for type-1301 bills whose JUseID is not -1.
        ' It joins the summed stock-in quantities linked by JUseID and goods, taking type 1101 or
        ' 1102 according to the department's parameter 7007. Unit price is amount over quantity
        ' rounded to 6 places, 0 when quantity is 0. Example: ordered 10 for 25 gives price 2.5;
        ' with 4 received, JCarryOut1Amt is 10, JBalanceQty 6, JBalanceAmt 15 and JCarryOutID 0.
        ' It becomes 1 once received reaches or passes ordered.
        PRunTransCmd(strSql)
        Dim bExists As Boolean
        ' VPreStockDistribut selects from VPOrderCarryOutStatus, so it is rebuilt only after that
        ' view has been created above.
        bExists = PSelectDSWithTrans("sysobjects", " where name = 'VPreStockDistribut'").Tables(0).Rows.Count > 0
        If bExists Then
            strSql = " Drop View VPreStockDistribut"
            PRunTransCmd(strSql)
        End If
        '创建 VPreStock表视图
        strSql = "Create View VPreStockDistribut  " & _
                    " as select VCurrentStockAcc.JDeptID,VCurrentStockAcc.JStockID,JStockName=TStock.JClassName," & _
                    "TGoods.JClassID,  " & _
                    " VCurrentStockAcc.JGoodsID,TGoods.JGoodsCode,TGoods.JBarCode,TGoods.JGoodsName,TGoods.JModel,  " & _
                    " TGoods.JUnit,JSupplierID=TGoods.JSupClientID,TGoods.JSupplyType,TGoods.JSeasonID,  " & _
                    " TGoods.JBrandID,TGoods.JSex,TGoods.JPlace,TGoods.JAuxClassID1,TGoods.JAuxClassID2,TGoods.JUseAuxID,  " & _
                    " JStockQty=sum(VCurrentStockAcc.JStockQty),JPreInQty=sum(VCurrentStockAcc.JPreInQty), " & _
                    "JPreOutQty=sum(VCurrentStockAcc.JPreOutQty), " & _
                    "JEndQty=sum(VCurrentStockAcc.JStockQty)+sum(VCurrentStockAcc.JPreInQty)-sum(VCurrentStockAcc.JPreOutQty)   " & _
                    " from       " & _
                    "(select JBillType=0,JDeptID,JStockID,JGoodsID,JStockQty=JOpenQty,JPreInQty=0.0,JPreOutQty=0.0    " & _
                    " from TStockAcc     " & _
                    "union all       " & _
                    "select JBillType,JDeptID,JStockID,JGoodsID, " & _
                    "      JStockQty=JCurrentInQty-JCurrentOutQty,JPreInQty=0.0,JPreOutQty=0.0      " & _
                    " from VGoodsIOSList      " & _
                    " where year(JBillDate)=(select JPara from TSystemPara where JID=41006)      " & _
                    " and month(JBillDate)=(select JPara from TSystemPara where JID=41007)    " & _
                    " union all     " & _
                    "select JBillType,JDeptID,JStockID,JGoodsID,      " & _
                    " JStockQty=0.0,JPreInQty=sum(JBalanceQty),JPreOutQty=0.0      " & _
                    " from VPOrderCarryOutStatus    " & _
                    " where JBillType=1301 and JChkrID>0 and JBalanceQty>0     " & _
                    "group by JBillType,JDeptID,JStockID,JGoodsID  " & _
                    " union all   " & _
                    " select JBillType,JDeptID,JStockID,JGoodsID,   " & _
                    "    JStockQty=0.0,JPreInQty=0.0,JPreOutQty=sum(JBalanceQty)  " & _
                    "     from VPOrderCarryOutStatus  " & _
                    "   where  JBillType=1302 and JChkrID>0 and JBalanceQty>0     " & _
                    "group by JBillType,JDeptID,JStockID,JGoodsID)  " & _
                    "   as VCurrentStockAcc       " & _
                    "left outer join TGoods on TGoods.JID=VCurrentStockAcc.JGoodsID       " & _
                    "left outer join TStock on TStock.JID=VCurrentStockAcc.JStockID      " & _
                    " group by VCurrentStockAcc.JDeptID,VCurrentStockAcc.JStockID,TStock.JClassName,     " & _
                    "  VCurrentStockAcc.JGoodsID,TGoods.JGoodsCode,TGoods.JBarCode,TGoods.JGoodsName,     " & _
                    "  TGoods.JModel,TGoods.JUnit,TGoods.JSupClientID,TGoods.JSupplyType,TGoods.JSeasonID,     " & _
                    "  TGoods.JBrandID,TGoods.JSex,TGoods.JPlace,TGoods.JAuxClassID1,TGoods.JAuxClassID2,TGoods.JUseAuxID,     " & _
                    "  TGoods.JClassID "
        ' Four sources are unioned per department, stock and goods: opening quantity from
        ' TStockAcc; net in-out from VGoodsIOSList for the year and month held in TSystemPara
        ' 41006 and 41007; and positive balances of checked 1301 and 1302 orders as pending in and
        ' out. JEndQty is stock plus pending in minus pending out: opening 100, period -20,
        ' pending in 30, pending out 10 gives 100. Goods or stock without a master row still
        ' appear, with NULL attributes.
        PRunTransCmd(strSql)

    End Sub

    ''' <summary>
    ''' Adds the JPosIntegral body column for function 30900, rebuilds VIntegralGoods, creates
    ''' TUserSupClient, grants function 1408, adds JAccJID to ten bill tables and sets a POS
    ''' parameter.
    ''' </summary>
    Private Sub PAfterCreate2008_2_20081220()
        Dim strSql As String
        Dim bExist As Boolean

        ' The guard keys on function 30900 and the field name, so the row is added once no matter
        ' what its other values are.
        strSql = "if NOT  EXISTS(select * from TBodyCol where jfunctionid=30900 and JFieldName='JPosIntegral') " & _
                 "insert into TBodyCol values(30900,125,'JPosIntegral','单位积分','单位积分',40,0,0,0) "
        PRunTransCmd(strSql)
        ' Same sysobjects check as in the earlier step, so the create below starts from no view of
        ' this name.
        bExist = PSelectDSWithTrans("sysobjects", " where name = 'VIntegralGoods'").Tables(0).Rows.Count > 0
        If bExist Then
            strSql = " Drop View VIntegralGoods"
            PRunTransCmd(strSql)
        End If

        ' SQL Server fixes the column list of i.* when the view is created, so columns added to
        ' TIntegralGoods later appear only after this view is rebuilt; the left join keeps
        ' integral rows whose goods id has no TGoods row, with NULL name and code.
        strSql = " create view VIntegralGoods " & _
                 " as " & _
                 " SELECT i.*, g.JGoodsName, g.JGoodsCode " & _
                 " FROM TIntegralGoods i LEFT OUTER JOIN  " & _
                 " TGoods g ON i.JGoodsID = g.JID " & _
                 " "
        PRunTransCmd(strSql)

        ' Links users to supplier/client ids under an identity key starting at 1; both link
        ' columns default to 0 when an insert leaves them out. There is no existence check here.
        strSql = "CREATE TABLE TUserSupClient(  " & _
                 "JID int IDENTITY(1,1),  " & _
                 " JUserID int DEFAULT 0, " & _
                 "JSupClientID int DEFAULT 0, " & _
                 "PRIMARY KEY(JID))"
        PRunTransCmd(strSql)

        ' Unlike the earlier guards, this one checks user 1 and the function only. All seven
        ' operations, including 35051, are added together when user 1 has no 1408 row, and none
        ' are added when user 1 has any 1408 row.
        strSql = "if not exists(select JID from tuserfunc where JFunctionID=1408 and juserid=1) " & _
                "begin insert into tuserfunc values (1,1408,35010) " & _
                "insert into tuserfunc values (1,1408,35020) " & _
                "insert into tuserfunc values (1,1408,35030) " & _
                "insert into tuserfunc values (1,1408,35040) " & _
                "insert into tuserfunc values (1,1408,35050) " & _
                "insert into tuserfunc values (1,1408,35051) " & _
                "insert into tuserfunc values (1,1408,35060) end "
        PRunTransCmd(strSql)


        ' Same all-or-nothing grant for group 1 in tusergroupfunc.
        strSql = "if not exists(select JID from tusergroupfunc where JFunctionID=1408 and JUserGroupID=1) " & _
                "begin insert into tusergroupfunc values (1,1408,35010) " & _
                "insert into tusergroupfunc values (1,1408,35020) " & _
                "insert into tusergroupfunc values (1,1408,35030) " & _
                "insert into tusergroupfunc values (1,1408,35040) " & _
                "insert into tusergroupfunc values (1,1408,35050) " & _
                "insert into tusergroupfunc values (1,1408,35051) " & _
                "insert into tusergroupfunc values (1,1408,35060) end "
        PRunTransCmd(strSql)

        ' Gives 1408/35010 to each user holding 1407/35010 who lacks it. The positional select
        ' puts JUserID first, matching the earlier values(1, function, operation) rows. User 1
        ' already got the row in the batch above when it had no 1408 rows, so it is filtered out
        ' here. A user with two 1407/35010 rows gets two inserts.
        strSql = "insert into tuserfunc  " & _
                "select JUserID,JFunctionID=1408,JOperationID=35010 from tuserfunc " & _
                "where JUserID not in(select JUserID from tuserfunc where JFunctionID=1408 and JOperationID = 35010 ) " & _
                "and JFunctionID = 1407 And JOperationID = 35010 "
        PRunTransCmd(strSql)

        ' All ten ALTERs share one batch, and none of them refers to the new column afterwards, so
        ' SQL Server accepts it; existing rows get NULL in the new nullable column.
        strSql = "alter table tstockiobill " & _
        " add JAccJID integer " & _
        " alter table TConstructionBill " & _
        " add JAccJID integer " & _
        " alter table TAdjBill " & _
        " add JAccJID integer " & _
        " alter table TPayCollectBill " & _
        " add JAccJID integer " & _
        " alter table TIncomeExpensesBill " & _
        " add JAccJID integer " & _
        " alter table TBankTransBill " & _
        " add JAccJID integer " & _
         " " & _
        " alter table TInOneAccBill add JAccJID integer " & _
        "alter table TPosBillHist add JAccJID integer " & _
        "alter table  TInvoiceBill add JAccJID integer " & _
        "alter table TSettleBill add JAccJID integer "
        PRunTransCmd(strSql)

        ' Runs as a separate batch after the ALTERs, because a batch naming JAccJID would fail to
        ' compile before the column exists. It turns the NULLs from the ALTERs into 0 for every
        ' existing row in the ten tables.
        strSql = "update tstockiobill set JAccJID=0 " & _
        "update TConstructionBill set JAccJID=0 " & _
        "update TAdjBill set JAccJID=0 " & _
        "update TPayCollectBill set JAccJID=0 " & _
        "update TIncomeExpensesBill set JAccJID=0 " & _
        "update TBankTransBill set JAccJID=0 " & _
         "update TInOneAccBill set JAccJID=0 " & _
        "update TPosBillHist set JAccJID=0 " & _
        "update TInvoiceBill set JAccJID=0 " & _
        "update TSettleBill set JAccJID=0 "
        PRunTransCmd(strSql)


        ' Changes every tpospara row with order id 49; when no such row exists the update changes
        ' nothing and does not fail.
        strSql = "update tpospara set jpara=1 where jparaorderid=49 "
        PRunTransCmd(strSql)

    End Sub

End Class
