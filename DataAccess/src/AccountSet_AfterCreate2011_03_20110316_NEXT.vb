' Updates database rows and a view used by member-card features, and recalculates loyalty points
' on POS bills. The schema routine registers a display column and redefines the stored-value
' ledger view, sending each statement to PRunTransCmd in turn. The points routine reads a bill
' table and its matching grid table, then picks a calculation by the card class's integral method.
' It scales the result by a birthday multiplier and a time-period multiplier from the two helper
' functions. Finally it writes both tables back through PUpDateTableByTrans.
Imports System.Data.SqlClient
Imports System.Data
Imports SystemShare


Partial Public Class AccountSet

#Region "  For VIEW "


#End Region

    ''' <summary>
    ''' Runs two independent commands in order: a guarded column insert, then a view redefinition.
    ''' ALTER VIEW needs VMemberCardValueIOList to exist already.
    ''' </summary>
    Private Sub PAfterCreate2011_03_20110316_NEXT()
        Dim cmdBody As String
        '1、修改视图
        cmdBody = "IF NOT EXISTS(SELECT 1 FROM TBodyCol WHERE JFunctionID=61607 AND JFieldName='JReceiveDaten' )" & _
                            " INSERT INTO TBodyCol (JFunctionID,JNameNumber,JFieldName,JSystemName,JCustomName,JColumnWidth,JIsPrint,JIsDisp,JTextAlignID,JCoustomWith) " & _
                            " VALUES(61607,8,'JReceiveDaten','收款日期','',25,1,1,0,80)"
        ' The IF NOT EXISTS check keys on function 61607 plus the field name, so running this
        ' again adds no second TBodyCol row.
        PRunTransCmd(cmdBody)

        ' Each UNION branch maps one source onto the same column list. Recharges from TSaveBill
        ' and points-to-value bills fill JCurrentInAmt. POS card payments from the current and
        ' history tables, and member consume bills, fill JCurrentOutAmt with type 1207 or their
        ' own type. The = against the TPosSettlement subquery needs at most one row with JMarkID
        ' 5: more raise a SQL error, and none yields no POS rows.
        cmdBody = "alter VIEW VMemberCardValueIOList " &
    "AS  " &
    "SELECT IOList.*,JDeptCode=isnull(d.JClassCode,''),JDeptName=isnull(d.JClassName,''), JCardCode=isnull(m.JEmpCode,''),JCardName=isnull(m.JEmpName,''),JCardClassID , JCardClassName=isnull(c.JClassName,'')," &
    "JEmpCode=ISNULL(e.JEmpCode,''), JEmpName=ISNULL(e.JEmpName,''),JUserCode=ISNULL(u.JUserCode,''),JUserName=ISNULL(u.JUserName,'')" & vbTab &
    " FROM " & vbTab &
    " (" & vbTab &
    "SELECT JID,JBillCode,JBillDate,JDeptID,JBillType,JMemberCardID=JSaveCardID,JCurrentInAmt=JBillAmt,JCurrentOutAmt=0.0, " & vbTab &
    "JHandleID,JInputrID,JMemo,JSummary ='充值'  " & vbTab &
    "FROM TSaveBill WHERE  JCardType = 2 AND JUseID >=0   " &
    "  " &
    "UNION ALL  " & vbTab &
    "SELECT b.JID,JBillCode=cast(JSequenceID AS varchar(20)),JBillDate,JDeptID,JBillType=1207,JMemberCardID=JSaveCardID,JCurrentInAmt=0.0, " & vbTab &
    "JCurrentOutAmt=JCollectAmt,JHandleID,JInputrID,JMemo,JSummary ='消费' " &
    " " & vbTab & "from TPosCollectGrid g " & vbTab &
    "LEFT OUTER JOIN TPosBill b ON b.JID=g.JBillID " & vbTab &
    "LEFT OUTER JOIN TStock  ON b.JStockID=TStock.JID   " & vbTab &
    "WHERE JSettlementID = (SELECT JID FROM TPosSettlement WHERE JMarkID = 5)   " &
    "  " &
    "UNION ALL  " & vbTab &
    "SELECT JID=b.JBillID,JBillCode=cast(JSequenceID AS varchar(20)),JBillDate,JDeptID,JBillType=1207,JMemberCardID=JSaveCardID,JCurrentInAmt=0.0, " & vbTab &
    "JCurrentOutAmt=JCollectAmt,JHandleID,JInputrID,JMemo,JSummary ='消费' " &
    " " & vbTab & "from TPosCollectGridHist g " & vbTab &
    "LEFT OUTER JOIN TPosBillHist b ON b.JBillID=g.JBillID " & vbTab &
    "LEFT OUTER JOIN TStock  ON b.JStockID=TStock.JID   " & vbTab &
    "WHERE JSettlementID = (SELECT JID FROM TPosSettlement WHERE JMarkID = 5)   " &
    "  " &
    "UNION ALL " & vbTab &
    "SELECT JID,JBillCode='',JBillDate,JDeptID,JBillType,JMemberCardID=JCustomID,JCurrentInAmt=0.0,JCurrentOutAmt=JConsumeAmt, " & vbTab &
    "JHandleID=0,JInputrID,JMemo,JSummary ='消费' " &
    " " & vbTab & "FROM TMemberConsumeBill WHERE  JCardType = 0 AND JPayType=0" & vbTab &
    "     " &
    "UNION ALL " & vbTab &
    "SELECT JID,JBillCode,JBillDate,JDeptID=0,JBillType=0,JMemberCardID,JCurrentInAmt=JSaveValue,JCurrentOutAmt=0.0, " & vbTab &
    "JHandleID=0,JInputrID,JMemo,JSummary ='积分转储值额' " &
    " " & vbTab & "FROM TIntegralToSaveValueBill  " &
    ") AS IOList " & vbTab &
    " LEFT OUTER JOIN TDepartment d ON IOList.JDeptID=d.JID" &
    " LEFT OUTER JOIN TMemberCard m ON IOList.JMemberCardID=m.JID" &
    " LEFT OUTER JOIN TMemberCardClass c ON m.JCardClassID=c.JID" &
    " LEFT OUTER JOIN TEmployee e ON IOList.JHandleID=e.JID" &
    " LEFT OUTER JOIN TUser u ON IOList.JInputrID=u.JID " &
    "       WHERE  YEAR( IOList.JBillDate)*100+ MONTH(IOList.JBillDate)>= " &
    "     " & vbTab & vbTab & "( SELECT MIN(JYearMonth) AS JYearMonth " &
    "     FROM  " &
    "     ( " &
    "     SELECT min(JYear*100+JMonth) AS JYearMonth FROM TMemberCardAcc " &
    "     UNION ALL " &
    "     SELECT min(JYear*100+JMonth) AS JYearMonth FROM TMemberCardAccHist " &
    "     UNION ALL " &
    "     SELECT JYearMonth=sum(CASE JID WHEN 41006 THEN JPara*100 WHEN 41007 THEN JPara ELSE 0 END)  " &
    "     FROM TSystemPara  WHERE JID IN ( 41006,41007)  " &
    "     ) AS TYM   " &
    "  )     "
    ' The view's final WHERE keeps rows whose bill year*100+month is at or after the smallest of
    ' three values. These are the earliest period in TMemberCardAcc, the earliest in
    ' TMemberCardAccHist, and parameter 41006 times 100 plus parameter 41007. MIN skips NULLs, so
    ' an empty accounting table does not block the filter.
    PRunTransCmd(cmdBody)
    End Sub
    ''' <summary>
    ''' Recomputes points for every bill in sTableName that has a customer (JCustomID&gt;0), one
    ''' bill at a time. For TPosBillHist the bill list is limited by the year/month parameters. In
    ''' that case grid rows are linked through the bill's JBillID instead of its JID, so sKey and
    ''' the field list change together.
    ''' </summary>
    Private Sub PUpDatePOSMemberIntegral(ByVal sTableName As String)
        Dim decIntegral, decTransRate As Decimal
        Dim decPeriodRate As Decimal = 1
        Dim decSpecialAmt As Decimal = 1
        Dim dsCMIntegralInfo, dsMCIntegralInfo As DataSet
        Dim dsCMClass, dsMC, dsBillList, dsBill, dsGrid, dsPeriodRule As DataSet
        Dim dBirthRowArr(), dGoodsRowArr() As DataRow
        Dim rowBill, rowGrid As DataRow
        Dim sWhereCommand As String = " Where JCustomID >0 "
        Dim sGridFldCmd As String = "JID,JGoodsID,JGridQty,JGridAmt,JPriceAttID,JTransRate,JIntegral,JIntegralType"
        Dim sKey As String = "JID"
        Dim sFldCmd As String = "JID,JBillDate,JCustomID,JStockID,JIntegral,JIntegralType"
        ' Both parameter reads index Rows(0), so TSystemPara must hold rows 41006 and 41007 or the
        ' method throws before touching any bill.
        Dim lngYear As Integer = PSelectDSWithTrans("TSystemPara", " Where JID =41006").Tables(0).Rows(0).Item("JPara")
        Dim lngMonth As Integer = PSelectDSWithTrans("TSystemPara", " Where JID =41007").Tables(0).Rows(0).Item("JPara")
        Dim lngCustomID As Integer
        Dim dRowArr() As DataRow
        Dim decPAmt As Decimal
        If sTableName = "TPosBillHist" Then
            ' Encodes both sides as year*100+month so one integer comparison orders periods. Month
            ' 4 of year Y becomes Y*100+4, and any month of a later year is larger.
            sWhereCommand = sWhereCommand & " and year(JBillDate)*100+month(JBillDate)>= " & lngYear * 100 + lngMonth
            sKey = "JBillID"
            sFldCmd = "JID,JBillID,JBillDate,JCustomID,JStockID,JIntegral,JIntegralType"
        End If
        dsBillList = PSelectDSWithTrans(sTableName, sFldCmd, sWhereCommand)
        If dsBillList.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        ' Loaded once and shared by all bills. Rows with JID below 100 and a positive JPara are
        ' matched against grid JPriceAttID to exclude lines from points. Row 100, present only
        ' when its JPara is positive, feeds PBirthdayIntegral.
        dsCMIntegralInfo = PSelectDSWithTrans("TSpecialIntegralRule", " Where (JID <100 and JPara >0) or (JID =100 and JPara >0)")
        For Each rowBill In dsBillList.Tables(0).Rows
            dsBill = PSelectDSWithTrans(sTableName, sFldCmd, " Where JID =" & rowBill.Item("JID"))
            ' The grid table name comes from replacing "Bill" with "Grid", so TPosBill reads
            ' TPosGrid and TPosBillHist reads TPosGridHist.
            dsGrid = PSelectDSWithTrans(Replace(sTableName, "Bill", "Grid"), sGridFldCmd, " Where JBillID =" & rowBill.Item(sKey))
            lngCustomID = dsBill.Tables(0).Rows(0).Item("JCustomID")
            dsCMClass = PSelectDSWithTrans("TMemberCardClass", " Where JID in (select JCardClassID from TMemberCard Where JID =" & lngCustomID & ")")
            ' Rows(0) assumes the card exists and has a class. A class whose JIntegralID is 0 is
            ' skipped, and neither table is written for that bill.
            If dsCMClass.Tables(0).Rows(0).Item("JIntegralID") = 0 Then
                '无积分方式则不计算
                Continue For
            End If
            dsMC = PSelectDSWithTrans("TMemberCard", " Where JID =" & lngCustomID)
            ' The period rule must match both the card class and the department of the stock on
            ' the bill.
            dsPeriodRule = PSelectDSWithTrans("TPeriodIntegralRule", " Where JCardClassID =" & dsCMClass.Tables(0).Rows(0).Item("JID") & " and JDeptID = (select JDeptID from TStock where JID =" & dsBill.Tables(0).Rows(0).Item("JStockID") & ")")
            '计算生日比例、时段比例
            decSpecialAmt = PBirthdayIntegral(dsBill.Tables(0).Rows(0).Item("JBillDate"), dsMC.Tables(0).Rows(0).Item("JBirthDay"), dsCMIntegralInfo)
            ' Both multipliers default to 1 and are applied after the base points, so they
            ' compound; base 10 with birthday 2 and period 1.5 gives 30.
            decPeriodRate = PPeriodTimeIntegral(dsPeriodRule, dsBill.Tables(0).Rows(0).Item("JBillDate"))
            ' Methods 1 and 4 compute points on the bill total only, while 2 and 3 compute per
            ' grid line and sum the lines. A JIntegralID outside 1 to 4 leaves both datasets as
            ' loaded before they are written back.
            Select Case dsCMClass.Tables(0).Rows(0).Item("JIntegralID")
                Case 1
                    '金额累计算法
                    dsMCIntegralInfo = PSelectDSWithTrans("TIntegralInfo1", "")
                    For Each rowGrid In dsGrid.Tables(0).Rows
                        ' A line whose JPriceAttID matches a special rule gets JIntegral 0 and
                        ' JIntegralType set to the negated rule ID; the JIntegralType>=0 filter
                        ' below uses this to drop it. Other lines keep their stored JIntegral,
                        ' because this method assigns points only to the bill.
                        dRowArr = dsCMIntegralInfo.Tables(0).Select("JID =" & rowGrid.Item("JPriceAttID"))
                        If dRowArr.Length = 0 Then
                            rowGrid.Item("JIntegralType") = 1001
                        Else
                            rowGrid.Item("JIntegral") = 0
                            rowGrid.Item("JIntegralType") = -dRowArr(0).Item("JID")
                        End If
                    Next
                    '非叠加金额
                    decPAmt = objSystemLogic.PGetGridSum(dsGrid.Tables(0), "sum(JGridAmt)", "JIntegralType>=0")
                    decIntegral = 0
                    If dsMCIntegralInfo.Tables(0).Rows.Count > 0 Then
                        If dsMCIntegralInfo.Tables(0).Rows(0).Item("JAmt") <> 0 Then
                            ' Points accrue per whole step of JAmt from the first TIntegralInfo1
                            ' row; 250 spent with JAmt 100 and JIntegral 5 gives Int(2.5)*5 = 10.
                            ' A zero JAmt or an empty table leaves 0 points.
                            decIntegral = Int(decPAmt / dsMCIntegralInfo.Tables(0).Rows(0).Item("JAmt")) * dsMCIntegralInfo.Tables(0).Rows(0).Item("JIntegral")
                        End If
                    End If
                    decIntegral = decIntegral * decSpecialAmt
                    decIntegral = decIntegral * decPeriodRate
                    dsBill.Tables(0).Rows(0).Item("JIntegral") = decIntegral
                    dsBill.Tables(0).Rows(0).Item("JIntegralType") = 1001
                Case 2
                    '商品积分方式
                    decTransRate = 1
                    dsMCIntegralInfo = PSelectDSWithTransByCmd("Select JID,JPosIntegral from TGoods Where JID in " & objSystemLogic.PConDataColValToArray(dsGrid.Tables(0), "JGoodsID"))
                    '商品积分累计，不按商品信息表所有商品计算，而按分录表所有商品累计
                    For Each rowGrid In dsGrid.Tables(0).Rows
                        dRowArr = dsCMIntegralInfo.Tables(0).Select("JID =" & rowGrid.Item("JPriceAttID"))
                        If dRowArr.Length = 0 Then   '不在积分表中
                            dGoodsRowArr = dsMCIntegralInfo.Tables(0).Select("JID =" & rowGrid.Item("JGoodsID"))
                            If dGoodsRowArr.Length > 0 Then
                                ' A zero JTransRate is read as 1, so 3 units with JPosIntegral 2
                                ' earn 6 before multipliers. A goods ID missing from TGoods earns
                                ' 0 but is still typed 1004.
                                If rowGrid.Item("JTransRate") = 0 Then
                                    decTransRate = 1
                                Else
                                    decTransRate = rowGrid.Item("JTransRate")
                                End If
                                decIntegral = rowGrid.Item("JGridQty") * decTransRate * dGoodsRowArr(0).Item("JPosIntegral")
                                decIntegral = decIntegral * decSpecialAmt
                                decIntegral = decIntegral * decPeriodRate
                                rowGrid.Item("JIntegral") = decIntegral
                            Else
                                rowGrid.Item("JIntegral") = 0
                            End If
                            rowGrid.Item("JIntegralType") = 1004
                        Else
                            rowGrid.Item("JIntegral") = 0
                            rowGrid.Item("JIntegralType") = -dRowArr(0).Item("JID")
                        End If
                    Next
                    ' The bill total is the sum of line points, so excluded lines add their forced
                    ' 0.
                    dsBill.Tables(0).Rows(0).Item("JIntegral") = objSystemLogic.PGetGridSum(dsGrid.Tables(0), "sum(JIntegral)")
                    dsBill.Tables(0).Rows(0).Item("JIntegralType") = 1004
                Case 3
                    '按商品资料，基本分类的积分类型计算
                    dsMCIntegralInfo = PSelectDSWithTransByCmd("SELECT g.JID,isnull(JClassIntegral,0) as JClassIntegral FROM TGoods g LEFT OUTER JOIN TBasicSort ON g.JClassID=tbasicsort.JID Where g.JID in " & objSystemLogic.PConDataColValToArray(dsGrid.Tables(0), "JGoodsID"))
                    For Each rowGrid In dsGrid.Tables(0).Rows
                        dRowArr = dsCMIntegralInfo.Tables(0).Select("JID =" & rowGrid.Item("JPriceAttID"))
                        If dRowArr.Length = 0 Then
                            dBirthRowArr = dsMCIntegralInfo.Tables(0).Select("JID =" & rowGrid.Item("JGoodsID"))
                            If dBirthRowArr.Length > 0 Then
                                ' JClassIntegral is the amount per point for the goods' basic
                                ' sort, read as 0 through isnull when the sort is missing. A line
                                ' of 95 with JClassIntegral 10 earns Int(9.5) = 9, and 0 gives no
                                ' points instead of dividing by zero.
                                If dBirthRowArr(0).Item("JClassIntegral") = 0 Then
                                    decIntegral = 0
                                Else
                                    decIntegral = Int(rowGrid.Item("JGridAmt") / dBirthRowArr(0).Item("JClassIntegral"))
                                End If
                                decIntegral = decIntegral * decSpecialAmt
                                decIntegral = decIntegral * decPeriodRate
                                rowGrid.Item("JIntegral") = decIntegral
                            Else
                                rowGrid.Item("JIntegral") = 0
                            End If
                            rowGrid.Item("JIntegralType") = 1003
                        Else
                            rowGrid.Item("JIntegral") = 0
                            rowGrid.Item("JIntegralType") = -dRowArr(0).Item("JID")
                        End If
                    Next
                    dsBill.Tables(0).Rows(0).Item("JIntegral") = objSystemLogic.PGetGridSum(dsGrid.Tables(0), "sum(JIntegral)")
                    dsBill.Tables(0).Rows(0).Item("JIntegralType") = 1003
                Case 4
                    ' Same pattern as method 1, but the step and points come from the first
                    ' TMemCardClassIntegralInfo1 row for this card class, and the type code is
                    ' 1005.
                    dsMCIntegralInfo = PSelectDSWithTransByCmd("Select * from TMemCardClassIntegralInfo1 Where JCardClassID =" & dsCMClass.Tables(0).Rows(0).Item("JID"))
                    For Each rowGrid In dsGrid.Tables(0).Rows
                        dRowArr = dsCMIntegralInfo.Tables(0).Select("JID =" & rowGrid.Item("JPriceAttID"))
                        If dRowArr.Length = 0 Then
                            rowGrid.Item("JIntegralType") = 1005
                        Else
                            rowGrid.Item("JIntegral") = 0
                            rowGrid.Item("JIntegralType") = -dRowArr(0).Item("JID")
                        End If
                    Next
                    '非叠加金额
                    decPAmt = objSystemLogic.PGetGridSum(dsGrid.Tables(0), "sum(JGridAmt)", "JIntegralType>=0")
                    decIntegral = 0
                    If dsMCIntegralInfo.Tables(0).Rows.Count > 0 Then
                        If dsMCIntegralInfo.Tables(0).Rows(0).Item("JAmt") <> 0 Then
                            decIntegral = Int(decPAmt / dsMCIntegralInfo.Tables(0).Rows(0).Item("JAmt")) * dsMCIntegralInfo.Tables(0).Rows(0).Item("JIntegral")
                        End If
                    End If
                    decIntegral = decIntegral * decSpecialAmt
                    decIntegral = decIntegral * decPeriodRate
                    dsBill.Tables(0).Rows(0).Item("JIntegral") = decIntegral
                    dsBill.Tables(0).Rows(0).Item("JIntegralType") = 1005
            End Select
            ' Writes back the bill row and all its grid rows with the same field lists and filters
            ' used to read them. This runs for every bill not skipped, even when the Select Case
            ' changed nothing.
            PUpDateTableByTrans(dsBill, dsBill.Tables(0).TableName, sFldCmd, " Where JID =" & rowBill.Item("JID"))
            PUpDateTableByTrans(dsGrid, dsGrid.Tables(0).TableName, sGridFldCmd, " Where JBillID =" & rowBill.Item(sKey))
        Next
    End Sub
    '新增正数生日比例，附增正数时段比例

    Private Function PBirthdayIntegral(ByVal dBillDate As DateTime, ByVal dBirthday As Object, ByVal oSpecialDS As DataSet) As Decimal
        ' Returns 1 unless rule row 100 was loaded, the birthday is not NULL, and its month and
        ' day equal the bill's. The year is ignored: month 12, day 5 encodes as 1205 on both
        ' sides. A February 29 birthday matches only in leap years.
        Dim decIntegral As Decimal = 1
        Dim dRowArr() As DataRow = oSpecialDS.Tables(0).Select("JID =100")
        If dRowArr.Length > 0 Then
            If Not IsDBNull(dBirthday) Then   '有生日信息，且有时段比例值
                If dBirthday.Month * 100 + dBirthday.Day = dBillDate.Month * 100 + dBillDate.Day Then
                    ' A non-numeric or zero JParaText is replaced by 1 in the shared rule row
                    ' itself, so later bills in the loop see 1 too. dBirthday is an Object, so
                    ' .Month and .Day resolve at run time.
                    If Not IsNumeric(dRowArr(0).Item("JParaText")) OrElse dRowArr(0).Item("JParaText") = 0 Then dRowArr(0).Item("JParaText") = 1
                    decIntegral = dRowArr(0).Item("JParaText")
                End If
            End If
        End If
        Return decIntegral
    End Function

    ''' <summary>
    ''' Uses only the first period rule row. Date range and time of day are checked separately, both
    ''' inclusive, so the multiplier applies during the same clock window on every day of the range.
    ''' </summary>
    Private Function PPeriodTimeIntegral(ByVal oPeriodDS As DataSet, ByVal dBillDate As DateTime) As Object
        Dim decIntegral As Decimal = 1
        Dim dBeginDate, dEndDate As DateTime
        If oPeriodDS.Tables(0).Rows.Count > 0 Then
            dBeginDate = oPeriodDS.Tables(0).Rows(0).Item("JBeginDate")
            dEndDate = oPeriodDS.Tables(0).Rows(0).Item("JEndDate")
            If dBillDate.Year * 10000 + dBillDate.Month * 100 + dBillDate.Day >= dBeginDate.Year * 10000 + dBeginDate.Month * 100 + dBeginDate.Day And dBillDate.Year * 10000 + dBillDate.Month * 100 + dBillDate.Day <= dEndDate.Year * 10000 + dEndDate.Month * 100 + dEndDate.Day Then
                ' Times compare as hour*100+minute: a window from 18:00 to 20:00 is 1800 to 2000,
                ' so a bill at 19:30 (1930) qualifies. A window ending earlier than it starts,
                ' such as 22:00 to 02:00, matches no time.
                If dBillDate.Hour * 100 + dBillDate.Minute >= dBeginDate.Hour * 100 + dBeginDate.Minute And dBillDate.Hour * 100 + dBillDate.Minute <= dEndDate.Hour * 100 + dEndDate.Minute Then
                    ' A zero or non-numeric JMultiple is written back as 1 in the dataset before
                    ' being returned. The Object result is converted to Decimal where the caller
                    ' assigns it.
                    If Not IsNumeric(oPeriodDS.Tables(0).Rows(0).Item("JMultiple")) OrElse oPeriodDS.Tables(0).Rows(0).Item("JMultiple") = 0 Then oPeriodDS.Tables(0).Rows(0).Item("JMultiple") = 1
                    decIntegral = oPeriodDS.Tables(0).Rows(0).Item("JMultiple")
                End If
            End If
        End If
        Return decIntegral
    End Function


    ''' <summary>
    ''' Has an empty body, so calling it has no effect.
    ''' </summary>
    Private Sub PNUll()
    End Sub

End Class
