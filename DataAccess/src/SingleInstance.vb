' Loads point-of-sale download data from SQL Server into DataSets and returns each set as a
' compressed byte array, letting only one call per instance run at a time. PGetAllDataForPOS picks
' a version-dependent list of table names and has PSetAllDataForPOSCondition build one SQL text
' per name at the same index. PAddNewDownLoadDT and PAddSeleTable then append more name and query
' pairs. Each result is filled into a table named by its entry, and the machine's last bill with
' its lines is added. PGetAllDataForPOSByXml loads stock and supplier price tables, each switched
' on by a machine parameter. Both public calls share objConnection, objDataAdapter and bWait:
' PEnterWait must run before PBuildString and before the connection opens, and every exit path
' sets bWait back to False.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports SystemShare
Imports SystemShare.SystemLogic

Partial Public Class SingleInstance
    Inherits TransBasic
    Implements ISingleInstance

#Region "Interface Sub & Function ..."
    ''' <summary>
    ''' True while a public download call is running. It is set under oWaitLock in PEnterWait and
    ''' reset to False directly by the calling method on each exit, including the early return after
    ''' PBuildString fails.
    ''' </summary>
    Private bWait As Boolean = False
    ''' <summary>
    ''' Lock object that only guards the test-and-set of bWait in PEnterWait.
    ''' </summary>
    Private ReadOnly oWaitLock As New Object

    ' Waits, polling once a second, until no other call holds bWait, then takes it.
    Private Sub PEnterWait()
        Do
            SyncLock oWaitLock
                If bWait = False Then
                    bWait = True
                    Exit Sub
                End If
            End SyncLock
            ' The sleep happens after leaving the SyncLock block, so the lock is not held while
            ' waiting; a waiting caller notices the release within about one second.
            System.Threading.Thread.Sleep(1000)
        Loop
    End Sub

    Public Function PGetAllDataForPOS(ByVal iMachineID As Integer, ByVal iDeptID As Integer, ByVal iDALPara() As Integer, ByVal iDeptGoods As Integer) As Byte() Implements ISingleInstance.PGetAllDataForPOS
        Dim bytCompressBill As Byte() = Nothing
        Dim iRe, i As Integer
        Dim ds As New DataSet
        Dim dsBill As New DataSet
        Dim sCon As String
        Dim sCollectCon As String
        Dim sCONArray() As String
        Dim sTName() As String

        '2006.10.12:Enable整理基础资料的时候，重新整一个DAL，同时写对应的Logic
        If SystemShare.SystemPara.iVerID = 10 Then
            ' Version 10 list with 28 names. Position matters: table sTName(i) is loaded by
            ' sConArray(i), so index 26 (CMembercardIntegralBalance) takes its rows from the
            ' stored procedure text built for index 26.
            sTName = New String() {"VUserAndGroup", "TUserFunc", "TPosPara", _
                               "TSystemPara", "TPosBill", "TEmployee", "VGoods", _
                               "VAuxRelation", "TPromoSale", "TGoodsPrice", _
                               "VMemberCard", "TPosSettlement", "TMultiUnit", "TPerSalePresentBill", "TPerSalePresentGrid", "TGoodsClassDisc", "VSaveCard", "VAuxRelation1", "VAuxRelationManual", "VPosClient", "TPosOperGoodsDisc", "TDepartment", "TSaveCardClassItemDisc", "TSaveCardGoodsClassDisc", "VSaveCardGoodsDisc", "VServiceCardFillAmt", "CMembercardIntegralBalance", "TMemCardConsumeDisc"}
        Else
            ' Other versions use 34 names. Indices 0 to 21 match the version 10 list and later
            ' ones differ, so PSetAllDataForPOSCondition builds indices 22 to 33 in a separate
            ' branch.
            sTName = New String() {"VUserAndGroup", "TUserFunc", "TPosPara", _
                               "TSystemPara", "TPosBill", "TEmployee", "VGoods", _
                               "VAuxRelation", "TPromoSale", "TGoodsPrice", _
                               "VMemberCard", "TPosSettlement", "TMultiUnit", "TPerSalePresentBill", "TPerSalePresentGrid", "TGoodsClassDisc", "VSaveCard", "VAuxRelation1", "VAuxRelationManual", "VPosClient", "TPosOperGoodsDisc", "TDepartment", "VGoodsAndMultiUnit", "TCookMethod", "VConstruction", "VGoodsSuitList", "TDineTableNum", "T100Add1Bill", "V100Add1Grid", "TPosExcelPrint", "TSecondPromoleBill", "TSecondPromoleGrid", "CMembercardIntegralBalance", "TMemCardConsumeDisc"}
        End If

        ' Must come before PBuildString and the shared connection, which another running call
        ' could still be using.
        PEnterWait()

        ' A negative result means setup failed. bWait is released by hand here because this return
        ' is outside the Try whose Finally would otherwise reset it.
        iRe = PBuildString(iDALPara)
        If iRe < 0 Then
            bWait = False
            Return Nothing
        End If
        Try

            objConnection.Open()

            ' sTName is passed ByRef. Entry 6 is renamed to TGoods and the array grows by the
            ' appended tables, so the loop below walks the longer array.
            sCONArray = PSetAllDataForPOSCondition(iMachineID, iDeptID, sTName, iDeptGoods)
            objDataAdapter.SelectCommand = New SqlClient.SqlCommand
            objDataAdapter.SelectCommand.Connection = objConnection
            objDataAdapter.SelectCommand.CommandType = CommandType.Text
            For i = 0 To sTName.Length - 1
                ' Entries never assigned are Nothing, which equals "" in VB string comparison, so
                ' those tables are skipped. For example, VAuxRelation at index 7 is skipped unless
                ' the tens part of iVerID is 6.
                If sCONArray(i) = "" Then
                    Continue For
                End If
                objDataAdapter.SelectCommand.CommandText = sCONArray(i)
                objDataAdapter.SelectCommand.ExecuteNonQuery()
                ' Fill with a table name creates that table in ds, so each query's result becomes
                ' its own named table.
                objDataAdapter.Fill(ds, sTName(i))
            Next

            ' TPosBill holds only this machine's bills with the month's highest JSequenceID. It is
            ' renamed TLastBill to match the name used in the history branch, and row 0's JID keys
            ' both line queries.
            If ds.Tables("TPosBill").Rows.Count > 0 Then
                ds.Tables("TPosBill").TableName = "TLastBill"

                '最后一笔底帐单头
                sCon = " select * from TPosGrid " & _
                       " where JBillID = " & CStr(ds.Tables("TLastBill").Rows(0)("JID"))
                objDataAdapter.SelectCommand.CommandText = sCon
                objDataAdapter.SelectCommand.ExecuteNonQuery()
                objDataAdapter.Fill(ds, "TLastGrid")
                '最后一笔底帐单身
                sCon = " select * from TPosCollectGrid " & _
                       " where JBillID = " & CStr(ds.Tables("TLastBill").Rows(0)("JID"))
                objDataAdapter.SelectCommand.CommandText = sCon
                objDataAdapter.SelectCommand.ExecuteNonQuery()
                objDataAdapter.Fill(ds, "TLastCollectGrid")
                '最后一笔收款单身
            Else
                '可能是结算，需查询历史销售表
                '冗余字段先取好，可以优化掉
                sCon = " select JBillID as JID,JMachineID,JStockID,JInputrID,JSequenceID,JBillDate,JCustomID,JBillAmt,JHandleID" & _
                    " from TPosBillHist where year(JBillDate) =" + Now.Year.ToString + _
                    " and month(JBillDate) =" + Now.Month.ToString + _
                    " and JMachineID = " + iMachineID.ToString + _
                    " and JSequenceID = (select max(JSequenceID) from TPosBillHist where year(JBillDate) = " + Now.Year.ToString + _
                    " and month(JBillDate) =" + Now.Month.ToString + _
                    " and JMachineID =" + iMachineID.ToString + ")"

                ' No current bill this month, so TPosBillHist is searched with the same filter.
                ' JBillID is aliased as JID so TLastBill has the same key column in both branches.
                ' The separate dsBill lets Tables(0) hold only this result before it is merged
                ' into ds.
                objDataAdapter.SelectCommand.CommandText = sCon
                objDataAdapter.SelectCommand.ExecuteNonQuery()
                objDataAdapter.Fill(dsBill, "TLastBill")
                If dsBill.Tables(0).Rows.Count > 0 Then
                    '可能当天还有没有结算的情况
                    ds.Merge(dsBill)
                    ' The history line tables are keyed by the history bill's id.
                    sCon = " select * from TPosGridHist" & _
                        " where JBillID = " & CStr(dsBill.Tables("TLastBill").Rows(0)("JID"))
                    '最后一笔底帐单头
                    sCollectCon = " select * from TPosCollectGridHist" & _
                        " where JBillID = " & CStr(dsBill.Tables("TLastBill").Rows(0)("JID"))
                Else
                    ' No bill in either table. The JID filter of -66 still fills TLastGrid and
                    ' TLastCollectGrid from the current tables, so both names exist in ds
                    ' whichever branch ran.
                    sCon = " select * from TPosGrid  where JID = -66"
                    sCollectCon = " select * from TPosCollectGrid where JID = -66"
                End If

                objDataAdapter.SelectCommand.CommandText = sCon
                objDataAdapter.SelectCommand.ExecuteNonQuery()
                objDataAdapter.Fill(ds, "TLastGrid")
                '最后一笔单身
                objDataAdapter.SelectCommand.CommandText = sCollectCon
                objDataAdapter.SelectCommand.ExecuteNonQuery()
                objDataAdapter.Fill(ds, "TLastCollectGrid")
            End If

            '最后收款，用于不更新最后一张单
            bytCompressBill = PCompressPosDataset(ds)
        Catch ex As Exception

            ' Any failure, such as a SQL error or an unexpected table, reaches the caller as
            ' Nothing rather than as an exception.
            bytCompressBill = Nothing
        Finally

            ' Runs after success or failure: it closes the shared connection and clears bWait so a
            ' waiting PEnterWait can proceed.
            objConnection.Close()
            ds = Nothing
            dsBill = Nothing
            sTName = Nothing
            sCONArray = Nothing
            bWait = False
        End Try

        Return bytCompressBill
    End Function

    Public Function PGetAllDataForPOSByXml(ByVal iMachineID As Integer, ByVal iDeptID As Integer, ByVal iDALPara() As Integer) As Byte() Implements ISingleInstance.PGetAllDataForPOSByXml
        Dim bytCompressBill As Byte() = Nothing
        Dim iRe As Integer
        Dim dsGoods As New DataSet
        Dim dsPara As New DataSet

        Dim sCon As String
        Dim sTName() As String


        PEnterWait()

        iRe = PBuildString(iDALPara)
        If iRe < 0 Then
            bWait = False
            Return Nothing
        End If
        Try

            objConnection.Open()

            ' Parameter order 15 for this machine switches the stock download on.
            sCon = " select JPara from tpospara where JMachineID =" & iMachineID & " and JParaOrderID = 15"
            objDataAdapter.SelectCommand.CommandText = sCon
            objDataAdapter.SelectCommand.ExecuteNonQuery()
            objDataAdapter.Fill(dsPara, "TPosPara")
            ' Rows(0) expects the parameter row to exist; if it is absent, the exception goes to
            ' the Catch and the call returns Nothing. JPara is compared late-bound.
            If dsPara.Tables("TPosPara").Rows(0)("JPara") > 0 Then

                '查询仓位库存
                sCon = " select JPara from TPosPara " & _
                    " where JParaOrderID = 1 and JMachineID =" + iMachineID.ToString
                objDataAdapter.SelectCommand.CommandText = sCon
                objDataAdapter.SelectCommand.ExecuteNonQuery()
                objDataAdapter.Fill(dsPara, "TPosParaStock")
                ' The stock id comes from parameter order 1, the same row PGetiStockIDbyiMachineID
                ' reads. JID is a null placeholder, JNowQty is exposed as JStockQty, and
                ' zero-quantity rows are left out.
                sCon = " select JID=null,JGoodsID,JAuxAttID1,JAuxAttID2,JStockQty=JNowQty" & _
                     " from VAuxGoodsStock Where JStockID =" & dsPara.Tables("TPosParaStock").Rows(0)("JPara") & " and JNowQty<> 0 "
                objDataAdapter.SelectCommand.CommandText = sCon
                objDataAdapter.SelectCommand.ExecuteNonQuery()
                objDataAdapter.Fill(dsGoods, "VAuxGoodsStock")

            End If

            ' A fresh DataSet is needed because filling the existing TPosPara table would append
            ' rows, leaving Rows(0) on the order 15 row instead of order 38.
            dsPara = New DataSet
            sCon = " select JPara from tpospara where JMachineID =" + iMachineID.ToString + " and JParaOrderID = 38"
            objDataAdapter.SelectCommand.CommandText = sCon
            objDataAdapter.SelectCommand.ExecuteNonQuery()
            objDataAdapter.Fill(dsPara, "TPosPara")
            ' With both parameters off, dsGoods stays without tables and is still compressed and
            ' returned.
            If dsPara.Tables("TPosPara").Rows(0)("JPara") > 0 Then
                ' Price rows of every supplier linked to this department through TSupplydept.
                sCon = " select * from TSupClientGoodsPrice where JSupClientID in (select JSupplyID from TSupplydept where JDeptID =" + iDeptID.ToString + ")"

                objDataAdapter.SelectCommand.CommandText = sCon
                objDataAdapter.SelectCommand.ExecuteNonQuery()
                objDataAdapter.Fill(dsGoods, "TSupClientGoodsPrice")
            End If

            '最后收款，用于不更新最后一张单
            bytCompressBill = oSystemLogic.CompressObject(dsGoods)
        Catch ex As Exception

            bytCompressBill = Nothing
        Finally

            objConnection.Close()
            dsGoods = Nothing
            dsPara = Nothing
            sTName = Nothing
            bWait = False
        End Try

        Return bytCompressBill
    End Function

    ''' <summary>
    ''' Returns an array where entry i is the SQL for sTName(i). It also renames sTName(6) and,
    ''' through PAddNewDownLoadDT, grows sTName.
    ''' </summary>
    Private Function PSetAllDataForPOSCondition(ByVal iMachineID As Integer, ByVal iDeptID As Integer, ByRef sTName() As String, ByVal iDeptGoods As Integer) As String()
        ' Sized before any appends: 28 entries for version 10 and 34 otherwise.
        Dim sConArray(sTName.Length - 1) As String

        sConArray(0) = " select * from " & sTName(0) & _
                       " where JIdentityID = 6 or JIdentityID = 7 "

        ' User rights only for the identity 6 and 7 users and groups loaded at index 0.
        sConArray(1) = "  select * from  " & sTName(1) & _
          " where JUserID in (select JID from VUserAndGroup where JIdentityID = 6 or JIdentityID = 7) "

        sConArray(2) = " select * from " & sTName(2) & _
                       " where JMachineID = " & iMachineID

        sConArray(3) = " select * from  " & sTName(3)

        ' Selects this machine's bill with the highest sequence in the current calendar month.
        sConArray(4) = "select * from " & sTName(4) & _
            " where year(JBillDate) =" + Now.Year.ToString + _
            " and month(JBillDate) =" + Now.Month.ToString + _
            " and JMachineID = " + iMachineID.ToString + _
            " and JSequenceID = (select max(JSequenceID) from TPosBill where year(JBillDate) = " + Now.Year.ToString + _
            " and month(JBillDate) =" + Now.Month.ToString + _
            " and JMachineID =" + iMachineID.ToString + ")"

        sConArray(5) = " select JID,JEmpCode,JEmpName from " & sTName(5) & _
                       " where JDeptID = " & iDeptID & " and JNoUse = 0 "
        If iVerID = 10 Then
            sConArray(6) = " select JID,JGoodsCode,JGoodsName,JModel,JUnit,JBarCode,JPYCode,JClassID,JAuxClassID1,JAuxClassID2,JUseAuxID,JMainProductsMark,JPointSalePrice,JSale3Price,JSale4Price,JSale5Price,JSale6Price,JSale7Price,JWholeSalePrice,JMainProductsMark,JMinInPrice,JPriceAttID,JTaxRate,JChangePrice,JRetailDiscRate,JPlace from " & sTName(6) & _
                        " where JNoUse = 0"
            ' VGoods rows are stored under the name TGoods in both branches because the entry is
            ' renamed after its SQL is built.
            sTName(6) = "TGoods"
        Else
            '2006.4.26:加更新JWeigh字段用于判断是不是称重商品
            sConArray(6) = " select JID,JGoodsCode,JGoodsName,JModel,JUnit,JBarCode,JPYCode,JClassID,JAuxClassID1,JAuxClassID2,JUseAuxID,JPointSalePrice,JSale3Price,JSale4Price,JSale5Price,JSale6Price,JSale7Price,JWholeSalePrice,JMainProductsMark,JMinInPrice,JPriceAttID,JTaxRate,JWeigh,JChangePrice,JRetailDiscRate,JGoodsAttribute,JPlace from " & sTName(6) & _
                                   " where JNoUse = 0"
            sTName(6) = "TGoods"
        End If

        If iDeptGoods = 1 Then
            ' With department goods on, only shared goods (JShareUse=0) or goods assigned to this
            ' department in TDeptGoods are sent.
            sConArray(6) &= "  and (JShareUse=0 or JID  in (select JGoodsID from TDeptGoods where JDeptID=" + iDeptID.ToString + " ))"
        End If

        ' Integer division test: iVerID 63 gives 6.3, Int gives 6, so the query is set; for other
        ' versions entry 7 stays Nothing and is skipped.
        If Int(iVerID / 10) = 6 Then sConArray(7) = " select * from  " & sTName(7)

        '2006.8.25:取促销表时，获取当前部门的及本店的
        sConArray(8) = " select JDeptID,JGoodsID,JMultiUnitID,JIsPeriod,JPromoSalePrice,JPeriodDay,JBeginTime,JBeginTimeDisp = case JIsPeriod when 1 then cast(CONVERT(char(20),JBeginTime,108) as varchar(20)) else cast(CONVERT(char(20),JBeginTime, 120) as varchar(20)) end,JEndTime,JEndTimeDisp = case JIsPeriod when 1 then cast(CONVERT(char(20), JEndTime,108) as varchar(20)) else cast(CONVERT(char(20), JEndTime, 120) as varchar(20)) end From " & sTName(8) & _
                       " where JDeptID in ( " & iDeptID & ",0)"

      
        '2006.9.13:修改点价方式+折扣率方式失效的问题（修正方法：屏蔽TGoodsPrice表的主商品点价和折扣率为0的过滤）
        sConArray(9) = " select JGoodsID,JPointSalePrice,JSale3Price,JMultiUnitID,JRetailDiscRate,JMinInPrice from " & _
            sTName(9) & " where JDeptID = " & iDeptID

        ' The end date is turned into a number as year×10000 + month×100 + day, so month 3, day 7
        ' adds 307. Comparing these numbers follows calendar order, and cards ending today are
        ' still included.
        sConArray(10) = " select JID,JEmpCode,JEmpName,JPassWord,JTele,JMobileNumber,JIdentityCode," _
                & "JDiscID,JDiscRate,JStateID,JNoUse,JOpenFillAmt,JEndQty,JFillID,JDeptName,JCardType, JNoDiscWhenZero  " _
                & "from " & sTName(10) & " where JNoUse = 0 and year(JEndDate)*10000+month(JEndDate)*100+day(JEndDate) >=" & _
                (Now.Year * 10000 + Now.Month * 100 + Now.Day).ToString()
        '2005.12.16修改：没有过期的卡必需下载下来
        sConArray(11) = " select * from " & sTName(11) & " Order By JID"
        '排序为了前台编号:0,1,2.....

        'Multiuint
        sConArray(12) = " select TMultiUnit.JID,TMultiUnit.JGoodsID,TMultiUnit.JBarCode,TMultiUnit.JUnit," & _
                        "TMultiUnit.JTransRate,TMultiUnit.JPointSalePrice,TMultiUnit.JSale3Price," & _
                        "TMultiUnit.JWholesalePrice,TMultiUnit.JSale4Price,TMultiUnit.JSale5Price,TMultiUnit.JSale6Price from  " & sTName(12)
        ' Multi-unit rows get the same department goods filter, through a join to TGoods.
        If iDeptGoods = 1 Then
            sConArray(12) &= " left outer join TGoods on TGoods.JID=TMultiUnit.JGoodsID " & _
        " where (TGoods.JShareUse=0 or TGoods.JID  in (select JGoodsID from TDeptGoods where JDeptID=" + iDeptID.ToString + " ))"
        End If

        '2006.9.20:特价销售
        sConArray(13) = " select * from " & sTName(13) & " Where JDeptID =" + iDeptID.ToString

        ' Present grid lines are limited to lines of this department's present bills.
        sConArray(14) = " select * from " & sTName(14) & " Where JBillID in (select JID from TPerSalePresentBill Where JDeptID =" & _
        iDeptID & ")"

        ' Class discounts for this department or department 0, only where JChooseID is 1.
        sConArray(15) = " select * from " & sTName(15) & " Where JDeptID in (0," & _
                iDeptID & ") and JChooseID =1"
        '2006.9.14:Enable基础资料整理
        '自助卡
        If iVerID = 10 Then
            ' Version 10 fills indices 22 to 27 here; other versions fill 22 to 33 further down.
            sConArray(16) = " select JID,JSaveCardCode,JSaveCardName,JPassword,JEndAmt,JEndDate,JCardType," & _
                "jmemcardid,JCardClassID,JStateID,JOpenAmt,JPeriodLimitID,JSaveCardType,JDeptName from " & sTName(16) & " Where JStateID =1 "

            '自助卡优惠
            sConArray(22) = " select * from " & sTName(22)
            '自助卡分类优惠率
            sConArray(23) = " select * from " & sTName(23)
            '自助卡分类优惠率
            sConArray(24) = " select * from " & sTName(24)
            'Enable获取自助卡消费服务卡金额
            sConArray(25) = " select * from " & sTName(25)
            ' The stored procedure runs as command text. Its result becomes the table named by
            ' sTName(26).
            sConArray(26) = " CMembercardIntegralBalance @BalanceType = 1, @sFields = ' JMemberCardID, JEndQty ' "
            sConArray(27) = "SELECT  * FROM TMemCardConsumeDisc "

        Else
            '2007.9.28:自助卡预付过滤
            sConArray(16) = " select JID,JSaveCardCode,JSaveCardName,JPassword,JEndAmt,JEndDate,JCardType" & _
                ",JStateID,JOpenAmt,JPeriodLimitID,JStateID,JDeptName from " & sTName(16) & " Where JStateID =1 and JCardType=2"
        End If

        sConArray(17) = " select * from " & sTName(17)
        sConArray(18) = " select * from " & sTName(18)

        '2007.2.27:仅取本部门的供应商
        sConArray(19) = " select * from " & sTName(19) & " where JDeptID = " & iDeptID.ToString
        sConArray(20) = " select * from " & sTName(20) & " where JChooseID =1 "

        sConArray(21) = " select * from " & sTName(21)

        ' Non-version-10 indices 22 to 33, aligned with the longer name list.
        If iVerID <> 10 Then
            sConArray(22) = "select * from " & sTName(22)
            sConArray(23) = "select * from " & sTName(23)
            sConArray(24) = "select * from " & sTName(24)
            sConArray(25) = "Select * from " & sTName(25)
            sConArray(26) = "select * from " & sTName(26)

            sConArray(27) = "select * from " & sTName(27) & " where JChkrID>0 "
            ' Grid lines are restricted to the same checked bills (JChkrID>0) that index 27 loads.
            sConArray(28) = "select * from " & sTName(28) & " where JBillID in (select jid from " & sTName(27) & " where JChkrID>0) "
            sConArray(29) = " select * from " & sTName(29) & " where jmachineid=" & iMachineID

            ' Wrapping JUseDept in commas makes the LIKE match whole ids. For example, "3,15"
            ' becomes ",3,15," and matches '%,15,%' for department 15 but not '%,5,%' for
            ' department 5.
            sConArray(30) = "SELECT * FROM TSecondPromoleBill WHERE JChkrID>0 AND JUseID>=0 and ','+JUseDept+',' like '%," & iDeptID & ",%'"
            sConArray(31) = "SELECT * FROM TSecondPromoleGrid WHERE JBillID IN (SELECT jid FROM TSecondPromoleBill WHERE JChkrID>0 AND JUseID>=0 and ','+JUseDept+',' like '%," & iDeptID & ",%')"

            sConArray(32) = " CMembercardIntegralBalance @BalanceType = 1, @sFields = ' JMemberCardID,JYearCustomAmt,JEndQty ' "

            sConArray(33) = "SELECT  * FROM TMemCardConsumeDisc "
        End If

        '2010.6下载增加新需求的表
        PAddNewDownLoadDT(sTName, sConArray, iMachineID)

        Return sConArray
    End Function

    ''' <summary>
    ''' Appends tables after the fixed list, so their indices depend on the list length, starting at
    ''' 28 or 34.
    ''' </summary>
    Private Sub PAddNewDownLoadDT(ByRef sTName() As String, ByRef sConArray() As String, ByVal iMachineID As Integer)
        Dim sCon As String
        Dim iStockID As Integer
        Dim sTableName As String
        ' Left converts the integer version to text and takes its first character. For example, 31
        ' gives "3", which matches Case 3, while 10 gives "1", which matches neither case.
        Select Case Left(SystemShare.SystemPara.iVerID, 1)
            Case 3, 9
                '请求此仓位的卖场数量
                iStockID = PGetiStockIDbyiMachineID(iMachineID)
                ' A result of 0 means there was no parameter row or the lookup failed; the
                ' product-code stock table is then not downloaded.
                If iStockID > 0 Then
                    sTableName = "VProductCodeStock"
                    sCon = "select JGoodsID,JGoodsCode,JGoodsName,JProductCode,JCurQty,JProductCodeQty" & _
                    " from VProductCodeStock where JStockID = " + iStockID.ToString + " and JProductCodeQty > 0"
                    PAddSeleTable(sTName, sConArray, sTableName, sCon)
                End If

        End Select
        ' TStock and TBasicSort are appended for every version.
        sTableName = "TStock"
        sCon = " select * from TStock"
        PAddSeleTable(sTName, sConArray, sTableName, sCon)
        sTableName = "TBasicSort"
        ' Only categories of function 30600 that are shown in POS and are nobody's parent, meaning
        ' leaf categories.
        sCon = " select * from TBasicSort where jfunctionid = 30600 and jdontshowinpos = 0 and jid not in (select jparentid from tbasicsort where jfunctionid = 30600)"
        PAddSeleTable(sTName, sConArray, sTableName, sCon)

    End Sub

    ''' <summary>
    ''' ReDim Preserve creates a new array one longer, so ByRef is needed for callers to see it. For
    ''' example, length 30 becomes 31 and the new pair goes at index 30. A space is prefixed to the
    ''' SQL.
    ''' </summary>
    Private Sub PAddSeleTable(ByRef sTName() As String, ByRef sConArray() As String, ByVal sTableName As String, ByVal sConStr As String)
        ReDim Preserve sTName(sTName.Length)
        sTName(sTName.Length - 1) = sTableName
        ReDim Preserve sConArray(sConArray.Length)
        sConArray(sConArray.Length - 1) = " " + sConStr
    End Sub

    Private Function PGetiStockIDbyiMachineID(ByVal iMachineID As Integer) As Integer
        Try
            ' Parameter order 1 holds the machine's stock id.
            Dim iDS As DataSet = PSelectDSWithNOTrans("TPospara", " Where JMachineID =" + iMachineID.ToString + " and JParaOrderID =1")
            If PDSHasRows(iDS) = True Then
                Return iDS.Tables(0).Rows(0)("JPara")
            End If
        Catch ex As Exception
            ' Errors are swallowed and the function falls through to return 0.
            ex.ToString()
        End Try
        
        Return 0
    End Function

#End Region


End Class
