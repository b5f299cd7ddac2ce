' Looks up goods for handheld (PDA) and stock-count machine scans, and splits a combined code into
' a goods code plus colour and size attribute codes. Each public method first calls
' PBuildString(iDALPara) and skips the database work when it returns a negative value. Otherwise
' it opens the shared objConnection, fills a goods DataSet built by oSystemLogic.PBiuldGoodsDS
' through PSeleGoodsByVer, applies checks for department, stock, quantity or price, and closes the
' connection in Finally. Version-dependent branches test the tens digit of iVerID, and the
' aux-code split depends on iColorID, iSizeID and iBarCodeMethodID.
Imports SystemShare

Partial Public Class TransData
    Inherits TransBasic
    Implements ITransData

#Region "用&0用PDA进行内部商品查寻入口"
    ''' <summary>
    ''' Returns a DataSet with one goods row found by attribute code. The row is kept only if
    ''' PChkGoodsIDinDeptGoods accepts it for iDeptID; otherwise it is reset. The Catch block is
    ''' empty, so any error inside Try is discarded and the caller gets the DataSet as it stood at
    ''' that point, compressed when bCompress is True.
    ''' </summary>
    Public Function PSelectGoodsByAttCode(ByVal sAttCode As String, ByVal iDALPara() As Integer, ByVal iDeptID As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements iTransData.PSelectGoodsByAttCode
        ' 根据商品特征码查询商品,为特征码查询 同时从相应的卖场中返回价格
        Dim objDataSet As DataSet = Nothing
        Dim bolRetu As Boolean
        Dim bolFind As Boolean
        ' objDataSet is declared Nothing just above, so this block always runs. The one-row
        ' template is therefore built before PBuildString is checked, and the caller receives a
        ' cleared row even when the query step is skipped.
        If objDataSet Is Nothing Then
            objDataSet = oSystemLogic.PBiuldGoodsDS
            ' Both extra columns are added before PInsertRows, so the inserted row already carries
            ' them. JFindAtTGoods later receives the Boolean result of PSeleGoodsByVer.
            objDataSet.Tables(0).Columns.Add("JFindAtTGoods", System.Type.GetType("System.Boolean"))
            objDataSet.Tables(0).Columns.Add("JRefCostPrice", System.Type.GetType("System.Decimal"))
            oSystemLogic.PInsertRows(objDataSet)
        End If

        If objDataSet.Tables(0).Rows.Count > 0 Then
            ' PClearRows with 0 resets the template row, so a lookup that finds nothing leaves
            ' default values rather than stale ones.
            oSystemLogic.PClearRows(objDataSet.Tables(0).Rows(0), 0)
        End If

        If PBuildString(iDALPara) >= 0 Then
            Try
                objConnection.Open()
                ' The Boolean return of PSeleGoodsByVer is kept and copied into JFindAtTGoods only
                ' when the goods passes the department check.
                bolRetu = Me.PSeleGoodsByVer(sAttCode, objDataSet, 0, False, 0, 0)
                If objDataSet Is Nothing = False AndAlso objDataSet.Tables.Count > 0 AndAlso objDataSet.Tables(0).Rows.Count > 0 Then
                    ' A JGoodsID above zero marks a matched goods. With zero or less, the row
                    ' stays as PSeleGoodsByVer left it.
                    If objDataSet.Tables(0).Rows(0).Item("JGoodsID") > 0 Then
                        '当有商品时，精确查询要判断是否为本卖场的商品，如果是，则把Site中的零售价作为返回的零售
                        bolFind = Me.PChkGoodsIDinDeptGoods(objDataSet, iDeptID)
                        If bolFind = True Then
                            objDataSet.Tables(0).Rows(0).Item("JFindAtTGoods") = bolRetu
                        Else
                            ' The goods exists but does not belong to iDeptID, so the row is reset
                            ' and the caller sees no goods.
                            oSystemLogic.PClearRows(objDataSet.Tables(0).Rows(0), 0)
                        End If
                    End If

                End If
            Catch myException As Exception
            Finally
                ' Finally closes the connection on both the success path and the discarded-error
                ' path.
                objConnection.Close()
            End Try
        End If
        If bCompress = True Then
            Return Me.PCompressDataSet(objDataSet)
        Else
            Return objDataSet
        End If
    End Function
#End Region

#Region "用&0用PDA进行内部商品查寻入口"
    ''' <summary>
    ''' Works like the first overload with three differences. The department check uses iUseDeptID,
    ''' while iDeptID and iStockID serve only the stock-quantity read. The template is built only
    ''' when PBuildString succeeds, so a negative result passes Nothing on to the return step.
    ''' Errors are rethrown instead of discarded.
    ''' </summary>
    Public Function PSelectGoodsByAttCode(ByVal sAttCode As String, ByVal iDeptID As Integer, ByVal iStockID As Integer, ByVal iFuncID As Integer, ByVal iDALPara() As Integer, ByVal iUseDeptID As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements iTransData.PSelectGoodsByAttCode
        ' 根据商品特征码查询商品,为特征码查询
        Dim objDataSet As DataSet = Nothing
        Dim bolRetu As Boolean
        Dim bolFind As Boolean
        If PBuildString(iDALPara) >= 0 Then
            If objDataSet Is Nothing Then
                objDataSet = oSystemLogic.PBiuldGoodsDS
                objDataSet.Tables(0).Columns.Add("JFindAtTGoods", System.Type.GetType("System.Boolean"))
                oSystemLogic.PInsertRows(objDataSet)
                ' The template gets JFindAtTGoods but not JRefCostPrice, unlike the first
                ' overload, and it is cleared right after it is inserted.
                oSystemLogic.PClearRows(objDataSet.Tables(0).Rows(0), 0)
            End If
            Try
                objConnection.Open()
                bolRetu = Me.PSeleGoodsByVer(sAttCode, objDataSet, 0, False, 0, 0)
                If objDataSet Is Nothing = False AndAlso objDataSet.Tables.Count > 0 AndAlso objDataSet.Tables(0).Rows.Count > 0 Then
                    If objDataSet.Tables(0).Rows(0).Item("JGoodsID") > 0 Then
                        bolFind = Me.PChkGoodsIDinDeptGoods(objDataSet, iUseDeptID)
                        If bolFind = True Then
                            objDataSet.Tables(0).Rows(0).Item("JFindAtTGoods") = bolRetu
                            ' The stock quantity is fetched only when iFuncID equals 1403.
                            ' PGetStockQty is given the matched row together with iDeptID and
                            ' iStockID.
                            If iFuncID = 1403 Then
                                PGetStockQty(objDataSet.Tables(0).Rows(0), iDeptID, iStockID)
                            End If
                        Else
                            oSystemLogic.PClearRows(objDataSet.Tables(0).Rows(0), 0)
                        End If
                    End If

                End If
            Catch myException As Exception
                ' Throw rethrows the original exception unchanged. The Finally block still closes
                ' the connection before the exception reaches the caller.
                Throw
            Finally
                objConnection.Close()
            End Try
        End If
        If bCompress = True Then
            Return Me.PCompressDataSet(objDataSet)
        Else
            Return objDataSet
        End If
    End Function
#End Region

#Region "//通过PDA盘点机数据查询商品资料"
    ''' <summary>
    ''' Turns the rows of oDS.Tables(0), each with JCode and JQty, into goods rows with the scanned
    ''' quantity and point-sale amount. Every code with no matching goods is appended to sRetErrCode
    ''' followed by a space. Because the parameter is ByRef, any earlier text is kept: if "A1" and
    ''' "B2" fail, " A1 B2 " style text is added after the caller's value.
    ''' </summary>
    Public Function PSelectGoodsByInventMachine(ByVal oDS As DataSet, ByRef sRetErrCode As String, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements iTransData.PSelectGoodsByInventMachine
        Dim objNewDataSet As DataSet = Nothing
        Dim objCloneDataSet As DataSet
        Dim objDataRow As DataRow
        Dim tmpDS As DataSet
        If PBuildString(iDALPara) >= 0 Then
            If objNewDataSet Is Nothing Then
                objNewDataSet = oSystemLogic.PBiuldGoodsDS
                If objNewDataSet.Tables(0).Columns.Contains("JPointSaleAmt") = False Then
                    objNewDataSet.Tables(0).Columns.Add("JPointSaleAmt", System.Type.GetType(" System.Decimal"))
                End If
                ' Int(iVerID / 10) picks the tens digit. For example, iVerID 53 gives 5.3, and Int
                ' turns that into 5, so batch-related columns are added only for the 50–59 version
                ' family.
                If Int(iVerID / 10) = 5 Then
                    '让批次号等属性追加进商品DataSet的表中
                    If objNewDataSet.Tables(0).Columns.Contains("JBatchCode") = False Then
                        objNewDataSet.Tables(0).Columns.Add("JBatchCode", System.Type.GetType("System.String"))
                    End If
                    If objNewDataSet.Tables(0).Columns.Contains("JProductiveDaten") = False Then
                        objNewDataSet.Tables(0).Columns.Add("JProductiveDaten", System.Type.GetType("System.String"))
                    End If
                    If objNewDataSet.Tables(0).Columns.Contains("JExpirationDaten") = False Then
                        objNewDataSet.Tables(0).Columns.Add("JExpirationDaten", System.Type.GetType("System.String"))
                    End If
                    If objNewDataSet.Tables(0).Columns.Contains("JQualityPeriod") = False Then
                        objNewDataSet.Tables(0).Columns.Add("JQualityPeriod", System.Type.GetType("System.Int32"))
                    End If
                End If
            End If
            Try
                objConnection.Open()
                For Each objDRow As DataRow In oDS.Tables(0).Rows
                    ' Each scanned code gets its own empty clone of the template schema. One
                    ' lookup therefore cannot overwrite another, and only matched rows are merged
                    ' back into the result.
                    objCloneDataSet = objNewDataSet.Clone
                    objDataRow = oSystemLogic.PInsertRows(objCloneDataSet)
                    oSystemLogic.PClearRows(objDataRow, 0)
                    Call PSeleGoodsByVer(objDRow("JCode"), objCloneDataSet, 0, False, 0, 0)
                    ' No row left in the clone after PSeleGoodsByVer counts as an unknown code.
                    If objCloneDataSet.Tables(0).Rows.Count = 0 Then
                        sRetErrCode = sRetErrCode & objDRow("JCode") & " "
                    Else
                        objDataRow = objCloneDataSet.Tables(0).Rows(0)
                        If objDataRow("JGoodsID") > 0 Then
                            ' The scanned count becomes the grid quantity of the matched goods.
                            objDataRow("JGridQty") = objDRow("JQty")

                            If Int(iVerID / 10) = 5 Then
                                ' Only the first TGoods row for the goods ID is read. If none is
                                ' found, JQualityPeriod keeps its cleared value.
                                tmpDS = PSelectWithConNoTrans("Select JQualityPeriod from TGoods Where JID =" & objDataRow("JGoodsID"))
                                If tmpDS.Tables(0).Rows.Count > 0 Then
                                    objDataRow("JQualityPeriod") = tmpDS.Tables(0).Rows(0).Item("JQualityPeriod")
                                End If
                            End If

                            ' The amount is quantity times point-sale price. For example, a
                            ' JGridQty of 3 and a JPointSalePrice of 2.50 give 7.50.
                            objDataRow("JPointSaleAmt") = objDataRow("JGridQty") * objDataRow("JPointSalePrice")
                            ' PMultiUnit runs after the quantity and amount are set, so it works
                            ' on the scanned values.
                            PMultiUnit(objDataRow, False)

                            ' Merge copies the matched clone row into the result DataSet that is
                            ' returned.
                            objNewDataSet.Merge(objCloneDataSet)
                        Else
                            sRetErrCode = sRetErrCode & objDRow("JCode") & " "
                        End If
                    End If
                Next
            Catch myException As Exception
                '外来数据检查时报错
                Throw
            Finally
                objConnection.Close()
            End Try
        End If
        If bCompress = True Then
            Return Me.PCompressDataSet(objNewDataSet)
        Else
            Return objNewDataSet
        End If
    End Function
#End Region

#Region "//通过盘点机数据返回商品信息，供上层网络单据使用"
    ''' <summary>
    ''' Adds scanned codes from oDS into an existing bill grid. A goods already present in oGridDS
    ''' has the scanned quantity added to its first matching line, converted between base and
    ''' multi-unit where needed. A new goods gets a new line priced either from the scan or from the
    ''' bill. bNegative flips the sign of every quantity. Unknown codes are appended to sRetErrCode,
    ''' each followed by a space.
    ''' </summary>
    Public Sub PSelectGoodsByMachine(ByVal oDS As DataSet, ByRef oGridDS As DataSet, ByRef oAttDS As DataSet, ByVal oBillDS As DataSet, ByVal bNegative As Boolean, ByRef sRetErrCode As String, ByVal dMemberDiscRate As Decimal, ByVal bUseLocalPrice As Boolean, ByVal iDALPara() As Integer) Implements iTransData.PSelectGoodsByMachine
        Dim objNewDataSet As DataSet = Nothing
        Dim objCloneDataSet As DataSet
        Dim objDataRow As DataRow
        Dim objGridDataRow() As DataRow
        Dim objGridDataRow1 As DataRow
        Dim objBillConDataRow As DataRow
        Dim decAuxQty As Decimal
        Dim sSQL As String
        Dim oRateDS As DataSet
        Dim sQ As String
        ' A negative PBuildString result leaves oGridDS, oAttDS and sRetErrCode untouched.
        If PBuildString(iDALPara) < 0 Then
            Exit Sub
        End If
        If objNewDataSet Is Nothing Then
            objNewDataSet = oSystemLogic.PBiuldGoodsDS
            If objNewDataSet.Tables(0).Columns.Contains("JQualityPeriod") = False Then
                objNewDataSet.Tables(0).Columns.Add("JQualityPeriod", System.Type.GetType("System.Int32"))
            End If
            If objNewDataSet.Tables(0).Columns.Contains("JRefCostPrice") = False Then
                objNewDataSet.Tables(0).Columns.Add("JRefCostPrice", System.Type.GetType("System.Decimal"))
            End If
            If objNewDataSet.Tables(0).Columns.Contains("JAuthorisationCode") = False Then
                objNewDataSet.Tables(0).Columns.Add("JAuthorisationCode", System.Type.GetType("System.String"))
            End If
        End If
        Try
            objConnection.Open()
            ' Row 0 of oBillDS serves as the bill header for pricing, so oBillDS must contain at
            ' least one row. Otherwise an exception is raised here and rethrown.
            objBillConDataRow = oBillDS.Tables(0).Rows(0)
            For Each objDRow As DataRow In oDS.Tables(0).Rows
                objCloneDataSet = objNewDataSet.Clone
                objDataRow = oSystemLogic.PInsertRows(objCloneDataSet)
                oSystemLogic.PClearRows(objDataRow, 0)
                Call PSeleGoodsByVer(objDRow("JCode"), objCloneDataSet, 0, False, 0, 0)
                If objCloneDataSet.Tables(0).Rows.Count = 0 Then
                    sRetErrCode = sRetErrCode & objDRow("JCode") & " "
                Else
                    objDataRow = objCloneDataSet.Tables(0).Rows(0)
                    If objDataRow("JGoodsID") > 0 Then
                        ' Only the first grid line with this JGoodsID receives the added quantity.
                        objGridDataRow = oGridDS.Tables(0).Select("JGoodsID =" & objDataRow("JGoodsID"))
                        If objGridDataRow.Length > 0 Then
                            ' The scanned code resolved to a multi-unit. If the grid line is also
                            ' multi-unit, the count is used as is.
                            If objDataRow("JMultiUnitID") > 0 Then
                                If objGridDataRow(0).Item("JMultiUnitID") > 0 Then
                                    decAuxQty = objDRow("JQty")
                                Else
                                    sSQL = " Select JTransRate From TMultiUnit Where JBarCode ='" & Replace(objDRow("JCode").ToString(), "'", "''") & "'"
                                    ' The grid line is in base units, so the count is multiplied
                                    ' by the barcode's JTransRate. For example, a rate of 12 and a
                                    ' count of 2 give 24. This step expects a TMultiUnit row for
                                    ' the barcode.
                                    decAuxQty = PSelectWithConNoTrans(sSQL).Tables(0).Rows(0).Item("JTransRate") * objDRow("JQty")
                                End If
                            Else
                                If objGridDataRow(0).Item("JMultiUnitID") > 0 Then
                                    sQ = " Select JTransRate From TMultiUnit Where JID = " & objGridDataRow(0).Item("JMultiUnitID")
                                    decAuxQty = 0
                                    oRateDS = PSelectWithConNoTrans(sQ)
                                    If Not oRateDS Is Nothing AndAlso oRateDS.Tables(0).Rows.Count > 0 Then
                                        If oRateDS.Tables(0).Rows(0).Item("JTransRate") <> 0 Then
                                            ' A base-unit scan going into a multi-unit grid line
                                            ' is divided by that unit's rate and rounded to two
                                            ' places. For example, 5 / 12 gives 0.42. A missing
                                            ' row or a zero rate adds 0.
                                            decAuxQty = Format(objDRow("JQty") / oRateDS.Tables(0).Rows(0).Item("JTransRate"), "0.00")
                                        End If
                                    End If
                                Else
                                    decAuxQty = objDRow("JQty")
                                End If
                            End If
                            If bNegative = True Then
                                ' A negated quantity is subtracted from the grid line. For
                                ' example, a scan of 3 becomes -3.
                                decAuxQty = -decAuxQty
                            End If
                            objGridDataRow(0).Item("JGridQty") = objGridDataRow(0).Item("JGridQty") + decAuxQty
                            If Int(iVerID / 10) = 6 Then
                                If oAttDS Is Nothing = False Then
                                    ' For the 60–59 tens family only, meaning version family 6, an
                                    ' attribute row is added from the raw scanned JQty with no
                                    ' unit conversion, and bNegative is passed along.
                                    oSystemLogic.PInsAttRow(objDataRow, objDRow("JQty"), bNegative, oAttDS.Tables(0))
                                End If
                            End If

                            ' PMultiUnit recomputes the existing line after its quantity changes.
                            PMultiUnit(objGridDataRow(0), False)
                        Else
                            objGridDataRow1 = oSystemLogic.PInsertRows(oGridDS)
                            oSystemLogic.PClearRows(objGridDataRow1, 0)
                            ' The new line is filled from the lookup row in three steps: the goods
                            ' fields via PGoodsRowToRowByBarCode with mode 1, the cost and point
                            ' prices, and the batch code for the current version family.
                            oSystemLogic.PGoodsRowToRowByBarCode(objGridDataRow1, objDataRow, 1)
                            oSystemLogic.PRowValueToCostPointPrice(objGridDataRow1, objDataRow)
                            oSystemLogic.PRowValueToBatchCode(Int(iVerID / 10), objGridDataRow1, objDataRow)
                            decAuxQty = objDRow("JQty")
                            If bNegative = True Then
                                decAuxQty = -decAuxQty
                            End If
                            ' A new line takes the raw scanned quantity added to its cleared
                            ' JGridQty, with no unit conversion.
                            objGridDataRow1.Item("JGridQty") = objGridDataRow1.Item("JGridQty") + decAuxQty
                            If Int(iVerID / 10) = 6 Then
                                If oAttDS Is Nothing = False Then
                                    oSystemLogic.PInsAttRow(objDataRow, objDRow("JQty"), bNegative, oAttDS.Tables(0))
                                End If
                            End If
                            ' With bUseLocalPrice set, the scanned JPrice is used. Otherwise
                            ' PGetInOutPriceByBill prices the line from the bill header and
                            ' dMemberDiscRate.
                            If bUseLocalPrice = True Then
                                objGridDataRow1.Item("JGridPrice") = objDRow("JPrice")
                            Else
                                PGetInOutPriceByBill(objBillConDataRow, objGridDataRow1, objGridDataRow1("JGoodsID"), False, dMemberDiscRate, False)
                            End If
                            PMultiUnit(objGridDataRow1, False)
                        End If
                    Else
                        sRetErrCode = sRetErrCode & objDRow("JCode") & " "
                    End If
                End If
            Next
        Catch myException As Exception
            '外来数据检查时报错
            Throw
        Finally
            objConnection.Close()
        End Try
    End Sub
#End Region

#Region "//辅助商品编码查找"
    ''' <summary>
    ''' Resolves a code that may join a goods code with colour and size attribute codes. It returns
    ''' a DataSet holding the TGoods row plus six aux columns, and it returns Nothing when the tens
    ''' digit of iVerID is not 6, when nothing matches, when an attribute code is unknown, or when
    ''' an error occurs. iBarCodeMethodID 0 splits the code by the lengths iColorID and iSizeID. Any
    ''' other value reads the mapping view VAuxRelationManual instead.
    ''' </summary>
    Public Function PSeleAuxGoodsCode(ByVal sAuxGoodsCode As String, ByVal iDALPara() As Integer) As DataSet Implements iTransData.PSeleAuxGoodsCode
        Dim bolRetu As Boolean = True
        Dim iAuxAllLen As Integer
        Dim iAuxClass1Len As Integer
        Dim iAuxClass2Len As Integer
        Dim iTotolLen As Integer
        Dim rsAux As DataSet
        Dim rsGoods As DataRow
        Dim sWhere As String = ""
        Dim sSelect As String
        Dim sGoodCode As String = ""
        Dim sAuxCode1 As String = ""
        Dim sAuxGoodsCodeTemp1 As String = ""
        Dim sAuxGoodsCodeTemp2 As String = ""
        Dim sAuxCode2 As String = ""
        Dim sZero1 As String
        Dim sZero2 As String
        Dim iClass1Flag As Integer
        Dim iClass2Flag As Integer
        Dim objDataSet As DataSet = Nothing
        ' Exit Function returns the default value, Nothing.
        If PBuildString(iDALPara) < 0 Then
            Exit Function
        End If
        ' This is the combined length of the colour and size suffixes. For example, iColorID 2 and
        ' iSizeID 2 give 4.
        iAuxAllLen = iColorID + iSizeID
        sZero1 = StrDup(iColorID, "0")
        sZero2 = StrDup(iSizeID, "0")
        ' The length-based splitting uses the trimmed code, while the direct goods-code and
        ' barcode queries use sAuxGoodsCode exactly as passed.
        sGoodCode = Trim(sAuxGoodsCode)
        iTotolLen = sGoodCode.Length
        Try
            objConnection.Open()
            If Int(iVerID / 10) <> 6 Then
                Exit Try
            End If
            If iBarCodeMethodID = 0 Then
                ' The whole code is first tried as a goods code or barcode. A match whose
                ' JAuxClassID1 and JAuxClassID2 are both 0 is a plain goods and is returned as is.
                ' Any other outcome goes on to the split attempts.
                sWhere = " Where JNoUse =0  and JMainProductsMark <>51 and (JGoodsCode = '" + Replace(sAuxGoodsCode, "'", "''") + "' or JBarCode ='" + Replace(sAuxGoodsCode, "'", "''") + "')"
                sSelect = "select TGoods.*,JAuxAttID1=0,JAuxAttCode1='',JAuxAttName1='',JAuxAttID2=0,JAuxAttCode2='',JAuxAttName2='' from TGoods " & sWhere
                objDataSet = PSelectWithConNoTrans(sSelect)
                If objDataSet.Tables(0).Rows.Count > 0 Then
                    rsGoods = objDataSet.Tables(0).Rows(0)
                    If rsGoods.Item("JAuxClassID1") = 0 And rsGoods.Item("JAuxClassID2") = 0 Then
                        Exit Try
                    End If
                End If
                ' Candidate prefixes, worked for code "G100RD38" (length 8) with iColorID 2 and
                ' iSizeID 2. Temp1 drops both suffixes and gives "G100". Temp2 drops the colour
                ' length and gives "G100RD". sAuxCode2 drops the size length and also gives
                ' "G100RD".
                If iTotolLen > iAuxAllLen Then
                    sAuxGoodsCodeTemp1 = Left(sGoodCode, iTotolLen - iAuxAllLen)
                Else
                    sAuxGoodsCodeTemp1 = ""
                End If

                If iTotolLen > iColorID Then
                    sAuxGoodsCodeTemp2 = Left(sGoodCode, iTotolLen - iColorID)
                End If
                If iTotolLen > iSizeID Then
                    sAuxCode2 = Left(sGoodCode, iTotolLen - iSizeID)
                End If
                If sAuxGoodsCodeTemp1 <> "" Then
                    sWhere = " Where JNoUse =0  and JMainProductsMark <>51 and JGoodsCode = '" + Replace(sAuxGoodsCodeTemp1, "'", "''") + "'"
                    sSelect = "select TGoods.*,JAuxAttID1=0,JAuxAttCode1='',JAuxAttName1='',JAuxAttID2=0,JAuxAttCode2='',JAuxAttName2='' from TGoods " + sWhere
                    objDataSet = PSelectWithConNoTrans(sSelect)
                    If objDataSet.Tables(0).Rows.Count > 0 Then
                        iClass1Flag = sAuxGoodsCodeTemp1.Length
                        iClass2Flag = iSizeID
                        GoTo goto_ok
                    End If
                End If
                If sAuxGoodsCodeTemp2 <> "" Then
                    sWhere = " Where JNoUse =0  and JMainProductsMark <>51 and JGoodsCode = '" + Replace(sAuxGoodsCodeTemp2, "'", "''") + "'"
                    sSelect = "select TGoods.*,JAuxAttID1=0,JAuxAttCode1='',JAuxAttName1='',JAuxAttID2=0,JAuxAttCode2='',JAuxAttName2='' from TGoods " + sWhere
                    objDataSet = PSelectWithConNoTrans(sSelect)
                    If objDataSet.Tables(0).Rows.Count > 0 Then
                        ' A Temp2 match sets the flags to 6 and 0, so the first aux code becomes
                        ' Substring(6, 2) = "38".
                        iClass1Flag = sAuxGoodsCodeTemp2.Length
                        iClass2Flag = 0
                        GoTo goto_ok
                    End If
                End If
                If sAuxCode2 <> "" Then
                    sWhere = " Where JNoUse =0  and JMainProductsMark <>51 and JGoodsCode = '" + Replace(sAuxCode2, "'", "''") + "'"
                    sSelect = "select TGoods.*,JAuxAttID1=0,JAuxAttCode1='',JAuxAttName1='',JAuxAttID2=0,JAuxAttCode2='',JAuxAttName2='' from TGoods " + sWhere
                    objDataSet = PSelectWithConNoTrans(sSelect)
                    If objDataSet.Tables(0).Rows.Count > 0 Then
                        ' No flags are set on this path, so both keep 0 and the first aux code
                        ' becomes the whole trimmed code.
                        GoTo goto_ok
                    End If
                End If
' At this point objDataSet holds whichever query ran last, which is the direct match if every
' candidate was empty.
goto_ok:
                If objDataSet.Tables(0).Rows.Count = 0 Then
                    objDataSet = Nothing
                    Exit Try
                End If
                rsGoods = objDataSet.Tables(0).Rows(0)
                ' The JAuxClassID values are tested for being above zero and are also used as the
                ' JClassID filter in VAuxRelation.
                iAuxClass1Len = rsGoods.Item("JAuxClassID1")
                iAuxClass2Len = rsGoods.Item("JAuxClassID2")

                If iAuxClass1Len > 0 Or iAuxClass2Len > 0 Then
                    If iAuxClass1Len > 0 Then
                        sAuxCode1 = sGoodCode.Substring(iClass1Flag, iTotolLen - iClass2Flag - iClass1Flag)
                        sWhere = " Where JAuxAttCode = '" & Replace(sAuxCode1, "'", "''") & "' and JClassID = " & iAuxClass1Len & " and JFunctionID = 30020"
                        rsAux = PSelectDSWithNOTrans("VAuxRelation", sWhere)
                        If rsAux.Tables(0).Rows.Count > 0 Then
                            rsGoods.Item("JAuxAttID1") = rsAux.Tables(0).Rows(0).Item("JAuxAttID")
                            rsGoods.Item("JAuxAttCode1") = rsAux.Tables(0).Rows(0).Item("JAuxAttCode")
                            rsGoods.Item("JAuxAttName1") = rsAux.Tables(0).Rows(0).Item("JAuxAttName")
                        Else
                            objDataSet = Nothing
                            Exit Try
                        End If
                    End If
                    If iAuxClass2Len > 0 Then
                        sAuxCode2 = Right(sGoodCode, iSizeID)
                        sWhere = " Where JAuxAttCode = '" & Replace(sAuxCode2, "'", "''") & "' and JClassID = " & iAuxClass2Len & " and JFunctionID = 30040"
                        rsAux = PSelectDSWithNOTrans("VAuxRelation", sWhere)
                        If rsAux.Tables(0).Rows.Count > 0 Then
                            rsGoods.Item("JAuxAttID2") = rsAux.Tables(0).Rows(0).Item("JAuxAttID")
                            rsGoods.Item("JAuxAttCode2") = rsAux.Tables(0).Rows(0).Item("JAuxAttCode")
                            rsGoods.Item("JAuxAttName2") = rsAux.Tables(0).Rows(0).Item("JAuxAttName")
                        Else
                            objDataSet = Nothing
                            Exit Try
                        End If
                    End If
                End If
            Else
                rsAux = PSelectDSWithNOTrans("VAuxRelationManual", " Where JAuxCode = '" & Replace(sAuxGoodsCode, "'", "''") & "'")
                If rsAux Is Nothing = False Then
                    If rsAux.Tables(0).Rows.Count > 0 Then
                        sWhere = " Where JID = " & rsAux.Tables(0).Rows(0).Item("JGoodsID")
                        sSelect = "select TGoods.*,JAuxAttID1=0,JAuxAttCode1='',JAuxAttName1='',JAuxAttID2=0,JAuxAttCode2='',JAuxAttName2='' from TGoods " + sWhere
                        objDataSet = PSelectWithConNoTrans(sSelect)
                        ' A mapping that points to a missing TGoods row yields an empty DataSet
                        ' rather than Nothing.
                        If objDataSet.Tables(0).Rows.Count > 0 Then
                            rsGoods = objDataSet.Tables(0).Rows(0)
                            '得到辅助信息
                            rsGoods.Item("JAuxAttID1") = rsAux.Tables(0).Rows(0).Item("JAuxAttID1")
                            rsGoods.Item("JAuxAttCode1") = rsAux.Tables(0).Rows(0).Item("JAuxAttCode1")
                            rsGoods.Item("JAuxAttName1") = rsAux.Tables(0).Rows(0).Item("JAuxAttName1")
                            rsGoods.Item("JAuxAttID2") = rsAux.Tables(0).Rows(0).Item("JAuxAttID2")
                            rsGoods.Item("JAuxAttCode2") = rsAux.Tables(0).Rows(0).Item("JAuxAttCode2")
                            rsGoods.Item("JAuxAttName2") = rsAux.Tables(0).Rows(0).Item("JAuxAttName2")
                        End If
                    Else
                        sWhere = " Where JNoUse =0  and JMainProductsMark <>51 and (JGoodsCode = '" + Replace(sAuxGoodsCode, "'", "''") + "' or JBarCode ='" + Replace(sAuxGoodsCode, "'", "''") + "')"
                        sSelect = "select TGoods.*,JAuxAttID1=0,JAuxAttCode1='',JAuxAttName1='',JAuxAttID2=0,JAuxAttCode2='',JAuxAttName2='' from TGoods " + sWhere
                        objDataSet = PSelectWithConNoTrans(sSelect)
                    End If
                End If
            End If
        Catch myException As Exception
            ' Any failure, including an index error on an empty table, makes the method return
            ' Nothing.
            objDataSet = Nothing
        Finally
            objConnection.Close()
        End Try
        Return objDataSet
    End Function
#End Region
End Class
