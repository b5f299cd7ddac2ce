' Saves a batch of POS bills as a single database transaction, along with their detail rows and
' optional collection rows, and awards member points first. PBatchUpdatePOSBill walks each bill
' row, filters the three input sets down to that bill and, for TPosBill data with a customer,
' calls PUpdateMemberIntegralToBill. That method writes points into the bill and detail rows
' before they are saved. The points come from one of four schemes chosen by the card class, and
' each result is multiplied by the factors from PBirthdayIntegral and PPeriodTimeIntegral. After
' the loop, bills carrying a net order code mark their matching TNetOrderGrid rows as billed, and
' then the transaction commits.
Imports SystemShare
Imports System.Data.SqlClient
Imports SystemShare.DALCommon
Partial Public Class TransData
    Inherits TransBasic
    Implements ITransData
    Private Shared oRetStruDS As DataSet
    Dim iFaintly As Integer = 0
    Dim sFormat As String
    ''' <summary>
    ''' Returns the result of the last bill's header update, a negative code on failure, or 0 when
    ''' UpDataSet1 has no rows. The checks run before the connection opens, so an early return never
    ''' leaves a transaction open.
    ''' </summary>
    Public Function PBatchUpdatePOSBill(ByVal UpDataSet1 As DataSet, ByVal UpDataSet2 As DataSet, ByVal UpDataSet3 As DataSet, ByVal iDALPara() As Integer) As Integer Implements SystemShare.ITransData.PBatchUpdatePOSBill
        Dim iCode As Integer
        If oTransXml.PCheckArray(iDALPara) = False Then
            Return -25228
        End If
        iCode = PBuildString(iDALPara)
        If iCode < 0 Then
            Return iCode
        End If
        ' When the middle-layer flag bPOSBillAcc is set, the whole batch is refused with -25221.
        If DataAccess.MiddleLayerPara.bPOSBillAcc Then
            Return -25221
        End If
        objConnection.Open()
        ' Every statement issued inside the Try runs under this one transaction, so any failing
        ' bill rolls back the entire batch.
        objTrans = objConnection.BeginTransaction()
        Dim iJID As Integer
        Dim oPosBillDs As DataSet
        Dim oPosBillGridDs As DataSet
        Dim oPosCollectGridDS As DataSet
        Try
            ' Each row of UpDataSet1 is one bill, and its JID links it to detail and collection
            ' rows through their JBillID.
            For Each oPosBillDataRow As DataRow In UpDataSet1.Tables(0).Rows
                iJID = oPosBillDataRow.Item("JID")
                '根据JID主值过虑所有POS数据 
                oPosBillDs = PSelectDSToAddRow(UpDataSet1, "JID = " & iJID, "")
                ' The JID is cleared only in the filtered copy, so the saved header row carries no
                ' key value from the input.
                oPosBillDs.Tables(0).Rows(0).Item("JID") = DBNull.Value
                oPosBillGridDs = PSelectDSToAddRow(UpDataSet2, "JBillID = " & iJID, "")

                ' The collection set is filtered only when UpDataSet3 exists and has rows;
                ' otherwise oPosCollectGridDS stays Nothing.
                If Not UpDataSet3 Is Nothing Then
                    If UpDataSet3.Tables(0).Rows.Count > 0 Then
                        oPosCollectGridDS = PSelectDSToAddRow(UpDataSet3, "JBillID = " & iJID, "")
                    End If
                End If
                '0. PUpdateMemberIntegralToBill
                If oPosBillDs.Tables(0).TableName = "TPosBill" Then
                    ' Points must be computed before steps 1 and 2, because they write JIntegral
                    ' and JIntegralType into the rows those steps save.
                    If oPosBillDs.Tables(0).Rows(0).Item("JCustomID") > 0 Then
                        PUpdateMemberIntegralToBill(oPosBillDs, oPosBillGridDs, oPosCollectGridDS)
                    End If
                End If
                '1. Update PosBill
                PBatchUpdatePOSBill = PUpdateByBuildCommand(oPosBillDs)
                '2. Update PosBillGrid 
                PUpdateByBuildCommand(oPosBillGridDs)
                '3. 会员级别升降
                If oPosBillDs.Tables(0).TableName = "TPosBill" Then
                    If oPosBillDs.Tables(0).Rows(0).Item("JCustomID") > 0 Then
                        ' The card level check runs after the bill is saved, so it sees the bill
                        ' that was just written.
                        PAutoUpLevelCard(CType(oPosBillDs.Tables(0).Rows(0).Item("JCustomID"), Integer), iDALPara)
                    End If
                End If
                '4. Update by collection
                If Not oPosCollectGridDS Is Nothing Then
                    If oPosCollectGridDS.Tables(0).Rows.Count > 0 Then
                        If oPosCollectGridDS.Tables(0).Rows.Count > 0 Then
                            PUpdateByBuildCommand(oPosCollectGridDS)
                        End If
                    End If
                End If
            Next
            ' The table name is checked once on the whole input table, and the net-order step then
            ' runs for all of its rows.
            If UpDataSet1.Tables(0).TableName = "TPosBill" Then
                '其他处理，目前是处理OA网上订单
                PPosBillOtherOperate(UpDataSet1.Tables(0))
            End If
            objTrans.Commit()
        Catch oExcept As Exception
            ' On any exception the batch is undone, the return value becomes -25021, and the
            ' exception text goes to the shared handler. The connection is then closed in Finally.
            objTrans.Rollback()
            iDBID = -25021
            PBatchUpdatePOSBill = iDBID
            Call PSqlExceptionHandle(oExcept.ToString)
        Finally
            objConnection.Close()
        End Try
    End Function
    ''' <summary>
    ''' Rows with a DBNull or empty JNetOrderCode are skipped. Single quotes in the code are doubled
    ''' so the value stays inside its SQL string literal.
    ''' </summary>
    Private Sub PPosBillOtherOperate(ByVal UpTable As DataTable)
        For Each oBillDR As DataRow In UpTable.Rows
            If Not IsDBNull(oBillDR.Item("JNetOrderCode")) AndAlso oBillDR.Item("JNetOrderCode") <> "" Then
                sCmdText = "Update TNetOrderGrid set JIsBill =1 where JCustomBillCode ='" & Replace(CStr(oBillDR.Item("JNetOrderCode")), "'", "''") & "'"
                PUpdateByCmd()
            End If
        Next
    End Sub
#Region "会员积分"
    ''' <summary>
    ''' Exits without changes when the member's card class is missing or its JIntegralID is 0. A
    ''' JIntegralID outside 1 to 4 also leaves the rows untouched.
    ''' </summary>
    Private Sub PUpdateMemberIntegralToBill(ByRef oPosBillDS As DataSet, ByRef oPosGridDS As DataSet, ByVal oPosCollectGridDS As DataSet)
        Dim iCustomID As Integer = CType(oPosBillDS.Tables(0).Rows(0).Item("JCustomID"), Integer)
        ' The card class is found through the member card whose JID equals the bill's JCustomID.
        Dim oCardClassDs As DataSet = PSelectDS("TMemberCardClass", " Where JID in (select JCardClassID from TMemberCard Where JID =" & iCustomID & ")")
        If oCardClassDs.Tables(0).Rows.Count = 0 OrElse oCardClassDs.Tables(0).Rows(0).Item("JIntegralID") = 0 Then
            Exit Sub
        End If
        Dim oMemCardDS As DataSet = PSelectDS("TMemberCard", " Where JID =" & iCustomID)
        Dim oSpecialIntegralRuleDS As DataSet '特殊积分规则
        ' Only special rules with JPara > 0 are active. A rule whose JID matches a detail row's
        ' JPriceAttID excludes that row from points, JID 100 drives the birthday factor, and JID
        ' 101 drives the settlement deduction.
        oSpecialIntegralRuleDS = PSelectDS("TSpecialIntegralRule", " Where JPara >0")

        Dim oIntegralDS As DataSet '时段积分规则，如打8折，一倍积分之类的
        ' Period rules are limited to this card class and to the department of the bill's stock
        ' location.
        oIntegralDS = PSelectDS("TPeriodIntegralRule", " Where JCardClassID =" & oCardClassDs.Tables(0).Rows(0).Item("JID") & " and JDeptID = " & _
                                                      "(select JDeptID from TStock where JID =" & CType(oPosBillDS.Tables(0).Rows(0).Item("JStockID"), Integer) & ")")

        '会员生日
        Dim iBirthdayIntegral As Decimal = 1
        iBirthdayIntegral = PBirthdayIntegral(CType(oPosBillDS.Tables(0).Rows(0).Item("JBillDate"), Date), oMemCardDS.Tables(0).Rows(0).Item("JBirthDay"), oSpecialIntegralRuleDS)

        '时段积分
        Dim iPeridIntegral As Decimal = 1
        iPeridIntegral = CType(PPeriodTimeIntegral(oIntegralDS, CType(oPosBillDS.Tables(0).Rows(0).Item("JBillDate"), Date)), Decimal)

        Select Case oCardClassDs.Tables(0).Rows(0).Item("JIntegralID")
            ' Scheme 1 awards points on the bill total. Excluded detail rows get JIntegral 0 and
            ' JIntegralType set to the negative rule JID, and the others get type 1001.
            Case 1
                '根据第一方案计算第二积分
                Dim oIntegralFormulaDS As DataSet = PSelectDS("TIntegralInfo1", "")
                Dim oGridRow As DataRow
                For Each oGridRow In oPosGridDS.Tables(0).Rows
                    Dim oRow() As DataRow = oSpecialIntegralRuleDS.Tables(0).Select("JID =" & oGridRow.Item("JPriceAttID"))
                    If oRow.Length = 0 Then
                        '有资料
                        oGridRow.Item("JIntegralType") = 1001
                    Else
                        oGridRow.Item("JIntegral") = 0
                        oGridRow.Item("JIntegralType") = -oRow(0).Item("JID")
                    End If
                Next
                ' Only rows with JIntegralType >= 0 are counted, so the negative types set just
                ' above drop excluded rows from the total.
                Dim dTotalAmount As Decimal = oSystemLogic.PGetGridSum(oPosGridDS.Tables(0), "sum(JGridAmt)", "JIntegralType>=0")
                Dim sSettlementID As String = ""
                ' When rule 101 is on, its JParaText holds a comma list of settlement IDs, and
                ' amounts paid through those settlements are taken off the total.
                If oSpecialIntegralRuleDS.Tables(0).Select("JID =101 and JPara=1").Length > 0 Then
                    sSettlementID = oSpecialIntegralRuleDS.Tables(0).Select("JID =101")(0).Item("JParaText")
                    If sSettlementID <> "" Then
                        If Not oPosCollectGridDS Is Nothing Then
                            If oPosCollectGridDS.Tables(0).Rows.Count > 0 Then
                                If oPosCollectGridDS.Tables(0).Select("JSettlementID in (" & sSettlementID & ")").Length > 0 Then
                                    dTotalAmount = dTotalAmount - oSystemLogic.PGetGridSum(oPosCollectGridDS.Tables(0), "sum(JCollectAmt)", "JSettlementID in (" & sSettlementID & ")")
                                End If
                            End If
                        End If
                    End If
                End If
                Dim iIntegral As Decimal
                If oIntegralFormulaDS.Tables(0).Rows.Count > 0 Then
                    If oIntegralFormulaDS.Tables(0).Rows(0).Item("JAmt") <> 0 Then
                        ' Int rounds down toward minus infinity. For example, total 250 with JAmt
                        ' 100 and JIntegral 2 gives Int(2.5) = 2, so 2 × 2 = 4 points. A missing
                        ' formula row or a JAmt of 0 leaves the points at 0.
                        iIntegral = Int(dTotalAmount / oIntegralFormulaDS.Tables(0).Rows(0).Item("JAmt")) * oIntegralFormulaDS.Tables(0).Rows(0).Item("JIntegral")
                    End If
                End If
                ' Both multipliers default to 1. With a birthday factor of 2, the 4 points above
                ' become 8.
                iIntegral = iIntegral * iBirthdayIntegral
                iIntegral = iIntegral * iPeridIntegral
                oPosBillDS.Tables(0).Rows(0).Item("JIntegral") = iIntegral
                oPosBillDS.Tables(0).Rows(0).Item("JIntegralType") = 1001
            ' Scheme 2 awards points per detail row from each goods item's JPosIntegral, scaled by
            ' quantity and conversion rate.
            Case 2
                '根据第二方案计算第一积分
                Dim dTransCoe As Decimal = 1
                Dim iIntegralDS As DataSet
                Dim iIntegral As Decimal

                iIntegralDS = PSelectWithTrans("Select JID,JPosIntegral from TGoods Where JID in " & oSystemLogic.PConDataColValToArray(oPosGridDS.Tables(0), "JGoodsID"))
                For Each oPosGridRow As DataRow In oPosGridDS.Tables(0).Rows
                    Dim oRow() As DataRow = oSpecialIntegralRuleDS.Tables(0).Select("JID =" & oPosGridRow.Item("JPriceAttID"))
                    If oRow.Length = 0 Then

                        Dim oIntegralRow() As DataRow = iIntegralDS.Tables(0).Select("JID =" & oPosGridRow.Item("JGoodsID"))
                        If oIntegralRow.Length > 0 Then
                            '有积分
                            If oPosGridRow.Item("JTransRate") = 0 Then
                                dTransCoe = 1
                            Else
                                ' A JTransRate of 0 is treated as 1. For example, JGridQty 3 with
                                ' rate 0 and JPosIntegral 2 gives 3 × 1 × 2 = 6 before the
                                ' multipliers.
                                dTransCoe = oPosGridRow.Item("JTransRate")
                            End If
                            iIntegral = oPosGridRow.Item("JGridQty") * dTransCoe * oIntegralRow(0).Item("JPosIntegral")
                            iIntegral = iIntegral * iBirthdayIntegral
                            iIntegral = iIntegral * iPeridIntegral
                            oPosGridRow("JIntegral") = iIntegral
                        Else
                            ' Goods that are not found in TGoods earn 0 points but still get type
                            ' 1004.
                            oPosGridRow("JIntegral") = 0
                        End If
                        oPosGridRow.Item("JIntegralType") = 1004
                    Else
                        oPosGridRow.Item("JIntegral") = 0
                        oPosGridRow.Item("JIntegralType") = -oRow(0).Item("JID")
                    End If
                Next
                ' The bill's points are the sum of the detail points, including the zeroed rows.
                oPosBillDS.Tables(0).Rows(0).Item("JIntegral") = oSystemLogic.PGetGridSum(oPosGridDS.Tables(0), "sum(JIntegral)")
                oPosBillDS.Tables(0).Rows(0).Item("JIntegralType") = 1004
            Case 3
                '根据第三方案计算第三积分
                Dim iIntegral As Decimal
                Dim iIntegralDS As DataSet
                ' The left join with isnull gives goods without a class a JClassIntegral of 0,
                ' which the loop below turns into 0 points.
                iIntegralDS = PSelectWithTrans("SELECT g.JID,isnull(JClassIntegral,0) as JClassIntegral FROM TGoods g LEFT OUTER JOIN TBasicSort ON g.JClassID=tbasicsort.JID Where g.JID in " & oSystemLogic.PConDataColValToArray(oPosGridDS.Tables(0), "JGoodsID"))
                For Each oPosGridRow As DataRow In oPosGridDS.Tables(0).Rows
                    Dim oRow() As DataRow = oSpecialIntegralRuleDS.Tables(0).Select("JID =" & oPosGridRow.Item("JPriceAttID"))
                    If oRow.Length = 0 Then
                        Dim oIntegralRow() As DataRow = iIntegralDS.Tables(0).Select("JID =" & oPosGridRow.Item("JGoodsID"))
                        If oIntegralRow.Length > 0 Then
                            '有积分
                            If oIntegralRow(0).Item("JClassIntegral") = 0 Then
                                iIntegral = 0
                            Else
                                ' JClassIntegral is the amount needed per point. For example,
                                ' JGridAmt 55 with JClassIntegral 10 gives Int(5.5) = 5.
                                iIntegral = Int(oPosGridRow.Item("JGridAmt") / oIntegralRow(0).Item("JClassIntegral"))
                            End If
                            iIntegral = iIntegral * iBirthdayIntegral
                            iIntegral = iIntegral * iPeridIntegral
                            oPosGridRow.Item("JIntegral") = iIntegral
                        Else
                            oPosGridRow.Item("JIntegral") = 0
                        End If
                        oPosGridRow.Item("JIntegralType") = 1003
                    Else
                        oPosGridRow.Item("JIntegral") = 0
                        oPosGridRow.Item("JIntegralType") = -oRow(0).Item("JID")
                    End If
                Next
                ' Scheme 3 totals the detail points into the bill with type 1003.
                oPosBillDS.Tables(0).Rows(0).Item("JIntegral") = oSystemLogic.PGetGridSum(oPosGridDS.Tables(0), "sum(JIntegral)")
                oPosBillDS.Tables(0).Rows(0).Item("JIntegralType") = 1003
            ' Scheme 4 follows the same steps as scheme 1, but it takes its amount and points
            ' ratio from the card class's own formula row and uses type 1005.
            Case 4
                '根据第四方案算第四积分
                Dim oIntegralFormulaDs As DataSet = PSelectDS("TMemCardClassIntegralInfo1", " Where JCardClassID =" & oCardClassDs.Tables(0).Rows(0).Item("JID"))
                Dim oPosGridRow As DataRow
                For Each oPosGridRow In oPosGridDS.Tables(0).Rows
                    Dim oRow() As DataRow = oSpecialIntegralRuleDS.Tables(0).Select("JID =" & oPosGridRow.Item("JPriceAttID"))
                    If oRow.Length = 0 Then
                        '有资料
                        oPosGridRow.Item("JIntegralType") = 1005
                    Else
                        oPosGridRow.Item("JIntegral") = 0
                        oPosGridRow.Item("JIntegralType") = -oRow(0).Item("JID")
                    End If
                Next
                Dim dTotalAmount As Decimal = oSystemLogic.PGetGridSum(oPosGridDS.Tables(0), "sum(JGridAmt)", "JIntegralType>=0")
                Dim sSettlementID As String = ""
                If oSpecialIntegralRuleDS.Tables(0).Select("JID =101 and JPara=1").Length > 0 Then
                    sSettlementID = oSpecialIntegralRuleDS.Tables(0).Select("JID =101")(0).Item("JParaText")
                    If sSettlementID <> "" Then
                        If Not oPosCollectGridDS Is Nothing Then
                            If oPosCollectGridDS.Tables(0).Rows.Count > 0 Then
                                If oPosCollectGridDS.Tables(0).Select("JSettlementID in (" & sSettlementID & ")").Length > 0 Then
                                    dTotalAmount = dTotalAmount - oSystemLogic.PGetGridSum(oPosCollectGridDS.Tables(0), "sum(JCollectAmt)", "JSettlementID in (" & sSettlementID & ")")
                                End If
                            End If
                        End If
                    End If
                End If
                Dim iIntegral As Decimal
                If oIntegralFormulaDs.Tables(0).Rows.Count > 0 Then
                    If oIntegralFormulaDs.Tables(0).Rows(0).Item("JAmt") <> 0 Then
                        iIntegral = Int(dTotalAmount / oIntegralFormulaDs.Tables(0).Rows(0).Item("JAmt")) * oIntegralFormulaDs.Tables(0).Rows(0).Item("JIntegral")
                    End If
                End If
                iIntegral = iIntegral * iBirthdayIntegral
                iIntegral = iIntegral * iPeridIntegral
                oPosBillDS.Tables(0).Rows(0).Item("JIntegral") = iIntegral
                oPosBillDS.Tables(0).Rows(0).Item("JIntegralType") = 1005
        End Select

    End Sub
    ''' <summary>
    ''' Returns 1 unless rule 100 is active, the birthday is not DBNull, and the month and day match
    ''' the bill date. Both sides are encoded as month × 100 + day, so 5 March becomes 305, and the
    ''' year is ignored.
    ''' </summary>
    Private Function PBirthdayIntegral(ByVal dBillDate As Date, ByVal dBirthday As Object, ByVal oSpecialDS As DataSet) As Decimal
        Dim iBirthdayIntegral As Decimal = 1
        Dim oRow() As DataRow = oSpecialDS.Tables(0).Select("JID =100")
        If oRow.Length > 0 Then
            If Not IsDBNull(dBirthday) Then
                If dBirthday.Month * 100 + dBirthday.Day = dBillDate.Month * 100 + dBillDate.Day Then
                    '今天生日
                    If Not IsNumeric(oRow(0).Item("JParaText")) OrElse oRow(0).Item("JParaText") = 0 Then
                        oRow(0).Item("JParaText") = 1
                    End If
                    iBirthdayIntegral = CType(oRow(0).Item("JParaText"), Decimal)
                End If
            End If
        End If
        PBirthdayIntegral = iBirthdayIntegral
    End Function
    ''' <summary>
    ''' Uses only the first period rule row and returns a factor of 1 when there is none. The result
    ''' is untyped and converted to Decimal by the caller.
    ''' </summary>
    Private Function PPeriodTimeIntegral(ByVal oPeriodDS As DataSet, ByVal dBillDate As Date)
        Dim ddBeginDate As Date
        Dim ddEndDate As Date
        Dim ddBeginTime As Date
        Dim ddEndTime As Date
        Dim iPeridIntegral As Decimal = 1
        If Not oPeriodDS.Tables(0).Rows.Count > 0 Then
            Return iPeridIntegral
        End If

        ddBeginDate = CType(oPeriodDS.Tables(0).Rows(0).Item("JBeginDate"), Date)
        ddEndDate = CType(oPeriodDS.Tables(0).Rows(0).Item("JEndDate"), Date)
        ddEndTime = CType(oPeriodDS.Tables(0).Rows(0).Item("JBeginTime"), Date)
        ddBeginTime = CType(oPeriodDS.Tables(0).Rows(0).Item("JEndTime"), Date)
        '过虑日期
        If dBillDate.Year * 10000 + dBillDate.Month * 100 + dBillDate.Day >= ddBeginDate.Year * 10000 + ddBeginDate.Month * 100 + ddBeginDate.Day And dBillDate.Year * 10000 + dBillDate.Month * 100 + dBillDate.Day <= ddEndDate.Year * 10000 + ddEndDate.Month * 100 + ddEndDate.Day Then
            '过虑时间段
            If dBillDate.Hour * 100 + dBillDate.Minute >= ddEndTime.Hour * 100 + ddEndTime.Minute And dBillDate.Hour * 100 + dBillDate.Minute <= ddBeginTime.Hour * 100 + ddBeginTime.Minute Then
                ' As with the birthday factor, a non-numeric or zero JMultiple is stored back as 1
                ' before it is used.
                If Not IsNumeric(oPeriodDS.Tables(0).Rows(0).Item("JMultiple")) OrElse oPeriodDS.Tables(0).Rows(0).Item("JMultiple") = 0 Then
                    oPeriodDS.Tables(0).Rows(0).Item("JMultiple") = 1
                End If
                iPeridIntegral = CType(oPeriodDS.Tables(0).Rows(0).Item("JMultiple"), Decimal)
            End If
        End If

        PPeriodTimeIntegral = iPeridIntegral
    End Function


#End Region
End Class
